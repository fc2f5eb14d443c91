Imports prileno.vVE.GuestCustomization
Imports GuestCustomizationLibrary = prileno.vVE.GuestCustomization

''' <summary>
''' Class to hold the properties that will be committed during the provisioning of a new VE object
''' </summary>
Public Class PropertiesToCommit
    Implements ICloneable

    ''' <summary>
    ''' Placement targets in the virtual environment. They stay Nothing until Initialize assigns
    ''' each one its own copy of an item stamped with the VEType and the MyType for its role.
    ''' LoadProperties and PropertiesInDataTable read and write their Identifier and Name, and also
    ''' MyType for the VM, cluster, host and datastore, with no null checks.
    ''' </summary>
    Public Environment As VEStructureItem = Nothing, _
           Datacenter As VEStructureItem = Nothing, _
           Datastore As VEStructureItem = Nothing, _
           Cluster As VEStructureItem = Nothing, _
           Host As VEStructureItem = Nothing, _
           ResourcePool As VEStructureItem = Nothing, _
           VMFolder As VEStructureItem = Nothing, _
           VirtualMachineItem As VEStructureItem = Nothing
    ''' <summary>
    ''' Numeric hard disk format id. Clear sets it to -1, and Initialize sets -1 only for VMware.
    ''' PropertiesInDataTable saves it with ToString and LoadProperties restores it with CInt, so -1
    ''' is stored as the text "-1" and comes back as -1.
    ''' </summary>
    Public HardDiskFormat As Integer = -1
    ''' <summary>
    ''' Saved under TemplatePowerOnByCreate through BooleanToString and read back through
    ''' StringToBoolean.
    ''' </summary>
    Public PowerOn As Boolean
    Public VMDescription As String
    ''' <summary>
    ''' Initialize resets this to String.Empty, but Clear() leaves it as it is. Clone copies it, but
    ''' no settings row is loaded into it or written from it; the template VM name row maps to
    ''' VirtualMachineItem.Name instead.
    ''' </summary>
    Public VMName As String
    ''' <summary>
    ''' Network adapters keyed by position. LoadProperties uses key 0 for the default adapter
    ''' assembled from the adapter-1 rows and keys 1 to 4 for the controller rows, so SortedList
    ''' ordering puts the default adapter first. Clone renumbers the keys from 0 in that order, and
    ''' PropertiesInDataTable saves the first four values as controllers 1 to 4.
    ''' </summary>
    Public Networks As SortedList(Of Integer, NetworkAdapterOptions)
    ''' <summary>
    ''' When True, PropertiesInDataTable writes no adapter rows from Networks and saves only this
    ''' flag. LoadProperties still fills Networks from any controller rows present, whatever this
    ''' flag says.
    ''' </summary>
    Public UseSameNetworksAsSource As Boolean
    ''' <summary>
    ''' Neither Clear nor Initialize resets this, and no settings row is saved for it. Clone is the
    ''' only method here that carries it to another instance.
    ''' </summary>
    Public TreenodeItemID As Integer

    ''' <summary>
    ''' A Boolean declared as Nothing starts as False in VB. SCVMMFilePathPart is reset and cloned,
    ''' but no settings row is loaded into it or written from it. The two Nullable fields separate
    ''' "not set" from a real value: PropertiesInDataTable writes their rows only when HasValue is
    ''' True. It writes the start and stop action strings only when they are non-empty.
    ''' </summary>
    Public SCVMMStoreInLibrary As Boolean = Nothing, _
           SCVMMFilePath As String = Nothing, _
           SCVMMFilePathPart As VEFilePathPart = Nothing, _
           SCVMMAddPathToList As Boolean = Nothing, _
           SCVMMPinToPath As Boolean = Nothing, _
           SCVMMBlockDynamicOptimization As Nullable(Of Boolean), _
           SCVMMStartAction As String, _
           SCVMMStopAction As String, _
           SCVMMDelayStartSeconds As Nullable(Of Int32)

    ' Properties related to Guest OS Customization
    Public GuestCustomizationOsFamily As GuestOsFamily
    ''' <summary>
    ''' GuestCustomizationProperties is Nothing at declaration, but both constructors run Clear,
    ''' which replaces it with a new instance. Clone and LoadProperties call into it without a null
    ''' check, and so does the guest block of PropertiesInDataTable.
    ''' </summary>
    Public GuestCustomizationCustomizeGuestOS As Boolean = Nothing, _
           GuestCustomizationProperties As GuestCustomizationProperties = Nothing

    ''' <summary>
    ''' Empty constructor
    ''' </summary>
    Public Sub New()
        ' Leaves every structure item Nothing. Call Initialize, or use the VEType constructor,
        ' before loading or saving settings, or the first access to a target throws a
        ' NullReferenceException.
        Clear()
    End Sub

    ''' <summary>
    ''' Constructor initializing the PropertiesToCommit to the passed virtual environment type
    ''' </summary>
    Public Sub New(ByVal VEType As VirtualEnvironmentType)
        ' Runs Clear and then Initialize, so the instance is ready for LoadProperties and
        ' PropertiesInDataTable as soon as it is built.
        Clear(VEType)
    End Sub

    ''' <summary>
    ''' Clears the PropertiesToCommit of its properties
    ''' </summary>
    Public Sub Clear()
        ' Removes the structure items outright instead of blanking their fields; only Initialize
        ' creates them again.
        Environment = Nothing
        Datacenter = Nothing
        Datastore = Nothing
        Cluster = Nothing
        Host = Nothing
        ResourcePool = Nothing
        VMFolder = Nothing
        VirtualMachineItem = Nothing

        HardDiskFormat = -1
        PowerOn = False
        VMDescription = String.Empty

        ' A new list is assigned, so a list a caller still holds from before the reset keeps its
        ' adapters.
        Networks = New SortedList(Of Integer, NetworkAdapterOptions)
        UseSameNetworksAsSource = False

        SCVMMStoreInLibrary = False
        SCVMMFilePath = Nothing
        SCVMMFilePathPart = Nothing
        SCVMMAddPathToList = False
        SCVMMPinToPath = False
        ' Resetting the Nullable fields to Nothing means that, unless they are set again,
        ' PropertiesInDataTable writes no rows for them.
        SCVMMBlockDynamicOptimization = Nothing
        SCVMMStartAction = Nothing
        SCVMMStopAction = Nothing
        SCVMMDelayStartSeconds = Nothing

        ' Unsupported, together with CustomizeGuestOS set to False, makes PropertiesInDataTable
        ' skip every detailed guest customization row.
        GuestCustomizationOsFamily = GuestOsFamily.Unsupported
        GuestCustomizationCustomizeGuestOS = False
        ' A new properties object replaces any previous one, so a reference a caller took to the
        ' old object is left as it was.
        GuestCustomizationProperties = New GuestCustomizationProperties
    End Sub

    ''' <summary>
    ''' Clears the PropertiesToCommit of its properties and re-initializes it to the passed virtual environment type
    ''' </summary>
    Public Sub Clear(ByVal VEType As VirtualEnvironmentType)
        ' Clear must run first. It nulls the structure items and resets HardDiskFormat to -1, and
        ' Initialize then rebuilds the items for the new environment type.
        Clear()
        Initialize(VEType)
    End Sub

    ''' <summary>
    ''' Initializes the PropertiesToCommit to the passed virtual environment type
    ''' </summary>
    Public Sub Initialize(ByVal VEType As VirtualEnvironmentType)
        ' One template item carries the VEType. Each target is assigned the result of its own Copy
        ' call and then given the MyType for its role.
        Dim VEStruct As New VEStructureItem
        VEStruct.VEType = VEType

        Me.Environment = VEStruct.Copy()
        Me.Environment.MyType = VEStructureTypes.VirtualEnvironment
        Me.Datacenter = VEStruct.Copy()
        Me.Datacenter.MyType = VEStructureTypes.Datacenter
        Me.Datastore = VEStruct.Copy()
        Me.Datastore.MyType = VEStructureTypes.Datastore
        Me.Cluster = VEStruct.Copy()
        ' The cluster starts as UnKnown instead of a fixed cluster type. A TemplateClusterType row
        ' in LoadProperties can replace it with the parsed enum name, and PropertiesInDataTable
        ' writes the current value back.
        Me.Cluster.MyType = VEStructureTypes.UnKnown
        Me.Host = VEStruct.Copy()
        Me.Host.MyType = VEStructureTypes.HostSystem
        Me.ResourcePool = VEStruct.Copy()
        Me.ResourcePool.MyType = VEStructureTypes.ResourcePool
        Me.VMFolder = VEStruct.Copy()
        Me.VMFolder.MyType = VEStructureTypes.VMFolder
        Me.VirtualMachineItem = VEStruct.Copy()
        Me.VirtualMachineItem.MyType = VEStructureTypes.VirtualMachine

        ' Only VMware forces -1 here. For other types HardDiskFormat keeps its current value: that
        ' is -1 when reached through Clear(VEType), but it may be an earlier setting when
        ' Initialize is called on its own.
        If VEType = VirtualEnvironmentType.VMware Then HardDiskFormat = -1
        ' These resets repeat the ones in Clear, so calling Initialize alone also discards
        ' networks, SCVMM settings and guest settings. It also blanks VMName, which Clear does
        ' not.
        PowerOn = False
        VMDescription = String.Empty
        VMName = String.Empty
        Networks = New SortedList(Of Integer, NetworkAdapterOptions)
        UseSameNetworksAsSource = False

        SCVMMStoreInLibrary = False
        SCVMMFilePath = Nothing
        SCVMMFilePathPart = Nothing
        SCVMMAddPathToList = False
        SCVMMPinToPath = False
        SCVMMBlockDynamicOptimization = Nothing
        SCVMMStartAction = Nothing
        SCVMMStopAction = Nothing
        SCVMMDelayStartSeconds = Nothing

        GuestCustomizationOsFamily = GuestOsFamily.Unsupported
        GuestCustomizationCustomizeGuestOS = False
        GuestCustomizationProperties = New GuestCustomizationProperties
    End Sub

    ''' <summary>
    ''' Creates a cloned copy of the PropertiesToCommit instance
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The constructor of the new instance runs Clear, so a structure item that is Nothing in
        ' the source also stays Nothing in the copy.
        Dim out As New PropertiesToCommit
        With out
            ' Each non-null target is copied through its own Copy method instead of sharing the
            ' reference with the source.
            If Not Me.Cluster Is Nothing Then .Cluster = Me.Cluster.Copy
            If Not Me.Datacenter Is Nothing Then .Datacenter = Me.Datacenter.Copy
            If Not Me.Datastore Is Nothing Then .Datastore = Me.Datastore.Copy
            If Not Me.Environment Is Nothing Then .Environment = Me.Environment.Copy
            If Not Me.Host Is Nothing Then .Host = Me.Host.Copy
            If Not Me.ResourcePool Is Nothing Then .ResourcePool = Me.ResourcePool.Copy
            If Not Me.VirtualMachineItem Is Nothing Then .VirtualMachineItem = Me.VirtualMachineItem.Copy
            If Not Me.VMFolder Is Nothing Then .VMFolder = Me.VMFolder.Copy

            .HardDiskFormat = Me.HardDiskFormat
            .PowerOn = Me.PowerOn
            .VMDescription = Me.VMDescription
            .VMName = Me.VMName
            ' Adapters are added again under keys 0, 1, 2 and so on, in the source's sorted key
            ' order, so gaps close up. For example, source keys 0, 2 and 4 become 0, 1 and 2. If
            ' the source list is Nothing, the copy keeps the empty list that Clear created.
            If Not Me.Networks Is Nothing Then
                .Networks = New SortedList(Of Integer, NetworkAdapterOptions)
                For Each current As NetworkAdapterOptions In Me.Networks.Values
                    ' Using the current Count as the key gives each added adapter the next free
                    ' position, starting at 0 in the new list.
                    .Networks.Add(.Networks.Count, current.Copy)
                Next
            End If
            .UseSameNetworksAsSource = Me.UseSameNetworksAsSource

            .TreenodeItemID = Me.TreenodeItemID

            .SCVMMStoreInLibrary = Me.SCVMMStoreInLibrary
            .SCVMMFilePath = Me.SCVMMFilePath
            ' Assigned directly, with no Copy call, unlike the structure items and adapters.
            .SCVMMFilePathPart = Me.SCVMMFilePathPart
            .SCVMMAddPathToList = Me.SCVMMAddPathToList
            .SCVMMPinToPath = Me.SCVMMPinToPath
            ' Nullable values are assigned as they are, so "not set" stays "not set" in the copy.
            .SCVMMBlockDynamicOptimization = Me.SCVMMBlockDynamicOptimization
            .SCVMMStartAction = Me.SCVMMStartAction
            .SCVMMStopAction = Me.SCVMMStopAction
            .SCVMMDelayStartSeconds = Me.SCVMMDelayStartSeconds

            .GuestCustomizationOsFamily = Me.GuestCustomizationOsFamily
            .GuestCustomizationCustomizeGuestOS = Me.GuestCustomizationCustomizeGuestOS
            ' Called without a null check, so a caller must not have set
            ' GuestCustomizationProperties to Nothing before cloning.
            .GuestCustomizationProperties = Me.GuestCustomizationProperties.Copy

        End With

        Return out
    End Function

    ''' <summary>
    ''' Creates a cloned copy of the PropertiesToCommit instance
    ''' </summary>
    Public Function Copy() As PropertiesToCommit
        ' Returns Clone's Object result as a PropertiesToCommit through an implicit narrowing
        ' conversion.
        Return Me.Clone
    End Function

    ''' <summary>
    ''' Loads the properties in the supplied DataRows into this objects respective properties
    ''' </summary>
    Public Sub LoadProperties(ByVal Settings() As DataRow)
        'Load the properties
        If Settings Is Nothing Then Exit Sub

        ' Builds the default network adapter across several rows, because its network identifier,
        ' network name, MAC flag and Wake-on-LAN flag arrive as separate settings in any order.
        Dim nicopts As NetworkAdapterOptions = Nothing
        ' Only the adapter-1 identifier row and the network name row set this. MAC and Wake-on-LAN
        ' rows alone do not cause the default adapter to be added.
        Dim defaultnicswitch As Boolean = Nothing
        ' Despite its name, this collects RunOnce command strings keyed by each row's ID column.
        ' The commands therefore end up ordered by row ID, not by the order of the rows in the
        ' array.
        Dim nics As SortedList(Of Integer, String) = Nothing
        nicopts = New NetworkAdapterOptions
        ' The network starts with empty identifier and name, so the adapter-1 rows can fill either
        ' part on its own.
        nicopts.Network = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Network)
        defaultnicswitch = False

        ' Each row needs SettingID and SettingValue columns, and RunOnce rows also need an ID
        ' column. Rows whose SettingID matches no case are ignored. A later row with the same
        ' SettingID overwrites an earlier one, except where a SortedList Add is used, because Add
        ' throws on a repeated key.
        For Each setting As DataRow In Settings
            ' CInt throws an InvalidCastException if SettingID is DBNull or not numeric, which
            ' ends the whole load.
            Select Case CInt(setting.Item("SettingID"))
                Case VESettings.TemplateEnvironmentID
                    ' Environment and the other targets must already exist from Initialize; on an
                    ' instance left by Clear() alone, these assignments throw a
                    ' NullReferenceException.
                    Me.Environment.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateEnvironmentName
                    Me.Environment.Name = setting.Item("SettingValue").ToString

                Case VESettings.TemplateVMIdentifier
                    Me.VirtualMachineItem.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateVMName
                    Me.VirtualMachineItem.Name = setting.Item("SettingValue").ToString

                Case VESettings.TemplateVMType
                    ' Enum.Parse expects the enum member name that PropertiesInDataTable writes
                    ' with MyType.ToString. An unknown name throws an ArgumentException.
                    Me.VirtualMachineItem.MyType = [Enum].Parse(GetType(VEStructureTypes), setting.Item("SettingValue").ToString)

                Case VESettings.TemplateDatacenterIdentifier
                    Me.Datacenter.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateDatacenterName
                    Me.Datacenter.Name = setting.Item("SettingValue").ToString

                Case VESettings.TemplateVMFolderIdentifier
                    Me.VMFolder.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateVMFolderName
                    Me.VMFolder.Name = setting.Item("SettingValue").ToString

                Case VESettings.TemplateClusterIdentifier
                    Me.Cluster.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateClusterType
                    ' This replaces the UnKnown type that Initialize gives the cluster.
                    Me.Cluster.MyType = [Enum].Parse(GetType(VEStructureTypes), setting.Item("SettingValue").ToString)
                Case VESettings.TemplateClusterName
                    Me.Cluster.Name = setting.Item("SettingValue").ToString

                Case VESettings.TemplateHostIdentifier
                    Me.Host.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateHostName
                    Me.Host.Name = setting.Item("SettingValue").ToString
                Case VESettings.TemplateHostType
                    Me.Host.MyType = [Enum].Parse(GetType(VEStructureTypes), setting.Item("SettingValue").ToString)

                Case VESettings.TemplateDatastoreIdentifier
                    Me.Datastore.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateDatastoreName
                    Me.Datastore.Name = setting.Item("SettingValue").ToString
                Case VESettings.TemplateDatastoreType
                    Me.Datastore.MyType = [Enum].Parse(GetType(VEStructureTypes), setting.Item("SettingValue").ToString)

                Case VESettings.TemplateResourcePoolIdentifier
                    Me.ResourcePool.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateResourcePoolName
                    Me.ResourcePool.Name = setting.Item("SettingValue").ToString

                Case VESettings.TemplateVirtualNetworkAdapter1Identifier
                    defaultnicswitch = True
                    ' These two rows fill the network of the default adapter and mark it to be
                    ' added under key 0 after the loop.
                    nicopts.Network.Identifier = setting.Item("SettingValue").ToString
                Case VESettings.TemplateVirtualNetworkAdapter1NetworkName
                    defaultnicswitch = True
                    nicopts.Network.Name = setting.Item("SettingValue").ToString

                Case VESettings.TemplateHardDiskFormatID
                    ' CInt on the stored text; for example, "-1" gives -1. Text that is not
                    ' numeric throws.
                    Me.HardDiskFormat = CInt(setting.Item("SettingValue"))

                Case VESettings.TemplatePowerOnByCreate
                    ' StringToBoolean reads the text that BooleanToString produced when the row
                    ' was saved.
                    Me.PowerOn = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)
                Case VESettings.CloneTemplateAllowMACAddress
                    ' The MAC and Wake-on-LAN flags apply only to the default adapter collected in
                    ' nicopts, not to the controller entries added under keys 1 to 4.
                    nicopts.UseMACAddress = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)
                Case VESettings.CloneTemplateEnableWakeOnLan
                    nicopts.WakeOnLanEnabled = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)

                Case VESettings.CloneTemplateNetworkController1
                    ' SortedList.Add throws an ArgumentException if key 1 is already present, for
                    ' example when two controller-1 rows arrive or when LoadProperties runs twice
                    ' without Clear.
                    Me.Networks.Add(1, New NetworkAdapterOptions(setting.Item("SettingValue").ToString))
                Case VESettings.CloneTemplateNetworkController2
                    Me.Networks.Add(2, New NetworkAdapterOptions(setting.Item("SettingValue").ToString))
                Case VESettings.CloneTemplateNetworkController3
                    Me.Networks.Add(3, New NetworkAdapterOptions(setting.Item("SettingValue").ToString))
                Case VESettings.CloneTemplateNetworkController4
                    Me.Networks.Add(4, New NetworkAdapterOptions(setting.Item("SettingValue").ToString))

                Case VESettings.CloneTemplateUseSameNetworksAsSource
                    Me.UseSameNetworksAsSource = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)

                Case VESettings.SCVMMStoreInLibrary
                    Me.SCVMMStoreInLibrary = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)
                Case VESettings.SCVMMAddPathToList
                    Me.SCVMMAddPathToList = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)
                Case VESettings.SCVMMPinToPath
                    Me.SCVMMPinToPath = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)
                Case VESettings.SCVMMFilePath
                    Me.SCVMMFilePath = setting.Item("SettingValue").ToString
                Case VESettings.SCVMMBlockDynamicOptimization
                    ' Assigning a Boolean gives the Nullable a value, so after a load this setting
                    ' is written back by PropertiesInDataTable.
                    Me.SCVMMBlockDynamicOptimization = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)
                Case VESettings.SCVMMStartAction
                    Me.SCVMMStartAction = setting.Item("SettingValue").ToString
                Case VESettings.SCVMMStopAction
                    Me.SCVMMStopAction = setting.Item("SettingValue").ToString
                Case VESettings.SCVMMDelayStartSeconds
                    ' After a load the Nullable holds a value, so PropertiesInDataTable writes it
                    ' back; text that is not numeric makes CInt throw.
                    Me.SCVMMDelayStartSeconds = CInt(setting.Item("SettingValue"))

                    '
                    ' OS Customization Properties
                    '

                Case VESettings.GuestCustomizationOsFamily
                    ' Parses the family name written by GuestCustomizationOsFamily.ToString; this
                    ' family decides whether the detailed guest rows are saved again.
                    Me.GuestCustomizationOsFamily = [Enum].Parse(GetType(GuestCustomizationLibrary.GuestOsFamily), setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationCustomizeGuestOS
                    Me.GuestCustomizationCustomizeGuestOS = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationRegisteredOwnerName
                    Me.GuestCustomizationProperties.RegisteredOwnerName = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationRegisteredOwnerOrganization
                    Me.GuestCustomizationProperties.RegisteredOwnerOrganization = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationProductKey
                    Me.GuestCustomizationProperties.ProductKey = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationIncludeServerLicenseMode
                    Me.GuestCustomizationProperties.IncludeServerLicenseMode = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationServerLicenseMode
                    ' Like the other enum settings, this expects the member name written by
                    ' ToString in PropertiesInDataTable.
                    Me.GuestCustomizationProperties.ServerLicenseMode = [Enum].Parse(GetType(GuestCustomizationLibrary.GuestServerLicenseMode), setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationMaximumUserConnections
                    Me.GuestCustomizationProperties.MaximumUserConnections = CInt(setting.Item("SettingValue"))

                Case VESettings.GuestCustomizationTimeZone
                    ' Looks up the time zone by the Name that PropertiesInDataTable stores for it.
                    Me.GuestCustomizationProperties.TimeZone = GuestCustomizationLibrary.TimeZoneSpecification.GetTimeZone(setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationComputerName
                    Me.GuestCustomizationProperties.ComputerName = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationComputerNamingMode
                    Me.GuestCustomizationProperties.ComputerNamingMode = [Enum].Parse(GetType(GuestCustomizationLibrary.ComputerNamingMode), setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationAdminPassword
                    ' PropertiesInDataTable normally saves admin passwords encrypted. If
                    ' decryption throws for any reason, the raw stored text is used instead, so a
                    ' password saved as plain text also loads.
                    Try
                        Me.GuestCustomizationProperties.AdminPassword = prileno.vSIT.vSecureIT.Decrypt(setting.Item("SettingValue").ToString)
                    Catch ex As Exception
                        Me.GuestCustomizationProperties.AdminPassword = setting.Item("SettingValue").ToString
                    End Try

                Case VESettings.GuestCustomizationAutoLogon
                    Me.GuestCustomizationProperties.AutoLogon = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationAutoLogonNumber
                    Me.GuestCustomizationProperties.AutoLogonNumber = CInt(setting.Item("SettingValue"))

                Case VESettings.GuestCustomizationRunOnceCommands
                    If nics Is Nothing Then nics = New SortedList(Of Integer, String)
                    ' The ID column must be numeric and unique among RunOnce rows, since
                    ' SortedList.Add throws on a repeated key.
                    nics.Add(CInt(setting.Item("ID")), setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationWorkgroupToJoin
                    Me.GuestCustomizationProperties.WorkgroupToJoin = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationDomainToJoin
                    Me.GuestCustomizationProperties.DomainToJoin = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationDomainAdminName
                    Me.GuestCustomizationProperties.DomainAdminName = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationDomainAdminPassword
                    Try
                        ' Same decrypt-with-fallback as the admin password: an encrypted value is
                        ' decrypted, and any text that fails decryption is kept as it was stored.
                        Me.GuestCustomizationProperties.DomainAdminPassword = prileno.vSIT.vSecureIT.Decrypt(setting.Item("SettingValue").ToString)
                    Catch ex As Exception
                        Me.GuestCustomizationProperties.DomainAdminPassword = setting.Item("SettingValue").ToString
                    End Try

                Case VESettings.GuestCustomizationGenerateNewComputerSid
                    Me.GuestCustomizationProperties.GenerateNewComputerSid = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationObtainIPAddress
                    Me.GuestCustomizationProperties.ObtainIPAddress = [Enum].Parse(GetType(GuestCustomizationLibrary.ObtainIPAddress), setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationObtainDNSServerAddress
                    Me.GuestCustomizationProperties.ObtainDNSServerAddress = [Enum].Parse(GetType(GuestCustomizationLibrary.ObtainDNSServerAddress), setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationPreferredDNSServerAddress
                    Me.GuestCustomizationProperties.PreferredDNSServerAddress = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationAlternateDNSServerAddress
                    Me.GuestCustomizationProperties.AlternateDNSServerAddress = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationDomainJoinOrganizationalUnit
                    Me.GuestCustomizationProperties.DomainJoinOrganizationalUnit = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationUnattendSettings
                    ' Parses the text written by DictionaryToString back into the dictionary of
                    ' unattend settings.
                    Me.GuestCustomizationProperties.UnattendSettings = VELogicHelperClass.StringToDictionary(Of String, String)(setting.Item("SettingValue").ToString)

                Case VESettings.GuestCustomizationSysprepScriptSharePath
                    Me.GuestCustomizationProperties.SysprepScriptSharePath = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationAdmin
                    Me.GuestCustomizationProperties.Admin = setting.Item("SettingValue").ToString
                Case VESettings.GuestCustomizationAdminPasswordRunAsAccount
                    Me.GuestCustomizationProperties.AdminPasswordRunAsAccount = setting.Item("SettingValue").ToString
                Case VESettings.GuestCustomizationAdminPasswordRunAsAccountId
                    Me.GuestCustomizationProperties.AdminPasswordRunAsAccountId = setting.Item("SettingValue").ToString
                Case VESettings.GuestCustomizationJoinDomainRunAsAccount
                    Me.GuestCustomizationProperties.JoinDomainRunAsAccount = setting.Item("SettingValue").ToString
                Case VESettings.GuestCustomizationJoinDomainRunAsAccountId
                    Me.GuestCustomizationProperties.JoinDomainRunAsAccountId = setting.Item("SettingValue").ToString
                Case VESettings.GuestCustomizationAutoLogonCredential
                    Me.GuestCustomizationProperties.AutoLogonCredential = setting.Item("SettingValue").ToString
                Case VESettings.GuestCustomizationAutoLogonCredentialId
                    Me.GuestCustomizationProperties.AutoLogonCredentialId = setting.Item("SettingValue").ToString

                Case VESettings.GuestCustomizationOperatingSystem
                    Me.GuestCustomizationProperties.OperatingSystem = setting.Item("SettingValue").ToString
                Case VESettings.GuestCustomizationOperatingSystemId
                    Me.GuestCustomizationProperties.OperatingSystemId = setting.Item("SettingValue").ToString
                Case VESettings.GuestCustomizationUseProductKeyOffTemplate
                    ' Assigning a Boolean gives UseProductKeySpecifiedInTemplate a value, which
                    ' PropertiesInDataTable tests with HasValue before writing the row.
                    Me.GuestCustomizationProperties.UseProductKeySpecifiedInTemplate = VELogicHelperClass.StringToBoolean(setting.Item("SettingValue").ToString)
                Case VESettings.GuestCustomizationAdminCredentialTypeToUse
                    ' Parsed from the CredentialUseType member name, which PropertiesInDataTable
                    ' writes only when the value is set.
                    Me.GuestCustomizationProperties.AdminCredentialTypeToUse = [Enum].Parse(GetType(GuestCustomizationLibrary.CredentialUseType), setting.Item("SettingValue").ToString)
                Case VESettings.GuestCustomizationJoinDomainCredentialTypeToUse
                    Me.GuestCustomizationProperties.JoinDomainCredentialTypeToUse = [Enum].Parse(GetType(GuestCustomizationLibrary.CredentialUseType), setting.Item("SettingValue").ToString)

            End Select
        Next

        ' Added after the loop so the adapter carries all of its rows, whatever their order. Key 0
        ' puts it ahead of controllers 1 to 4 in the sorted list. A copy of the scratch options is
        ' stored, and Add throws if Networks already holds key 0.
        If defaultnicswitch = True Then Me.Networks.Add(0, nicopts.Copy)

        'Load the RunOnce commands
        If Not nics Is Nothing AndAlso nics.Count > 0 Then
            ' Copies the commands in ascending row-ID order. For example, rows with IDs 12, 5 and
            ' 9 give Commands(0) from ID 5, Commands(1) from ID 9 and Commands(2) from ID 12. With
            ' no RunOnce rows, the existing RunOnceCommands is left unchanged.
            Dim Commands(nics.Count - 1) As String
            For i As Integer = 0 To nics.Count - 1
                Commands(i) = nics.Values(i)
            Next
            Me.GuestCustomizationProperties.RunOnceCommands = Commands
        End If

    End Sub

    ''' <summary>
    ''' Overload that fills ModifiedFrom on every row with the full name of the current user
    ''' identity.
    ''' </summary>
    Public Sub PropertiesInDataTable(ByRef Table As DataTable, ByVal ObjectID As Integer, ByVal VEType As VirtualEnvironmentType)
        PropertiesInDataTable(Table, ObjectID, VEType, prileno.vCCAPI.User.vCCUser.GetUserIdentity.FullName)
    End Sub

    ''' <summary>
    ''' Creates a DataTable of the current values stored in this instance
    ''' </summary>
    ''' <param name="Table">DataTable to add values to</param>
    ''' <param name="ObjectID">Template or other objectID to reference the saved settings</param>
    ''' <param name="VEType">Virtual Environment type of parent object</param>
    Public Sub PropertiesInDataTable(ByRef Table As DataTable, ByVal ObjectID As Integer, ByVal VEType As vVE.VirtualEnvironmentType, ByVal currentUserFullName As String)
        ' Table must already have ID, VEType, ObjectID, SettingID, SettingValue and ModifiedFrom
        ' columns; a missing column makes the Item assignment throw.
        If Table Is Nothing Then Exit Sub

        ' Some settings may increment the rowID
        Dim rowID As Integer = -700000
        ' rowID starts at -700000 and goes up by one before each row after the first, so one call
        ' produces consecutive IDs -700000, -699999 and so on. Optional rows use up an ID only
        ' when they are written. Calling this twice on the same table repeats the same IDs.
        Dim tmpTable As DataRow

        '
        ' Environment
        '
        tmpTable = Table.NewRow
        ' The first row takes the starting ID without an increment; every later row increments
        ' first.
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateEnvironmentID
        ' The structure items are read without null checks, so Initialize must have run on this
        ' instance.
        tmpTable.Item("SettingValue") = Me.Environment.Identifier
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateEnvironmentName
        tmpTable.Item("SettingValue") = Me.Environment.Name
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' VM
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateVMIdentifier
        tmpTable.Item("SettingValue") = Me.VirtualMachineItem.Identifier
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateVMName
        tmpTable.Item("SettingValue") = Me.VirtualMachineItem.Name
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateVMType
        ' The type is saved as its enum member name so that Enum.Parse in LoadProperties can
        ' restore it.
        tmpTable.Item("SettingValue") = Me.VirtualMachineItem.MyType.ToString
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' Datacenter
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateDatacenterIdentifier
        tmpTable.Item("SettingValue") = Me.Datacenter.Identifier
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateDatacenterName
        tmpTable.Item("SettingValue") = Me.Datacenter.Name
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' VM Folder
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateVMFolderIdentifier
        tmpTable.Item("SettingValue") = Me.VMFolder.Identifier
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateVMFolderName
        tmpTable.Item("SettingValue") = Me.VMFolder.Name
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' Cluster
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateClusterIdentifier
        tmpTable.Item("SettingValue") = Me.Cluster.Identifier
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateClusterType
        ' The cluster type row is always written, including the UnKnown value that Initialize
        ' assigns when no type was loaded.
        tmpTable.Item("SettingValue") = Me.Cluster.MyType.ToString
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateClusterName
        tmpTable.Item("SettingValue") = Me.Cluster.Name
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' Host
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateHostIdentifier
        tmpTable.Item("SettingValue") = Me.Host.Identifier
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateHostName
        tmpTable.Item("SettingValue") = Me.Host.Name
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateHostType
        ' The host type is saved as its enum name, matching the Enum.Parse in LoadProperties.
        tmpTable.Item("SettingValue") = Me.Host.MyType.ToString
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' Datastore
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateDatastoreIdentifier
        tmpTable.Item("SettingValue") = Me.Datastore.Identifier
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateDatastoreName
        tmpTable.Item("SettingValue") = Me.Datastore.Name
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateDatastoreType
        tmpTable.Item("SettingValue") = Me.Datastore.MyType.ToString
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' ResourcePool
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateResourcePoolIdentifier
        tmpTable.Item("SettingValue") = Me.ResourcePool.Identifier
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateResourcePoolName
        tmpTable.Item("SettingValue") = Me.ResourcePool.Name
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' Create VM - VM Settings
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplateHardDiskFormatID
        ' -1 is saved as the text "-1" and comes back through CInt on load.
        tmpTable.Item("SettingValue") = Me.HardDiskFormat.ToString
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' Clone Template - Networks settings
        '
        If Me.UseSameNetworksAsSource = False AndAlso Not Me.Networks Is Nothing Then
            Dim nicctr As Integer = 0

            For Each current As NetworkAdapterOptions In Me.Networks.Values
                'Start numbering network adapters at 1
                nicctr += 1
                ' A fifth or later adapter ends the loop before it uses a row ID, so no row is
                ' written for it.
                If nicctr > 4 Then Exit For
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                Select Case nicctr
                    Case 1
                        tmpTable.Item("SettingID") = VESettings.CloneTemplateNetworkController1
                    Case 2
                        tmpTable.Item("SettingID") = VESettings.CloneTemplateNetworkController2
                    Case 3
                        tmpTable.Item("SettingID") = VESettings.CloneTemplateNetworkController3
                    Case 4
                        tmpTable.Item("SettingID") = VESettings.CloneTemplateNetworkController4
                End Select
                ' The adapter's string form is the text that the NetworkAdapterOptions string
                ' constructor receives in LoadProperties.
                tmpTable.Item("SettingValue") = current.ToString
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            Next
        End If
        ' This row is saved even when adapter rows are skipped, so the flag itself is restored on
        ' load.
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.CloneTemplateUseSameNetworksAsSource
        tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.UseSameNetworksAsSource)
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' Create VM - Settings
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.TemplatePowerOnByCreate
        ' BooleanToString produces the text that StringToBoolean reads back in LoadProperties.
        tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.PowerOn)
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        '
        ' SCVMM - Settings
        '
        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.SCVMMAddPathToList
        ' The SCVMM Boolean flags are written on every call, whatever their value.
        tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.SCVMMAddPathToList)
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.SCVMMFilePath
        ' Written even when the path is Nothing or empty, unlike the start and stop actions, which
        ' are written only when they have text.
        tmpTable.Item("SettingValue") = Me.SCVMMFilePath
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.SCVMMPinToPath
        tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.SCVMMPinToPath)
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.SCVMMStoreInLibrary
        tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.SCVMMStoreInLibrary)
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        ' A Nullable setting: no row is written when it is unset, so a reload leaves the field
        ' Nothing.
        If (Me.SCVMMBlockDynamicOptimization.HasValue) Then
            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.SCVMMBlockDynamicOptimization
            tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.SCVMMBlockDynamicOptimization.Value())
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)
        End If

        ' An empty or Nothing start action writes no row, so the field stays Nothing on a reload
        ' into a cleared instance.
        If (Not String.IsNullOrEmpty(Me.SCVMMStartAction)) Then
            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.SCVMMStartAction
            tmpTable.Item("SettingValue") = Me.SCVMMStartAction
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)
        End If

        If (Not String.IsNullOrEmpty(Me.SCVMMStopAction)) Then
            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.SCVMMStopAction
            tmpTable.Item("SettingValue") = Me.SCVMMStopAction
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)
        End If

        ' Written only when a value is present, as text that CInt converts on load.
        If (Me.SCVMMDelayStartSeconds.HasValue) Then
            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.SCVMMDelayStartSeconds
            tmpTable.Item("SettingValue") = Me.SCVMMDelayStartSeconds.Value.ToString
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)
        End If

        '
        ' Guest Customization Settings
        '
        rowID += 1
        ' The OS family and the customize flag are saved unconditionally, because on the next save
        ' they decide whether the rest of the guest block is written.
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.GuestCustomizationOsFamily
        tmpTable.Item("SettingValue") = Me.GuestCustomizationOsFamily.ToString
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        rowID += 1
        tmpTable = Table.NewRow
        tmpTable.Item("ID") = rowID
        tmpTable.Item("VEType") = VEType
        tmpTable.Item("ObjectID") = ObjectID
        tmpTable.Item("SettingID") = VESettings.GuestCustomizationCustomizeGuestOS
        tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.GuestCustomizationCustomizeGuestOS)
        tmpTable.Item("ModifiedFrom") = currentUserFullName
        Table.Rows.Add(tmpTable)

        ' With an Unsupported family, or with customization switched off, none of the
        ' GuestCustomizationProperties values are saved.
        If Me.GuestCustomizationOsFamily <> GuestCustomizationLibrary.GuestOsFamily.Unsupported AndAlso Me.GuestCustomizationCustomizeGuestOS Then


            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationRegisteredOwnerName
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.RegisteredOwnerName
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationRegisteredOwnerOrganization
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.RegisteredOwnerOrganization
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationProductKey
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.ProductKey
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationIncludeServerLicenseMode
            ' BooleanToString text, read back with StringToBoolean.
            tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.GuestCustomizationProperties.IncludeServerLicenseMode)
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationServerLicenseMode
            ' Enum values in this block are saved by member name so Enum.Parse in LoadProperties
            ' can restore them.
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.ServerLicenseMode.ToString
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationMaximumUserConnections
            ' Saved as decimal text that CInt converts back on load.
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.MaximumUserConnections.ToString
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationTimeZone
            ' TimeZone must not be Nothing here. Its Name is the key that GetTimeZone looks up on
            ' load.
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.TimeZone.Name
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationComputerName
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.ComputerName
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationComputerNamingMode
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.ComputerNamingMode.ToString
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationAdminPassword
            ' An empty or Nothing password is stored as it is, without encryption; any other
            ' password is encrypted. This matches the decrypt-with-fallback in LoadProperties,
            ' where failed decryption keeps the stored text.
            If String.IsNullOrEmpty(GuestCustomizationProperties.AdminPassword) Then
                tmpTable.Item("SettingValue") = GuestCustomizationProperties.AdminPassword
            Else
                tmpTable.Item("SettingValue") = prileno.vSIT.vSecureIT.Encrypt(Me.GuestCustomizationProperties.AdminPassword)
            End If
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationAutoLogon
            tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.GuestCustomizationProperties.AutoLogon)
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationAutoLogonNumber
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.AutoLogonNumber.ToString
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            ' Writes one row per command in array order, each taking the next rowID. When
            ' LoadProperties sorts these rows by the ID column, the commands come back in the same
            ' order, provided the IDs are kept.
            If Not Me.GuestCustomizationProperties.RunOnceCommands Is Nothing Then
                For Each current As String In Me.GuestCustomizationProperties.RunOnceCommands
                    rowID += 1
                    tmpTable = Table.NewRow
                    tmpTable.Item("ID") = rowID
                    tmpTable.Item("VEType") = VEType
                    tmpTable.Item("ObjectID") = ObjectID
                    tmpTable.Item("SettingID") = VESettings.GuestCustomizationRunOnceCommands
                    tmpTable.Item("SettingValue") = current
                    tmpTable.Item("ModifiedFrom") = currentUserFullName
                    Table.Rows.Add(tmpTable)
                Next
            End If

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationWorkgroupToJoin
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.WorkgroupToJoin
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationDomainToJoin
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.DomainToJoin
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationDomainAdminName
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.DomainAdminName
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationDomainAdminPassword
            ' Same rule as the admin password: an empty value is stored as it is, and any other
            ' value is encrypted.
            If String.IsNullOrEmpty(GuestCustomizationProperties.DomainAdminPassword) Then
                tmpTable.Item("SettingValue") = GuestCustomizationProperties.DomainAdminPassword
            Else
                tmpTable.Item("SettingValue") = prileno.vSIT.vSecureIT.Encrypt(Me.GuestCustomizationProperties.DomainAdminPassword)
            End If
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationGenerateNewComputerSid
            tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.GuestCustomizationProperties.GenerateNewComputerSid)
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationObtainIPAddress
            ' Saved as the ObtainIPAddress member name for Enum.Parse on load.
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.ObtainIPAddress.ToString
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationObtainDNSServerAddress
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.ObtainDNSServerAddress.ToString
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationPreferredDNSServerAddress
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.PreferredDNSServerAddress
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            rowID += 1
            tmpTable = Table.NewRow
            tmpTable.Item("ID") = rowID
            tmpTable.Item("VEType") = VEType
            tmpTable.Item("ObjectID") = ObjectID
            tmpTable.Item("SettingID") = VESettings.GuestCustomizationAlternateDNSServerAddress
            tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.AlternateDNSServerAddress
            tmpTable.Item("ModifiedFrom") = currentUserFullName
            Table.Rows.Add(tmpTable)

            ' From here on, string settings are written only when they are non-empty, so an empty
            ' value produces no row and a reload leaves that property as it already was.
            If Not String.IsNullOrEmpty(GuestCustomizationProperties.DomainJoinOrganizationalUnit) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationDomainJoinOrganizationalUnit
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.DomainJoinOrganizationalUnit
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            ' The dictionary is serialized with DictionaryToString only when it has entries;
            ' StringToDictionary reverses this in LoadProperties.
            If Not GuestCustomizationProperties.UnattendSettings Is Nothing AndAlso GuestCustomizationProperties.UnattendSettings.Count > 0 Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationUnattendSettings
                tmpTable.Item("SettingValue") = VELogicHelperClass.DictionaryToString(Of String, String)(GuestCustomizationProperties.UnattendSettings)
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(GuestCustomizationProperties.SysprepScriptSharePath) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationSysprepScriptSharePath
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.SysprepScriptSharePath
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.Admin) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationAdmin
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.Admin
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.AdminPasswordRunAsAccount) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationAdminPasswordRunAsAccount
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.AdminPasswordRunAsAccount
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.AdminPasswordRunAsAccountId) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationAdminPasswordRunAsAccountId
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.AdminPasswordRunAsAccountId
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.JoinDomainRunAsAccount) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationJoinDomainRunAsAccount
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.JoinDomainRunAsAccount
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.JoinDomainRunAsAccountId) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationJoinDomainRunAsAccountId
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.JoinDomainRunAsAccountId
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.AutoLogonCredential) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationAutoLogonCredential
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.AutoLogonCredential
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.AutoLogonCredentialId) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationAutoLogonCredentialId
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.AutoLogonCredentialId
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.OperatingSystem) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationOperatingSystem
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.OperatingSystem
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            If Not String.IsNullOrEmpty(Me.GuestCustomizationProperties.OperatingSystemId) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationOperatingSystemId
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.OperatingSystemId
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If

            ' A Nullable setting: it is written only when it holds a value, so "not set" survives
            ' the round trip.
            If (Me.GuestCustomizationProperties.UseProductKeySpecifiedInTemplate.HasValue) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationUseProductKeyOffTemplate
                tmpTable.Item("SettingValue") = VELogicHelperClass.BooleanToString(Me.GuestCustomizationProperties.UseProductKeySpecifiedInTemplate.Value)
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If


            ' Written as the CredentialUseType member name only when set, which LoadProperties
            ' parses back with Enum.Parse.
            If (Me.GuestCustomizationProperties.AdminCredentialTypeToUse.HasValue) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationAdminCredentialTypeToUse
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.AdminCredentialTypeToUse.Value.ToString
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If


            ' Same rule as the admin credential type: no row is written when the value is unset.
            If (Me.GuestCustomizationProperties.JoinDomainCredentialTypeToUse.HasValue) Then
                rowID += 1
                tmpTable = Table.NewRow
                tmpTable.Item("ID") = rowID
                tmpTable.Item("VEType") = VEType
                tmpTable.Item("ObjectID") = ObjectID
                tmpTable.Item("SettingID") = VESettings.GuestCustomizationJoinDomainCredentialTypeToUse
                tmpTable.Item("SettingValue") = Me.GuestCustomizationProperties.JoinDomainCredentialTypeToUse.Value.ToString
                tmpTable.Item("ModifiedFrom") = currentUserFullName
                Table.Rows.Add(tmpTable)
            End If


        End If


    End Sub

End Class
