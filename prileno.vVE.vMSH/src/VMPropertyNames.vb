''' <summary>
''' Lists string constants, each equal to its own identifier, and covers the largest set of keys
''' among these classes. The Friend modifier keeps the class visible only within its assembly, and
''' as Const fields the values are substituted into each use at compile time, so editing a string
''' here changes every caller in that assembly on the next build. Many names also occur with
''' identical text in VMTemplatePropertyNames and the network classes, but the constants are
''' independent, so changing one class leaves the others' strings untouched.
''' </summary>
Friend Class VMPropertyNames

	Public Const Accessibility As String = "Accessibility"
	Public Const AddedTime As String = "AddedTime"
	Public Const AllocatedGPU As String = "AllocatedGPU"
	Public Const AvailabilitySetNames As String = "AvailabilitySetNames"
	Public Const BackupEnabled As String = "BackupEnabled"
	Public Const BiosGuid As String = "BiosGuid"
	Public Const BootOrder As String = "BootOrder"
	Public Const CapabilityProfile As String = "CapabilityProfile"
	Public Const CapabilityProfileCompatibilityState As String = "CapabilityProfileCompatibilityState"
	Public Const CheckpointLocation As String = "CheckpointLocation"
       ''' <summary>
       ''' Cloud and CloudId hold different text, as do CloudVmRoleId and CloudVmRoleName, so none
       ''' of them can stand in for another in a string comparison.
       ''' </summary>
       Public Const Cloud As String = "Cloud"
	Public Const CloudId As String = "CloudId"
	Public Const CloudVmRoleId As String = "CloudVmRoleId"
	Public Const CloudVmRoleName As String = "CloudVmRoleName"
	Public Const ClusterNonPossibleOwner As String = "ClusterNonPossibleOwner"
	Public Const ClusterPreferredOwner As String = "ClusterPreferredOwner"
	Public Const ComplianceStatus As String = "ComplianceStatus"
	Public Const ComputerName As String = "ComputerName"
	''' <summary>
	''' ComputerNameString is a separate key from ComputerName; the String suffix is part of the
	''' stored text, and the constant applies no formatting of its own.
	''' </summary>
	Public Const ComputerNameString As String = "ComputerNameString"
	Public Const ComputerTier As String = "ComputerTier"
	Public Const ConnectToAddresses As String = "ConnectToAddresses"
	Public Const CostCenter As String = "CostCenter"
	''' <summary>
	''' The CPU-prefixed constants form one alphabetical block, while PerfCPUUtilization and
	''' ExpectedCPUUtilization sit elsewhere in the list and are different strings from
	''' CPUUtilization.
	''' </summary>
	Public Const CPUCount As String = "CPUCount"
	Public Const CPUMax As String = "CPUMax"
	Public Const CPUPerVirtualNumaNodeMaximum As String = "CPUPerVirtualNumaNodeMaximum"
	Public Const CPUReserve As String = "CPUReserve"
	Public Const CPUType As String = "CPUType"
	Public Const CPUUtilization As String = "CPUUtilization"
	Public Const CreationSource As String = "CreationSource"
	Public Const CreationTime As String = "CreationTime"
       ''' <summary>
       ''' CustomProperties and CustomProperty differ only by the plural ending, so an equality
       ''' check on one never matches the other.
       ''' </summary>
       Public Const CustomProperties As String = "CustomProperties"
       Public Const CustomProperty As String = "CustomProperty"
       Public Const DataExchangeEnabled As String = "DataExchangeEnabled"
	Public Const DelayStart As String = "DelayStart"
	Public Const DeploymentErrorInfo As String = "DeploymentErrorInfo"
	Public Const DeploymentState As String = "DeploymentState"
	Public Const Description As String = "Description"
	Public Const DiskIO As String = "DiskIO"
	Public Const DiskResources As String = "DiskResources"
	Public Const DRErrors As String = "DRErrors"
	Public Const DRState As String = "DRState"
	''' <summary>
	''' The six DynamicMemory constants share a prefix, and the MB ending on three of them is part
	''' of the text, for example "DynamicMemoryMaximumMB", not a unit added at run time.
	''' </summary>
	Public Const DynamicMemoryBufferPercentage As String = "DynamicMemoryBufferPercentage"
	Public Const DynamicMemoryDemandMB As String = "DynamicMemoryDemandMB"
	Public Const DynamicMemoryEnabled As String = "DynamicMemoryEnabled"
	Public Const DynamicMemoryMaximumMB As String = "DynamicMemoryMaximumMB"
	Public Const DynamicMemoryMinimumMB As String = "DynamicMemoryMinimumMB"
	Public Const DynamicMemoryStatus As String = "DynamicMemoryStatus"
	Public Const Enabled As String = "Enabled"
	Public Const ExcludeFromPRO As String = "ExcludeFromPRO"
	Public Const ExpectedCPUUtilization As String = "ExpectedCPUUtilization"
	Public Const FailedJobID As String = "FailedJobID"
	Public Const FirstBootDevice As String = "FirstBootDevice"
	Public Const Generation As String = "Generation"
	Public Const GrantedToList As String = "GrantedToList"
	''' <summary>
	''' HasDRError here and DRErrors above are separate keys, one singular and one plural, despite
	''' the shared word.
	''' </summary>
	Public Const HasDRError As String = "HasDRError"
	Public Const HasPassthroughDisk As String = "HasPassthroughDisk"
	Public Const HasSavedState As String = "HasSavedState"
	Public Const HasSharedStorage As String = "HasSharedStorage"
	Public Const HasVirtualFibreChannelAdapters As String = "HasVirtualFibreChannelAdapters"
	Public Const HasVMAdditions As String = "HasVMAdditions"
	Public Const HAVMPriority As String = "HAVMPriority"
	Public Const HeartbeatEnabled As String = "HeartbeatEnabled"
	Public Const HostGroupPath As String = "HostGroupPath"
	Public Const HostId As String = "HostId"
	Public Const HostName As String = "HostName"
	Public Const HostType As String = "HostType"
	''' <summary>
	''' ID, VMId and BiosGuid are three distinct strings, and nothing in this class links them.
	''' </summary>
	Public Const ID As String = "ID"
	Public Const IsDREnabled As String = "IsDREnabled"
	Public Const IsDRProtectionRequired As String = "IsDRProtectionRequired"
	Public Const IsFaultTolerant As String = "IsFaultTolerant"
	Public Const IsFullyCached As String = "IsFullyCached"
	Public Const IsHighlyAvailable As String = "IsHighlyAvailable"
	Public Const IsOrphaned As String = "IsOrphaned"
	Public Const IsPrimaryVM As String = "IsPrimaryVM"
	Public Const IsRecoveryVM As String = "IsRecoveryVM"
	Public Const IsTagEmpty As String = "IsTagEmpty"
	Public Const IsTestReplicaVM As String = "IsTestReplicaVM"
	Public Const IsUndergoingLiveMigration As String = "IsUndergoingLiveMigration"
	Public Const IsViewOnly As String = "IsViewOnly"
	Public Const LastReplicationTime As String = "LastReplicationTime"
	''' <summary>
	''' LastRestoredCheckpointID and LastRestoredVMCheckpoint are two keys with different text, not
	''' alternate spellings of one.
	''' </summary>
	Public Const LastRestoredCheckpointID As String = "LastRestoredCheckpointID"
	Public Const LastRestoredVMCheckpoint As String = "LastRestoredVMCheckpoint"
	Public Const LibraryGroup As String = "LibraryGroup"
       Public Const LibraryServer As String = "LibraryServer"
	Public Const LimitCPUForMigration As String = "LimitCPUForMigration"
	Public Const LimitCPUFunctionality As String = "LimitCPUFunctionality"
	Public Const LiveCloningEnabled As String = "LiveCloningEnabled"
	Public Const Location As String = "Location"
	Public Const MarkedAsTemplate As String = "MarkedAsTemplate"
	Public Const MarkedForDeletion As String = "MarkedForDeletion"
	''' <summary>
	''' Memory, MemoryAssignedMB and PerfMemory are three separate strings, and the MB ending is
	''' literal text.
	''' </summary>
	Public Const Memory As String = "Memory"
	Public Const MemoryAssignedMB As String = "MemoryAssignedMB"
	Public Const MemoryAvailablePercentage As String = "MemoryAvailablePercentage"
	Public Const MemoryPerVirtualNumaNodeMaximumMB As String = "MemoryPerVirtualNumaNodeMaximumMB"
	Public Const MemoryWeight As String = "MemoryWeight"
	Public Const ModifiedTime As String = "ModifiedTime"
	Public Const MonitorMaximumCount As String = "MonitorMaximumCount"
	Public Const MonitorResolutionMaximum As String = "MonitorResolutionMaximum"
	''' <summary>
	''' MostRecentTask, MostRecentTaskID, MostRecentTaskIfLocal and MostRecentTaskUIState differ
	''' only in suffix, and each compares unequal to the other three.
	''' </summary>
	Public Const MostRecentTask As String = "MostRecentTask"
	Public Const MostRecentTaskID As String = "MostRecentTaskID"
	Public Const MostRecentTaskIfLocal As String = "MostRecentTaskIfLocal"
	Public Const MostRecentTaskUIState As String = "MostRecentTaskUIState"
	Public Const Name As String = "Name"
	Public Const NetworkUtilization As String = "NetworkUtilization"
	Public Const NumaIsolationRequired As String = "NumaIsolationRequired"
	Public Const NumLockEnabled As String = "NumLockEnabled"
	Public Const ObjectType As String = "ObjectType"
	Public Const OperatingSystem As String = "OperatingSystem"
	Public Const OperatingSystemShutdownEnabled As String = "OperatingSystemShutdownEnabled"
	Public Const Owner As String = "Owner"
	Public Const OwnerIdentifier As String = "OwnerIdentifier"
	Public Const PassThroughDisks As String = "PassThroughDisks"
	''' <summary>
	''' Each Perf constant is its own key; PerfDiskBytesRead and PerfDiskBytesWrite, like the two
	''' network counterparts, differ only in the final word.
	''' </summary>
	Public Const PerfCPUUtilization As String = "PerfCPUUtilization"
	Public Const PerfDiskBytesRead As String = "PerfDiskBytesRead"
	Public Const PerfDiskBytesWrite As String = "PerfDiskBytesWrite"
	Public Const PerfMemory As String = "PerfMemory"
	Public Const PerfNetworkBytesRead As String = "PerfNetworkBytesRead"
	Public Const PerfNetworkBytesWrite As String = "PerfNetworkBytesWrite"
	Public Const ProtectionProvider As String = "ProtectionProvider"
	Public Const QuotaPoint As String = "QuotaPoint"
	Public Const RecoveryPointObjective As String = "RecoveryPointObjective"
	Public Const RefresherErrors As String = "RefresherErrors"
	Public Const RelativeWeight As String = "RelativeWeight"
	''' <summary>
	''' ReplicationGroup and ReplicationGroupId are distinct, and this Id uses a lowercase d while
	''' ID and UserRoleID use uppercase, so keep the exact spelling wherever comparisons are
	''' case-sensitive.
	''' </summary>
	Public Const ReplicationGroup As String = "ReplicationGroup"
	Public Const ReplicationGroupId As String = "ReplicationGroupId"
	Public Const ReplicationHealth As String = "ReplicationHealth"
	Public Const ReplicationMode As String = "ReplicationMode"
	Public Const ReplicationSetting As String = "ReplicationSetting"
	Public Const ReplicationState As String = "ReplicationState"
	Public Const ReplicationStatus As String = "ReplicationStatus"
	Public Const RunGuestAccount As String = "RunGuestAccount"
	Public Const SANStatus As String = "SANStatus"
	Public Const SCApplications As String = "SCApplications"
	Public Const SecureBootEnabled As String = "SecureBootEnabled"
	Public Const SelfServiceUserRole As String = "SelfServiceUserRole"
	Public Const ServerConnection As String = "ServerConnection"
	Public Const ServiceDeploymentErrorMessage As String = "ServiceDeploymentErrorMessage"
	Public Const ServicingWindows As String = "ServicingWindows"
	Public Const ShareSCSIBus As String = "ShareSCSIBus"
	Public Const SourceObjectType As String = "SourceObjectType"
	Public Const StartAction As String = "StartAction"
	''' <summary>
	''' Status and StatusString are separate keys, in the same way as ComputerName and
	''' ComputerNameString.
	''' </summary>
	Public Const Status As String = "Status"
	Public Const StatusString As String = "StatusString"
	Public Const StopAction As String = "StopAction"
	''' <summary>
	''' Tag and IsTagEmpty are separate strings, and neither constant stands for the other.
	''' </summary>
	Public Const Tag As String = "Tag"
	Public Const TieredPerfData As String = "TieredPerfData"
	Public Const TimeSynchronizationEnabled As String = "TimeSynchronizationEnabled"
	''' <summary>
	''' VMTemplatePropertyNames has no TotalSize constant, and its nearest-named key,
	''' TotalVHDCapacity, is different text.
	''' </summary>
	Public Const TotalSize As String = "TotalSize"
	Public Const UndoDisksEnabled As String = "UndoDisksEnabled"
	Public Const UnsupportedReason As String = "UnsupportedReason"
	Public Const UpgradeDomain As String = "UpgradeDomain"
	Public Const UseHardwareAssistedVirtualization As String = "UseHardwareAssistedVirtualization"
	Public Const UserRole As String = "UserRole"
	''' <summary>
	''' Matches VMNetworkPropertyNames.UserRoleID in text and casing but differs in case from
	''' VMMServerPropertyNames.UserRoleId.
	''' </summary>
	Public Const UserRoleID As String = "UserRoleID"
	Public Const VirtualCOMPorts As String = "VirtualCOMPorts"
	Public Const VirtualDiskDrives As String = "VirtualDiskDrives"
	Public Const VirtualDVDDrives As String = "VirtualDVDDrives"
	Public Const VirtualFibreChannelAdapters As String = "VirtualFibreChannelAdapters"
	Public Const VirtualFloppyDrive As String = "VirtualFloppyDrive"
	Public Const VirtualHardDisks As String = "VirtualHardDisks"
	Public Const VirtualizationPlatform As String = "VirtualizationPlatform"
	Public Const VirtualMachineState As String = "VirtualMachineState"
	Public Const VirtualNetworkAdapters As String = "VirtualNetworkAdapters"
	Public Const VirtualNumaNodesPerSocketMaximum As String = "VirtualNumaNodesPerSocketMaximum"
	Public Const VirtualSCSIAdapters As String = "VirtualSCSIAdapters"
	Public Const VirtualVideoAdapterEnabled As String = "VirtualVideoAdapterEnabled"
	Public Const VMAddition As String = "VMAddition"
	Public Const VMCheckpoints As String = "VMCheckpoints"
	''' <summary>
	''' VMConfigResource, VMResource and their Status and Group variants are all distinct strings
	''' that only share prefixes.
	''' </summary>
	Public Const VMConfigResource As String = "VMConfigResource"
	Public Const VMConfigResourceStatus As String = "VMConfigResourceStatus"
	Public Const VMCPath As String = "VMCPath"
	Public Const VMHost As String = "VMHost"
	Public Const VMId As String = "VMId"
	Public Const VMResource As String = "VMResource"
	Public Const VMResourceGroup As String = "VMResourceGroup"
	Public Const VMResourceStatus As String = "VMResourceStatus"

End Class
