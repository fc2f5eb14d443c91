''' <summary>
''' Gathers string constants, each holding exactly the text of its own identifier, so callers can
''' name these keys through the compiler instead of retyping literals. The class is Public and holds
''' only Const members, whose values Visual Basic copies into every calling assembly at compile
''' time, so a changed value here reaches other assemblies only after they are rebuilt.
''' </summary>
Public Class VMMServerPropertyNames

	Public Const AutomaticLogicalNetworkCreationEnabled As String = "AutomaticLogicalNetworkCreationEnabled"
	Public Const AutomaticVirtualNetworkCreationEnabled As String = "AutomaticVirtualNetworkCreationEnabled"
	Public Const BackupLogicalNetworkMatchOption As String = "BackupLogicalNetworkMatchOption"
	Public Const CEIPOptIn As String = "CEIPOptIn"
	Public Const Channel As String = "Channel"
	Public Const CompanyName As String = "CompanyName"
	Public Const ConnectedUserGroups As String = "ConnectedUserGroups"
	Public Const ConnectedUserName As String = "ConnectedUserName"
	Public Const DatabaseInstanceName As String = "DatabaseInstanceName"
	Public Const DatabaseName As String = "DatabaseName"
	Public Const DatabaseServerName As String = "DatabaseServerName"
	Public Const DatabaseVersion As String = "DatabaseVersion"
	Public Const EvaluationDaysLeft As String = "EvaluationDaysLeft"
	Public Const FailoverVMMNodes As String = "FailoverVMMNodes"
	Public Const ForOnBehalfOf As String = "ForOnBehalfOf"
	''' <summary>
	''' FQDN and FullyQualifiedDomainName are two separate keys with different text, so code that
	''' tests for one string never matches the other.
	''' </summary>
	Public Const FQDN As String = "FQDN"
	Public Const FullyQualifiedDomainName As String = "FullyQualifiedDomainName"
	Public Const IsConnected As String = "IsConnected"
	Public Const IsEvaluationVersion As String = "IsEvaluationVersion"
	Public Const IsHighlyAvailable As String = "IsHighlyAvailable"
	Public Const LibraryRefresherEnabled As String = "LibraryRefresherEnabled"
	Public Const LibraryRefresherFrequency As String = "LibraryRefresherFrequency"
	Public Const LicenseType As String = "LicenseType"
	Public Const LogicalNetworkMatchOption As String = "LogicalNetworkMatchOption"
	Public Const ManagedComputer As String = "ManagedComputer"
	Public Const MinimumSupportedAgentVersion As String = "MinimumSupportedAgentVersion"
	Public Const MinimumSupportedGuestAgentVersion As String = "MinimumSupportedGuestAgentVersion"
	Public Const Name As String = "Name"
	Public Const ObjectCache As String = "ObjectCache"
	Public Const OpsMgrServer As String = "OpsMgrServer"
	Public Const Port As String = "Port"
	Public Const ProductID As String = "ProductID"
	Public Const ProductVersion As String = "ProductVersion"
	Public Const Profile As String = "Profile"
	Public Const QFEDatabaseVersion As String = "QFEDatabaseVersion"
	Public Const ServerInterfaceVersion As String = "ServerInterfaceVersion"
	Public Const UserName As String = "UserName"
	Public Const UserRole As String = "UserRole"
	''' <summary>
	''' Ends in a lowercase d, unlike the UserRoleID constants in VMNetworkPropertyNames and
	''' VMPropertyNames, so a case-sensitive comparison treats the two as different keys.
	''' </summary>
	Public Const UserRoleId As String = "UserRoleId"
	Public Const VMConnectDefaultPort As String = "VMConnectDefaultPort"
	Public Const VMMServiceAccount As String = "VMMServiceAccount"
	Public Const VMRCAccessAccount As String = "VMRCAccessAccount"
	Public Const VMRCDefaultPort As String = "VMRCDefaultPort"
	''' <summary>
	''' Sits after the alphabetical run, which has no effect on any value since order in this class
	''' is only layout; its text also differs from FailoverVMMNodes, so the two are not
	''' interchangeable.
	''' </summary>
	Public Const ActiveVMMNode As String = "ActiveVMMNode"
 
End Class
