''' <summary>
''' Holds string constants whose values equal their own identifiers, one for each key this group
''' names. Being Friend, the class is reachable only inside its own assembly, so its Const values
''' are compiled into callers there alone; ID, Name, Description and several others carry the same
''' text as same-named constants in the sibling classes, though each class declares its own copy.
''' </summary>
Friend Class VMNetworkPropertyNames

    Public Const Accessibility As String = "Accessibility"
    Public Const AddedTime As String = "AddedTime"
    Public Const CAIPAddressPoolType As String = "CAIPAddressPoolType"
    Public Const Description As String = "Description"
    Public Const Enabled As String = "Enabled"
    Public Const ExternalName As String = "ExternalName"
    Public Const GrantedToList As String = "GrantedToList"
    Public Const HasGatewayConnection As String = "HasGatewayConnection"
    Public Const ID As String = "ID"
    Public Const IsAssigned As String = "IsAssigned"
    Public Const IsFullyCached As String = "IsFullyCached"
    Public Const IsolationType As String = "IsolationType"
    Public Const IsPrivateVlan As String = "IsPrivateVlan"
    Public Const IsViewOnly As String = "IsViewOnly"
    Public Const LogicalNetwork As String = "LogicalNetwork"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    Public Const ModifiedTime As String = "ModifiedTime"
    Public Const MostRecentTask As String = "MostRecentTask"
    ''' <summary>
    ''' MostRecentTask and MostRecentTaskIfLocal are separate strings, so an equality test on one
    ''' never matches the other.
    ''' </summary>
    Public Const MostRecentTaskIfLocal As String = "MostRecentTaskIfLocal"
    Public Const Name As String = "Name"
    Public Const NATConnections As String = "NATConnections"
    Public Const NetworkEntityAccessType As String = "NetworkEntityAccessType"
    Public Const NetworkManager As String = "NetworkManager"
    Public Const ObjectType As String = "ObjectType"
    Public Const Owner As String = "Owner"
    Public Const PAIPAddressPoolType As String = "PAIPAddressPoolType"
    Public Const RoutingDomainId As String = "RoutingDomainId"
    Public Const ServerConnection As String = "ServerConnection"
    Public Const UseGRE As String = "UseGRE"
    Public Const UserRole As String = "UserRole"
    ''' <summary>
    ''' Ends in uppercase ID, matching VMPropertyNames but not VMMServerPropertyNames.UserRoleId;
    ''' keep the exact casing wherever keys are compared case-sensitively.
    ''' </summary>
    Public Const UserRoleID As String = "UserRoleID"
    Public Const VMNetworkGateways As String = "VMNetworkGateways"
    Public Const VMSubnet As String = "VMSubnet"
    Public Const VPNConnections As String = "VPNConnections"

End Class
