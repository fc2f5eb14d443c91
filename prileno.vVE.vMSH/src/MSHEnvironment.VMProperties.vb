' Repairs a virtual machine through PowerShell and turns PowerShell VM objects into VirtualMachine
' models. RepairVM makes sure the PowerShell helper is usable, picks the VM by ID or by name, and
' runs a lookup command and a repair command in one ExecuteCommands call. It then reads a job ID
' from the last returned object and, when events are enabled, hands it to job monitoring.
' SetVMProperties reads the object's properties through a family of Set...FromPSPropertyInfo
' helpers. Each helper writes its ByRef target only when the property exists and holds a usable
' value, so the defaults set before each call survive missing data. It collects VM networks before
' it walks the network adapters, and builds the hardware profile before that walk, because each
' adapter is matched against those networks and appended to that profile.
Imports vvelogic.vmsh
Imports vVECommonlib.vvecommonlib.ProvisioningProAPI
Imports vVECommonlib.vvecommonlib.dataaccesslayer
Imports prileno.vSphereCommonLib
Imports VixCOM
Imports prileno.vSphereCommonLib.VMWareConsole

Partial Public Class MSHEnvironment

    Inherits VEConnector
#Region "Private variables"

#End Region

    Public Overrides Function RepairVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
        ' Reconnects only when there is no helper or PowerShell is not available. A failed
        ' ConnectEnvironment returns Error_Connection before the VM object is read at all.
        If (Me.m_PowerShellHelper Is Nothing OrElse Not Me.m_PowerShellHelper.IsPowerShellAvailable) Then
            If Not Me.ConnectEnvironment() Then
                Return VEFunctionsResult.Error_Connection
            End If
        End If

        Dim msg As String
        Dim vmKey As String

        ' Select Case True takes the first branch whose condition holds, so the identifier wins
        ' over the name. For example, Identifier "abc" with Name "web01" looks the VM up by ID.
        ' With both empty, Error_ObjectNotFound is returned and no command runs.
        Select Case True
            Case Not String.IsNullOrEmpty(VMObject.Identifier)
                vmKey = VMObject.Identifier
                msg = String.Format(My.Resources.PSSC_Get_VM_ByID, VMObject.Identifier)
            Case Not String.IsNullOrEmpty(VMObject.Name)
                vmKey = VMObject.Name
                ' The name is escaped as single-quoted string content before it is placed into the
                ' script text. This lets a name containing a quote still form a valid string
                ' literal.
                msg = String.Format(My.Resources.PSSC_Get_VM_ByName, CodeGeneration.EscapeSingleQuotedStringContent(VMObject.Name))
            Case Else
                Return VEFunctionsResult.Error_ObjectNotFound
        End Select

        ' Both commands go to ExecuteCommands together as one batch, in this order: the lookup
        ' command first, then the repair command.
        Dim commands As String() = {msg, My.Resources.PSSC_Repair_VM_Asynchron}

        Try
            Dim result As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) = Nothing
            If (Not commands Is Nothing) Then
                result = Me.m_PowerShellHelper.ExecuteCommands(commands)
            End If
            'Jobguid extrahieren
            If Not result Is Nothing AndAlso result.Count > 0 Then
                ' The job ID comes from the last object in the result. If that object has no ID
                ' property, the indexer yields Nothing and the .Value access throws. The Catch
                ' below turns that into Error_SetSpecification.
                Dim jobguid As String = result(result.Count - 1).Properties("ID").Value.ToString
                If Not String.IsNullOrEmpty(jobguid) Then
                    ' The job is tracked only when events are enabled. Otherwise the job ID is
                    ' read and dropped, and the method still reports Success.
                    If VEConnector.s_bSendEvents = True Then
                        EventCloneVMTaskIdentifier(jobguid)
                        Me.StartMonitoringJob(New TaskEntry(jobguid, VMObject.Identifier, VMObject.Name, VMObject.DBIndex, m_clsEnvironment, TaskSuccessEvent.EnableDisableVMHA))
                    End If
                End If
            End If
            ' Success is also returned when the result is empty or carries no job ID. It means the
            ' commands ran without an exception, not that the repair finished.
            Return VEFunctionsResult.Success
        Catch ex As Exception
            ' Every exception, including one thrown inside the PowerShell helper, collapses to
            ' Error_SetSpecification. Its message is kept in LastErrorDescription for the caller.
            Me.LastErrorDescription = ex.Message
            Return VEFunctionsResult.Error_SetSpecification
        End Try
    End Function

    ''' <summary>
    ''' Maps one PowerShell VM object onto a new VirtualMachine and returns Nothing for a Nothing
    ''' input. AllProperties is stored on the result without affecting what is read here. The helper
    ''' must not be Nothing, because its VirtualEnvironment is read unconditionally.
    ''' </summary>
    Private Shared Function SetVMProperties(ByVal VMObject As System.Management.Automation.PSObject, ByVal ChildType As ObjectTypes, ByVal p_PowerShellHelper As CPowershellHelper, Optional ByVal AllProperties As Boolean = False) As VirtualMachine

        Try
            If (VMObject Is Nothing) Then
                Return Nothing
            End If

            If p_PowerShellHelper Is Nothing Then
            End If

            Dim cvm As New VirtualMachine
            cvm.VEObject = VMObject
            cvm.AllProperties = AllProperties
            cvm.VMVirtualEnvironment = p_PowerShellHelper.VirtualEnvironment

            ' ChildType sets the first guess for IsTemplate. An ObjectType property of "Template"
            ' or "VM", compared case-insensitively, overrides it. Any other value, or a missing
            ' one, keeps the ChildType decision.
            cvm.IsTemplate = (ChildType = ObjectTypes.Template)

            Dim properties As System.Management.Automation.PSMemberInfoCollection(Of System.Management.Automation.PSPropertyInfo) = VMObject.Properties

            SetStringFromPSPropertyInfo(properties("Location"), cvm.FolderPath)
            SetStringFromPSPropertyInfo(properties("Name"), cvm.Name)

            ' UUID is set only from a non-empty Guid value. Identifier copies whatever UUID holds
            ' afterwards, so with no usable ID both keep the new object's defaults.
            SetGuidStringFromPSPropertyInfo(properties("ID"), cvm.UUID)
            cvm.Identifier = cvm.UUID
            SetStringFromPSPropertyInfo(properties("VMId"), cvm.ConsoleIdentifier)

            Dim objectType As String = "unknown"
            SetStringFromPSPropertyInfo(properties("ObjectType"), objectType)
            If String.Equals(objectType, "Template", StringComparison.InvariantCultureIgnoreCase) = True Then
                cvm.IsTemplate = True
            ElseIf String.Equals(objectType, "VM", StringComparison.InvariantCultureIgnoreCase) = True Then
                cvm.IsTemplate = False
            End If
            SetStringFromPSPropertyInfo(properties("Description"), cvm.Description)

            ' The -1 default survives a missing Generation property and falls into Case Else,
            ' giving Unknown. Only exactly 1 and 2 map to real generations.
            Dim generation As Integer = -1
            SetIntegerFromPSPropertyInfo(properties("Generation"), generation)

            Select Case generation
                Case 1
                    cvm.HardwareVersion = VirtualHardwareVersion.Gen1
                Case 2
                    cvm.HardwareVersion = VirtualHardwareVersion.Gen2
                Case Else
                    cvm.HardwareVersion = VirtualHardwareVersion.Unknown
            End Select

            SetIntegerFromPSPropertyInfo(properties("CPUCount"), cvm.vCPU)

            ' Used storage, guest memory and power status are read only for non-templates.
            ' Templates keep the VirtualMachine defaults for these fields.
            If cvm.IsTemplate = False Then
                Dim totalSize As Double = -1
                SetDoubleFromPSPropertyInfo(properties("TotalSize"), totalSize)

                If totalSize > -1 Then
                    ' TotalSize is in bytes and is divided by 1024 three times to get GB. For
                    ' example, 53687091200 bytes gives 50.00 and 1610612736 gives 1.50. Math.Round
                    ' on a Decimal rounds midpoints to even at two places. A missing TotalSize
                    ' stays at -1 and skips the assignment.
                    cvm.UsedStorage = Math.Round(System.Convert.ToDecimal(totalSize / 1024 / 1024 / 1024), 2) 'bytes in GB
                End If

                SetLongFromPSPropertyInfo(properties("PerfMemory"), cvm.GuestMemory)

                Dim VMState As String = "unknown"
                SetStringFromPSPropertyInfo(properties("Status"), VMState)
                ' The status is lower-cased before matching, so "Running" and "running" both map
                ' to ACTIVE. A missing Status keeps "unknown", and any unlisted value such as
                ' "Stopped" also ends as UNKNOWN. The four failure states all collapse to FAILED.
                Select Case VMState.ToLower
                    Case "running"
                        cvm.PowerStatus = PowerState.ACTIVE
                    Case "poweroff"
                        cvm.PowerStatus = PowerState.INACTIVE
                    Case "saved"
                        cvm.PowerStatus = PowerState.SUSPENDED
                    Case "paused"
                        cvm.PowerStatus = PowerState.PAUSED
                    Case "resuming"
                        cvm.PowerStatus = PowerState.STARTING
                    Case "creationfailed", "migrationfailed", "updatefailed", "deletionfailed"
                        cvm.PowerStatus = PowerState.FAILED
                    Case Else
                        cvm.PowerStatus = PowerState.UNKNOWN
                End Select
            End If
            SetLongFromPSPropertyInfo(properties("Memory"), cvm.Memory)
            SetStringFromPSPropertyInfo(properties("OperatingSystem"), cvm.OSSystemname)

            SetIntegerFromPSPropertyInfo(properties("PerfCPUUtilization"), cvm.UsedCPUMhz)

            cvm.VMHost = New VEHost
            SetStringFromPSPropertyInfo(properties("HostName"), cvm.VMHost.Name)
            ' A VM with no HostName gets the placeholder host name, so later code always finds a
            ' non-Nothing Name.
            If cvm.VMHost.Name Is Nothing Then
                cvm.VMHost.Name = "## TEMPLATES ##"
            End If
            SetGuidStringFromPSPropertyInfo(properties("HostId"), cvm.VMHost.HostIdentifier)

            Dim HostType As String = Nothing
            SetStringFromPSPropertyInfo(properties("HostType"), HostType)
            ' Only "LibraryServer" and "VMHost" are recognized, case-insensitively, and "VMHost"
            ' is stored as HostGroup. Any other or missing HostType replaces the name with the
            ' placeholder, even when HostName was read.
            If String.Equals(HostType, "LibraryServer", StringComparison.InvariantCultureIgnoreCase) = True Then
                cvm.VMHost.HostType = VEStructureTypes.LibraryServer
            ElseIf String.Equals(HostType, "VMHost", StringComparison.InvariantCultureIgnoreCase) = True Then
                cvm.VMHost.HostType = VEStructureTypes.HostGroup
            Else
                cvm.VMHost.Name = "## TEMPLATES ##"
                cvm.VMHost.HostType = VEStructureTypes.Unknown
            End If

            cvm.RoleAssigned = True

            ' Only a real Boolean True counts as having additions. A missing property or a
            ' non-Boolean value such as the string "True" leaves False, which gives NOTINSTALLED.
            Dim hasAdditions As Boolean = False
            SetBooleanFromPSPropertyInfo(properties("HasVMAdditions"), hasAdditions)
            If hasAdditions Then
                cvm.ToolsStatus = VMToolsStatus.TOOLSSTATUS_GT
            Else
                cvm.ToolsStatus = VMToolsStatus.NOTINSTALLED
            End If
            SetStringFromPSPropertyInfo(properties("VMAddition"), cvm.ToolsVersion)

            ' The profile is built before the adapter loop, because each parsed adapter is also
            ' appended to its VirtualNetworkAdapters list.
            Dim HardwareProfile As MSHHardwareProfile = SetHardwareProfileProperties(VMObject)
            If Not HardwareProfile Is Nothing Then
                cvm.HardwareProfile = HardwareProfile
            End If

            ' VMNetwork may arrive as a PSObject wrapping an ArrayList of several networks, or as
            ' a single PSObject; both forms are collected. The list must be complete before the
            ' adapter loop, which resolves each adapter's network by name against it.
            Dim VMNetworks As New List(Of MSHVMNetwork)
            If Not properties("VMNetwork") Is Nothing AndAlso TypeOf properties("VMNetwork").Value Is System.Management.Automation.PSObject Then
                Dim oMultiChildObjects As System.Management.Automation.PSObject = DirectCast(properties("VMNetwork").Value, System.Management.Automation.PSObject)
                Dim oBaseObject As Object = oMultiChildObjects.BaseObject
                If TypeOf oBaseObject Is System.Collections.ArrayList Then
                    Dim oList As System.Collections.ArrayList = DirectCast(oBaseObject, System.Collections.ArrayList)
                    For Each obj As Object In oList
                        If TypeOf obj Is System.Management.Automation.PSObject Then
                            Dim psobj As System.Management.Automation.PSObject = DirectCast(obj, System.Management.Automation.PSObject)
                            Dim listNetwork As MSHVMNetwork = SetVMNetworkProperties(psobj, Nothing)
                            If (Not listNetwork Is Nothing) Then
                                VMNetworks.Add(listNetwork)
                            End If
                        End If
                    Next
                Else
                    Dim singleNetwork As MSHVMNetwork = SetVMNetworkProperties(oMultiChildObjects, Nothing)
                    If (Not singleNetwork Is Nothing) Then
                        VMNetworks.Add(singleNetwork)
                    End If
                End If
            End If


            ' Adapters are read only when the value wraps an ArrayList; a single non-list adapter
            ' object is not read. The counter i advances only for PSObject entries, so identifiers
            ' stay contiguous from 0 even if other items are skipped.
            If Not properties("VirtualNetworkAdapters") Is Nothing AndAlso TypeOf properties("VirtualNetworkAdapters").Value Is System.Management.Automation.PSObject Then
                Dim oMultiChildObjects As System.Management.Automation.PSObject = DirectCast(properties("VirtualNetworkAdapters").Value, System.Management.Automation.PSObject)

                Dim oBaseObject As Object = oMultiChildObjects.BaseObject
                If TypeOf oBaseObject Is System.Collections.ArrayList Then
                    Dim oList As System.Collections.ArrayList = DirectCast(oBaseObject, System.Collections.ArrayList)
                    Dim i As Integer = 0
                    For Each obj As Object In oList
                        If TypeOf obj Is System.Management.Automation.PSObject Then
                            Dim psobj As System.Management.Automation.PSObject = DirectCast(obj, System.Management.Automation.PSObject)
                            Dim childProps As System.Management.Automation.PSMemberInfoCollection(Of System.Management.Automation.PSPropertyInfo) = psobj.Properties

                            Dim vNIC As New VENetworkAdapter
                            ' Identifier and Order share the same running number. Order becomes
                            ' the key in cvm.NetworkAdapter, so the first parsed adapter is keyed
                            ' 0, the next 1, and so on.
                            vNIC.Identifier = i
                            vNIC.Order = vNIC.Identifier
                            i += 1

                            SetGuidStringFromPSPropertyInfo(childProps("ID"), vNIC.VEAdapterID)

                            Dim type As String = Nothing
                            SetStringFromPSPropertyInfo(childProps("VirtualNetworkAdapterType"), type)
                            ' The adapter type is compared case-insensitively: "Synthetic" maps to
                            ' VIRTIO and "Emulated" to E1000. Anything else, including a missing
                            ' value, maps to NONE.
                            If String.Equals(type, "Synthetic", StringComparison.InvariantCultureIgnoreCase) = True Then
                                vNIC.NetWorkControllerType = NetworkControllerTypes.VIRTIO
                            ElseIf String.Equals(type, "Emulated", StringComparison.InvariantCultureIgnoreCase) = True Then
                                vNIC.NetWorkControllerType = NetworkControllerTypes.E1000
                            Else
                                vNIC.NetWorkControllerType = NetworkControllerTypes.NONE
                            End If

                            SetStringFromPSPropertyInfo(childProps("Description"), vNIC.Description)
                            SetStringFromPSPropertyInfo(childProps("MACAddress"), vNIC.MACAddress)

                            Dim MACAddressType As String = Nothing
                            SetStringFromPSPropertyInfo(childProps("MACAddressType"), MACAddressType)
                            ' Only an exact case-insensitive "Static" marks the MAC as manually
                            ' set. A missing value or any other type gives False.
                            If String.Equals(MACAddressType, "Static", StringComparison.InvariantCultureIgnoreCase) = True Then
                                vNIC.UseManualMacAddress = True
                            Else
                                vNIC.UseManualMacAddress = False
                            End If

                            ' These nullable flags stay Nothing unless the property holds an
                            ' actual Boolean. This keeps "unknown" distinct from False.
                            SetNullableBooleanFromPSPropertyInfo(childProps("VMNetworkOptimizationEnabled"), vNIC.VMNetworkOptimizationEnabled)
                            SetNullableBooleanFromPSPropertyInfo(childProps("MACAddressSpoofingEnabled"), vNIC.MACAddressSpoofingEnabled)
                            SetNullableBooleanFromPSPropertyInfo(childProps("GuestIPNetworkVirtualizationUpdatesEnabled"), vNIC.GuestIPNetworkVirtualizationUpdatesEnabled)

                            SetStringFromPSPropertyInfo(childProps("LogicalNetwork"), vNIC.LogicalNetworkName)
                            Dim VMNetworkname As String = Nothing
                            SetStringFromPSPropertyInfo(childProps("VMNetwork"), VMNetworkname)
                            ' NetworkName defaults to the VM network name itself. When a collected
                            ' VMNetwork has exactly the same name (a case-sensitive comparison),
                            ' its ID is attached and the type set to VMNetwork. The loop does not
                            ' stop at a match, so with duplicate names the last one wins.
                            If String.IsNullOrEmpty(VMNetworkname) = False Then
                                vNIC.VMNetworkName = VMNetworkname
                                vNIC.NetworkName = VMNetworkname
                                For Each vmnet As MSHVMNetwork In VMNetworks
                                    If String.Equals(vmnet.Name, VMNetworkname) = True Then
                                        vNIC.NetworkName = vmnet.Name
                                        vNIC.NetworkId = vmnet.ID
                                        vNIC.NetworkType = VEStructureTypes.VMNetwork
                                    End If
                                Next
                            End If

                            SetStringFromPSPropertyInfo(childProps("VMSubnet"), vNIC.VMSubnetName)

                            SetBooleanFromPSPropertyInfo(childProps("VLanEnabled"), vNIC.VLanEnabled)
                            SetIntegerFromPSPropertyInfo(childProps("VLanID"), vNIC.VLanID)

                            SetStringFromPSPropertyInfo(childProps("IPv4AddressType"), vNIC.IPv4AddressType)
                            ' Only the first IPv4 address is kept. A two-entry list stores entry
                            ' 0, and an empty list leaves IP_v4 unchanged.
                            If Not childProps("IPv4Addresses") Is Nothing AndAlso TypeOf childProps("IPv4Addresses").Value Is System.Management.Automation.PSObject Then
                                Dim oMultiChildObjectsMacAddresses As System.Management.Automation.PSObject = DirectCast(childProps("IPv4Addresses").Value, System.Management.Automation.PSObject)
                                Dim oMultiChildObjectsBase As Object = oMultiChildObjectsMacAddresses.BaseObject
                                If TypeOf oMultiChildObjectsBase Is System.Collections.ArrayList Then
                                    Dim oMultiChildObjectsList As System.Collections.ArrayList = DirectCast(oMultiChildObjectsBase, System.Collections.ArrayList)
                                    If oMultiChildObjectsList.Count > 0 Then
                                        vNIC.IP_v4 = oMultiChildObjectsList(0).ToString
                                    End If
                                End If
                            End If

                            SetStringFromPSPropertyInfo(childProps("IPv6AddressType"), vNIC.IPv6AddressType)
                            ' This mirrors the IPv4 handling: only entry 0 of a non-empty list is
                            ' stored in IP_v6.
                            If Not childProps("IPv6Addresses") Is Nothing AndAlso TypeOf childProps("IPv6Addresses").Value Is System.Management.Automation.PSObject Then
                                Dim oMultiChildObjectsMacAddresses As System.Management.Automation.PSObject = DirectCast(childProps("IPv6Addresses").Value, System.Management.Automation.PSObject)
                                Dim oMultiChildObjectsBase As Object = oMultiChildObjectsMacAddresses.BaseObject
                                If TypeOf oMultiChildObjectsBase Is System.Collections.ArrayList Then
                                    Dim oMultiChildObjectsList As System.Collections.ArrayList = DirectCast(oMultiChildObjectsBase, System.Collections.ArrayList)
                                    If oMultiChildObjectsList.Count > 0 Then
                                        vNIC.IP_v6 = oMultiChildObjectsList(0).ToString
                                    End If
                                End If
                            End If

                            ' Each adapter goes into both the VM's keyed adapter collection and,
                            ' when present, the hardware profile list. Both therefore hold the
                            ' same VENetworkAdapter instance.
                            cvm.NetworkAdapter.Add(vNIC.Order, vNIC)
                            If HardwareProfile Is Nothing = False Then
                                HardwareProfile.VirtualNetworkAdapters.Add(vNIC)
                            End If
                        End If
                    Next
                    ' After all adapters are added, the first entry of Values is marked as the PXE
                    ' adapter. A VM without adapters gets no PXE flag.
                    If cvm.NetworkAdapter.Count > 0 Then
                        cvm.NetworkAdapter.Values(0).PXE = True
                    End If
                End If
            End If

            ' Disks are read only when the value wraps an ArrayList. A single non-list disk object
            ' leaves VirtualDisks and the storage totals untouched.
            If Not properties("VirtualHardDisks") Is Nothing AndAlso TypeOf properties("VirtualHardDisks").Value Is System.Management.Automation.PSObject Then
                Dim oVirtualDisks As System.Management.Automation.PSObject = DirectCast(properties("VirtualHardDisks").Value, System.Management.Automation.PSObject)
                If TypeOf oVirtualDisks.BaseObject Is System.Collections.ArrayList Then
                    Dim olist As System.Collections.ArrayList = DirectCast(oVirtualDisks.BaseObject, System.Collections.ArrayList)
                    For Each ovdObj As Object In olist
                        If TypeOf ovdObj Is System.Management.Automation.PSObject Then
                            Dim vDiskObject As System.Management.Automation.PSObject = DirectCast(ovdObj, System.Management.Automation.PSObject)
                            Dim vhd As MSHVirtualHardDisk = SetVirtualHardDiskProperties(vDiskObject)
                            If vhd Is Nothing = False Then
                                ' The disk list is created only when the first disk parses
                                ' successfully. A VM without parsed disks keeps whatever
                                ' VirtualDisks held before.
                                If cvm.VirtualDisks Is Nothing Then
                                    cvm.VirtualDisks = New SortedList(Of String, VEVirtualDisk)
                                End If
                                Dim vd As New VEVirtualDisk(vhd.ID)
                                vd.Tag = vhd
                                vd.Name = vhd.Name
                                ' A disk on a VM host takes its host volume as the datastore, and
                                ' a library disk takes its library share. Any other host type
                                ' leaves Datastore unset.
                                If String.Equals(vhd.HostType, "VMHost", StringComparison.InvariantCultureIgnoreCase) Then
                                    Dim DataStore As New VEStructureItem(vhd.HostVolume, vhd.HostVolumeId, VEStructureTypes.Volume)
                                    DataStore.VEType = VirtualEnvironmentType.MicrosoftHyperV
                                    vd.Datastore = DataStore
                                ElseIf String.Equals(vhd.HostType, "LibraryServer", StringComparison.InvariantCultureIgnoreCase) Then
                                    Dim DataStore As New VEStructureItem(vhd.LibraryShareName, vhd.LibraryShareId, VEStructureTypes.Volume)
                                    DataStore.VEType = VirtualEnvironmentType.MicrosoftHyperV
                                    vd.Datastore = DataStore
                                End If
                                ' SortedList.Add throws ArgumentException for a duplicate key. Two
                                ' disks with the same ID therefore abort the whole mapping, and
                                ' the exception propagates to the caller.
                                cvm.VirtualDisks.Add(vd.ID, vd)
                                ' Maximum sizes are summed in raw bytes across the loop and
                                ' converted only once afterwards. Disks with a size of zero or
                                ' less add nothing.
                                If vhd.MaximumSize > 0 Then
                                    cvm.ProvisionedStorage += System.Convert.ToDecimal(vhd.MaximumSize)
                                End If
                            End If
                        End If
                    Next
                    ' The conversion must happen after the loop. Dividing inside it would
                    ' repeatedly shrink the running total. For example, disks of 42949672960 and
                    ' 10737418240 bytes sum to 53687091200, which becomes 50.00 GB.
                    cvm.ProvisionedStorage = Math.Round(cvm.ProvisionedStorage / 1024 / 1024 / 1024, 2) 'Bytes to GB

                    ' All provisioned storage is counted as not shared; no shared portion is
                    ' subtracted here.
                    cvm.NotSharedStorage = cvm.ProvisionedStorage
                End If
            End If

            Dim IsCustomizable As Boolean = False
            SetBooleanFromPSPropertyInfo(properties("IsCustomizable"), IsCustomizable)
            cvm.IsCustomizable = IsCustomizable

            ' Guest customization data is read only for customizable VMs. Non-customizable VMs
            ' keep the defaults of both GuestCustomizationProperties and GuestOSProfile.
            If IsCustomizable = True Then
                Dim GuestOSProfile As MSHGuestOSProfile = SetGuestOSProfileProperties(VMObject)
                Dim GuestCustomizationProperties As New prileno.vVE.GuestCustomization.GuestCustomizationProperties
                GuestCustomizationProperties.Admin = GuestOSProfile.Admin
                GuestCustomizationProperties.AdminPasswordHasValue = GuestOSProfile.AdminPasswordHasValue
                ' Referenced accounts, credentials, the operating system and the sysprep script
                ' are copied only when present. Each one carries both a name and an ID.
                If Not GuestOSProfile.AdminPasswordRunAsAccount Is Nothing Then
                    GuestCustomizationProperties.AdminPasswordRunAsAccount = GuestOSProfile.AdminPasswordRunAsAccount.Name
                    GuestCustomizationProperties.AdminPasswordRunAsAccountId = GuestOSProfile.AdminPasswordRunAsAccount.ID
                End If
                ' AutoLogonCount is nullable. Without a value, AutoLogonNumber keeps its default
                ' rather than being set to zero.
                If GuestOSProfile.AutoLogonCount.HasValue Then
                    GuestCustomizationProperties.AutoLogonNumber = System.Convert.ToInt32(GuestOSProfile.AutoLogonCount.Value)
                End If
                If Not GuestOSProfile.AutoLogonCredential Is Nothing Then
                    GuestCustomizationProperties.AutoLogonCredential = GuestOSProfile.AutoLogonCredential.Name
                    GuestCustomizationProperties.AutoLogonCredentialId = GuestOSProfile.AutoLogonCredential.ID
                End If
                GuestCustomizationProperties.ComputerName = GuestOSProfile.ComputerName
                GuestCustomizationProperties.DomainAdminName = GuestOSProfile.DomainAdmin
                GuestCustomizationProperties.DomainAdminPasswordHasValue = GuestOSProfile.DomainAdminPasswordHasValue
                GuestCustomizationProperties.DomainJoinOrganizationalUnit = GuestOSProfile.DomainJoinOrganizationalUnit
                GuestCustomizationProperties.RegisteredOwnerName = GuestOSProfile.FullName
                GuestCustomizationProperties.RunOnceCommands = GuestOSProfile.GuiRunOnceCommands
                GuestCustomizationProperties.DomainToJoin = GuestOSProfile.JoinDomain
                If Not GuestOSProfile.JoinDomainRunAsAccount Is Nothing Then
                    GuestCustomizationProperties.JoinDomainRunAsAccount = GuestOSProfile.JoinDomainRunAsAccount.Name
                    GuestCustomizationProperties.JoinDomainRunAsAccountId = GuestOSProfile.JoinDomainRunAsAccount.ID
                End If
                GuestCustomizationProperties.WorkgroupToJoin = GuestOSProfile.JoinWorkgroup

                If Not GuestOSProfile.OperatingSystem Is Nothing Then
                    GuestCustomizationProperties.OperatingSystem = GuestOSProfile.OperatingSystem.Name
                    GuestCustomizationProperties.OperatingSystemId = GuestOSProfile.OperatingSystem.ID
                End If
                GuestCustomizationProperties.RegisteredOwnerOrganization = GuestOSProfile.OrgName
                GuestCustomizationProperties.ProductKey = GuestOSProfile.ProductKey
                GuestCustomizationProperties.ProductKeyHasValue = GuestOSProfile.ProductKeyHasValue
                ' The profile's time zone value is translated through
                ' TimeZoneSpecification.GetTimeZone. When it has no value, the property stays at
                ' its default.
                If GuestOSProfile.TimeZone.HasValue = True Then
                    GuestCustomizationProperties.TimeZone = prileno.vVE.GuestCustomization.TimeZoneSpecification.GetTimeZone(GuestOSProfile.TimeZone.Value)
                End If
                If GuestOSProfile.SysprepScript Is Nothing = False Then
                    GuestCustomizationProperties.SysprepScriptSharePath = GuestOSProfile.SysprepScript.SharePath
                End If
                GuestCustomizationProperties.UnattendSettings = GuestOSProfile.UnattendSettings
                ' Both the mapped customization properties and the raw profile are kept on the VM,
                ' so callers can use either form.
                cvm.GuestCustomizationProperties = GuestCustomizationProperties
                cvm.GuestOSProfile = GuestOSProfile
            End If

            Return cvm
        Catch ex As System.Exception
            ' A bare Throw rethrows with the original stack trace. Callers therefore see exactly
            ' where mapping failed, and no partial VirtualMachine is returned.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Leaves the target untouched when the property is missing or its value is Nothing. That is
    ''' why callers preset defaults such as "unknown" or -1. A ByRef argument that is a property of
    ''' another object is still written back by VB after the call.
    ''' </summary>
    Private Shared Sub SetStringFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef stringToSet As String)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            stringToSet = propertyInfo.Value.ToString
        End If
    End Sub
    ''' <summary>
    ''' Accepts only values that are already Boolean, with no string parsing. Anything else leaves
    ''' the caller's preset value.
    ''' </summary>
    Private Shared Sub SetBooleanFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef booleanToSet As Boolean)
        If propertyInfo Is Nothing = False AndAlso TypeOf (propertyInfo.Value) Is Boolean Then
            booleanToSet = CBool(propertyInfo.Value)
        End If
    End Sub
    ''' <summary>
    ''' Accepts only typed Guid values and skips Guid.Empty, so an all-empty ID never overwrites the
    ''' target. The string uses the default hyphenated Guid format.
    ''' </summary>
    Private Shared Sub SetGuidStringFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef guidStringToSet As String)
        If propertyInfo Is Nothing = False AndAlso TypeOf (propertyInfo.Value) Is System.Guid Then
            Dim g As Guid = DirectCast(propertyInfo.Value, System.Guid)
            If g <> Guid.Empty Then
                guidStringToSet = g.ToString
            End If
        End If
    End Sub
    ''' <summary>
    ''' Convert.ToInt32 accepts numeric types and numeric strings and rounds floating values to the
    ''' nearest even integer, so 2.5 becomes 2. Overflowing or unparseable values throw, and the
    ''' exception propagates out of SetVMProperties.
    ''' </summary>
    Private Shared Sub SetIntegerFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef integerToSet As Integer)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            integerToSet = Convert.ToInt32(propertyInfo.Value)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the integer helper but 64-bit. Values out of range or unparseable throw from
    ''' Convert.ToInt64.
    ''' </summary>
    Private Shared Sub SetLongFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef longToSet As Long)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            longToSet = Convert.ToInt64(propertyInfo.Value)
        End If
    End Sub
    ''' <summary>
    ''' Negative or out-of-range values make Convert.ToUInt64 throw instead of wrapping around.
    ''' </summary>
    Private Shared Sub SetULongFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef ulongToSet As ULong)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            ulongToSet = Convert.ToUInt64(propertyInfo.Value)
        End If
    End Sub
    ''' <summary>
    ''' Negative or out-of-range values make Convert.ToUInt32 throw instead of wrapping around.
    ''' </summary>
    Private Shared Sub SetUIntegerFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef ulongToSet As UInteger)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            ulongToSet = Convert.ToUInt32(propertyInfo.Value)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the other numeric helpers. Convert.ToDecimal throws on unparseable or
    ''' out-of-range input.
    ''' </summary>
    Private Shared Sub SetDecimalFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef decimalToSet As Decimal)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            decimalToSet = Convert.ToDecimal(propertyInfo.Value)
        End If
    End Sub

    ''' <summary>
    ''' Used for TotalSize, which callers preset to -1 so that a missing value is detectable.
    ''' </summary>
    Private Shared Sub SetDoubleFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef doubleToSet As Double)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            doubleToSet = Convert.ToDouble(propertyInfo.Value)
        End If
    End Sub

    ''' <summary>
    ''' CByte accepts only values from 0 to 255 after conversion. Anything outside that range throws
    ''' an OverflowException.
    ''' </summary>
    Private Shared Sub SetNullableByteFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef byteToSet As Byte?)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            byteToSet = CByte(propertyInfo.Value)
        End If
    End Sub

    ''' <summary>
    ''' Leaves the nullable target at Nothing unless the value is a real Boolean, so an unknown flag
    ''' is not reported as False.
    ''' </summary>
    Private Shared Sub SetNullableBooleanFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef booleanToSet As Boolean?)
        If propertyInfo Is Nothing = False AndAlso TypeOf (propertyInfo.Value) Is Boolean Then
            booleanToSet = CBool(propertyInfo.Value)
        End If
    End Sub
    ''' <summary>
    ''' A nullable target stays Nothing when the property is missing, so callers can tell "absent"
    ''' apart from 0.
    ''' </summary>
    Private Shared Sub SetNullableLongFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef longToSet As Long?)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            longToSet = Convert.ToInt64(propertyInfo.Value)
        End If
    End Sub
    ''' <summary>
    ''' Same absent-versus-zero distinction as the nullable long helper, using Convert.ToInt32 and
    ''' its rounding and overflow rules.
    ''' </summary>
    Private Shared Sub SetNullableIntegerFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef integerToSet As Integer?)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            integerToSet = Convert.ToInt32(propertyInfo.Value)
        End If
    End Sub

    ''' <summary>
    ''' Negative or too-large values make Convert.ToUInt32 throw rather than leaving the target
    ''' Nothing.
    ''' </summary>
    Private Shared Sub SetNullableUIntegerFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef uintegerToSet As UInteger?)
        If propertyInfo Is Nothing = False AndAlso propertyInfo.Value Is Nothing = False Then
            uintegerToSet = Convert.ToUInt32(propertyInfo.Value)
        End If
    End Sub

    ''' <summary>
    ''' Only values already typed as DateTime are taken. Strings are not parsed, so a date in text
    ''' form leaves the target unchanged.
    ''' </summary>
    Private Shared Sub SetNullableDateTimeFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef dateTimeToSet As Date?)
        If propertyInfo Is Nothing = False AndAlso TypeOf (propertyInfo.Value) Is DateTime Then
            dateTimeToSet = CDate(propertyInfo.Value)
        End If
    End Sub
    ''' <summary>
    ''' Builds a new array from each list element's ToString. A list of 3 items gives an array with
    ''' bounds 0 to 2. An empty list or a non-ArrayList value leaves the target unchanged, so no
    ''' zero-length array is ever produced.
    ''' </summary>
    Private Shared Sub SetStringArrayFromPSPropertyInfo(ByVal propertyInfo As System.Management.Automation.PSPropertyInfo, ByRef stringArrayToSet As String())
        If propertyInfo Is Nothing = False AndAlso TypeOf (propertyInfo.Value) Is System.Management.Automation.PSObject Then
            Dim oMultiChildObjects As System.Management.Automation.PSObject = DirectCast(propertyInfo.Value, System.Management.Automation.PSObject)

            Dim oBaseObject As Object = oMultiChildObjects.BaseObject

            If TypeOf (oBaseObject) Is System.Collections.ArrayList Then
                Dim oList As System.Collections.ArrayList = DirectCast(oBaseObject, System.Collections.ArrayList)
                If oList.Count > 0 Then
                    ' VB array declarations take the upper bound, not the length, which is why
                    ' Count - 1 is used here.
                    Dim arrProperties(oList.Count - 1) As String
                    Dim i As Integer
                    For i = 0 To oList.Count - 1
                        arrProperties(i) = oList(i).ToString
                    Next
                    stringArrayToSet = arrProperties
                End If
            End If

        End If
    End Sub

End Class
