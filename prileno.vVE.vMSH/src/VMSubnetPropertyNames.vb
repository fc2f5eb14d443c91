''' <summary>
''' Declares string constants, each identical to its own name, for one group of keys, visible only
''' inside the assembly because the class is Friend.
''' </summary>
Friend Class VMSubnetPropertyNames
    Public Const AllowsIntraPortCommunication As String = "AllowsIntraPortCommunication"
    Public Const Description As String = "Description"
    Public Const ExternalId As String = "ExternalId"
    Public Const ExternalSyncTime As String = "ExternalSyncTime"
    Public Const ExternalVMNetworkIsolationType As String = "ExternalVMNetworkIsolationType"
    Public Const ExternalVMSubnetIdentifier As String = "ExternalVMSubnetIdentifier"
    ''' <summary>
    ''' ID and VMSubnetID are different strings, and ExternalId and ExternalVMSubnetIdentifier below
    ''' are likewise separate, so none of them stands in for another.
    ''' </summary>
    Public Const ID As String = "ID"
    Public Const IsFullyCached As String = "IsFullyCached"
    Public Const IsViewOnly As String = "IsViewOnly"
    Public Const IsVMMInternal As String = "IsVMMInternal"
    Public Const LogicalNetworkDefinition As String = "LogicalNetworkDefinition"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    ''' <summary>
    ''' MaxNumberOfPorts is only a key string; the class stores no port limit or count.
    ''' </summary>
    Public Const MaxNumberOfPorts As String = "MaxNumberOfPorts"
    Public Const Name As String = "Name"
    Public Const NetworkEntityAccessType As String = "NetworkEntityAccessType"
    Public Const ObjectType As String = "ObjectType"
    Public Const ServerConnection As String = "ServerConnection"
    Public Const SubnetVLans As String = "SubnetVLans"
    Public Const VirtualSwitchExtensionManager As String = "VirtualSwitchExtensionManager"
    Public Const VMNetwork As String = "VMNetwork"
    Public Const VMSubnetID As String = "VMSubnetID"

End Class
