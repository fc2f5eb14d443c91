''' <summary>
''' Holds the settings and status of one VMM server as a flat set of independent auto-properties,
''' with no behaviour of its own. Most value-type properties are nullable, so Nothing can mean "not
''' set", kept apart from False or 0. Both constructors end in New(name), which sets Name and leaves
''' every other property at Nothing.
''' </summary>
Public Class MSHVMMServer
	'Property
	Public Property ActiveVMMNode As String
	''' <summary>
	''' Three states: True, False, or Nothing when no value has been assigned. A caller needs
	''' HasValue or GetValueOrDefault before treating it as a plain Boolean.
	''' </summary>
	Public Property AutomaticLogicalNetworkCreationEnabled As Boolean?
	Public Property AutomaticVirtualNetworkCreationEnabled As Boolean?
	Public Property BackupLogicalNetworkMatchOption As String
	Public Property CEIPOptIn As Boolean?
	Public Property Channel As String
	Public Property CompanyName As String
	''' <summary>
	''' The array properties stay Nothing, not empty arrays, until assigned, so callers must check
	''' for Nothing before looping over them.
	''' </summary>
	Public Property ConnectedUserGroups As String()
	Public Property ConnectedUserName As String
	Public Property DatabaseInstanceName As String
	Public Property DatabaseName As String
	Public Property DatabaseServerName As String
	Public Property DatabaseVersion As String
	Public Property EvaluationDaysLeft As Integer?
	Public Property FailoverVMMNodes As String()
	Public Property ForOnBehalfOf As Boolean?
	''' <summary>
	''' FQDN and FullyQualifiedDomainName are separate backing values, so assigning one does not
	''' change the other.
	''' </summary>
	Public Property FQDN As String
	Public Property FullyQualifiedDomainName As String
	Public Property IsConnected As Boolean?
	Public Property IsEvaluationVersion As Boolean?
	Public Property IsHighlyAvailable As Boolean?
	Public Property LibraryRefresherEnabled As Boolean?
	Public Property LibraryRefresherFrequency As UInteger?
	Public Property LicenseType As String
	Public Property LogicalNetworkMatchOption As String
	Public Property ManagedComputer As String()
	Public Property MinimumSupportedAgentVersion As String
	Public Property MinimumSupportedGuestAgentVersion As String
	Public Property Name As String
	Public Property OpsMgrServer As String
	Public Property Port As Integer?
	Public Property ProductID As String
	Public Property ProductVersion As String
	Public Property Profile As String
	Public Property QFEDatabaseVersion As String
	Public Property ServerInterfaceVersion As String
	Public Property UserName As String
	Public Property UserRole As String
	Public Property UserRoleId As String
	Public Property VMConnectDefaultPort As UInteger?
	Public Property VMMServiceAccount As String
	Public Property VMRCAccessAccount As String
	Public Property VMRCDefaultPort As UInteger?
	'Konstruktor
	Public Sub New()
		' Chains to New(String.Empty), so Name is an empty string and not Nothing.
		Me.New(String.Empty)
	End Sub

	Public Sub New(name As String)
		Me.Name = name

		' These assignments repeat the defaults the auto-properties already have. A property added
		' to the class later still starts as Nothing even if it is not listed here.
		Me.ActiveVMMNode = Nothing
		Me.AutomaticLogicalNetworkCreationEnabled = Nothing
		Me.AutomaticVirtualNetworkCreationEnabled = Nothing
		Me.BackupLogicalNetworkMatchOption = Nothing
		Me.CEIPOptIn = Nothing
		Me.Channel = Nothing
		Me.CompanyName = Nothing
		Me.ConnectedUserGroups = Nothing
		Me.ConnectedUserName = Nothing
		Me.DatabaseInstanceName = Nothing
		Me.DatabaseName = Nothing
		Me.DatabaseServerName = Nothing
		Me.DatabaseVersion = Nothing
		Me.EvaluationDaysLeft = Nothing
		Me.FailoverVMMNodes = Nothing
		Me.ForOnBehalfOf = Nothing
		Me.FQDN = Nothing
		Me.FullyQualifiedDomainName = Nothing
		Me.IsConnected = Nothing
		Me.IsEvaluationVersion = Nothing
		Me.IsHighlyAvailable = Nothing
		Me.LibraryRefresherEnabled = Nothing
		Me.LibraryRefresherFrequency = Nothing
		Me.LicenseType = Nothing
		Me.LogicalNetworkMatchOption = Nothing
		Me.ManagedComputer = Nothing
		Me.MinimumSupportedAgentVersion = Nothing
		Me.MinimumSupportedGuestAgentVersion = Nothing
		Me.OpsMgrServer = Nothing
		Me.Port = Nothing
		Me.ProductID = Nothing
		Me.ProductVersion = Nothing
		Me.Profile = Nothing
		Me.QFEDatabaseVersion = Nothing
		Me.ServerInterfaceVersion = Nothing
		Me.UserName = Nothing
		Me.UserRole = Nothing
		Me.UserRoleId = Nothing
		Me.VMConnectDefaultPort = Nothing
		Me.VMMServiceAccount = Nothing
		Me.VMRCAccessAccount = Nothing
		Me.VMRCDefaultPort = Nothing
	End Sub
End Class
