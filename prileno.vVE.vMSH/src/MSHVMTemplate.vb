' Holds the settings of one virtual machine template as plain mutable members with no behaviour:
' hardware sizing, device collections, guest customization and management metadata. Most scalar
' settings are nullable, so Nothing can mark a value never set, distinct from zero or False.
' Device lists sit behind read-only properties over private fields, while other members are public
' fields or auto-properties any caller may assign. The string constants belong to the type and
' hold no per-template data.
Imports vCCAPI

Public Class MSHVMTemplate
    Public BootOrder As String()
    ''' <summary>
    ''' Being Const, this is shared by the type and fixed at compile time; its text equals its name,
    ''' so it stores no setting for an instance.
    ''' </summary>
    Public Const CapabilityProfile As String = "CapabilityProfile"
    ''' <summary>
    ''' Byte? limits the count to 0 through 255, or Nothing when unset.
    ''' </summary>
    Public CPUCount As Byte?
    Public CPUMax As Integer?
    Public CPUPerVirtualNumaNodeMaximum As Byte?
    Public CPUReserve As Integer?
    Public CPUType As String
    Public DiskIO As Integer?
    Public DynamicMemoryBufferPercentage As Integer?
    Public DynamicMemoryEnabled As Boolean?
    Public DynamicMemoryMaximumMB As Integer?
    Public DynamicMemoryMinimumMB As Integer?
    Public ExpectedCPUUtilization As Integer?
    Public FirstBootDevice As String
    Public Generation As Integer?
    Public HAVMPriority As UInteger?
    Public IsDRProtectionRequired As Boolean?
    Public IsHighlyAvailable As Boolean?
    Public Memory As Integer?
    Public MemoryPerVirtualNumaNodeMaximumMB As Integer?
    Public MemoryWeight As Integer?
    Public MonitorMaximumCount As Integer?
    Public MonitorResolutionMaximum As String
    Public NetworkUtilization As Integer?
    Public NumaIsolationRequired As Boolean?
    Public NumLockEnabled As Boolean?
    Public RecoveryPointObjective As Integer?
    Public RelativeWeight As Integer?
    Public SecureBootEnabled As Boolean?
    ''' <summary>
    ''' Until something assigns this field it is Nothing, and so is the property that returns it.
    ''' </summary>
    Private m_VirtualCOMPorts As List(Of MSHVirtualCOMPort)
    ''' <summary>
    ''' Read-only only blocks replacing the list; the getter returns the field's own list reference,
    ''' so a caller adding or removing ports changes this template's collection.
    ''' </summary>
    Public ReadOnly Property VirtualCOMPorts() As List(Of MSHVirtualCOMPort)
        Get
            Return m_VirtualCOMPorts
        End Get
    End Property
    Private m_VirtualDVDDrives As List(Of MSHVirtualDVDDrive)
    Public ReadOnly Property VirtualDVDDrives() As List(Of MSHVirtualDVDDrive)
        Get
            Return m_VirtualDVDDrives
        End Get
    End Property
    ''' <summary>
    ''' Unlike the device lists around it, this auto-property has a public setter, and its items are
    ''' typed Object, so callers must cast them.
    ''' </summary>
    Public Property VirtualFibreChannelAdapters() As List(Of Object)
    Private m_VirtualFloppyDrive As MSHVirtualFloppyDrive
    Public ReadOnly Property VirtualFloppyDrive() As MSHVirtualFloppyDrive
        Get
            Return m_VirtualFloppyDrive
        End Get
    End Property
    Private m_VirtualNetworkAdapters As List(Of VENetworkAdapter)
    Public ReadOnly Property VirtualNetworkAdapters() As List(Of VENetworkAdapter)
        Get
            Return m_VirtualNetworkAdapters
        End Get
    End Property
    Public Property VirtualNumaNodesPerSocketMaximum() As Byte?
    Private m_VirtualSCSIAdapters As List(Of MSHVirtualScsiAdapter)
    Public ReadOnly Property VirtualSCSIAdapters() As List(Of MSHVirtualScsiAdapter)
        Get
            Return m_VirtualSCSIAdapters
        End Get
    End Property
    Public VirtualVideoAdapterEnabled As Boolean?

#Region "Customization Setting"
    ''' <summary>
    ''' Like the other Const strings in this region, shared by the type and equal to its own name
    ''' rather than holding a credential.
    ''' </summary>
    Public Const Admin As String = "Admin"
    Public Const AdminPasswordHasValue As String = "AdminPasswordHasValue"
    Public Const AdminPasswordRunAsAccount As String = "AdminPasswordRunAsAccount"
    ''' <summary>
    ''' Non-nullable, unlike most settings: an unset count reads as 0, the same as an explicit 0.
    ''' </summary>
    Public Property AutoLogonCount() As UInteger
    Public Const AutoLogonCredential As String = "AutoLogonCredential"
    Public Property ComputerName() As String
    Public Property DNSDomainName() As String
    Public Const DomainAdmin As String = "DomainAdmin"
    ''' <summary>
    ''' A plain Boolean defaults to False, whereas ProductKeyHasValue is nullable and can also be
    ''' unset.
    ''' </summary>
    Public Property DomainAdminPasswordHasValue() As Boolean
    Public Property DomainJoinOrganizationalUnit As String
    Public Property FullName() As String
    Public Property GuiRunOnceCommands() As String()
    Public Property IsCustomizable() As Boolean?
    Public Const JoinDomain As String = "JoinDomain"
    Public Const JoinDomainRunAsAccount As String = "JoinDomainRunAsAccount"
    Public Property JoinWorkgroup() As String
    Public Property KeyFile() As String
    Public Property KeyString() As String
    Public Property OperatingSystem() As MSHOperatingSystem
    Public Property OrgName() As String
    Public Property OSType() As String
    Public Property ProductKey() As String
    Public Property ProductKeyHasValue As Boolean?
    Public Property ServerFeatures() As String()
    ''' <summary>
    ''' Defaults to 0 when never set, which nothing here tells apart from a deliberately chosen 0.
    ''' </summary>
    Public Property TimeZone() As Integer
    Public Property SysprepScript() As String
    ''' <summary>
    ''' Starts as Nothing, so callers must create the dictionary before adding entries, and Add
    ''' throws on a duplicate key.
    ''' </summary>
    Public Property UnattendSettings() As Dictionary(Of String, String)
#End Region

#Region "VMM Custom Properties"
    Public Property ApplicationProfile As String
    Public Property ComputerTierTemplate As String
    Public Property CostCenter As String
    Public Property CustomProperties As String()
    Public Property CustomProperty As Dictionary(Of String, String)
    Public Property Description As String
    Public Property HasVMAdditions As Boolean?
    Public Property ID As String
    Public Property Name As String
    Public Property Owner As String
    Public Property PolicyID As String
    Public Property QuotaPoint As String
    Public Property SANCopyCapable As Boolean?
    Public Property SANStatus As String
    Public Property ServerConnection As String
    Public Property ShareSCSIBus As Boolean?
    Public Property SQLProfile As Object
    Public Property Status As String
    Public Property Tag As String
    ''' <summary>
    ''' ULong cannot hold a negative capacity and reads 0 when unset.
    ''' </summary>
    Public Property TotalVHDCapacity As ULong
    Public Property UndoDisksEnabled As Boolean?
    Public Property UseHardwareAssistedVirtualization As Boolean?
    Public Property VirtualDiskDrives As Object
    Public Property VirtualHardDisks As List(Of MSHVirtualHardDisk)
    Public Property VirtualizationPlatform As String
    Public Property VMAddition As String
#End Region
End Class
