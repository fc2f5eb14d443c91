''' <summary>
''' Holds string constants whose values copy their identifiers, one for each key of this group. The
''' class is Friend, so only its own assembly can use them, and the Const values are inlined there
''' at compile time. Many entries repeat the text of VMPropertyNames constants, such as CPUCount or
''' VirtualHardDisks, but the two classes are separate, so a change to one leaves the other as it
''' is.
''' </summary>
Friend Class VMTemplatePropertyNames

    Public Const AccessedTime As String = "AccessedTime"
    Public Const AddedTime As String = "AddedTime"
    Public Const Admin As String = "Admin"
    ''' <summary>
    ''' Admin, AdminPasswordHasValue and AdminPasswordRunAsAccount are three keys; the HasValue and
    ''' RunAsAccount endings are part of each string, and none of them holds a password itself.
    ''' </summary>
    Public Const AdminPasswordHasValue As String = "AdminPasswordHasValue"
    Public Const AdminPasswordRunAsAccount As String = "AdminPasswordRunAsAccount"
    Public Const ApplicationProfile As String = "ApplicationProfile"
    Public Const AutoLogonCount As String = "AutoLogonCount"
    Public Const AutoLogonCredential As String = "AutoLogonCredential"
    Public Const BootOrder As String = "BootOrder"
    Public Const CapabilityProfile As String = "CapabilityProfile"
    Public Const ComputerName As String = "ComputerName"
    ''' <summary>
    ''' ComputerTierTemplate differs in text from VMPropertyNames.ComputerTier, so the two never
    ''' match in a comparison.
    ''' </summary>
    Public Const ComputerTierTemplate As String = "ComputerTierTemplate"
    Public Const CostCenter As String = "CostCenter"
    Public Const CPUCount As String = "CPUCount"
    ''' <summary>
    ''' CPUCyclesLimitPercent and CPUCyclesReservePercent sit beside CPUMax and CPUReserve as
    ''' separate keys, and this class has no CPUUtilization constant.
    ''' </summary>
    Public Const CPUCyclesLimitPercent As String = "CPUCyclesLimitPercent"
    Public Const CPUCyclesReservePercent As String = "CPUCyclesReservePercent"
    Public Const CPUMax As String = "CPUMax"
    Public Const CPUPerVirtualNumaNodeMaximum As String = "CPUPerVirtualNumaNodeMaximum"
    Public Const CPUReserve As String = "CPUReserve"
    Public Const CPUType As String = "CPUType"
    Public Const CreationTime As String = "CreationTime"
    Public Const CustomProperties As String = "CustomProperties"
    Public Const Description As String = "Description"
    Public Const DiskIO As String = "DiskIO"
    Public Const DNSDomainName As String = "DNSDomainName"
    Public Const DomainAdmin As String = "DomainAdmin"
    ''' <summary>
    ''' DomainAdmin and DomainAdminPasswordHasValue are distinct strings; the HasValue suffix is
    ''' literal text here, as with AdminPasswordHasValue.
    ''' </summary>
    Public Const DomainAdminPasswordHasValue As String = "DomainAdminPasswordHasValue"
    Public Const DomainJoinOrganizationalUnit As String = "DomainJoinOrganizationalUnit"
    Public Const DynamicMemoryBufferPercentage As String = "DynamicMemoryBufferPercentage"
    Public Const DynamicMemoryEnabled As String = "DynamicMemoryEnabled"
    Public Const DynamicMemoryMaximumMB As String = "DynamicMemoryMaximumMB"
    Public Const DynamicMemoryMinimumMB As String = "DynamicMemoryMinimumMB"
    Public Const Enabled As String = "Enabled"
    Public Const ExpectedCPUUtilization As String = "ExpectedCPUUtilization"
    Public Const FirstBootDevice As String = "FirstBootDevice"
    Public Const FullName As String = "FullName"
    Public Const Generation As String = "Generation"
    Public Const GuiRunOnceCommands As String = "GuiRunOnceCommands"
    Public Const HasVMAdditions As String = "HasVMAdditions"
    Public Const ID As String = "ID"
    Public Const IsCustomizable As String = "IsCustomizable"
    Public Const IsDRProtectionRequired As String = "IsDRProtectionRequired"
    Public Const IsHighlyAvailable As String = "IsHighlyAvailable"
    ''' <summary>
    ''' JoinDomain, JoinDomainRunAsAccount and JoinWorkgroup are three independent keys with no
    ''' shared value.
    ''' </summary>
    Public Const JoinDomain As String = "JoinDomain"
    Public Const JoinDomainRunAsAccount As String = "JoinDomainRunAsAccount"
    Public Const JoinWorkgroup As String = "JoinWorkgroup"
    ''' <summary>
    ''' KeyFile and KeyString are separate keys from ProductKey and ProductKeyHasValue further down.
    ''' </summary>
    Public Const KeyFile As String = "KeyFile"
    Public Const KeyString As String = "KeyString"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    ''' <summary>
    ''' Has the same text as VMPropertyNames.Memory, but this class has no MemoryAssignedMB key.
    ''' </summary>
    Public Const Memory As String = "Memory"
    Public Const MemoryPerVirtualNumaNodeMaximumMB As String = "MemoryPerVirtualNumaNodeMaximumMB"
    Public Const MemoryWeight As String = "MemoryWeight"
    Public Const ModifiedTime As String = "ModifiedTime"
    Public Const MonitorMaximumCount As String = "MonitorMaximumCount"
    Public Const MonitorResolutionMaximum As String = "MonitorResolutionMaximum"
    Public Const MostRecentTask As String = "MostRecentTask"
    Public Const Name As String = "Name"
    Public Const NetworkUtilization As String = "NetworkUtilization"
    Public Const NumaIsolationRequired As String = "NumaIsolationRequired"
    Public Const NumLockEnabled As String = "NumLockEnabled"
    Public Const ObjectType As String = "ObjectType"
    Public Const OperatingSystem As String = "OperatingSystem"
    Public Const OrgName As String = "OrgName"
    Public Const OSType As String = "OSType"
    Public Const Owner As String = "Owner"
    Public Const PolicyID As String = "PolicyID"
    ''' <summary>
    ''' ProductKey and ProductKeyHasValue differ only by the HasValue ending and never compare
    ''' equal.
    ''' </summary>
    Public Const ProductKey As String = "ProductKey"
    Public Const ProductKeyHasValue As String = "ProductKeyHasValue"
    Public Const QuotaPoint As String = "QuotaPoint"
    Public Const RecoveryPointObjective As String = "RecoveryPointObjective"
    Public Const RelativeWeight As String = "RelativeWeight"
    Public Const SANCopyCapable As String = "SANCopyCapable"
    Public Const SANStatus As String = "SANStatus"
    Public Const SecureBootEnabled As String = "SecureBootEnabled"
    ''' <summary>
    ''' Carries the same text as the ServerConnection constants in the VM, network and subnet
    ''' classes, though each class declares its own copy.
    ''' </summary>
    Public Const ServerConnection As String = "ServerConnection"
    Public Const ServerFeatures As String = "ServerFeatures"
    Public Const ShareSCSIBus As String = "ShareSCSIBus"
    Public Const SQLProfile As String = "SQLProfile"
    Public Const Status As String = "Status"
    Public Const SysprepScript As String = "SysprepScript"
    Public Const Tag As String = "Tag"
    Public Const TimeZone As String = "TimeZone"
    ''' <summary>
    ''' Has no same-text counterpart in VMPropertyNames, which declares TotalSize instead, and the
    ''' two strings differ.
    ''' </summary>
    Public Const TotalVHDCapacity As String = "TotalVHDCapacity"
    Public Const UnattendSettings As String = "UnattendSettings"
    Public Const UndoDisksEnabled As String = "UndoDisksEnabled"
    Public Const UseHardwareAssistedVirtualization As String = "UseHardwareAssistedVirtualization"
    Public Const VirtualCOMPorts As String = "VirtualCOMPorts"
    Public Const VirtualDiskDrives As String = "VirtualDiskDrives"
    Public Const VirtualDVDDrives As String = "VirtualDVDDrives"
    Public Const VirtualFibreChannelAdapters As String = "VirtualFibreChannelAdapters"
    Public Const VirtualFloppyDrive As String = "VirtualFloppyDrive"
    Public Const VirtualHardDisks As String = "VirtualHardDisks"
    Public Const VirtualizationPlatform As String = "VirtualizationPlatform"
    Public Const VirtualNetworkAdapters As String = "VirtualNetworkAdapters"
    Public Const VirtualNumaNodesPerSocketMaximum As String = "VirtualNumaNodesPerSocketMaximum"
    Public Const VirtualSCSIAdapters As String = "VirtualSCSIAdapters"
    Public Const VirtualVideoAdapterEnabled As String = "VirtualVideoAdapterEnabled"
    ''' <summary>
    ''' VMAddition and HasVMAdditions are separate keys, one singular and one plural with a Has
    ''' prefix, so neither matches the other.
    ''' </summary>
    Public Const VMAddition As String = "VMAddition"

End Class
