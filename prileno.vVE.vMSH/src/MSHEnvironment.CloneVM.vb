' Clones a virtual machine or a template through System Center Virtual Machine Manager. It builds
' one PowerShell script in a StringBuilder and runs it through m_PowerShellHelper. For a template,
' the script builds a temporary hardware profile from the original's components, then a temporary
' VM template and a VM configuration. It adjusts host, storage and adapters, creates the VM and
' removes the temporary profile. For a powered-off VM, it creates the clone directly on a host or
' library server; network changes for that clone go into a second script that is not run here but
' saved to the data store. After execution, the job ID is read from the output and passed to job
' monitoring.
Option Explicit On

#Region "Imports statements"

Imports prileno.vCCAPI.User
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vVE.DataAccess
Imports prileno.vVE.Logic
Imports prileno.WinCommonLib
Imports prileno.WinCommonLib.Networking
Imports System.Collections.ObjectModel
Imports System.Management.Automation

#End Region

Partial Public Class MSHEnvironment
    Inherits VEConnector

#Region "Members"

#Region "Private members"

#End Region

#End Region

#Region "IVEEnvironment"

    ''' <summary>
    ''' Returns Fail for missing input or an unknown source, and VMIsPoweredOn for a source VM that
    ''' is not off. It returns CannotConnectToEnvironment when no connection or no task ID is
    ''' obtained, and AllSucceeded once a job ID is found; PowerShell errors are rethrown.
    ''' CloneTaskIdentifier is ByRef and receives the job ID; it is never cleared here, so a value
    ''' the caller passes in survives when no job is found. Several Sources fields are overwritten
    ''' along the way.
    ''' </summary>
    Public Overrides Function CloneVM(ByVal Sources As PropertiesToCommit, ByRef CloneTaskIdentifier As String) As vVE.CloneCreateResults

        'Check the parameters
        If Sources Is Nothing OrElse Sources.VirtualMachineItem Is Nothing OrElse _
            String.IsNullOrEmpty(Sources.VirtualMachineItem.Identifier) Then
            ' The checks short-circuit with OrElse, so Identifier is only read once both objects
            ' exist.
            Return CloneCreateResults.Fail
        End If

        ' sCloneVHDTaskIdentifier is the task ID given to New-SCVirtualMachine in the VM branch.
        ' sCloneVMTaskIdentifier is the job group shared by the adapter lines and the closing
        ' Set-SCVirtualMachine line of the saved network script. The template branch uses neither;
        ' it uses its own generated identifiers.
        Dim sCloneVHDTaskIdentifier As String = Guid.NewGuid().ToString()
        Dim sCloneVMTaskIdentifier As String = Guid.NewGuid().ToString()

        'Get the Virtual Machine or its template
        Dim vmToClone As VirtualMachine = GetVirtualMachineOrTemplate(Sources.VirtualMachineItem.Identifier, True)
        ' The lookup covers both VMs and templates (second argument True), so an unknown
        ' identifier ends the clone before any script text is built.
        If vmToClone Is Nothing Then
            Return CloneCreateResults.Fail
        End If
        Dim psVmToClone As PSObject = TryCast(vmToClone.VEObject, PSObject)

        'PowerShell commands generation
        Dim psParamSetBuilder As New Text.StringBuilder
        ' Holds the network script for the VM branch; it is never executed in this method but
        ' added to psCommandLines and saved as a setting.
        Dim psParamSetBuilderVmNetwork As New Text.StringBuilder
        Dim psCommand As String
        ' Stays Nothing unless the VM branch has networks to set, which later decides whether a
        ' script is stored and which success event is reported.
        Dim psCommandLines As List(Of String) = Nothing
        ' Filled only by GeneratePSParams_NewSCVMTemplate in the template branch; in the VM branch
        ' it is still Nothing when passed to ExecuteCommand.
        Dim connInfoList As List(Of KeyValuePair(Of String, PSCredential)) = Nothing

        'Create VM template from the VM

        If vmToClone.IsTemplate Then
            '-------------------------------------------------------------------------
            'TEMPLATE CLONING
            '-------------------------------------------------------------------------

            Dim podTempHardwareProfileName As String
            Dim podTempHardwareProfileId As String
            Dim podTempHardwareProfileDescription As String
            Dim scvmmServerName As String
            Dim paramString As String

            'Get HWProfile from original template
            'Eventually it will be used to complete the temporary hardware profile
            If TypeOf vmToClone.HardwareProfile Is MSHHardwareProfile Then
                ' All template work sits inside this type check; for any other hardware profile
                ' type nothing is appended and the builder stays empty.
                Dim originalHWProfile As MSHHardwareProfile = DirectCast(vmToClone.HardwareProfile, MSHHardwareProfile)

                'Get the VMMServer
                If String.IsNullOrEmpty(originalHWProfile.VMMServer) Then
                    ' An empty server name on the profile falls back to the local machine, and
                    ' this name is passed to every generator below.
                    scvmmServerName = "localhost"
                Else
                    scvmmServerName = originalHWProfile.VMMServer
                End If

                'Create Temporary Hardware Profile
                podTempHardwareProfileId = Guid.NewGuid().ToString()
                ' The GUID suffix makes the name unique to this call, which the final
                ' Get-SCHardwareProfile name filter relies on to find and remove only this
                ' profile.
                podTempHardwareProfileName = "HardwareProfile" & podTempHardwareProfileId

                podTempHardwareProfileDescription = MSHResources.GetString("TemporaryHardwareProfileDescription")

                '------------------
                'Process each components of the original HWProfile
                '------------------

                'Add Virtual SCSI Adapters to Hardware Profile
                If Not originalHWProfile.VirtualSCSIAdapters Is Nothing Then
                    For Each vScsiAdapter As MSHVirtualScsiAdapter In originalHWProfile.VirtualSCSIAdapters
                        ' Every component generator receives podTempHardwareProfileId, tying each
                        ' component line to the temporary profile; all component lines are written
                        ' before the New-SCHardwareProfile line that uses the same identifier.
                        paramString = GeneratePSParams_NewVirtualSCSIAdapter(vScsiAdapter, podTempHardwareProfileId, scvmmServerName)
                        psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCVirtualScsiAdapter, paramString)
                        psParamSetBuilder.AppendLine()
                    Next
                End If

                'Add DVD Drives to Hardware Profile
                If Not originalHWProfile.VirtualDVDDrives Is Nothing Then
                    For Each vhwDVDDrive As MSHVirtualDVDDrive In originalHWProfile.VirtualDVDDrives
                        Dim templUnattendFilePath As String = Nothing
                        ' templUnattendFilePath is an output; when the generator sets it, that
                        ' text is written on its own line ahead of the drive command so it runs
                        ' first.
                        paramString = GeneratePSParams_NewSCVirtualDVDDrive(vhwDVDDrive, podTempHardwareProfileId, scvmmServerName, templUnattendFilePath)
                        If Not templUnattendFilePath Is Nothing Then
                            psParamSetBuilder.Append(templUnattendFilePath)
                            psParamSetBuilder.AppendLine()
                        End If
                        psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCVirtualDVDDrive, paramString)
                        psParamSetBuilder.AppendLine()
                    Next
                End If

                'Get Networks to clone
                Dim sourceVirtualNetworkAdapters As New List(Of VENetworkAdapter)
                ' Adapters come either from the source template (only entries that are
                ' VENetworkAdapter) or from the caller's NetworkAdapterOptions. When
                ' UseSameNetworksAsSource is False and Networks is empty, this list stays empty
                ' and no adapters are added.
                If Sources.UseSameNetworksAsSource Then
                    If Not vmToClone.NetworkAdapter Is Nothing Then
                        For Each netAdapter As WinCommonLib.Networking.NetworkAdapter In vmToClone.NetworkAdapter.Values
                            If TypeOf netAdapter Is VENetworkAdapter Then
                                Dim vNetworkAdapter As VENetworkAdapter = DirectCast(netAdapter, VENetworkAdapter)
                                sourceVirtualNetworkAdapters.Add(vNetworkAdapter)
                            End If
                        Next
                    End If
                Else
                    If Not Sources.Networks Is Nothing AndAlso Sources.Networks.Count > 0 Then
                        For Each newNetAdapter As NetworkAdapterOptions In Sources.Networks.Values
                            ' Each caller option is wrapped in a VENetworkAdapter so both sources
                            ' feed the same generator and the same type split further down.
                            Dim vNetworkAdapter As New VENetworkAdapter(newNetAdapter)
                            sourceVirtualNetworkAdapters.Add(vNetworkAdapter)
                        Next
                    End If
                End If

                'Add virtual network adapters to Hardware Profile

                For Each vNetworkAdapter As VENetworkAdapter In sourceVirtualNetworkAdapters
                    Dim templUnattendFilePath As String = Nothing
                    Dim templUnattendFileParams As String = Nothing
                    ' Both outputs are optional; when set, the params text is written before the
                    ' path text, and both precede the adapter command itself.
                    paramString = GeneratePSParams_NewSCVirtualNetworkAdapter(vNetworkAdapter, podTempHardwareProfileId, scvmmServerName, templUnattendFilePath, templUnattendFileParams)
                    If Not String.IsNullOrEmpty(templUnattendFileParams) Then
                        psParamSetBuilder.Append(templUnattendFileParams)
                        psParamSetBuilder.AppendLine()
                    End If
                    If Not String.IsNullOrEmpty(templUnattendFilePath) Then
                        psParamSetBuilder.Append(templUnattendFilePath)
                        psParamSetBuilder.AppendLine()
                    End If
                    psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCVirtualNetworkAdapter, paramString)
                    psParamSetBuilder.AppendLine()
                Next

                'Add COM Ports to Hardware Profile
                If Not originalHWProfile.VirtualCOMPorts Is Nothing Then
                    For Each vhwVirtualCOMPort As MSHVirtualCOMPort In originalHWProfile.VirtualCOMPorts
                        paramString = GeneratePSParams_SetSCVirtualCOMPort(vhwVirtualCOMPort, podTempHardwareProfileId, scvmmServerName)
                        psParamSetBuilder.AppendFormat(My.Resources.PSSC_Set_SCVirtualCOMPort, paramString)
                        psParamSetBuilder.AppendLine()
                    Next
                End If

                'Add Floppy Drive to Hardware Profile
                If Not originalHWProfile.VirtualFloppyDrive Is Nothing Then
                    ' The profile holds a single floppy drive rather than a collection, so there
                    ' is no loop here.
                    Dim vhwVirtualFloppyDrive As MSHVirtualFloppyDrive = originalHWProfile.VirtualFloppyDrive
                    Dim templUnattendFilePath As String = Nothing
                    paramString = GeneratePSParams_SetSCVirtualFloppyDrive(vhwVirtualFloppyDrive, podTempHardwareProfileId, scvmmServerName, templUnattendFilePath)
                    If Not String.IsNullOrEmpty(templUnattendFilePath) Then
                        psParamSetBuilder.Append(templUnattendFilePath)
                        psParamSetBuilder.AppendLine()
                    End If
                    psParamSetBuilder.AppendFormat(My.Resources.PSSC_Set_SCVirtualFloppyDrive, paramString)
                    psParamSetBuilder.AppendLine()
                End If

                'Create temporary Hardware Profile with Basic Info
                Dim unattendFilePath As String = Nothing
                Dim unattendFileParams As String = Nothing
                ' The profile command carries the original profile's settings under the temporary
                ' name, description and identifier. Here its unattend path is written before its
                ' params, the reverse of the adapter order above.
                paramString = GeneratePSParams_NewSCHardwareProfile(originalHWProfile, podTempHardwareProfileName, podTempHardwareProfileDescription, podTempHardwareProfileId, scvmmServerName, unattendFilePath, unattendFileParams)
                If Not String.IsNullOrEmpty(unattendFilePath) Then
                    psParamSetBuilder.Append(unattendFilePath)
                    psParamSetBuilder.AppendLine()
                End If
                If Not String.IsNullOrEmpty(unattendFileParams) Then
                    psParamSetBuilder.Append(unattendFileParams)
                    psParamSetBuilder.AppendLine()
                End If
                psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCHardwareProfile, paramString)
                psParamSetBuilder.AppendLine()

                'Create temporary VMTemplate
                Dim podTempVMTemplateIdentifier As String = Guid.NewGuid().ToString()
                ' Unique per call like the profile name; New-SCVMConfiguration later looks the
                ' template up by this name.
                Dim podTempVMTemplateName As String = "Temporary Template" & podTempVMTemplateIdentifier

                Dim podTempVMTemplateDescription As String = MSHResources.GetString("TemporaryTemplateDescription")

                'Guest customization
                Dim guestCustomizationProps As GuestCustomization.GuestCustomizationProperties = Nothing
                ' Guest OS customization is forwarded only when the caller asked for it; otherwise
                ' Nothing goes to the template generator.
                If Sources.GuestCustomizationCustomizeGuestOS Then
                    guestCustomizationProps = Sources.GuestCustomizationProperties
                End If

                'Define template settings
                Dim templateUnattendFilePaths2 As List(Of String) = Nothing
                ' Besides the parameter text, this call fills two outputs: a list of unattend
                ' lines to write before New-SCVMTemplate, and the connection and credential list
                ' later passed to ExecuteCommand.
                Dim psParamVmTempalte As String = GeneratePSParams_NewSCVMTemplate(vmToClone, podTempHardwareProfileName, guestCustomizationProps, podTempVMTemplateName, podTempVMTemplateDescription, Sources.VMName, podTempVMTemplateIdentifier, scvmmServerName, templateUnattendFilePaths2, connInfoList)
                'Create unattend files
                If Not templateUnattendFilePaths2 Is Nothing AndAlso templateUnattendFilePaths2.Count > 0 Then
                    ' Each entry goes on its own line, in list order, so all of them run before
                    ' the template is created.
                    For Each unattendFileParams In templateUnattendFilePaths2
                        psParamSetBuilder.Append(unattendFileParams)
                        psParamSetBuilder.AppendLine()
                    Next
                End If

                'Create VM Template
                psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCVMTemplate, psParamVmTempalte)
                ' The template line follows the hardware profile line, since the template
                ' generator was given the temporary profile's name.
                psParamSetBuilder.AppendLine()

                'New-SCVMConfiguration
                Dim vmConfigStr As String = "$template"
                Dim vmConfigFileParams As String = Nothing
                ' An optional extra line returned through vmConfigFileParams is written before the
                ' configuration command.
                Dim paramVMConfiguration As String = GeneratePSParams_NewSCVMConfiguration(podTempVMTemplateName, vmConfigStr, Sources.VMName, scvmmServerName, vmConfigFileParams)
                If Not String.IsNullOrEmpty(vmConfigFileParams) Then
                    psParamSetBuilder.Append(vmConfigFileParams)
                    psParamSetBuilder.AppendLine()
                End If
                ' The configuration lands in $vmConfiguration, the variable every later Set,
                ' Update, VHD and New-SCVirtualMachine line of this branch refers to, so this line
                ' has to stay ahead of them.
                psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCVMConfigurationInVariable, "$vmConfiguration", paramVMConfiguration)
                psParamSetBuilder.AppendLine()

                'Set-SCVMConfiguration to change the VMHost and/or the path
                If Sources.Host IsNot Nothing AndAlso Not String.IsNullOrEmpty(Sources.Host.Identifier) Then
                    'Add VMHost entries
                    psParamSetBuilder.AppendFormat("$vmHost = Get-SCVMHost -ID ""{0}""", EscapePSDoubleQuotedString(Sources.Host.Identifier))
                    ' Host lines are written only for a target with an identifier.
                    ' EscapePSDoubleQuotedString keeps the ID from breaking out of its
                    ' double-quoted argument.
                    psParamSetBuilder.AppendLine()

                    'Overwrite VMConfiguration parameters
                    psParamSetBuilder.AppendFormat("Set-SCVMConfiguration -{0} $vmConfiguration -{1} $vmHost", "VMConfiguration", "VMHost")
                    psParamSetBuilder.AppendLine()

                    'Update the VMConfiguration
                    psParamSetBuilder.AppendFormat("Update-SCVMConfiguration -VMConfiguration $vmConfiguration")
                    ' Written after the host Set so the update acts on the retargeted
                    ' configuration, before the storage and VM lines below.
                    psParamSetBuilder.AppendLine()
                End If

                'Set-SCVMConfiguration to deploy the VM Configuration files
                If Not String.IsNullOrEmpty(Sources.SCVMMFilePath) Then
                    'Update VMConfiguration files
                    psParamSetBuilder.AppendFormat("Set-SCVMConfiguration -{0} $vmConfiguration -{1} ""{2}"" -{3} ${4}", _
                        "VMConfiguration", _
                        "VMLocation", EscapePSDoubleQuotedString(Sources.SCVMMFilePath), _
                        "PinVMLocation", Sources.SCVMMPinToPath)
                    ' String.Format renders the Boolean SCVMMPinToPath as True or False, so with
                    ' the $ prefix it becomes the PowerShell literal $True or $False.
                    psParamSetBuilder.AppendLine()

                    'Deploy the VHD files
                    If Not vmToClone.VirtualDisks Is Nothing Then
                        Dim vhdConfigParams As String = String.Empty
                        ' Built once and reused for every disk. Example: with SCVMMFilePath D:\VMs
                        ' and SCVMMPinToPath True it reads -VHDConfiguration $vhdConfiguration
                        ' -PinSourceLocation $False -DestinationLocation "D:\VMs"
                        ' -PinDestinationLocation $True -PinFileName $False -DeploymentOption
                        ' "UseNetwork".
                        vhdConfigParams &= String.Format(" -{0} {1}", "VHDConfiguration", "$vhdConfiguration")
                        vhdConfigParams &= String.Format(" -{0} $False", "PinSourceLocation")
                        'Set default values for PinDestinationLocation, PinFileName, DeploymentOption
                        vhdConfigParams &= String.Format(" -{0} ""{1}""", "DestinationLocation", EscapePSDoubleQuotedString(Sources.SCVMMFilePath))
                        vhdConfigParams &= String.Format(" -{0} ${1}", "PinDestinationLocation", Sources.SCVMMPinToPath)
                        vhdConfigParams &= String.Format(" -{0} $False", "PinFileName")
                        vhdConfigParams &= String.Format(" -{0} ""{1}""", "DeploymentOption", "UseNetwork")
                        '##Set the VHD deployment options
                        If vmToClone.VirtualDisks.Count = 1 Then
                            'Manage a single VHD
                            'Get VHDConfiguration
                            psParamSetBuilder.AppendFormat(My.Resources.PSSC_Get_SCVirtualHardDiskConfigurationInVariable, "$vhdConfiguration", " -VMConfiguration $vmConfiguration")
                            ' With one disk, the fetched configuration already sits in
                            ' $vhdConfiguration, the variable vhdConfigParams names.
                            psParamSetBuilder.AppendLine()
                            'Set VHDConfiguration
                            psParamSetBuilder.AppendFormat("Set-SCVirtualHardDiskConfiguration {0}", vhdConfigParams)
                            psParamSetBuilder.AppendLine()
                        ElseIf vmToClone.VirtualDisks.Count > 1 Then
                            'Manage multiple VHDs/VHDXs
                            'Get VHDConfiguration
                            psParamSetBuilder.AppendFormat(My.Resources.PSSC_Get_SCVirtualHardDiskConfigurationInVariable, "$vhdConfigurationArray", " -VMConfiguration $vmConfiguration")
                            ' With several disks, the configurations are fetched as an array and
                            ' each index from 0 to Count - 1 gets identical parameters, so every
                            ' disk goes to the same destination. Zero disks writes nothing.
                            psParamSetBuilder.AppendLine()

                            'Set VHDConfiguration
                            For i As Integer = 0 To vmToClone.VirtualDisks.Count - 1
                                'Get the VHDConfiguration from the array
                                psParamSetBuilder.AppendFormat("$vhdConfiguration = $vhdConfigurationArray[{0}]", i)
                                ' Rebinding $vhdConfiguration per index lets vhdConfigParams,
                                ' which names that variable, be reused unchanged.
                                psParamSetBuilder.AppendLine()

                                'Set VHDConfiguration
                                psParamSetBuilder.AppendFormat("Set-SCVirtualHardDiskConfiguration {0}", vhdConfigParams)
                                psParamSetBuilder.AppendLine()
                            Next
                        End If

                    End If
                End If

                'Manage Network Connections
                Dim syntheticNetAdapters As New List(Of VENetworkAdapter)
                Dim emulatedNetAdapters As New List(Of VENetworkAdapter)
                For Each adapter As VENetworkAdapter In sourceVirtualNetworkAdapters
                    ' Adapters are split by controller type, with vNIC_External handled as the
                    ' Emulated type. Adapters of any other type land in neither list and get no
                    ' Set step.
                    If adapter.NetWorkControllerType = NetworkControllerTypes.vNIC_Synthetic Then
                        syntheticNetAdapters.Add(adapter)
                    End If
                    If adapter.NetWorkControllerType = NetworkControllerTypes.vNIC_External Then
                        emulatedNetAdapters.Add(adapter)
                    End If
                Next
                'Manage Synthetic Network Connections
                If syntheticNetAdapters.Count = 1 Then
                    'There is only one NIC of this type
                    Dim vNetAdapterVariable As String = "$syntheticAdapter"
                    ' Doubled braces in AppendFormat come out as single braces, producing the
                    ' Where-Object script block.
                    psParamSetBuilder.AppendFormat("{0} = Get-SCVirtualNetworkAdapter -VMTemplate {1} | Where-Object {{$_.VirtualNetworkAdapterType -eq ""Synthetic""}}", vNetAdapterVariable, vmConfigStr)
                    psParamSetBuilder.AppendLine()
                    Dim unattendFilePath2 As String = Nothing
                    Dim unattendFileParams2 As String = Nothing
                    ' With exactly one adapter of this type, the filter result is used as is and
                    ' paired with the only list entry.
                    Dim vnaParams As String = GeneratePSParams_SetSCVirtualNetworkAdapter(vNetAdapterVariable, syntheticNetAdapters.Item(0), podTempVMTemplateIdentifier, scvmmServerName, unattendFilePath2, unattendFileParams2)
                    If Not String.IsNullOrEmpty(unattendFileParams2) Then
                        psParamSetBuilder.Append(unattendFileParams2)
                        psParamSetBuilder.AppendLine()
                    End If
                    If Not String.IsNullOrEmpty(unattendFilePath2) Then
                        psParamSetBuilder.Append(unattendFilePath2)
                        psParamSetBuilder.AppendLine()
                    End If
                    psParamSetBuilder.AppendFormat(My.Resources.PSSC_Set_SCVirtualNetworkAdapter, vnaParams)
                    psParamSetBuilder.AppendLine()
                ElseIf syntheticNetAdapters.Count > 1 Then
                    'There is more than one NIC on this array

                    'Grab Array
                    Dim vNetAdaptersArrayVariable As String = "$syntheticAdapters"
                    ' Sorting by SlotID fixes the array order, and list entry i is applied to
                    ' array element i, so the pairing is right only when the list order matches
                    ' slot order.
                    psParamSetBuilder.AppendFormat("{0} = Get-SCVirtualNetworkAdapter -VMTemplate {1} | Where-Object {{$_.VirtualNetworkAdapterType -eq ""Synthetic""}} | Sort-Object SlotID", vNetAdaptersArrayVariable, vmConfigStr)
                    psParamSetBuilder.AppendLine()

                    'Manage each NIC of the array
                    For i As Integer = 0 To syntheticNetAdapters.Count - 1
                        Dim unattendFilePath2 As String = Nothing
                        Dim unattendFileParams2 As String = Nothing
                        ' Example: for i = 1 the target passed to the generator is the expression
                        ' $syntheticAdapters[1].
                        Dim vnaParams As String = GeneratePSParams_SetSCVirtualNetworkAdapter(String.Format("{0}[{1}]", vNetAdaptersArrayVariable, i), syntheticNetAdapters.Item(i), podTempVMTemplateIdentifier, scvmmServerName, unattendFilePath2, unattendFileParams2)
                        If Not String.IsNullOrEmpty(unattendFileParams2) Then
                            psParamSetBuilder.Append(unattendFileParams2)
                            psParamSetBuilder.AppendLine()
                        End If
                        If Not String.IsNullOrEmpty(unattendFilePath2) Then
                            psParamSetBuilder.Append(unattendFilePath2)
                            psParamSetBuilder.AppendLine()
                        End If
                        psParamSetBuilder.AppendFormat(My.Resources.PSSC_Set_SCVirtualNetworkAdapter, vnaParams)
                        psParamSetBuilder.AppendLine()
                    Next
                End If
                'Manage Emulated Network Connections
                If emulatedNetAdapters.Count = 1 Then
                    'There is only one NIC of this type
                    Dim vNetAdapterVariable As String = "$emulatedAdapter"
                    ' Same steps as the synthetic case, filtered on the Emulated type and kept in
                    ' separate variables so both groups can coexist in one script.
                    psParamSetBuilder.AppendFormat("{0} = Get-SCVirtualNetworkAdapter -VMTemplate {1} | Where-Object {{$_.VirtualNetworkAdapterType -eq ""Emulated""}}", vNetAdapterVariable, vmConfigStr)
                    psParamSetBuilder.AppendLine()
                    Dim unattendFilePath2 As String = Nothing
                    Dim unattendFileParams2 As String = Nothing
                    Dim vnaParams As String = GeneratePSParams_SetSCVirtualNetworkAdapter(vNetAdapterVariable, emulatedNetAdapters.Item(0), podTempVMTemplateIdentifier, scvmmServerName, unattendFilePath2, unattendFileParams2)
                    If Not String.IsNullOrEmpty(unattendFileParams2) Then
                        psParamSetBuilder.Append(unattendFileParams2)
                        psParamSetBuilder.AppendLine()
                    End If
                    If Not String.IsNullOrEmpty(unattendFilePath2) Then
                        psParamSetBuilder.Append(unattendFilePath2)
                        psParamSetBuilder.AppendLine()
                    End If
                    psParamSetBuilder.AppendFormat(My.Resources.PSSC_Set_SCVirtualNetworkAdapter, vnaParams)
                    psParamSetBuilder.AppendLine()
                ElseIf emulatedNetAdapters.Count > 1 Then
                    'There is more than one NIC on this array

                    'Grab Array
                    Dim vNetAdaptersArrayVariable As String = "$emulatedAdapters"
                    ' Same SlotID ordering rule as for synthetic adapters: list entry i is applied
                    ' to array element i.
                    psParamSetBuilder.AppendFormat("{0} = Get-SCVirtualNetworkAdapter -VMTemplate {1} | Where-Object {{$_.VirtualNetworkAdapterType -eq ""Emulated""}} | Sort-Object SlotID", vNetAdaptersArrayVariable, vmConfigStr)
                    psParamSetBuilder.AppendLine()

                    'Manage each NIC of the array
                    For i As Integer = 0 To emulatedNetAdapters.Count - 1
                        Dim unattendFilePath2 As String = Nothing
                        Dim unattendFileParams2 As String = Nothing
                        Dim vnaParams As String = GeneratePSParams_SetSCVirtualNetworkAdapter(String.Format("{0}[{1}]", vNetAdaptersArrayVariable, i), emulatedNetAdapters.Item(i), podTempVMTemplateIdentifier, scvmmServerName, unattendFilePath2, unattendFileParams2)
                        If Not String.IsNullOrEmpty(unattendFileParams2) Then
                            psParamSetBuilder.Append(unattendFileParams2)
                            psParamSetBuilder.AppendLine()
                        End If
                        If Not String.IsNullOrEmpty(unattendFilePath2) Then
                            psParamSetBuilder.Append(unattendFilePath2)
                            psParamSetBuilder.AppendLine()
                        End If
                        psParamSetBuilder.AppendFormat(My.Resources.PSSC_Set_SCVirtualNetworkAdapter, vnaParams)
                        psParamSetBuilder.AppendLine()
                    Next
                End If

                'Create the VM
                Sources.SCVMMBlockDynamicOptimization = False
                ' These assignments overwrite the caller's Sources values, so after the call the
                ' object reflects the settings actually used.
                Sources.SCVMMStartAction = "NeverAutoTurnOnVM"
                Sources.SCVMMStopAction = "SaveVM"
                ' Creation is tagged with podTempVMTemplateIdentifier and uses the job variable
                ' name Job; PowerOn comes from the caller.
                Dim paramNewVM As String = GeneratePSParams_NewSCVirtualMachineFromVmConfiguration("$vmConfiguration", Sources.VMName, Sources.VMDescription, Sources.PowerOn, False, True, Sources.SCVMMBlockDynamicOptimization, Sources.SCVMMStartAction, Sources.SCVMMStopAction, Sources.SCVMMDelayStartSeconds, podTempVMTemplateIdentifier, "Job")
                psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCVirtualMachine, paramNewVM)
                psParamSetBuilder.AppendLine()
                ' A bare $Job line writes the job object to the output stream, where the task ID
                ' lookup after execution searches for an object whose ObjectType is Job.
                psParamSetBuilder.Append("$Job")
                psParamSetBuilder.AppendLine()

                'Delete the Temporary Hardware Profile
                'Make sure the HardwareProfile Name variable is not empty
                If Not String.IsNullOrEmpty(podTempHardwareProfileName) Then
                    ' Removal is written after VM creation and finds the profile by its unique
                    ' name, scoped to the VMM server when one is known.
                    Dim removeTempHardwareProfileCommand As String = "$temporaryHardwareProfile = Get-SCHardwareProfile"
                    If Not String.IsNullOrEmpty(scvmmServerName) Then
                        removeTempHardwareProfileCommand &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(scvmmServerName))
                    End If
                    removeTempHardwareProfileCommand &= String.Format(" | Where-Object {{$_.Name -eq ""{0}""}}", podTempHardwareProfileName)
                    psParamSetBuilder.Append(removeTempHardwareProfileCommand)
                    psParamSetBuilder.AppendLine()
                    psParamSetBuilder.Append("Remove-HardwareProfile -HardwareProfile $temporaryHardwareProfile")
                    psParamSetBuilder.AppendLine()
                End If
            End If

        Else
            '-------------------------------------------------------------------------
            'VM CLONING
            '-------------------------------------------------------------------------

            'Check VM Status
            If vmToClone.PowerStatus <> PowerState.PoweredOff Then
                ' Any power state other than PoweredOff stops the clone before a script is built.
                Return CloneCreateResults.VMIsPoweredOn
            End If

            'Select the Host or Library Server
            If Sources.Host IsNot Nothing AndAlso Not String.IsNullOrEmpty(Sources.Host.Identifier) Then
                'Create VM from VM
                If Sources.Host.MyType = VEStructureTypes.VMHost Then

                    ' The host and the source VM are looked up into variables with -ErrorAction
                    ' Stop, so a failed lookup ends the script instead of passing an empty
                    ' variable to New-SCVirtualMachine.
                    Dim hostVariableName As String = "$vmHost"
                    Dim vmToCloneVariableName As String = "$vmToClone"
                    'New-SCVirtualMachine with Source VM and Host
                    psParamSetBuilder.AppendFormat("{0} = Get-SCVMHost -ErrorAction {1} -ID ""{2}""", hostVariableName, "Stop", EscapePSDoubleQuotedString(Sources.Host.Identifier))
                    ' The optional name is added to the lookup alongside the ID.
                    If Not String.IsNullOrEmpty(Sources.Host.Name) Then
                        psParamSetBuilder.AppendFormat(" -ComputerName ""{0}""", EscapePSDoubleQuotedString(Sources.Host.Name))
                    End If
                    psParamSetBuilder.AppendLine()
                    psParamSetBuilder.AppendFormat("{0} = Get-SCVirtualMachine -ErrorAction {1} -ID ""{2}""", vmToCloneVariableName, "Stop", EscapePSDoubleQuotedString(vmToClone.Identifier))
                    If Not String.IsNullOrEmpty(vmToClone.Name) Then
                        psParamSetBuilder.AppendFormat(" -Name ""{0}""", EscapePSDoubleQuotedString(vmToClone.Name))
                    End If
                    psParamSetBuilder.AppendLine()
                    Sources.SCVMMStartAction = "NeverAutoTurnOnVM"
                    Sources.SCVMMStopAction = "SaveVM"
                    ' When networks are given, the clone is not started here. Power-on moves to
                    ' the saved script, which starts the VM after its adapters are replaced, and
                    ' only for a VMHost target.
                    Dim startAction As Boolean = False
                    'If no network was specified on the source, set StartAction cmdlt parameter as specified by the user
                    If Sources.Networks Is Nothing OrElse Sources.Networks.Count = 0 Then startAction = Sources.PowerOn
                    ' sCloneVHDTaskIdentifier is the task identifier for this command; the library
                    ' variant below uses the same one.
                    psCommand = GeneratePSParams_NewSCVirtualMachineFromVm(vmToCloneVariableName, hostVariableName, Sources.SCVMMFilePath, Sources.VMName, Sources.VMDescription, startAction, False, True, Sources.SCVMMStartAction, Sources.SCVMMStopAction, Sources.SCVMMDelayStartSeconds, sCloneVHDTaskIdentifier, "Job")
                    psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCVirtualMachine, psCommand)
                    psParamSetBuilder.AppendLine()
                    ' Echoed for the same Job lookup used after execution.
                    psParamSetBuilder.Append("$Job")
                    psParamSetBuilder.AppendLine()
                ElseIf Sources.Host.MyType = VEStructureTypes.LibraryServer Then
                    ' Mirrors the host branch but places the clone on a library server; a target
                    ' of any other structure type writes no creation command at all.
                    Dim libraryVariableName As String = "$libraryServer"
                    Dim vmToCloneVariableName As String = "$vmToClone"
                    'New-SCVirtualMachine with Source VM and LibraryServer
                    psParamSetBuilder.AppendFormat("{0} = Get-SCLibraryServer -ErrorAction {1} -ID ""{2}""", libraryVariableName, "Stop", EscapePSDoubleQuotedString(Sources.Host.Identifier))
                    If Not String.IsNullOrEmpty(Sources.Host.Name) Then
                        psParamSetBuilder.AppendFormat(" -ComputerName ""{0}""", EscapePSDoubleQuotedString(Sources.Host.Name))
                    End If
                    psParamSetBuilder.AppendLine()
                    psParamSetBuilder.AppendFormat("{0} = Get-SCVirtualMachine -ErrorAction {1} -ID ""{2}""", vmToCloneVariableName, "Stop", EscapePSDoubleQuotedString(vmToClone.Identifier))
                    If Not String.IsNullOrEmpty(vmToClone.Name) Then
                        psParamSetBuilder.AppendFormat(" -Name ""{0}""", EscapePSDoubleQuotedString(vmToClone.Name))
                    End If
                    psParamSetBuilder.AppendLine()
                    Sources.SCVMMStartAction = "NeverAutoTurnOnVM"
                    Sources.SCVMMStopAction = "SaveVM"
                    ' This generator takes no start flag; -StartVM is appended to the same command
                    ' line below when PowerOn is set and no networks are given.
                    psCommand = GeneratePSParams_NewSCVirtualMachineFromVmToLibrary(vmToCloneVariableName, libraryVariableName, Sources.SCVMMFilePath, Sources.VMName, Sources.VMDescription, False, True, Sources.SCVMMStartAction, Sources.SCVMMStopAction, Sources.SCVMMDelayStartSeconds, sCloneVHDTaskIdentifier, "Job", "Stop")
                    psParamSetBuilder.AppendFormat(My.Resources.PSSC_New_SCVirtualMachine, psCommand)

                    'Manage the start of the VM in case of no specified network
                    If Sources.Networks Is Nothing OrElse Sources.Networks.Count = 0 Then
                        If Sources.PowerOn Then
                            psParamSetBuilder.AppendFormat(" -{0}", "StartVM")
                        End If
                    End If
                    ' The line break comes after the optional -StartVM switch so the switch stays
                    ' part of the New-SCVirtualMachine command.
                    psParamSetBuilder.AppendLine()
                    psParamSetBuilder.Append("$Job")
                    psParamSetBuilder.AppendLine()
                End If
            End If

            'Manage networks
            '##Set the Template configuration for each network adapter.
            If (Not Sources.Networks Is Nothing) AndAlso Sources.Networks.Count > 0 Then
                ' Network changes go into a separate script: it removes all adapters of the new
                ' VM, creates one adapter per entry in Networks, then commits them.
                psCommandLines = New List(Of String)
                psParamSetBuilderVmNetwork.AppendLine(My.Resources.PSSC_Get_VM_ByID_In_Variable)
                ' sCloneVMTaskIdentifier fills the resource's placeholder and is also the JobGroup
                ' of every adapter line below, linking them to the final Set-SCVirtualMachine line
                ' that carries the same value.
                psParamSetBuilderVmNetwork.AppendFormat(My.Resources.PSSC_RemoveAll_VirtualNetworkAdapter_By_VM, sCloneVMTaskIdentifier)
                psParamSetBuilderVmNetwork.AppendLine()
                'Create the network adapters
                For Each newNetAdapter As NetworkAdapterOptions In Sources.Networks.Values
                    ' Example: a synthetic adapter with dynamic MAC and no network yields
                    ' -ErrorAction Stop -RunAsynchronously -JobGroup with the group ID, then
                    ' -MACAddressType "Dynamic" -Synthetic -NoConnection.
                    Dim paramString As String = String.Format(" -{0} {1}", "ErrorAction", "Stop")
                    paramString &= String.Format(" -{0}", "RunAsynchronously")
                    paramString &= String.Format(" -{0} ""{1}""", "JobGroup", sCloneVMTaskIdentifier)
                    ' A static MAC is used only when the flag is set and an address is present;
                    ' otherwise the adapter gets a dynamic MAC.
                    If (newNetAdapter.UseMACAddress AndAlso Not String.IsNullOrEmpty(newNetAdapter.MACAddress)) Then
                        'Static MAC
                        paramString &= String.Format(" -{0} ""{1}""", "MACAddressType", "Static")
                        paramString &= String.Format(" -{0} ""{1}""", "MACAddress", EscapePSDoubleQuotedString(newNetAdapter.MACAddress))
                    Else
                        'Dynamic MAC
                        paramString &= String.Format(" -{0} ""{1}""", "MACAddressType", "Dynamic")
                    End If

                    ' vNIC_External becomes an emulated adapter with dynamic IPv4 and IPv6
                    ' addressing; every other type is created as Synthetic.
                    If newNetAdapter.AdapterType = NetworkControllerTypes.vNIC_External Then
                        'Emulated
                        paramString &= String.Format(" -{0} ""{1}""", "IPv4AddressType", "Dynamic")
                        paramString &= String.Format(" -{0} ""{1}""", "IPv6AddressType", "Dynamic")
                    Else
                        'Synthetic
                        paramString &= String.Format(" -{0}", "Synthetic")
                    End If

                    ' All connected adapters reuse the single $vmNetwork variable, so each
                    ' network's Get line is written right before the adapter line that uses it.
                    If Not newNetAdapter.Network Is Nothing Then
                        Dim targetVMNetwork As VEStructureItem = newNetAdapter.Network
                        'Define the network
                        'Get VMNetwork
                        psParamSetBuilderVmNetwork.AppendFormat(My.Resources.PSSC_Get_VMNetworkByID_In_Variable, targetVMNetwork.Identifier)
                        psParamSetBuilderVmNetwork.AppendLine()
                        paramString &= String.Format(" -{0} {1}", "VMNetwork", "$vmNetwork")

                        'In Cloud mode, it is checked what is the SubnetVLan to use, based on what was stored in the configuration.
                        'For now, the code uses the first SubnetVLan of the LogicalNetwork, or of the first VMSubnet.

                        If Not targetVMNetwork.LogicalNetwork Is Nothing Then
                            'If the VM Network is a Logical Network
                            If Not targetVMNetwork.LogicalNetwork.SubnetVLans Is Nothing AndAlso targetVMNetwork.LogicalNetwork.SubnetVLans.Count > 0 Then
                                'If there is at least 1 SubnetVLan, then enable it on the target VM and use the first subnetvlan in the VM Network
                                Dim targetSubnetVLan As VESubnetVLan = targetVMNetwork.LogicalNetwork.SubnetVLans(0)
                                ' Only the first SubnetVLan of the logical network is used, and
                                ' its VLanID is written unquoted.
                                paramString &= String.Format(" -{0} {1}", "VLanEnabled", "$true")
                                paramString &= String.Format(" -{0} {1}", "VLanID", targetSubnetVLan.VLanID)
                            Else
                                'If no subnetvlan, then disable VLAN on the target VM
                                paramString &= String.Format(" -{0} {1}", "VLanEnabled", "$false")
                            End If

                        ElseIf Not targetVMNetwork.Subnets Is Nothing AndAlso targetVMNetwork.Subnets.Count > 0 Then
                            ' Without a logical network, the first subnet of the VM network is
                            ' looked up by name within $vmNetwork, and its first SubnetVLan
                            ' decides the VLAN. With neither, no VLAN parameters are added.
                            Dim targetVMSubnet As VEStructureItem = targetVMNetwork.Subnets.Values(0)
                            'Define the subnet
                            psParamSetBuilderVmNetwork.AppendFormat(My.Resources.PSSC_Get_VMSubnetByNameAndVMNetwork_In_Variable, targetVMSubnet.Name, "$vmNetwork")
                            psParamSetBuilderVmNetwork.AppendLine()
                            paramString &= String.Format(" -{0} {1}", "VMSubnet", "$vmSubnet")
                            If Not targetVMSubnet.SubnetVLans Is Nothing AndAlso targetVMSubnet.SubnetVLans.Count > 0 Then
                                Dim targetSubnetVLan As VESubnetVLan = targetVMSubnet.SubnetVLans(0)
                                paramString &= String.Format(" -{0} {1}", "VLanEnabled", "$true")
                                paramString &= String.Format(" -{0} ""{1}""", "VLanID", targetSubnetVLan.VLanID)
                            Else
                                paramString &= String.Format(" -{0} {1}", "VLanEnabled", "$false")
                            End If
                        End If
                        ' Network optimization and MAC spoofing are turned off for every connected
                        ' adapter.
                        paramString &= String.Format(" -{0} {1}", "EnableVMNetworkOptimization", "$false")
                        paramString &= String.Format(" -{0} {1}", "EnableMACAddressSpoofing", "$false")
                    Else
                        ' An entry without a network produces a disconnected adapter.
                        paramString &= String.Format(" -{0}", "NoConnection")
                    End If
                    psParamSetBuilderVmNetwork.AppendFormat(My.Resources.PSSC_New_SCVirtualNetworkAdapter, paramString)
                    psParamSetBuilderVmNetwork.AppendLine()
                Next

                ' The commit line comes after all adapter lines, since it carries the same job
                ' group.
                psParamSetBuilderVmNetwork.AppendFormat(My.Resources.PSSC_Set_SCVirtualMachine_By_VM, sCloneVMTaskIdentifier)
                psParamSetBuilderVmNetwork.AppendLine()
                ' Ends the script with the job object as its output.
                psParamSetBuilderVmNetwork.AppendLine("Return $Job")
                ' Saved as one entry; an optional start script may follow as a second entry.
                psCommandLines.Add(psParamSetBuilderVmNetwork.ToString())

                ' The start script is added only for a VMHost target with PowerOn set, matching
                ' the clone command above that was created without starting.
                If Sources.PowerOn AndAlso Sources.Host IsNot Nothing AndAlso Sources.Host.MyType = VEStructureTypes.VMHost Then
                    Dim sbStartProcess As New Text.StringBuilder
                    ' The text keeps a {0} placeholder in the -ID argument and doubled braces. It
                    ' only becomes valid PowerShell after a String.Format pass that fills {0} and
                    ' turns {{ and }} into single braces.
                    sbStartProcess.AppendLine("$vm = Get-SCVirtualMachine -ErrorAction Stop -ID ""{0}""")
                    ' The type test skips Start-VM when the lookup did not return a VM object.
                    sbStartProcess.AppendLine("if ($vm -is [Microsoft.SystemCenter.VirtualMachineManager.VM])")
                    sbStartProcess.AppendLine("{{")
                    sbStartProcess.AppendLine("    Start-VM -ErrorAction Stop -VM $vm -RunAsynchronously -JobVariable ""Job""")
                    sbStartProcess.AppendLine("    Return $Job")
                    sbStartProcess.AppendLine("}}")
                    ' Stored as the second script entry, after the network script.
                    psCommandLines.Add(sbStartProcess.ToString())
                End If
            End If
        End If


