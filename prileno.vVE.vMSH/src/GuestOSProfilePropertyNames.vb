''' -----------------------------------------------------------------------------
''' Project	 : vMSHLogic
''' Class	 : GuestOSProfilePropertyNames
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Property names for GuestOSProfileProxy
''' </summary>
''' -----------------------------------------------------------------------------
Public Class GuestOSProfilePropertyNames
    ''' <summary>
    ''' Public class: any assembly that references these constants gets the literal text compiled
    ''' in, so an edited value needs those callers rebuilt; each value spells its own identifier and
    ''' entries run in case-insensitive alphabetical order.
    ''' </summary>
    Public Const Accessibility As String = "Accessibility"
    Public Const AddedTime As String = "AddedTime"
    Public Const Admin As String = "Admin"
    ''' <summary>
    ''' Three names end in HasValue, for AdminPassword, DomainAdminPassword and ProductKey; each is
    ''' a string separate from Admin, DomainAdmin and KeyString.
    ''' </summary>
    Public Const AdminPasswordHasValue As String = "AdminPasswordHasValue"
    Public Const AdminPasswordRunAsAccount As String = "AdminPasswordRunAsAccount"
    Public Const AutoLogonCount As String = "AutoLogonCount"
    Public Const AutoLogonCredential As String = "AutoLogonCredential"
    Public Const ComputerName As String = "ComputerName"
    Public Const Description As String = "Description"
    Public Const DNSDomainName As String = "DNSDomainName"
    Public Const DomainAdmin As String = "DomainAdmin"
    Public Const DomainAdminPasswordHasValue As String = "DomainAdminPasswordHasValue"
    Public Const DomainJoinOrganizationalUnit As String = "DomainJoinOrganizationalUnit"
    Public Const Enabled As String = "Enabled"
    Public Const FullName As String = "FullName"
    Public Const GrantedToList As String = "GrantedToList"
    Public Const GuiRunOnceCommands As String = "GuiRunOnceCommands"
    Public Const ID As String = "ID"
    Public Const IsFullyCached As String = "IsFullyCached"
    Public Const IsViewOnly As String = "IsViewOnly"
    Public Const JoinDomain As String = "JoinDomain"
    Public Const JoinDomainRunAsAccount As String = "JoinDomainRunAsAccount"
    Public Const JoinWorkgroup As String = "JoinWorkgroup"
    Public Const KeyFile As String = "KeyFile"
    Public Const KeyString As String = "KeyString"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    Public Const MergeAnswerFile As String = "MergeAnswerFile"
    Public Const ModifiedTime As String = "ModifiedTime"
    Public Const MostRecentTask As String = "MostRecentTask"
    Public Const MostRecentTaskIfLocal As String = "MostRecentTaskIfLocal"
    Public Const Name As String = "Name"
    Public Const ObjectType As String = "ObjectType"
    Public Const OperatingSystem As String = "OperatingSystem"
    Public Const OrgName As String = "OrgName"
    Public Const OSType As String = "OSType"
    Public Const Owner As String = "Owner"
    Public Const ProductKeyHasValue As String = "ProductKeyHasValue"
    Public Const ServerConnection As String = "ServerConnection"
    Public Const ServerFeatures As String = "ServerFeatures"
    Public Const SysprepScript As String = "SysprepScript"
    Public Const TimeZone As String = "TimeZone"
    Public Const UnattendSettings As String = "UnattendSettings"
    Public Const UserRole As String = "UserRole"
    ''' <summary>
    ''' UserRole and UserRoleID differ only by the ID suffix; VB identifier comparison ignores case,
    ''' so a further constant spelled UserRoleId could not be declared beside UserRoleID.
    ''' </summary>
    Public Const UserRoleID As String = "UserRoleID"

    ''' <summary>
    ''' The explicit empty constructor matches the one VB would generate; instances carry no state
    ''' because every member is a Const.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
