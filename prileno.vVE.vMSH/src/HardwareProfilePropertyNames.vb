''' -----------------------------------------------------------------------------
''' Project	 : vMSHLogic
''' Class	 : HardwareProfilePropertyNames
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Property names for HardwareProfileProxy
''' </summary>
''' -----------------------------------------------------------------------------
Public Class HardwareProfilePropertyNames
    ''' <summary>
    ''' Public class whose Const values are compiled into every referencing assembly, so a changed
    ''' string reaches other assemblies only when they are rebuilt; each value spells its own
    ''' identifier, and entries are in case-insensitive alphabetical order.
    ''' </summary>
    Public Const Accessibility As String = "Accessibility"
    Public Const AddedTime As String = "AddedTime"
    Public Const BootOrder As String = "BootOrder"
    ''' <summary>
    ''' CapabilityProfileCompatibilityState begins with the full text of CapabilityProfile, but the
    ''' compiler treats them as two unrelated constants.
    ''' </summary>
    Public Const CapabilityProfile As String = "CapabilityProfile"
    Public Const CapabilityProfileCompatibilityState As String = "CapabilityProfileCompatibilityState"
    Public Const CPUCount As String = "CPUCount"
    Public Const CPUMax As String = "CPUMax"
    Public Const CPUPerVirtualNumaNodeMaximum As String = "CPUPerVirtualNumaNodeMaximum"
    Public Const CPUReserve As String = "CPUReserve"
    Public Const CPUType As String = "CPUType"
    Public Const Description As String = "Description"
    Public Const DiskIO As String = "DiskIO"
    ''' <summary>
    ''' The four DynamicMemory names share a prefix and sort as BufferPercentage, Enabled,
    ''' MaximumMB, MinimumMB, one of the spots where alphabetical order happens to keep related
    ''' names together.
    ''' </summary>
    Public Const DynamicMemoryBufferPercentage As String = "DynamicMemoryBufferPercentage"
    Public Const DynamicMemoryEnabled As String = "DynamicMemoryEnabled"
    Public Const DynamicMemoryMaximumMB As String = "DynamicMemoryMaximumMB"
    Public Const DynamicMemoryMinimumMB As String = "DynamicMemoryMinimumMB"
    Public Const Enabled As String = "Enabled"
    Public Const ExpectedCPUUtilization As String = "ExpectedCPUUtilization"
    Public Const FirstBootDevice As String = "FirstBootDevice"
    Public Const Generation As String = "Generation"
    Public Const GrantedToList As String = "GrantedToList"
    ''' <summary>
    ''' HAVMPriority starts with four capitals but still sorts before ID, since case is ignored and
    ''' h precedes i.
    ''' </summary>
    Public Const HAVMPriority As String = "HAVMPriority"
    Public Const ID As String = "ID"
    Public Const IsDRProtectionRequired As String = "IsDRProtectionRequired"
    Public Const IsFullyCached As String = "IsFullyCached"
    Public Const IsHighlyAvailable As String = "IsHighlyAvailable"
    Public Const IsViewOnly As String = "IsViewOnly"
    Public Const LimitCPUForMigration As String = "LimitCPUForMigration"
    Public Const LimitCPUFunctionality As String = "LimitCPUFunctionality"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    Public Const Memory As String = "Memory"
    ''' <summary>
    ''' MemoryPerVirtualNumaNodeMaximumMB, CPUPerVirtualNumaNodeMaximum and
    ''' VirtualNumaNodesPerSocketMaximum are scattered by alphabetical order across the C, M and V
    ''' sections; only the memory one carries an MB suffix in its text.
    ''' </summary>
    Public Const MemoryPerVirtualNumaNodeMaximumMB As String = "MemoryPerVirtualNumaNodeMaximumMB"
    Public Const MemoryWeight As String = "MemoryWeight"
    Public Const ModifiedTime As String = "ModifiedTime"
    Public Const MonitorMaximumCount As String = "MonitorMaximumCount"
    Public Const MonitorResolutionMaximum As String = "MonitorResolutionMaximum"
    Public Const MostRecentTask As String = "MostRecentTask"
    Public Const MostRecentTaskIfLocal As String = "MostRecentTaskIfLocal"
    Public Const Name As String = "Name"
    Public Const NetworkUtilization As String = "NetworkUtilization"
    Public Const NumaIsolationRequired As String = "NumaIsolationRequired"
    Public Const NumLockEnabled As String = "NumLockEnabled"
    Public Const ObjectType As String = "ObjectType"
    Public Const Owner As String = "Owner"
    Public Const ProtectionProvider As String = "ProtectionProvider"
    Public Const RecoveryPointObjective As String = "RecoveryPointObjective"
    Public Const RelativeWeight As String = "RelativeWeight"
    Public Const ReplicationGroup As String = "ReplicationGroup"
    ''' <summary>
    ''' ReplicationGroupId ends in a lowercase d while UserRoleID and ID end in uppercase; the
    ''' string text keeps each casing exactly, so a case-sensitive comparison would treat Id and ID
    ''' as different.
    ''' </summary>
    Public Const ReplicationGroupId As String = "ReplicationGroupId"
    Public Const SecureBootEnabled As String = "SecureBootEnabled"
    Public Const ServerConnection As String = "ServerConnection"
    Public Const ShareSCSIBus As String = "ShareSCSIBus"
    Public Const UndoDisksEnabled As String = "UndoDisksEnabled"
    Public Const UserRole As String = "UserRole"
    Public Const UserRoleID As String = "UserRoleID"
    Public Const VirtualCOMPorts As String = "VirtualCOMPorts"
    Public Const VirtualDVDDrives As String = "VirtualDVDDrives"
    Public Const VirtualFibreChannelAdapters As String = "VirtualFibreChannelAdapters"
    Public Const VirtualFloppyDrive As String = "VirtualFloppyDrive"
    Public Const VirtualNetworkAdapters As String = "VirtualNetworkAdapters"
    Public Const VirtualNumaNodesPerSocketMaximum As String = "VirtualNumaNodesPerSocketMaximum"
    Public Const VirtualSCSIAdapters As String = "VirtualSCSIAdapters"
    Public Const VirtualVideoAdapterEnabled As String = "VirtualVideoAdapterEnabled"

    ''' <summary>
    ''' Explicit empty constructor; since every member is a Shared Const, an instance gives access
    ''' to nothing that the class name does not already provide.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