#Region "Execute Clone VM Command"

        ' A new connection is attempted only when the helper is missing or reports PowerShell
        ' unavailable; a failed connection returns before anything runs.
        If m_PowerShellHelper Is Nothing OrElse Not m_PowerShellHelper.IsPowerShellAvailable() Then
            If Not ConnectEnvironment() Then Return CloneCreateResults.CannotConnectToEnvironment
        End If

        'Execute the batch
        Dim psPostResultCollection As Collection(Of PSObject) = Nothing
        Dim exceptions As New List(Of System.Exception)
        Try
            ' The whole script runs as one batch. On failure the collection stays Nothing, so the
            ' task ID step below is skipped.
            psPostResultCollection = m_PowerShellHelper.ExecuteCommand(psParamSetBuilder.ToString(), connInfoList, False)
        Catch expMSH As MSHPowerShellInvocationException
            exceptions.Add(expMSH)
        Catch exp As System.Exception
            ' Other exceptions are wrapped with a readable SCVMM message, keeping the original as
            ' the inner exception.
            exceptions.Add(New System.Exception(Me.GetReadableSCVMMError(exp.Message), exp))
        End Try

        'Retrieve the task ID
        If Not psPostResultCollection Is Nothing AndAlso psPostResultCollection.Count > 0 Then
            Try

                ' Errors in this block, such as a missing ID property on the fallback object, are
                ' swallowed and leave CloneTaskIdentifier as it was. The fallback to the last
                ' object's ID applies only when the identifier is still empty after the loop.
                Dim psAsyncObject As PSObject, sTmpValue As String
                'PowerShell creates a job when the task is run asynchronously. 
                'In the field PSObject.Properties.Item("ObjectType").Value to "Job"
                'The task ID is PSObject.Properties.Item("ID").Value
                For Each psAsyncObject In psPostResultCollection
                    ' Reset per object so a value read from an earlier object cannot cause a false
                    ' match.
                    sTmpValue = Nothing
                    SetStringFromPSPropertyInfo(psAsyncObject.Properties("ObjectType"), sTmpValue)
                    If String.Equals(sTmpValue, "Job", System.StringComparison.InvariantCultureIgnoreCase) Then
                        ' Each Job object overwrites the identifier, so with several Job objects
                        ' the last one wins.
                        SetGuidStringFromPSPropertyInfo(psAsyncObject.Properties("ID"), CloneTaskIdentifier)
                    End If
                Next
                'If the task could not be found at the previous step the guess is on the last object of the result collection
                If String.IsNullOrEmpty(CloneTaskIdentifier) Then CloneTaskIdentifier = psPostResultCollection.Item(psPostResultCollection.Count - 1).Properties("ID").Value.ToString()
            Catch exp As System.Exception
                'Do not raise the exception
            End Try
        End If

        'If an exception was thrown by the main powershell command, Raise an exception if an error occurs
        If exceptions.Count > 0 Then
            ' A second collected exception, when present, is only logged as a warning; the first
            ' is rethrown, so no monitoring or script storage happens for a failed batch.
            If exceptions.Count = 2 Then vCCException.LogError(vCCExceptionType.warning, exceptions.Item(1), vCCExceptionSource.vVECloneHostClicked, MainResources.GetString("ErrorCloneVMOrTemplate"), False)
            Throw exceptions.Item(0)
        End If
