' Holds one set of guest customization settings (owner and licensing, computer naming,
' credentials, workgroup or domain membership, network addressing, run-once commands and unattend
' entries) as get/set properties over private fields. Every setter except HasPropertyChanged
' compares the incoming value with the stored one and returns early when they match. Otherwise it
' stores the value and raises one shared dirty flag, so a caller can read HasPropertyChanged to
' learn whether anything was edited since it last cleared the flag. No setter validates a value or
' enforces links between settings, such as the server license fields or DHCP against static
' addressing. Copy, and Clone which calls it, builds a new instance through the same setters,
' duplicates the RunOnceCommands array, the NetworkAdapterIpSettings array and the
' UnattendSettings dictionary, and copies the dirty flag last.
Namespace GuestCustomization
    Public Class GuestCustomizationProperties
        Implements ICloneable

        ''' <summary>
        ''' Dirty flag shared by all the other setters, which only ever set it to True; nothing in
        ''' the class lowers it, so a caller that wants to detect later edits must assign False
        ''' itself.
        ''' </summary>
        Private m_HasPropertyChanged As Boolean = False

        ''' <summary>
        ''' Unlike every other setter, this one writes the field with no equality check, so
        ''' assigning False clears the flag even when values differ from their defaults; Copy relies
        ''' on this to overwrite whatever its own setter calls raised.
        ''' </summary>
        Public Property HasPropertyChanged() As Boolean
            Get
                Return m_HasPropertyChanged
            End Get
            Set(ByVal value As Boolean)
                m_HasPropertyChanged = value
            End Set
        End Property

        ''' <summary>
        ''' Registered owner name
        ''' </summary>
        Public Property RegisteredOwnerName() As String
            Get
                Return m_RegisteredOwnerName
            End Get
            Set(ByVal value As String)
                ' The Visual Basic = operator on strings treats Nothing and "" as equal, so
                ' assigning "" while the field is Nothing returns here, leaving the field Nothing
                ' and the flag unchanged; assigning "Ann" over "Ann" likewise changes nothing.
                If m_RegisteredOwnerName = value Then Return

                m_RegisteredOwnerName = value
                ' The flag is raised only after the new value is stored and is never lowered by
                ' any setter, so a second edit back to the old text still leaves it True.
                m_HasPropertyChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Starts as Nothing, which the setter's comparison treats the same as an empty string.
        ''' </summary>
        Private m_RegisteredOwnerName As String = Nothing

        ''' <summary>
        ''' Registered owner organization
        ''' </summary>
        Public Property RegisteredOwnerOrganization() As String
            Get
                Return m_RegisteredOwnerOrganization
            End Get
            Set(ByVal value As String)
                ' Same early-return rule as RegisteredOwnerName: with "Org" stored and
                ' HasPropertyChanged False, assigning "Org" again leaves the flag False, while
                ' assigning "Org2" sets it True.
                If m_RegisteredOwnerOrganization = value Then Return

                m_RegisteredOwnerOrganization = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_RegisteredOwnerOrganization As String = Nothing

        ''' <summary>
        ''' Product key
        ''' </summary>
        Public Property ProductKey() As String
            Get
                Return m_ProductKey
            End Get
            Set(ByVal value As String)
                ' The text is stored exactly as given, with no trimming or format check, so " X"
                ' and "X" compare unequal and raise the flag.
                If m_ProductKey = value Then Return

                m_ProductKey = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_ProductKey As String = Nothing

        ''' <summary>
        ''' Should we include server license mode or not.
        ''' </summary>
        Public Property IncludeServerLicenseMode() As Boolean
            Get
                Return m_IncludeServerLicenseMode
            End Get
            Set(ByVal value As Boolean)
                ' Plain Boolean comparison: True over False raises the flag, while False over the
                ' default False returns early.
                If m_IncludeServerLicenseMode = value Then Return

                m_IncludeServerLicenseMode = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_IncludeServerLicenseMode As Boolean = False

        ''' <summary>
        ''' Server license mode if IncludeServerLicenseMode is set to true.
        ''' </summary>
        Public Property ServerLicenseMode() As GuestServerLicenseMode
            Get
                Return m_ServerLicenseMode
            End Get
            Set(ByVal value As GuestServerLicenseMode)
                ' Enum values compare by their underlying value, so re-assigning the current mode
                ' is a no-op.
                If m_ServerLicenseMode = value Then Return

                m_ServerLicenseMode = value
                m_HasPropertyChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to perSeat, so when Copy passes on a perSeat source value the new instance's
        ''' setter returns early at its check.
        ''' </summary>
        Private m_ServerLicenseMode As GuestServerLicenseMode = GuestServerLicenseMode.[perSeat]

        ''' <summary>
        ''' Maximum user connections if IncludeServerLicenseMode is true and ServerLicenseMode
        ''' is [perServer].
        ''' </summary>
        Public Property MaximumUserConnections() As Integer
            Get
                Return m_MaximumUserConnections
            End Get
            Set(ByVal value As Integer)
                ' No range check: zero, negative or very large counts are stored as given; the
                ' default is 0.
                If m_MaximumUserConnections = value Then Return

                m_MaximumUserConnections = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_MaximumUserConnections As Integer = 0

        ''' <summary>
        ''' Time zone
        ''' </summary>
        Public Property TimeZone() As prileno.vVE.GuestCustomization.TimeZoneSpecification
            Get
                Return m_TimeZone
            End Get
            Set(ByVal value As prileno.vVE.GuestCustomization.TimeZoneSpecification)
                ' Compared by reference with Is, so a different TimeZoneSpecification instance
                ' with identical content still raises the flag, while changing a member of the
                ' instance already held does not raise it.
                If m_TimeZone Is value Then Return

                m_TimeZone = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_TimeZone As prileno.vVE.GuestCustomization.TimeZoneSpecification = Nothing

        ''' <summary>
        ''' Computer name
        ''' </summary>
        Public Property ComputerName() As String
            Get
                Return m_ComputerName
            End Get
            Set(ByVal value As String)
                ' Stored independently of ComputerNamingMode; nothing here clears or checks the
                ' name when the naming mode changes.
                If m_ComputerName = value Then Return

                m_ComputerName = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_ComputerName As String = Nothing

        ''' <summary>
        ''' Computer naming mode
        ''' </summary>
        Public Property ComputerNamingMode() As prileno.vVE.GuestCustomization.ComputerNamingMode
            Get
                Return m_ComputerNamingMode
            End Get
            Set(ByVal value As prileno.vVE.GuestCustomization.ComputerNamingMode)
                ' Enum comparison by value, as for ServerLicenseMode.
                If m_ComputerNamingMode = value Then Return

                m_ComputerNamingMode = value
                m_HasPropertyChanged = True
            End Set
        End Property
        ''' <summary>
        ''' A new instance starts with UseVirtualMachineName, so a Copy of a source with that mode
        ''' triggers no change in the copy's setter.
        ''' </summary>
        Private m_ComputerNamingMode As prileno.vVE.GuestCustomization.ComputerNamingMode = prileno.vVE.GuestCustomization.ComputerNamingMode.UseVirtualMachineName

        ''' <summary>
        ''' Admin password
        ''' </summary>
        Public Property AdminPassword() As String
            Get
                Return m_AdminPassword
            End Get
            Set(ByVal value As String)
                ' The password is kept in an ordinary String field, returned unchanged by the
                ' getter and carried over by Copy; comparison follows the same
                ' Nothing-equals-empty rule as the other strings.
                If m_AdminPassword = value Then Return

                m_AdminPassword = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AdminPassword As String = Nothing

        ''' <summary>
        ''' Auto log on
        ''' </summary>
        Public Property AutoLogon() As Boolean
            Get
                Return m_AutoLogon
            End Get
            Set(ByVal value As Boolean)
                ' No coupling to AutoLogonNumber is enforced; either can be set while the other
                ' keeps its value.
                If m_AutoLogon = value Then Return

                m_AutoLogon = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AutoLogon As Boolean = False

        ''' <summary>
        ''' Auto log on number of times.
        ''' </summary>
        Public Property AutoLogonNumber() As Integer
            Get
                Return m_AutoLogonNumber
            End Get
            Set(ByVal value As Integer)
                ' No range check; 0 is the default and negative values are stored as given.
                If m_AutoLogonNumber = value Then Return

                m_AutoLogonNumber = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AutoLogonNumber As Integer = 0

        ''' <summary>
        ''' One-time run once commands.
        ''' </summary>
        Public Property RunOnceCommands() As String()
            Get
                Return m_RunOnceCommands
            End Get
            Set(ByVal value As String())
                ' Compared by reference with Is: editing an element of the array already held
                ' leaves the flag unchanged, so a caller must assign a new array for the edit to
                ' be detected.
                If m_RunOnceCommands Is value Then Return

                ' Keeps the caller's array itself rather than a copy, so later changes the caller
                ' makes to that array show through this property.
                m_RunOnceCommands = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_RunOnceCommands As String() = Nothing

        ''' <summary>
        ''' Workgroup to join.
        ''' </summary>
        Public Property WorkgroupToJoin() As String
            Get
                Return m_WorkgroupToJoin
            End Get
            Set(ByVal value As String)
                ' Both WorkgroupToJoin and DomainToJoin can hold values at once; the class does
                ' not choose between them.
                If m_WorkgroupToJoin = value Then Return

                m_WorkgroupToJoin = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_WorkgroupToJoin As String = Nothing

        ''' <summary>
        ''' Domain to join.
        ''' </summary>
        Public Property DomainToJoin() As String
            Get
                Return m_DomainToJoin
            End Get
            Set(ByVal value As String)
                ' Same early-return string comparison; the domain name is stored without any
                ' format check.
                If m_DomainToJoin = value Then Return

                m_DomainToJoin = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_DomainToJoin As String = Nothing

        ''' <summary>
        ''' Domain admin name.
        ''' </summary>
        Public Property DomainAdminName() As String
            Get
                Return m_DomainAdminName
            End Get
            Set(ByVal value As String)
                If m_DomainAdminName = value Then Return

                m_DomainAdminName = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_DomainAdminName As String = Nothing

        ''' <summary>
        ''' Domain admin password.
        ''' </summary>
        Public Property DomainAdminPassword() As String
            Get
                Return m_DomainAdminPassword
            End Get
            Set(ByVal value As String)
                ' Same handling as AdminPassword: plain String field, Nothing and "" treated as
                ' equal by the check.
                If m_DomainAdminPassword = value Then Return

                m_DomainAdminPassword = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_DomainAdminPassword As String = Nothing

        ''' <summary>
        ''' Domain join organizational unit (OU).
        ''' </summary>
        Public Property DomainJoinOrganizationalUnit() As String
            Get
                Return m_DomainJoinOrganizationalUnit
            End Get
            Set(ByVal value As String)
                ' The organizational unit text is stored as given, with no dependency on
                ' DomainToJoin being set.
                If m_DomainJoinOrganizationalUnit = value Then Return

                m_DomainJoinOrganizationalUnit = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_DomainJoinOrganizationalUnit As String = Nothing

        ''' <summary>
        ''' Determines if new SID should be generated or not.
        ''' </summary>
        Public Property GenerateNewComputerSid() As Boolean
            Get
                Return m_GenerateNewComputerSid
            End Get
            Set(ByVal value As Boolean)
                ' Plain Boolean comparison; the default False means assigning False to a fresh
                ' instance does not raise the flag.
                If m_GenerateNewComputerSid = value Then Return

                m_GenerateNewComputerSid = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_GenerateNewComputerSid As Boolean = False

        ''' <summary>
        ''' Obtain IP address.
        ''' </summary>
        Public Property ObtainIPAddress() As prileno.vVE.GuestCustomization.ObtainIPAddress
            Get
                Return m_ObtainIPAddress
            End Get
            Set(ByVal value As prileno.vVE.GuestCustomization.ObtainIPAddress)
                ' Changing this mode does not touch NetworkAdapterIpSettings or the DNS address
                ' strings; those keep whatever they held.
                If m_ObtainIPAddress = value Then Return

                m_ObtainIPAddress = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_ObtainIPAddress As prileno.vVE.GuestCustomization.ObtainIPAddress = prileno.vVE.GuestCustomization.ObtainIPAddress.[DynamicalViaDHCP]

        ''' <summary>
        ''' Obtain DNS server address.
        ''' </summary>
        Public Property ObtainDNSServerAddress() As prileno.vVE.GuestCustomization.ObtainDNSServerAddress
            Get
                Return m_ObtainDNSServerAddress
            End Get
            Set(ByVal value As prileno.vVE.GuestCustomization.ObtainDNSServerAddress)
                ' Independent of ObtainIPAddress; both default to DynamicalViaDHCP but can be set
                ' apart.
                If m_ObtainDNSServerAddress = value Then Return

                m_ObtainDNSServerAddress = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_ObtainDNSServerAddress As prileno.vVE.GuestCustomization.ObtainDNSServerAddress = prileno.vVE.GuestCustomization.ObtainDNSServerAddress.[DynamicalViaDHCP]

        ''' <summary>
        ''' Preferred DNS server address.
        ''' </summary>
        Public Property PreferredDNSServerAddress() As String
            Get
                Return m_PreferredDNSServerAddress
            End Get
            Set(ByVal value As String)
                ' The address is kept as text and never parsed, so an invalid address is accepted.
                If m_PreferredDNSServerAddress = value Then Return

                m_PreferredDNSServerAddress = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_PreferredDNSServerAddress As String = Nothing

        ''' <summary>
        ''' Alternate DNS server address.
        ''' </summary>
        Public Property AlternateDNSServerAddress() As String
            Get
                Return m_AlternateDNSServerAddress
            End Get
            Set(ByVal value As String)
                ' Same unparsed text handling as PreferredDNSServerAddress.
                If m_AlternateDNSServerAddress = value Then Return

                m_AlternateDNSServerAddress = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AlternateDNSServerAddress As String = Nothing

        ''' <summary>
        ''' Network settings given static IP address.
        ''' </summary>
        Public Property NetworkAdapterIpSettings() As NetworkAdapterIpSetting()
            Get
                Return m_NetworkAdapterIpSettings
            End Get
            Set(ByVal value As NetworkAdapterIpSetting())
                ' Reference comparison as for RunOnceCommands: editing an element's fields in
                ' place does not raise the flag.
                If m_NetworkAdapterIpSettings Is value Then Return

                m_NetworkAdapterIpSettings = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_NetworkAdapterIpSettings As NetworkAdapterIpSetting() = Nothing

        ''' <summary>
        ''' Unattend settings
        ''' </summary>
        Public Property UnattendSettings() As System.Collections.Generic.Dictionary(Of String, String)
            Get
                Return m_UnattendSettings
            End Get
            Set(ByVal value As System.Collections.Generic.Dictionary(Of String, String))
                ' Reference comparison: adding, removing or changing entries in the dictionary
                ' already held does not raise the flag; only assigning a different dictionary
                ' does.
                If m_UnattendSettings Is value Then Return

                m_UnattendSettings = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_UnattendSettings As System.Collections.Generic.Dictionary(Of String, String) = Nothing

        ''' <summary>
        ''' Network share path to Sysprep scripts.
        ''' </summary>
        Public Property SysprepScriptSharePath() As String
            Get
                Return m_SysprepScriptSharePath
            End Get
            Set(ByVal value As String)
                ' Stored as given with the usual string early-return check.
                If m_SysprepScriptSharePath = value Then Return

                m_SysprepScriptSharePath = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_SysprepScriptSharePath As String = Nothing

        Public Property ProductKeyHasValue() As Boolean?
            Get
                Return m_ProductKeyHasValue
            End Get
            Set(ByVal value As Boolean?)
                ' For Boolean? the = operator is lifted: if either side is Nothing the result is
                ' Nothing, which If treats as False, so assigning Nothing when the field is
                ' already Nothing still stores it and raises the flag, True over Nothing raises
                ' it, and only True over True or False over False returns early.
                If m_ProductKeyHasValue = value Then Return

                m_ProductKeyHasValue = value
                m_HasPropertyChanged = True
            End Set
        End Property
        ''' <summary>
        ''' No initializer, so the field starts as Nothing, which stays distinct from False.
        ''' </summary>
        Private m_ProductKeyHasValue As Boolean?

        Public Property Admin() As String
            Get
                Return m_Admin
            End Get
            Set(ByVal value As String)
                ' String comparison with the Nothing-equals-empty rule; stored without checks.
                If m_Admin = value Then Return

                m_Admin = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_Admin As String = Nothing

        Public Property AdminPasswordHasValue() As Boolean?
            Get
                Return m_AdminPasswordHasValue
            End Get
            Set(ByVal value As Boolean?)
                ' Same lifted Boolean? comparison as ProductKeyHasValue, so any assignment of
                ' Nothing raises the flag.
                If m_AdminPasswordHasValue = value Then Return

                m_AdminPasswordHasValue = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AdminPasswordHasValue As Boolean?

        Public Property AdminPasswordRunAsAccount() As String
            Get
                Return m_AdminPasswordRunAsAccount
            End Get
            Set(ByVal value As String)
                ' Stored as given; nothing ties this value to AdminPasswordRunAsAccountId.
                If m_AdminPasswordRunAsAccount = value Then Return

                m_AdminPasswordRunAsAccount = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AdminPasswordRunAsAccount As String = Nothing

        Public Property AdminPasswordRunAsAccountId() As String
            Get
                Return m_AdminPasswordRunAsAccountId
            End Get
            Set(ByVal value As String)
                ' Kept separately from AdminPasswordRunAsAccount; each can change without the
                ' other.
                If m_AdminPasswordRunAsAccountId = value Then Return

                m_AdminPasswordRunAsAccountId = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AdminPasswordRunAsAccountId As String = Nothing

        Public Property DomainAdminPasswordHasValue() As Boolean?
            Get
                Return m_DomainAdminPasswordHasValue
            End Get
            Set(ByVal value As Boolean?)
                ' Same lifted Boolean? rule: Nothing compared with anything never takes the early
                ' return.
                If m_DomainAdminPasswordHasValue = value Then Return

                m_DomainAdminPasswordHasValue = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_DomainAdminPasswordHasValue As Boolean?

        Public Property JoinDomainRunAsAccount() As String
            Get
                Return m_JoinDomainRunAsAccount
            End Get
            Set(ByVal value As String)
                ' Stored as given with the usual string check.
                If m_JoinDomainRunAsAccount = value Then Return

                m_JoinDomainRunAsAccount = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_JoinDomainRunAsAccount As String = Nothing

        Public Property JoinDomainRunAsAccountId() As String
            Get
                Return m_JoinDomainRunAsAccountId
            End Get
            Set(ByVal value As String)
                ' Kept separately from JoinDomainRunAsAccount.
                If m_JoinDomainRunAsAccountId = value Then Return

                m_JoinDomainRunAsAccountId = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_JoinDomainRunAsAccountId As String = Nothing

        Public Property AutoLogonCredential() As String
            Get
                Return m_AutoLogonCredential
            End Get
            Set(ByVal value As String)
                ' Stored as given; no link to AutoLogon is enforced.
                If m_AutoLogonCredential = value Then Return

                m_AutoLogonCredential = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AutoLogonCredential As String = Nothing

        Public Property AutoLogonCredentialId() As String
            Get
                Return m_AutoLogonCredentialId
            End Get
            Set(ByVal value As String)
                ' Kept separately from AutoLogonCredential.
                If m_AutoLogonCredentialId = value Then Return

                m_AutoLogonCredentialId = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AutoLogonCredentialId As String = Nothing

        Public Property OperatingSystem() As String
            Get
                Return m_OperatingSystem
            End Get
            Set(ByVal value As String)
                ' Plain text with the usual string check; nothing here reads it to change other
                ' settings.
                If m_OperatingSystem = value Then Return

                m_OperatingSystem = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_OperatingSystem As String = Nothing

        Public Property OperatingSystemId() As String
            Get
                Return m_OperatingSystemId
            End Get
            Set(ByVal value As String)
                ' Kept separately from OperatingSystem.
                If m_OperatingSystemId = value Then Return

                m_OperatingSystemId = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_OperatingSystemId As String = Nothing

        Public Property UseProductKeySpecifiedInTemplate() As Boolean?
            Get
                Return m_UseProductKeySpecifiedInTemplate
            End Get
            Set(ByVal value As Boolean?)
                ' Lifted Boolean? comparison: assigning Nothing always stores and raises the flag.
                If m_UseProductKeySpecifiedInTemplate = value Then Return

                m_UseProductKeySpecifiedInTemplate = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_UseProductKeySpecifiedInTemplate As Boolean?

        Public Property AdminCredentialTypeToUse() As Nullable(Of CredentialUseType)
            Get
                Return m_AdminCredentialTypeToUse
            End Get
            Set(ByVal value As Nullable(Of CredentialUseType))
                ' Nullable enum uses the same lifted =, so Nothing on either side skips the early
                ' return and raises the flag.
                If m_AdminCredentialTypeToUse = value Then Return

                m_AdminCredentialTypeToUse = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_AdminCredentialTypeToUse As Nullable(Of CredentialUseType)

        Public Property JoinDomainCredentialTypeToUse() As Nullable(Of CredentialUseType)
            Get
                Return m_JoinDomainCredentialTypeToUse
            End Get
            Set(ByVal value As Nullable(Of CredentialUseType))
                ' Same nullable rule as AdminCredentialTypeToUse.
                If m_JoinDomainCredentialTypeToUse = value Then Return

                m_JoinDomainCredentialTypeToUse = value
                m_HasPropertyChanged = True
            End Set
        End Property
        Private m_JoinDomainCredentialTypeToUse As Nullable(Of CredentialUseType)

        ''' <summary>
        ''' Returns Copy's result typed as Object, so callers of ICloneable must cast it back to
        ''' GuestCustomizationProperties.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.Copy()
        End Function

        ''' <summary>
        ''' Builds an independent instance by assigning each property through its setter,
        ''' duplicating the two arrays and the dictionary, and finally copying the dirty flag.
        ''' </summary>
        Public Function Copy() As GuestCustomizationProperties
            ' The new instance starts with the field defaults and a False flag; every assignment
            ' below whose value differs from a default raises its flag, which the last assignment
            ' overwrites.
            Dim newCopy As New GuestCustomizationProperties
            With newCopy
                .RegisteredOwnerName = Me.RegisteredOwnerName
                .RegisteredOwnerOrganization = Me.RegisteredOwnerOrganization
                .ProductKey = Me.ProductKey
                .IncludeServerLicenseMode = Me.IncludeServerLicenseMode
                .ServerLicenseMode = Me.ServerLicenseMode
                .MaximumUserConnections = Me.MaximumUserConnections
                ' The TimeZoneSpecification instance is shared, not duplicated, so changing its
                ' members affects both the source and the copy.
                .TimeZone = Me.TimeZone
                .ComputerName = Me.ComputerName
                .ComputerNamingMode = Me.ComputerNamingMode
                ' Password strings are carried over as they are; strings cannot be changed in
                ' place, so sharing them is harmless.
                .AdminPassword = Me.AdminPassword
                .AutoLogon = Me.AutoLogon
                .AutoLogonNumber = Me.AutoLogonNumber

                ' A Nothing array stays Nothing rather than becoming an empty array.
                If Me.RunOnceCommands Is Nothing Then
                    .RunOnceCommands = Nothing
                Else
                    ' The bound is Length - 1, so 3 commands give tempArray(2) with indices 0 to
                    ' 2, and an empty source gives bound -1, an empty array, and a loop that never
                    ' runs.
                    Dim tempArray(Me.RunOnceCommands.Length - 1) As String
                    For i As Integer = 0 To Me.RunOnceCommands.Length - 1
                        tempArray(i) = Me.RunOnceCommands(i)
                    Next
                    ' A new array means later edits to the source's array do not reach the copy;
                    ' the element strings themselves are shared.
                    .RunOnceCommands = tempArray
                End If

                .WorkgroupToJoin = Me.WorkgroupToJoin
                .DomainToJoin = Me.DomainToJoin
                .DomainAdminName = Me.DomainAdminName
                .DomainAdminPassword = Me.DomainAdminPassword
                .GenerateNewComputerSid = Me.GenerateNewComputerSid
                .ObtainIPAddress = Me.ObtainIPAddress
                .ObtainDNSServerAddress = Me.ObtainDNSServerAddress
                .PreferredDNSServerAddress = Me.PreferredDNSServerAddress
                .AlternateDNSServerAddress = Me.AlternateDNSServerAddress

                If Me.NetworkAdapterIpSettings Is Nothing Then
                    .NetworkAdapterIpSettings = Nothing
                Else
                    ' Array.Clone is shallow: the copy gets its own array, but its elements are
                    ' the same NetworkAdapterIpSetting objects, so editing IPv4Address on one
                    ' shows in both instances; CType is needed because Clone returns Object.
                    .NetworkAdapterIpSettings = CType(Me.NetworkAdapterIpSettings.Clone(), NetworkAdapterIpSetting())
                End If

                If Me.UnattendSettings Is Nothing Then
                    .UnattendSettings = Nothing
                Else
                    ' The new dictionary uses the default String key comparer, whatever comparer
                    ' the source dictionary was built with.
                    Dim tempDictionary As New System.Collections.Generic.Dictionary(Of String, String)()
                    ' Each key is looked up again in the source to fetch its value; values are
                    ' strings and are shared.
                    For Each uKey As String In Me.UnattendSettings.Keys
                        tempDictionary.Add(uKey, Me.UnattendSettings(uKey))
                    Next
                    .UnattendSettings = tempDictionary
                End If

                .SysprepScriptSharePath = Me.SysprepScriptSharePath

                ' When a nullable source value is Nothing, the lifted comparison makes the copy's
                ' setter store it and raise its flag; the last assignment overrides that.
                .ProductKeyHasValue = Me.ProductKeyHasValue
                .Admin = Me.Admin
                .AdminPasswordHasValue = Me.AdminPasswordHasValue
                .AdminPasswordRunAsAccount = Me.AdminPasswordRunAsAccount
                .AdminPasswordRunAsAccountId = Me.AdminPasswordRunAsAccountId
                .AutoLogonCredential = Me.AutoLogonCredential
                .AutoLogonCredentialId = Me.AutoLogonCredentialId
                .DomainAdminPasswordHasValue = Me.DomainAdminPasswordHasValue
                ' Copied here rather than beside the other domain fields; the order among these
                ' setters does not matter, since each writes only its own field and the shared
                ' flag.
                .DomainJoinOrganizationalUnit = Me.DomainJoinOrganizationalUnit
                .JoinDomainRunAsAccount = Me.JoinDomainRunAsAccount
                .JoinDomainRunAsAccountId = Me.JoinDomainRunAsAccountId
                .OperatingSystem = Me.OperatingSystem
                .OperatingSystemId = Me.OperatingSystemId
                .UseProductKeySpecifiedInTemplate = Me.UseProductKeySpecifiedInTemplate
                .AdminCredentialTypeToUse = Me.AdminCredentialTypeToUse
                .JoinDomainCredentialTypeToUse = Me.JoinDomainCredentialTypeToUse
                ' Must stay last: with a source holding ProductKey "X" and a False flag, the
                ' ProductKey assignment above raised the copy's flag, and only this line sets it
                ' back to False so both instances report the same state.
                .HasPropertyChanged = Me.HasPropertyChanged
            End With

            ' The caller owns the new instance; only the TimeZone object and the adapter setting
            ' objects are shared with the source.
            Return newCopy
        End Function
    End Class
End Namespace
