' Holds one hardware profile's settings as a plain data object with no behaviour of its own.
' Almost every setting is nullable, so "not set" stays distinct from 0 or False. Both constructors
' fill only Name and ID and leave every other setting unset. The COM port, DVD drive, network
' adapter and SCSI adapter lists are created with the object and cannot be replaced, so callers
' fill them in place. ServerConnection links the profile to an MSHVMMServer object.
Option Strict On
Option Explicit On

Public Class MSHHardwareProfile

    ''' <summary>
    ''' Array of boot device entries in boot order; it is Nothing until a caller assigns one, so
    ''' readers must check for Nothing first.
    ''' </summary>
    Public Property BootOrder() As String()
    Public Property CapabilityProfile() As String
    ''' <summary>
    ''' Byte? allows only 0 to 255; under Option Strict a wider value needs an explicit conversion,
    ''' and converting 256 throws an OverflowException.
    ''' </summary>
    Public Property CPUCount() As Byte?
    Public Property CPUMax() As Integer?
    Public Property CPUPerVirtualNumaNodeMaximum() As Byte?
    Public Property CPUReserve() As Integer?
    Public Property CPUType() As String
    Public Property Description() As String
    Public Property DiskIO() As Integer?
    Public Property DynamicMemoryBufferPercentage() As Integer?
    Public Property DynamicMemoryEnabled() As Boolean?
    Public Property DynamicMemoryMaximumMB() As Integer?
    Public Property DynamicMemoryMinimumMB() As Integer?
    Public Property ExpectedCPUUtilization() As Integer?
    Public Property FirstBootDevice() As String
    Public Property Generation() As Integer?
    Public Property HAVMPriority() As UInteger?
    Public Property ID() As String
    Public Property IsDRProtectionRequired() As Boolean?
    Public Property IsHighlyAvailable() As Boolean?
    Public Property LimitCPUForMigration() As Boolean?
    Public Property LimitCPUFunctionality() As Boolean?
    Public Property Memory() As Integer?
    Public Property MemoryPerVirtualNumaNodeMaximumMB() As Integer?
    Public Property MemoryWeight() As Integer?
    Public Property MonitorMaximumCount() As Integer?
    Public Property MonitorResolutionMaximum() As String
    Public Property Name() As String
    Public Property NetworkUtilization() As Integer?
    Public Property NumaIsolationRequired() As Boolean?
    Public Property NumLockEnabled() As Boolean?
    Public Property Owner() As String
    Public Property RecoveryPointObjective() As Integer?
    Public Property RelativeWeight() As Integer?
    Public Property SecureBootEnabled() As Boolean?
    Public Property ServerConnection() As MSHVMMServer
    Public Property UserRole() As String
    Public Property UserRoleID() As String
    ''' <summary>
    ''' A read-only auto-property with New is initialised before any constructor body runs, so this
    ''' list is never Nothing and the constructors need not touch it.
    ''' </summary>
    Public ReadOnly Property VirtualCOMPorts() As New List(Of MSHVirtualCOMPort)
    Public ReadOnly Property VirtualDVDDrives() As New List(Of MSHVirtualDVDDrive)
    ''' <summary>
    ''' Unlike the other adapter collections this one is settable, starts as Nothing and is typed
    ''' only as Object, so callers must assign a list before adding to it.
    ''' </summary>
    Public Property VirtualFibreChannelAdapters() As List(Of Object)
    Public Property VirtualFloppyDrive() As MSHVirtualFloppyDrive
    Public ReadOnly Property VirtualNetworkAdapters() As New List(Of VENetworkAdapter)
    Public Property VirtualNumaNodesPerSocketMaximum() As Byte?
    Public ReadOnly Property VirtualSCSIAdapters() As New List(Of MSHVirtualScsiAdapter)
    Public Property VirtualVideoAdapterEnabled() As Boolean?
    Public Property VMMServer() As String

    Public Sub New()
        ' Chains to the two-argument constructor, so Name and ID become empty strings rather than
        ' Nothing.
        Me.New(String.Empty, String.Empty)
    End Sub

    ''' <summary>
    ''' After Name and ID, every other settable property is set to Nothing. The read-only lists are
    ''' left out because their initialisers have already created them.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal id As String)
        Me.Name = name
        Me.ID = id
        Me.BootOrder = Nothing
        Me.CapabilityProfile = Nothing
        ' CType(Nothing, Byte?) gives a nullable with no value, not 0, so CPUCount.HasValue is
        ' False after construction.
        Me.CPUCount = CType(Nothing, Byte?)
        Me.CPUMax = CType(Nothing, Integer?)
        Me.CPUPerVirtualNumaNodeMaximum = CType(Nothing, Byte?)
        Me.CPUReserve = CType(Nothing, Integer?)
        Me.CPUType = Nothing
        Me.Description = Nothing
        Me.DiskIO = CType(Nothing, Integer?)
        Me.DynamicMemoryBufferPercentage = CType(Nothing, Integer?)
        Me.DynamicMemoryEnabled = CType(Nothing, Boolean?)
        Me.DynamicMemoryMaximumMB = CType(Nothing, Integer?)
        Me.DynamicMemoryMinimumMB = CType(Nothing, Integer?)
        Me.ExpectedCPUUtilization = CType(Nothing, Integer?)
        Me.FirstBootDevice = Nothing
        Me.Generation = CType(Nothing, Integer?)
        ' Unsigned, so a priority can never hold a negative value.
        Me.HAVMPriority = CType(Nothing, UInteger?)
        Me.IsDRProtectionRequired = CType(Nothing, Boolean?)
        Me.IsHighlyAvailable = CType(Nothing, Boolean?)
        Me.LimitCPUForMigration = CType(Nothing, Boolean?)
        Me.LimitCPUFunctionality = CType(Nothing, Boolean?)
        Me.Memory = CType(Nothing, Integer?)
        Me.MemoryPerVirtualNumaNodeMaximumMB = CType(Nothing, Integer?)
        Me.MemoryWeight = CType(Nothing, Integer?)
        Me.MonitorMaximumCount = CType(Nothing, Integer?)
        Me.MonitorResolutionMaximum = Nothing
        Me.NetworkUtilization = CType(Nothing, Integer?)
        Me.NumaIsolationRequired = CType(Nothing, Boolean?)
        Me.NumLockEnabled = CType(Nothing, Boolean?)
        Me.Owner = Nothing
        Me.RecoveryPointObjective = CType(Nothing, Integer?)
        Me.RelativeWeight = CType(Nothing, Integer?)
        Me.SecureBootEnabled = CType(Nothing, Boolean?)
        Me.ServerConnection = Nothing
        Me.UserRole = Nothing
        Me.UserRoleID = Nothing
        Me.VirtualFibreChannelAdapters = Nothing
        Me.VirtualFloppyDrive = Nothing
        Me.VirtualNumaNodesPerSocketMaximum = CType(Nothing, Byte?)
        Me.VirtualVideoAdapterEnabled = CType(Nothing, Boolean?)
        Me.VMMServer = Nothing
    End Sub

End Class