#End Region

        'If the Clone NIC script could be executed
        If Not psPostResultCollection Is Nothing AndAlso Not String.IsNullOrEmpty(CloneTaskIdentifier) Then

            'If there is some script to execute run it
            Dim bCloneNicScriptPresent As Boolean = False
            ' A script is present only in the VM branch when networks were given.
            If Not psCommandLines Is Nothing AndAlso psCommandLines.Count > 0 Then
                bCloneNicScriptPresent = True
            End If

            'Store the clone NIC script
            If bCloneNicScriptPresent Then
                ' All entries are joined into one string by ListToString before storage.
                Dim sCloneNicScript As String = VELogicHelperClass.ListToString(Of String)(psCommandLines)

                'Write the script into the data store
                Using da As IDataAccess = VEDataAccessFactorySQL.GetInstance().GetDataAccess()
                    ' The script is stored under the tree node's vMSH validating-script setting,
                    ' attributed to the current user's full name; the description setting is
                    ' written as empty.
                    da.SetSetting(Sources.TreenodeItemID, VirtualEnvironmentType.vMSH, VESettings.vMSH_ValidatingScript, sCloneNicScript, vCCUser.GetUserIdentity().FullName)
                    da.SetSetting(Sources.TreenodeItemID, VirtualEnvironmentType.vMSH, VESettings.vMSH_ValidatingScriptDescription, String.Empty, vCCUser.GetUserIdentity().FullName)
                End Using
            End If

            'Monitor the Creation of the VM
            If VEConnector.s_bSendEvents Then
                ' Events and monitoring run only when event sending is enabled; the return value
                ' does not depend on it.
                VEConnector.EventCloneVMTaskIdentifier(CloneTaskIdentifier)
                Dim successEventType As TaskSuccessEvent = TaskSuccessEvent.Clone
                ' When a NIC script was stored, monitoring reports CloneNICScriptCreated instead
                ' of Clone on success.
                If bCloneNicScriptPresent Then successEventType = TaskSuccessEvent.CloneNICScriptCreated
                ' The tree node ID is passed twice, once as text and once as is, along with the
                ' new VM name and this environment.
                StartMonitoringJob(New TaskEntry(CloneTaskIdentifier, Sources.TreenodeItemID.ToString(), Sources.VMName, Sources.TreenodeItemID, Me.m_clsEnvironment, successEventType))
            End If
            ' Success here means a job ID was obtained, not that the clone has finished.
            Return CloneCreateResults.AllSucceeded
        End If
        ' Reached when the batch returned no output or no task ID could be derived from it.
        Return CloneCreateResults.CannotConnectToEnvironment

    End Function


#End Region

End Class
