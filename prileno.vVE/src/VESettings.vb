''' <summary>
''' Settings which are global for a environment
''' </summary>
Public Enum VESettings As Integer
  ''' <summary>
  ''' Each setting value is passed as a String through IDataAccess, so numeric settings travel as
  ''' text.
  ''' </summary>
  None = 0
  'Lowest Base Level 2 Item Identifier and settings (e.g. Authentication settings for (Virtual) Environment or host ID, Job ID, Tasks,...)
  EnvironmentNameAddress = 1
  EnvironmentAccountUsername = 2
  EnvironmentAccountPassword = 3
  EnvironmentPort = 4
  EnvironmentObjectType = 5
  EnvironmentObjectIdentifier = 6
  EnvironmentObjectEnvironmentID = 7
  'Template identifIer settings for templates, they are global for one VE
  'Templates, have principle have a parent child relationship to pools and sometimes not, that's an indicator that the settings should be on the same level
  '1xx = Template (VM) Settings 
  TemplateEnvironmentID = 101
  TemplateVMIdentifier = 102
  TemplateHostIdentifier = 103
  TemplateResourcePoolIdentifier = 104
  TemplateNetworkIdentifier = 105
  TemplateVMFolderIdentifier = 106
  TemplateClusterIdentifier = 107
  TemplateDatacenterIdentifier = 108
  TemplateDatastoreIdentifier = 109
  'Display Name
  '15x = Template (VM) Settings Names
  TemplateVMName = 151
  ''' <summary>
  ''' Name codes are not identifier plus a fixed offset: host is 103 and 152, environment 101 and
  ''' 159.
  ''' </summary>
  TemplateHostName = 152
  TemplateResourcePoolName = 153
  TemplateNetworkName = 154
  TemplateVMFolderName = 155
  TemplateClusterName = 156
  TemplateDatacenterName = 157
  TemplateDatastoreName = 158
  TemplateEnvironmentName = 159
  'Other
  TemplatePowerOnByCreate = 160
  TemplateHardDiskFormatID = 161
  TemplateHardDiskFormatTitle = 162
  TemplateEnableWakeOnLan = 163
  TemplateUseMACAddress = 164
  ''' <summary>
  ''' Clone controller slots 165 to 168 are separate from the create slots 1028 to 1031.
  ''' </summary>
  CloneTemplateNetworkController1 = 165
  CloneTemplateNetworkController2 = 166
  CloneTemplateNetworkController3 = 167
  CloneTemplateNetworkController4 = 168
  'xxx SCVMM Specials
  SCVMMStoreInLibrary = 180
  SCVMMFilePath = 181
  SCVMMAddPathToList = 182
  SCVMMPinToPath = 183
  'Special used for Client Server functions (on the same level)
  'Used for Views in the Cloud Client Server architecture (same level)
  '2xx = ...
  'Notably: VE settings can be specified directly on client objects
  ClientServerEnvironmentID = 201
  ClientServerVMIdentifier = 202
  ClientServerCreateTaskID = 203
  ClientServerCreateTaskFollowUpScript = 204
  ClientServerCreateTaskFollowUpID = 205
  'Platform specials (for new StructureTypes that are are on the same object level)
  'Resource Store Settings
  '3xx = Resource Store
  ResourceStoreDatacenterIdentifier = 301


  ''' <summary>
  ''' Create settings run from 1001 to 1047; up to 1014 each name code is its identifier plus one,
  ''' e.g. datastore 1013 and 1014.
  ''' </summary>
  CreateTemplateEnvironmentID = 1001 'Int; Required
  CreateTemplateEnvironmentName = 1002
  CreateTemplateHostIdentifier = 1003
  CreateTemplateHostName = 1004
  CreateTemplateResourcePoolIdentifier = 1005 'Int; Required
  CreateTemplateResourcePoolName = 1006 'Required
  CreateTemplateVMFolderIdentifier = 1007
  CreateTemplateVMFolderName = 1008
  CreateTemplateClusterIdentifier = 1009
  CreateTemplateClusterName = 1010
  CreateTemplateDatacenterIdentifier = 1011
  CreateTemplateDatacenterName = 1012
  CreateTemplateDatastoreIdentifier = 1013 'Int; Required
  CreateTemplateDatastoreName = 1014 'Required

  CreateTemplateGuestType = 1015 '1 = MS Windows, #2 = Linux
  CreateTemplateGuestID = 1016 'specifies the guest OS for the virtual machine. See the enumeration VirtualMachineGuestOsIdentifier
  CreateTemplateAlternateGuestName = 1017 'Name of the guest OS (not supported officially by VMware)

  ''' <summary>
  ''' Codes 1018 to 1020 are obsolete; give new settings fresh numbers rather than reusing these.
  ''' </summary>
  x_CreateTemplateHardDiskFormat = 1018  'Obsolete option
  x_CreateTemplateClusterFaultTolerance = 1019  'Obsolete option; Only No fault tolerence
  x_CreateTemplateVirtualDiskCapacityInKB = 1020  'Obsolete; See DiskStore object instead


  CreateTemplateVirtualProcessors = 1021
  CreateTemplateMemoryinMB = 1022

  CreateTemplateSCSIControllerType = 1023 ' 0 = None, #1 = BusLogic Parallel, #2 = LSILogic Parallel, #3 = LSILogic Sas, #4 = VMware ParaVirtual
  CreateTemplateVirtualDiskOption = 1024

  CreateTemplatePowerOnAfterCreate = 1025
  CreateTemplateConvertToTemplateAfterCreate = 1026

  CreateTemplateUseDefaultNetworkController = 1027
  CreateTemplateNetworkController1 = 1028
  CreateTemplateNetworkController2 = 1029
  CreateTemplateNetworkController3 = 1030
  CreateTemplateNetworkController4 = 1031

  CreateTemplateIsCustomConfiguration = 1032
  CreateTemplatevQARouterName = 1033
  CreateTemplatevQARouterDBIndex = 1034
  CreateTemplateCreateDirectly = 1035
  CreateTemplateSettings = 1036
  CreateTemplateVideoRAMIsCustomized = 1037
  CreateTemplateVideoRAM = 1038
  CreateTemplateUseDefaultVideoCardSettings = 1039
  CreateTemplateAttachFloppy = 1040
  CreateTemplateCDRomType = 1041
  CreateTemplateAddSCSIController = 1042
  CreateTemplateDisk1 = 1043
  CreateTemplateDisk2 = 1044
  CreateTemplateDisk3 = 1045
  CreateTemplateDisk4 = 1046

  CreateTemplateClusterType = 1047
  CreateTemplateCoresPerSocket = 1048

  'Clone template settings added later
  CloneTemplateUseSameNetworksAsSource = 169
  TemplateVMType = 170
  TemplateClusterType = 171
  TemplateHostType = 172
  TemplateDatastoreType = 173
  SCVMMBlockDynamicOptimization = 184
  SCVMMStartAction = 185
  SCVMMStopAction = 186
  SCVMMDelayStartSeconds = 187
  ClientServerCreateTaskFollowUpDescription = 206
  '4xx = Guest OS customization
  GuestCustomizationAdmin = 401
  GuestCustomizationAdminCredentialTypeToUse = 402
  GuestCustomizationAdminPassword = 403
  GuestCustomizationAdminPasswordRunAsAccount = 404
  GuestCustomizationAdminPasswordRunAsAccountId = 405
  GuestCustomizationAlternateDNSServerAddress = 406
  GuestCustomizationAutoLogon = 407
  GuestCustomizationAutoLogonCredential = 408
  GuestCustomizationAutoLogonCredentialId = 409
  GuestCustomizationAutoLogonNumber = 410
  GuestCustomizationComputerName = 411
  GuestCustomizationComputerNamingMode = 412
  GuestCustomizationCustomizeGuestOS = 413
  GuestCustomizationDomainAdminName = 414
  GuestCustomizationDomainAdminPassword = 415
  GuestCustomizationDomainJoinOrganizationalUnit = 416
  GuestCustomizationDomainToJoin = 417
  GuestCustomizationGenerateNewComputerSid = 418
  GuestCustomizationIncludeServerLicenseMode = 419
  GuestCustomizationJoinDomainCredentialTypeToUse = 420
  GuestCustomizationJoinDomainRunAsAccount = 421
  GuestCustomizationJoinDomainRunAsAccountId = 422
  GuestCustomizationMaximumUserConnections = 423
  GuestCustomizationObtainDNSServerAddress = 424
  GuestCustomizationObtainIPAddress = 425
  GuestCustomizationOperatingSystem = 426
  GuestCustomizationOperatingSystemId = 427
  GuestCustomizationOsFamily = 428
  GuestCustomizationPreferredDNSServerAddress = 429
  GuestCustomizationProductKey = 430
  GuestCustomizationRegisteredOwnerName = 431
  GuestCustomizationRegisteredOwnerOrganization = 432
  GuestCustomizationRunOnceCommands = 433
  GuestCustomizationServerLicenseMode = 434
  GuestCustomizationSysprepScriptSharePath = 435
  GuestCustomizationTimeZone = 436
  GuestCustomizationUnattendSettings = 437
  GuestCustomizationUseProductKeyOffTemplate = 438
  GuestCustomizationWorkgroupToJoin = 439

  'other spellings of the same settings
  Address = EnvironmentNameAddress
  ServerAddress = EnvironmentNameAddress
  User = EnvironmentAccountUsername
  Username = EnvironmentAccountUsername
  Password = EnvironmentAccountPassword
  Port = EnvironmentPort
  PVSEnvironment = TemplateEnvironmentID
  KEY_ENV_LABEL = TemplateEnvironmentName
  VMTemplateID = TemplateVMIdentifier
  KEY_VM_LABEL = TemplateVMName
  AutoStart = TemplatePowerOnByCreate
  TemplateVirtualNetworkAdapter1Identifier = TemplateNetworkIdentifier
  TemplateVirtualNetworkAdapter1NetworkName = TemplateNetworkName
  CloneTemplateAllowMACAddress = TemplateUseMACAddress
  CloneTemplateEnableWakeOnLan = TemplateEnableWakeOnLan
  SCVMM_LibraryStore = SCVMMStoreInLibrary
  SCVMM_LibraryPath = SCVMMFilePath
  SCVMM_AddPath = SCVMMAddPathToList
  SCVMM_PinPathToHost = SCVMMPinToPath
  Environment = ClientServerEnvironmentID
  VMEnvironmentId = ClientServerEnvironmentID
  VirtualEnvironmentsId = ClientServerEnvironmentID
  VESetting_VirtualEnvironmentID = ClientServerEnvironmentID
  Parent_VM_ID = ClientServerVMIdentifier
  TaskId = ClientServerCreateTaskID
  TaskIdentifier = ClientServerCreateTaskID
  Tooling_TaskID = ClientServerCreateTaskID
  VESetting_RootTaskIdentifier = ClientServerCreateTaskID
  ssCloneVMTaskIdentifier = ClientServerCreateTaskID
  ssCloneVMFollowUpActionCommands = ClientServerCreateTaskFollowUpScript
  ssCloneVMFollowUpAction = ClientServerCreateTaskFollowUpID
  ssCloneVMFollowUpActionDescription = ClientServerCreateTaskFollowUpDescription
  vMSH_ValidatingScript = ClientServerCreateTaskFollowUpScript
  vMSH_ValidatingScriptDescription = ClientServerCreateTaskFollowUpDescription
  Copy_Params = CreateTemplateSettings
End Enum
