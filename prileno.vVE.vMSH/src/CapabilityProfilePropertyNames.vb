''' -----------------------------------------------------------------------------
''' Project	 : vMSHLogic
''' Class	 : CapabilityProfilePropertyNames
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Property names for CapabilityProfileProxy
''' </summary>
''' -----------------------------------------------------------------------------
Friend Class CapabilityProfilePropertyNames
    ''' <summary>
    ''' Every constant in this class is a String whose value spells its own identifier exactly, and
    ''' VB makes each Const implicitly Shared, so it is read as
    ''' CapabilityProfilePropertyNames.Accessibility without an instance. Because the class is
    ''' Friend, its Public constants can be reached only inside this assembly, so renaming a
    ''' constant or changing its text is caught by compiling this one project. The compiler checks
    ''' the identifier at each use but never the text inside the quotes, so a misspelt value
    ''' compiles silently.
    ''' </summary>
    Public Const Accessibility As String = "Accessibility"
    Public Const COM1PipeNameInitial As String = "COM1PipeNameInitial"
    Public Const COM1TextFileName As String = "COM1TextFileName"
    Public Const COM2PipeNameInitial As String = "COM2PipeNameInitial"
    Public Const COM2TextFileNameInitial As String = "COM2TextFileNameInitial"
    ''' <summary>
    ''' Several names ending in Value have a sibling ending in ValueCanChange, as
    ''' CPUCompatibilityModeValue does here, while others such as LogicalNetworkValue have none; the
    ''' two strings are independent, so adding a new Value entry does not create a CanChange
    ''' partner.
    ''' </summary>
    Public Const CPUCompatibilityModeValue As String = "CPUCompatibilityModeValue"
    Public Const CPUCompatibilityModeValueCanChange As String = "CPUCompatibilityModeValueCanChange"
    ''' <summary>
    ''' Many settings use a three-name group with the suffixes Initial, Maximum and Minimum, for
    ''' example CPUCountInitial, CPUCountMaximum and CPUCountMinimum; case-insensitive alphabetical
    ''' order lists them as Initial, Maximum, Minimum, which is why Minimum comes last rather than
    ''' beside Initial.
    ''' </summary>
    Public Const CPUCountInitial As String = "CPUCountInitial"
    Public Const CPUCountMaximum As String = "CPUCountMaximum"
    Public Const CPUCountMinimum As String = "CPUCountMinimum"
    ''' <summary>
    ''' The CPU priority names repeat that three-suffix group for four levels, Custom, High, Low and
    ''' Normal, giving twelve constants from CPUPriorityCustomInitial to CPUPriorityNormalMinimum;
    ''' the memory priority block further down repeats the same twelve with the Memory prefix.
    ''' </summary>
    Public Const CPUPriorityCustomInitial As String = "CPUPriorityCustomInitial"
    Public Const CPUPriorityCustomMaximum As String = "CPUPriorityCustomMaximum"
    Public Const CPUPriorityCustomMinimum As String = "CPUPriorityCustomMinimum"
    Public Const CPUPriorityHighInitial As String = "CPUPriorityHighInitial"
    Public Const CPUPriorityHighMaximum As String = "CPUPriorityHighMaximum"
    Public Const CPUPriorityHighMinimum As String = "CPUPriorityHighMinimum"
    Public Const CPUPriorityLowInitial As String = "CPUPriorityLowInitial"
    Public Const CPUPriorityLowMaximum As String = "CPUPriorityLowMaximum"
    Public Const CPUPriorityLowMinimum As String = "CPUPriorityLowMinimum"
    Public Const CPUPriorityNormalInitial As String = "CPUPriorityNormalInitial"
    Public Const CPUPriorityNormalMaximum As String = "CPUPriorityNormalMaximum"
    Public Const CPUPriorityNormalMinimum As String = "CPUPriorityNormalMinimum"
    ''' <summary>
    ''' Other settings use a pair of names ending in CanChange and Initial, as CreateNewDisk does
    ''' here; CanChange is listed first only because C sorts before I.
    ''' </summary>
    Public Const CreateNewDiskCanChange As String = "CreateNewDiskCanChange"
    Public Const CreateNewDiskInitial As String = "CreateNewDiskInitial"
    ''' <summary>
    ''' Description, Enabled, ID, IsFullyCached, IsViewOnly, MarkedForDeletion, Name, ObjectType and
    ''' ServerConnection also appear with identical text in other name classes in this project; each
    ''' class declares its own Const, so editing the text here changes only references made through
    ''' CapabilityProfilePropertyNames.
    ''' </summary>
    Public Const Description As String = "Description"
    Public Const DifferencingVirtualHardDiskValue As String = "DifferencingVirtualHardDiskValue"
    Public Const DifferencingVirtualHardDiskValueCanChange As String = "DifferencingVirtualHardDiskValueCanChange"
    Public Const DVDDriveChannelInitial As String = "DVDDriveChannelInitial"
    Public Const DVDDriveChannelMaximum As String = "DVDDriveChannelMaximum"
    Public Const DVDDriveChannelMinimum As String = "DVDDriveChannelMinimum"
    Public Const DVDImageFileInitial As String = "DVDImageFileInitial"
    Public Const DynamicMemoryValue As String = "DynamicMemoryValue"
    Public Const DynamicMemoryValueCanChange As String = "DynamicMemoryValueCanChange"
    Public Const DynamicVirtualHardDiskValue As String = "DynamicVirtualHardDiskValue"
    Public Const DynamicVirtualHardDiskValueCanChange As String = "DynamicVirtualHardDiskValueCanChange"
    ''' <summary>
    ''' Enabled sorts ahead of EnableNumLockCanChange because comparing without case puts d before
    ''' n; the whole list follows that case-insensitive alphabetical order, and an entry placed out
    ''' of order still compiles the same.
    ''' </summary>
    Public Const Enabled As String = "Enabled"
    Public Const EnableNumLockCanChange As String = "EnableNumLockCanChange"
    Public Const EnableNumLockInitial As String = "EnableNumLockInitial"
    ''' <summary>
    ''' ExistDiskStorageClassificationValue, like NewDiskStorageClassificationValue and
    ''' LogicalNetworkValue, has no CanChange partner, whereas nine of the twelve Value names in
    ''' this class do.
    ''' </summary>
    Public Const ExistDiskStorageClassificationValue As String = "ExistDiskStorageClassificationValue"
    Public Const ExistingDiskChannelInitial As String = "ExistingDiskChannelInitial"
    Public Const ExistingDiskChannelMaximum As String = "ExistingDiskChannelMaximum"
    Public Const ExistingDiskChannelMinimum As String = "ExistingDiskChannelMinimum"
    Public Const ExpectedCPUUtilizationInitial As String = "ExpectedCPUUtilizationInitial"
    Public Const ExpectedCPUUtilizationMaximum As String = "ExpectedCPUUtilizationMaximum"
    Public Const ExpectedCPUUtilizationMinimum As String = "ExpectedCPUUtilizationMinimum"
    Public Const FabricCapabilityType As String = "FabricCapabilityType"
    Public Const FixedVirtualHardDiskValue As String = "FixedVirtualHardDiskValue"
    Public Const FixedVirtualHardDiskValueCanChange As String = "FixedVirtualHardDiskValueCanChange"
    Public Const FloppyImageFileInitial As String = "FloppyImageFileInitial"
    ''' <summary>
    ''' VB identifiers ignore case, so a new constant named Id beside ID would fail to compile here,
    ''' even though the strings "Id" and "ID" differ.
    ''' </summary>
    Public Const ID As String = "ID"
    Public Const IsFullyCached As String = "IsFullyCached"
    Public Const IsViewOnly As String = "IsViewOnly"
    Public Const LogicalNetworkValue As String = "LogicalNetworkValue"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    Public Const MaximumHorizontalMonitorResolutionInitial As String = "MaximumHorizontalMonitorResolutionInitial"
    Public Const MaximumHorizontalMonitorResolutionMaximum As String = "MaximumHorizontalMonitorResolutionMaximum"
    Public Const MaximumHorizontalMonitorResolutionMinimum As String = "MaximumHorizontalMonitorResolutionMinimum"
    Public Const MaximumMemoryMBInitial As String = "MaximumMemoryMBInitial"
    Public Const MaximumMemoryMBMaximum As String = "MaximumMemoryMBMaximum"
    Public Const MaximumMemoryMBMinimum As String = "MaximumMemoryMBMinimum"
    Public Const MaximumMonitorCountInitial As String = "MaximumMonitorCountInitial"
    Public Const MaximumMonitorCountMaximum As String = "MaximumMonitorCountMaximum"
    Public Const MaximumMonitorCountMinimum As String = "MaximumMonitorCountMinimum"
    Public Const MaximumVerticalMonitorResolutionInitial As String = "MaximumVerticalMonitorResolutionInitial"
    Public Const MaximumVerticalMonitorResolutionMaximum As String = "MaximumVerticalMonitorResolutionMaximum"
    Public Const MaximumVerticalMonitorResolutionMinimum As String = "MaximumVerticalMonitorResolutionMinimum"
    Public Const MemoryAmountInitial As String = "MemoryAmountInitial"
    Public Const MemoryAmountMaximum As String = "MemoryAmountMaximum"
    Public Const MemoryAmountMinimum As String = "MemoryAmountMinimum"
    Public Const MemoryMBInitial As String = "MemoryMBInitial"
    Public Const MemoryMBMaximum As String = "MemoryMBMaximum"
    Public Const MemoryMBMinimum As String = "MemoryMBMinimum"
    Public Const MemoryPriorityCustomInitial As String = "MemoryPriorityCustomInitial"
    Public Const MemoryPriorityCustomMaximum As String = "MemoryPriorityCustomMaximum"
    Public Const MemoryPriorityCustomMinimum As String = "MemoryPriorityCustomMinimum"
    Public Const MemoryPriorityHighInitial As String = "MemoryPriorityHighInitial"
    Public Const MemoryPriorityHighMaximum As String = "MemoryPriorityHighMaximum"
    Public Const MemoryPriorityHighMinimum As String = "MemoryPriorityHighMinimum"
    Public Const MemoryPriorityLowInitial As String = "MemoryPriorityLowInitial"
    Public Const MemoryPriorityLowMaximum As String = "MemoryPriorityLowMaximum"
    Public Const MemoryPriorityLowMinimum As String = "MemoryPriorityLowMinimum"
    Public Const MemoryPriorityNormalInitial As String = "MemoryPriorityNormalInitial"
    Public Const MemoryPriorityNormalMaximum As String = "MemoryPriorityNormalMaximum"
    Public Const MemoryPriorityNormalMinimum As String = "MemoryPriorityNormalMinimum"
    Public Const Name As String = "Name"
    Public Const NetworkAdapterNameInitial As String = "NetworkAdapterNameInitial"
    Public Const NetworkOptimizationValue As String = "NetworkOptimizationValue"
    Public Const NetworkOptimizationValueCanChange As String = "NetworkOptimizationValueCanChange"
    Public Const NewDiskDriveChannelInitial As String = "NewDiskDriveChannelInitial"
    Public Const NewDiskDriveChannelMaximum As String = "NewDiskDriveChannelMaximum"
    Public Const NewDiskDriveChannelMinimum As String = "NewDiskDriveChannelMinimum"
    Public Const NewDiskFileNameInitial As String = "NewDiskFileNameInitial"
    Public Const NewDiskImageFileInitial As String = "NewDiskImageFileInitial"
    Public Const NewDiskStorageClassificationValue As String = "NewDiskStorageClassificationValue"
    Public Const ObjectType As String = "ObjectType"
    Public Const OSCompatibilityModeValue As String = "OSCompatibilityModeValue"
    Public Const OSCompatibilityModeValueCanChange As String = "OSCompatibilityModeValueCanChange"
    Public Const [ReadOnly] As String = "ReadOnly"
    Public Const SCSIAdapterCountInitial As String = "SCSIAdapterCountInitial"
    Public Const SCSIAdapterCountMaximum As String = "SCSIAdapterCountMaximum"
    Public Const SCSIAdapterCountMinimum As String = "SCSIAdapterCountMinimum"
    Public Const ServerConnection As String = "ServerConnection"
    Public Const SharedDVDImageFileValue As String = "SharedDVDImageFileValue"
    Public Const SharedDVDImageFileValueCanChange As String = "SharedDVDImageFileValueCanChange"
    ''' <summary>
    ''' The three StartAction options and the four StopAction options each use the CanChange/Initial
    ''' pair, giving six and eight constants respectively.
    ''' </summary>
    Public Const StartActionAlwaysStartCanChange As String = "StartActionAlwaysStartCanChange"
    Public Const StartActionAlwaysStartInitial As String = "StartActionAlwaysStartInitial"
    Public Const StartActionAutomaticallyStartIfRunningCanChange As String = "StartActionAutomaticallyStartIfRunningCanChange"
    Public Const StartActionAutomaticallyStartIfRunningInitial As String = "StartActionAutomaticallyStartIfRunningInitial"
    Public Const StartActionDoNothingCanChange As String = "StartActionDoNothingCanChange"
    Public Const StartActionDoNothingInitial As String = "StartActionDoNothingInitial"
    Public Const StartupDelaySecondsInitial As String = "StartupDelaySecondsInitial"
    Public Const StartupDelaySecondsMaximum As String = "StartupDelaySecondsMaximum"
    Public Const StartupDelaySecondsMinimum As String = "StartupDelaySecondsMinimum"
    ''' <summary>
    ''' StartupMemoryMB, MemoryMB, MaximumMemoryMB and MemoryAmount are four separate three-name
    ''' groups with close prefixes; choosing the wrong one still compiles, because only the
    ''' identifier is checked.
    ''' </summary>
    Public Const StartupMemoryMBInitial As String = "StartupMemoryMBInitial"
    Public Const StartupMemoryMBMaximum As String = "StartupMemoryMBMaximum"
    Public Const StartupMemoryMBMinimum As String = "StartupMemoryMBMinimum"
    Public Const StaticMACAddressInitial As String = "StaticMACAddressInitial"
    ''' <summary>
    ''' StaticMemory uses the CanChange/Initial pair, whereas DynamicMemory uses Value and
    ''' ValueCanChange; the two suffix schemes are separate strings, so each setting must be
    ''' referenced by its own exact constant.
    ''' </summary>
    Public Const StaticMemoryCanChange As String = "StaticMemoryCanChange"
    Public Const StaticMemoryInitial As String = "StaticMemoryInitial"
    Public Const StopActionDoNothingCanChange As String = "StopActionDoNothingCanChange"
    Public Const StopActionDoNothingInitial As String = "StopActionDoNothingInitial"
    Public Const StopActionSaveStateVMCanChange As String = "StopActionSaveStateVMCanChange"
    Public Const StopActionSaveStateVMInitial As String = "StopActionSaveStateVMInitial"
    Public Const StopActionShutdownVMCanChange As String = "StopActionShutdownVMCanChange"
    Public Const StopActionShutdownVMInitial As String = "StopActionShutdownVMInitial"
    Public Const StopActionTurnOffVMCanChange As String = "StopActionTurnOffVMCanChange"
    Public Const StopActionTurnOffVMInitial As String = "StopActionTurnOffVMInitial"
    Public Const TargetMemoryBufferPercentInitial As String = "TargetMemoryBufferPercentInitial"
    Public Const TargetMemoryBufferPercentMaximum As String = "TargetMemoryBufferPercentMaximum"
    Public Const TargetMemoryBufferPercentMinimum As String = "TargetMemoryBufferPercentMinimum"
    ''' <summary>
    ''' The four SCSI-related Use names, BusLogicParallel, LSILogicParallel, LSILogicSAS and
    ''' VMWareParavirtual, are spread through the Use section by alphabetical order rather than
    ''' grouped, each with its own CanChange/Initial pair.
    ''' </summary>
    Public Const UseBusLogicParallelSCSICanChange As String = "UseBusLogicParallelSCSICanChange"
    Public Const UseBusLogicParallelSCSIInitial As String = "UseBusLogicParallelSCSIInitial"
    ''' <summary>
    ''' COM1 has three Use options, plain, NamedPipe and TextFile, giving six CanChange/Initial
    ''' constants, and COM2 repeats the same six right after.
    ''' </summary>
    Public Const UseCOM1CanChange As String = "UseCOM1CanChange"
    Public Const UseCOM1Initial As String = "UseCOM1Initial"
    Public Const UseCOM1NamedPipeCanChange As String = "UseCOM1NamedPipeCanChange"
    Public Const UseCOM1NamedPipeInitial As String = "UseCOM1NamedPipeInitial"
    Public Const UseCOM1TextFileCanChange As String = "UseCOM1TextFileCanChange"
    Public Const UseCOM1TextFileInitial As String = "UseCOM1TextFileInitial"
    Public Const UseCOM2CanChange As String = "UseCOM2CanChange"
    Public Const UseCOM2Initial As String = "UseCOM2Initial"
    Public Const UseCOM2NamedPipeCanChange As String = "UseCOM2NamedPipeCanChange"
    Public Const UseCOM2NamedPipeInitial As String = "UseCOM2NamedPipeInitial"
    Public Const UseCOM2TextFileCanChange As String = "UseCOM2TextFileCanChange"
    Public Const UseCOM2TextFileInitial As String = "UseCOM2TextFileInitial"
    ''' <summary>
    ''' Dynamic and static addressing each have IPv4 and IPv6 names, four CanChange/Initial pairs in
    ''' all, split apart by alphabetical order.
    ''' </summary>
    Public Const UseDynamicIPv4CanChange As String = "UseDynamicIPv4CanChange"
    Public Const UseDynamicIPv4Initial As String = "UseDynamicIPv4Initial"
    Public Const UseDynamicIPv6CanChange As String = "UseDynamicIPv6CanChange"
    Public Const UseDynamicIPv6Initial As String = "UseDynamicIPv6Initial"
    Public Const UseEmulatedNetworkAdapterCanChange As String = "UseEmulatedNetworkAdapterCanChange"
    Public Const UseEmulatedNetworkAdapterInitial As String = "UseEmulatedNetworkAdapterInitial"
    Public Const UseExistingDiskForOperatingSystemCanChange As String = "UseExistingDiskForOperatingSystemCanChange"
    Public Const UseExistingDiskForOperatingSystemInitial As String = "UseExistingDiskForOperatingSystemInitial"
    Public Const UseExistingDiskImageFileCanChange As String = "UseExistingDiskImageFileCanChange"
    Public Const UseExistingDiskImageFileInitial As String = "UseExistingDiskImageFileInitial"
    Public Const UseExistingDVDImageFileCanChange As String = "UseExistingDVDImageFileCanChange"
    Public Const UseExistingDVDImageFileInitial As String = "UseExistingDVDImageFileInitial"
    Public Const UseExistingFloppyDriveCanChange As String = "UseExistingFloppyDriveCanChange"
    Public Const UseExistingFloppyDriveInitial As String = "UseExistingFloppyDriveInitial"
    Public Const UseExistingFloppyImageFileCanChange As String = "UseExistingFloppyImageFileCanChange"
    Public Const UseExistingFloppyImageFileInitial As String = "UseExistingFloppyImageFileInitial"
    Public Const UseExistingOrFirstAvailableDiskDriveChannelCanChange As String = "UseExistingOrFirstAvailableDiskDriveChannelCanChange"
    Public Const UseExistingOrFirstAvailableDiskDriveChannelInitial As String = "UseExistingOrFirstAvailableDiskDriveChannelInitial"
    Public Const UseExistingOrFirstAvailableDVDDriveChannelCanChange As String = "UseExistingOrFirstAvailableDVDDriveChannelCanChange"
    Public Const UseExistingOrFirstAvailableDVDDriveChannelInitial As String = "UseExistingOrFirstAvailableDVDDriveChannelInitial"
    Public Const UseFirstAvailableChannelForNewDiskCanChange As String = "UseFirstAvailableChannelForNewDiskCanChange"
    Public Const UseFirstAvailableChannelForNewDiskInitial As String = "UseFirstAvailableChannelForNewDiskInitial"
    Public Const UseForOperatingSystemCanChange As String = "UseForOperatingSystemCanChange"
    Public Const UseForOperatingSystemInitial As String = "UseForOperatingSystemInitial"
    Public Const UseLSILogicParallelSCSICanChange As String = "UseLSILogicParallelSCSICanChange"
    Public Const UseLSILogicParallelSCSIInitial As String = "UseLSILogicParallelSCSIInitial"
    Public Const UseLSILogicSASSCSICanChange As String = "UseLSILogicSASSCSICanChange"
    Public Const UseLSILogicSASSCSIInitial As String = "UseLSILogicSASSCSIInitial"
    Public Const UseMACSpoofingCanChange As String = "UseMACSpoofingCanChange"
    Public Const UseMACSpoofingInitial As String = "UseMACSpoofingInitial"
    Public Const UseNoMediaDVDDriveCanChange As String = "UseNoMediaDVDDriveCanChange"
    Public Const UseNoMediaDVDDriveInitial As String = "UseNoMediaDVDDriveInitial"
    Public Const UseNoMediaFloppyDriveCanChange As String = "UseNoMediaFloppyDriveCanChange"
    Public Const UseNoMediaFloppyDriveInitial As String = "UseNoMediaFloppyDriveInitial"
    Public Const UsePassthroughDiskCanChange As String = "UsePassthroughDiskCanChange"
    Public Const UsePassthroughDiskInitial As String = "UsePassthroughDiskInitial"
    Public Const UsePhysicalDVDDriveCanChange As String = "UsePhysicalDVDDriveCanChange"
    Public Const UsePhysicalDVDDriveInitial As String = "UsePhysicalDVDDriveInitial"
    Public Const UseStaticIPv4CanChange As String = "UseStaticIPv4CanChange"
    Public Const UseStaticIPv4Initial As String = "UseStaticIPv4Initial"
    Public Const UseStaticIPv6CanChange As String = "UseStaticIPv6CanChange"
    Public Const UseStaticIPv6Initial As String = "UseStaticIPv6Initial"
    Public Const UseStaticMACAddressCanChange As String = "UseStaticMACAddressCanChange"
    Public Const UseStaticMACAddressInitial As String = "UseStaticMACAddressInitial"
    Public Const UseSyntheticNetworkAdapterCanChange As String = "UseSyntheticNetworkAdapterCanChange"
    Public Const UseSyntheticNetworkAdapterInitial As String = "UseSyntheticNetworkAdapterInitial"
    Public Const UseVMWareParavirtualSCSICanChange As String = "UseVMWareParavirtualSCSICanChange"
    Public Const UseVMWareParavirtualSCSIInitial As String = "UseVMWareParavirtualSCSIInitial"
    Public Const VirtualDVDDriveCountInitial As String = "VirtualDVDDriveCountInitial"
    Public Const VirtualDVDDriveCountMaximum As String = "VirtualDVDDriveCountMaximum"
    Public Const VirtualDVDDriveCountMinimum As String = "VirtualDVDDriveCountMinimum"
    Public Const VirtualHardDiskCountInitial As String = "VirtualHardDiskCountInitial"
    Public Const VirtualHardDiskCountMaximum As String = "VirtualHardDiskCountMaximum"
    Public Const VirtualHardDiskCountMinimum As String = "VirtualHardDiskCountMinimum"
    Public Const VirtualHardDiskSizeMBInitial As String = "VirtualHardDiskSizeMBInitial"
    Public Const VirtualHardDiskSizeMBMaximum As String = "VirtualHardDiskSizeMBMaximum"
    Public Const VirtualHardDiskSizeMBMinimum As String = "VirtualHardDiskSizeMBMinimum"
    Public Const VirtualNetworkAdapterCountInitial As String = "VirtualNetworkAdapterCountInitial"
    Public Const VirtualNetworkAdapterCountMaximum As String = "VirtualNetworkAdapterCountMaximum"
    Public Const VirtualNetworkAdapterCountMinimum As String = "VirtualNetworkAdapterCountMinimum"
    ''' <summary>
    ''' VMHighlyAvailableValue sorts after the Virtual names because, ignoring case, m follows i at
    ''' the second letter.
    ''' </summary>
    Public Const VMHighlyAvailableValue As String = "VMHighlyAvailableValue"
    Public Const VMHighlyAvailableValueCanChange As String = "VMHighlyAvailableValueCanChange"

    ''' <summary>
    ''' An explicit public parameterless constructor with an empty body, the same one VB would
    ''' generate since no other constructor is declared; an instance holds no fields, and every
    ''' constant is still reached through the class name.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
