' Declares a Friend class of String constants whose values each spell their own identifier, so
' only code inside this assembly can reference them and a rebuild of this project picks up any
' change. The Option statements must precede the class and make this file reject undeclared
' variables, implicit narrowing, late binding and declarations without an As clause.
Option Strict On
Option Explicit On
Option Infer Off

''' -----------------------------------------------------------------------------
''' Project	 : vMSHLogic
''' Class	 : LibraryServerPropertyNames
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Property names for LibraryServerProxy
''' </summary>
''' -----------------------------------------------------------------------------
Friend Class LibraryServerPropertyNames
    Public Const AllowUnencryptedTransfers As String = "AllowUnencryptedTransfers"
    Public Const ComputerName As String = "ComputerName"
    Public Const Description As String = "Description"
    Public Const DomainName As String = "DomainName"
    Public Const FibreChannelSANStatus As String = "FibreChannelSANStatus"
    ''' <summary>
    ''' FQDN and FullyQualifiedDomainName are two distinct constants with different text; callers
    ''' choose between them by identifier, and nothing in this class maps one to the other.
    ''' </summary>
    Public Const FQDN As String = "FQDN"
    Public Const FullyQualifiedDomainName As String = "FullyQualifiedDomainName"
    Public Const HostGroupId As String = "HostGroupId"
    Public Const ID As String = "ID"
    Public Const IsClusterNode As String = "IsClusterNode"
    ''' <summary>
    ''' ISCSISANStatus follows IsClusterNode because case is ignored in the ordering and iscl comes
    ''' before iscs.
    ''' </summary>
    Public Const ISCSISANStatus As String = "ISCSISANStatus"
    Public Const IsFullyCached As String = "IsFullyCached"
    Public Const IsUnencryptedFileTransferEnabled As String = "IsUnencryptedFileTransferEnabled"
    Public Const IsViewOnly As String = "IsViewOnly"
    Public Const IsVirtualClusterName As String = "IsVirtualClusterName"
    Public Const LibraryGroup As String = "LibraryGroup"
    Public Const LibraryServerManagementCredential As String = "LibraryServerManagementCredential"
    Public Const ManagedComputer As String = "ManagedComputer"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    Public Const Name As String = "Name"
    Public Const NPIVFibreChannelSANStatus As String = "NPIVFibreChannelSANStatus"
    Public Const ObjectType As String = "ObjectType"
    Public Const ServerConnection As String = "ServerConnection"
    Public Const Status As String = "Status"
    Public Const VMNetworks As String = "VMNetworks"

    Public Sub New()

    End Sub
End Class
