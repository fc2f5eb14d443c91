Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("prileno.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property PSC_Get_VMHostRating() As String
            Get
                Return ResourceManager.GetString("PSC_Get_VMHostRating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_DiscardSavedState_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_DiscardSavedState_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_AllHosts() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_AllHosts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_AllHosts_Select_Sort() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_AllHosts_Select_Sort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_AllLibraryServers() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_AllLibraryServers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_AllLibraryShares() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_AllLibraryShares", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_AllOperatingSystems() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_AllOperatingSystems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_AllRunAsAccounts() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_AllRunAsAccounts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_COMPortsOfTemplate_ByName() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_COMPortsOfTemplate_ByName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_COMPortsOfVM_ByName() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_COMPortsOfVM_ByName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_CPUTypeByName_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_CPUTypeByName_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_DVDDrivesOfTemplate_ByName() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_DVDDrivesOfTemplate_ByName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_DVDDrivesOfVM_ByName() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_DVDDrivesOfVM_ByName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_HardwareProfile_By_Name() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_HardwareProfile_By_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_HardwareProfile_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_HardwareProfile_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Host_By_ID() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Host_By_ID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Host_By_ID_Select() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Host_By_ID_Select", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Host_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Host_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_LibraryServer_By_ID() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_LibraryServer_By_ID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_LogicalNetworkByID_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_LogicalNetworkByID_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_LogicalNetworksOfHost() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_LogicalNetworksOfHost", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_NetworkAdaptersOfTemplate_ByID() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_NetworkAdaptersOfTemplate_ByID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_NetworkAdaptersOfVM_ByID() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_NetworkAdaptersOfVM_ByID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_NicConfiguration_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_NicConfiguration_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_OS_fromTemplateVariable_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_OS_fromTemplateVariable_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_SCSIAdaptersOfTemplate_ByName() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_SCSIAdaptersOfTemplate_ByName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_SCSIAdaptersOfVM_ByName() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_SCSIAdaptersOfVM_ByName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_SCVirtualHardDiskConfigurationInVariable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_SCVirtualHardDiskConfigurationInVariable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_SubFoldersOfLibraryServer() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_SubFoldersOfLibraryServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_SubFoldersOfVMHost() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_SubFoldersOfVMHost", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Template_ByID() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Template_ByID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Template_ByID_Select() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Template_ByID_Select", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Template_ByName() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Template_ByName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Template_ByName_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Template_ByName_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Template_ByName_Select() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Template_ByName_Select", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_Template_Select() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_Template_Select", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VirtualHardDisk_by_TemplateID() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VirtualHardDisk_by_TemplateID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VirtualHardDisk_by_VMID() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VirtualHardDisk_by_VMID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VLANParam() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VLANParam", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VM_ByID() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VM_ByID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VM_ByID_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VM_ByID_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VM_ByID_Select() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VM_ByID_Select", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VM_ByName() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VM_ByName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VM_ByName_Select() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VM_ByName_Select", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VM_Select() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VM_Select", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VMHostVolume() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VMHostVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VMNetworkByID_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VMNetworkByID_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VMNetworkItemsAll() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VMNetworkItemsAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VMNetworkItemsOfHost() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VMNetworkItemsOfHost", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Get_VMSubnetByNameAndVMNetwork_In_Variable() As String
            Get
                Return ResourceManager.GetString("PSSC_Get_VMSubnetByNameAndVMNetwork_In_Variable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_IfJobStatusFailedElse() As String
            Get
                Return ResourceManager.GetString("PSSC_IfJobStatusFailedElse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_ImportModule() As String
            Get
                Return ResourceManager.GetString("PSSC_ImportModule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_DVDDrive() As String
            Get
                Return ResourceManager.GetString("PSSC_New_DVDDrive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_HardwareProfile() As String
            Get
                Return ResourceManager.GetString("PSSC_New_HardwareProfile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_NetworkAdapter_Connected() As String
            Get
                Return ResourceManager.GetString("PSSC_New_NetworkAdapter_Connected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_NetworkAdapter_Header() As String
            Get
                Return ResourceManager.GetString("PSSC_New_NetworkAdapter_Header", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_NetworkAdapter_HyperV() As String
            Get
                Return ResourceManager.GetString("PSSC_New_NetworkAdapter_HyperV", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_NetworkAdapter_HyperVLegacy() As String
            Get
                Return ResourceManager.GetString("PSSC_New_NetworkAdapter_HyperVLegacy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_NetworkAdapter_LogicalNetwork() As String
            Get
                Return ResourceManager.GetString("PSSC_New_NetworkAdapter_LogicalNetwork", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_NetworkAdapter_NotConnected() As String
            Get
                Return ResourceManager.GetString("PSSC_New_NetworkAdapter_NotConnected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_SCHardwareProfile() As String
            Get
                Return ResourceManager.GetString("PSSC_New_SCHardwareProfile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_SCSIAdapter() As String
            Get
                Return ResourceManager.GetString("PSSC_New_SCSIAdapter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_SCVirtualDVDDrive() As String
            Get
                Return ResourceManager.GetString("PSSC_New_SCVirtualDVDDrive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_SCVirtualMachine() As String
            Get
                Return ResourceManager.GetString("PSSC_New_SCVirtualMachine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_SCVirtualNetworkAdapter() As String
            Get
                Return ResourceManager.GetString("PSSC_New_SCVirtualNetworkAdapter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_SCVirtualScsiAdapter() As String
            Get
                Return ResourceManager.GetString("PSSC_New_SCVirtualScsiAdapter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_SCVMConfigurationInVariable() As String
            Get
                Return ResourceManager.GetString("PSSC_New_SCVMConfigurationInVariable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_SCVMTemplate() As String
            Get
                Return ResourceManager.GetString("PSSC_New_SCVMTemplate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_Template_NoSysprep() As String
            Get
                Return ResourceManager.GetString("PSSC_New_Template_NoSysprep", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_Template_WithSysprep() As String
            Get
                Return ResourceManager.GetString("PSSC_New_Template_WithSysprep", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_VirtualMachineFromTemplate() As String
            Get
                Return ResourceManager.GetString("PSSC_New_VirtualMachineFromTemplate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_VirtualMachineFromTemplateWithVMConfiguration() As String
            Get
                Return ResourceManager.GetString("PSSC_New_VirtualMachineFromTemplateWithVMConfiguration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_VirtualMachineFromVM() As String
            Get
                Return ResourceManager.GetString("PSSC_New_VirtualMachineFromVM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_New_VMConfiguration() As String
            Get
                Return ResourceManager.GetString("PSSC_New_VMConfiguration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Read_GuestInfo() As String
            Get
                Return ResourceManager.GetString("PSSC_Read_GuestInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Reboot_VM_ByID_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Reboot_VM_ByID_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Reboot_VM_ByName_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Reboot_VM_ByName_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Remove_HardwareProfile() As String
            Get
                Return ResourceManager.GetString("PSSC_Remove_HardwareProfile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Remove_Template() As String
            Get
                Return ResourceManager.GetString("PSSC_Remove_Template", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Remove_TemplateAsynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Remove_TemplateAsynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Remove_VirtualMachine() As String
            Get
                Return ResourceManager.GetString("PSSC_Remove_VirtualMachine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Remove_VirtualMachineAsynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Remove_VirtualMachineAsynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_RemoveAll_VirtualNetworkAdapter_By_VM() As String
            Get
                Return ResourceManager.GetString("PSSC_RemoveAll_VirtualNetworkAdapter_By_VM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Move_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Move_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Repair_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Repair_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Reset_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Reset_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Resume_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Resume_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_SaveState_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_SaveState_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_COMPort() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_COMPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_FloppyDrive() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_FloppyDrive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_SCVirtualCOMPort() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_SCVirtualCOMPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_SCVirtualFloppyDrive() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_SCVirtualFloppyDrive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_SCVirtualMachine_By_VM() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_SCVirtualMachine_By_VM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_SCVirtualNetworkAdapter() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_SCVirtualNetworkAdapter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_SCVirtualNetworkAdapter_By_VM_SlotID() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_SCVirtualNetworkAdapter_By_VM_SlotID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_SCVirtualNetworkAdapterConfiguration() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_SCVirtualNetworkAdapterConfiguration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Set_VMConfiguration() As String
            Get
                Return ResourceManager.GetString("PSSC_Set_VMConfiguration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Shutdown_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Shutdown_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Start_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Start_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Stop_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Stop_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Suspend_VM_Asynchron() As String
            Get
                Return ResourceManager.GetString("PSSC_Suspend_VM_Asynchron", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Update_VMConfiguration() As String
            Get
                Return ResourceManager.GetString("PSSC_Update_VMConfiguration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_WaitForJob_ByID() As String
            Get
                Return ResourceManager.GetString("PSSC_WaitForJob_ByID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PSSC_Write_Output_virtualMachineConfiguration() As String
            Get
                Return ResourceManager.GetString("PSSC_Write_Output_virtualMachineConfiguration", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
