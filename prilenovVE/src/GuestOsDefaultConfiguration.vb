' Holds per-guest-OS defaults and limits as a plain set of read/write properties. These cover
' identifiers and a display name, memory, CPU, socket and core limits, recommended colour depth
' and disk size, disk and network controllers, and a series of capability flags. No property
' validates or refers to any other. For example, nothing checks that the recommended memory lies
' between the supported minimum and maximum. The only logic is in the constructor, which starts
' both supported-controller lists empty rather than Nothing.
Imports System.Collections.Generic

''' <summary>
''' Mutable data holder: whatever code fills it is responsible for keeping its values consistent
''' with each other.
''' </summary>
Public Class GuestOsDefaultConfiguration
    Private _OsVersionId As String
    Public Property OsVersionId() As String
        Get
            Return _OsVersionId
        End Get
        Set(ByVal value As String)
            _OsVersionId = value
        End Set
    End Property

    Private _OsFamilyId As String
    Public Property OsFamilyId() As String
        Get
            Return _OsFamilyId
        End Get
        Set(ByVal value As String)
            _OsFamilyId = value
        End Set
    End Property

    Private _OsDisplayName As String
    Public Property OsDisplayName() As String
        Get
            Return _OsDisplayName
        End Get
        Set(ByVal value As String)
            _OsDisplayName = value
        End Set
    End Property

    ''' <summary>
    ''' Memory values are bare integers in whatever unit the filling code uses. The recommended,
    ''' minimum and maximum values are stored independently with no ordering check, and all start at
    ''' 0.
    ''' </summary>
    Private _MemoryRecommended As Integer
    Public Property MemoryRecommended() As Integer
        Get
            Return _MemoryRecommended
        End Get
        Set(ByVal value As Integer)
            _MemoryRecommended = value
        End Set
    End Property

    Private _MemorySupportedMinimum As Integer
    Public Property MemorySupportedMinimum() As Integer
        Get
            Return _MemorySupportedMinimum
        End Get
        Set(ByVal value As Integer)
            _MemorySupportedMinimum = value
        End Set
    End Property

    Private _MemorySupportedMaximum As Integer
    Public Property MemorySupportedMaximum() As Integer
        Get
            Return _MemorySupportedMaximum
        End Get
        Set(ByVal value As Integer)
            _MemorySupportedMaximum = value
        End Set
    End Property

    ''' <summary>
    ''' The CPU count, cores-per-socket and socket limits are kept apart. No product of cores and
    ''' sockets is computed or compared with the CPU maximum here.
    ''' </summary>
    Private _CPUsSupportedMaximumNumber As Integer
    Public Property CPUsSupportedMaximumNumber() As Integer
        Get
            Return _CPUsSupportedMaximumNumber
        End Get
        Set(ByVal value As Integer)
            _CPUsSupportedMaximumNumber = value
        End Set
    End Property

    Private _CoresPerSocketSupportedMaximumNumber As Integer
    Public Property CoresPerSocketSupportedMaximumNumber() As Integer
        Get
            Return _CoresPerSocketSupportedMaximumNumber
        End Get
        Set(ByVal value As Integer)
            _CoresPerSocketSupportedMaximumNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean paired by name with CoresPerSocketSupportedMaximumNumber, but stored as an
    ''' independent field. Assigning the number leaves this flag False until it is set explicitly,
    ''' so code that fills the object must set both.
    ''' </summary>
    Private _CoresPerSocketSupportedMaximumNumberSpecified As Boolean
    Public Property CoresPerSocketSupportedMaximumNumberSpecified() As Boolean
        Get
            Return _CoresPerSocketSupportedMaximumNumberSpecified
        End Get
        Set(ByVal value As Boolean)
            _CoresPerSocketSupportedMaximumNumberSpecified = value
        End Set
    End Property

    Private _PhysicalSocketsSupportedMaximumNumber As Integer
    Public Property PhysicalSocketsSupportedMaximumNumber() As Integer
        Get
            Return _PhysicalSocketsSupportedMaximumNumber
        End Get
        Set(ByVal value As Integer)
            _PhysicalSocketsSupportedMaximumNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Same independent pairing as the cores flag above, here for
    ''' PhysicalSocketsSupportedMaximumNumber.
    ''' </summary>
    Private _PhysicalSocketsSupportedMaximumNumberSpecified As Boolean
    Public Property PhysicalSocketsSupportedMaximumNumberSpecified() As Boolean
        Get
            Return _PhysicalSocketsSupportedMaximumNumberSpecified
        End Get
        Set(ByVal value As Boolean)
            _PhysicalSocketsSupportedMaximumNumberSpecified = value
        End Set
    End Property

    Private _ColorDepthRecommended As Integer
    Public Property ColorDepthRecommended() As Integer
        Get
            Return _ColorDepthRecommended
        End Get
        Set(ByVal value As Integer)
            _ColorDepthRecommended = value
        End Set
    End Property

    Private _DiskSizeRecommended As Integer
    Public Property DiskSizeRecommended() As Integer
        Get
            Return _DiskSizeRecommended
        End Get
        Set(ByVal value As Integer)
            _DiskSizeRecommended = value
        End Set
    End Property

    ''' <summary>
    ''' Controller and card recommendations are free strings. Nothing checks that a recommended
    ''' value appears in the matching supported list.
    ''' </summary>
    Private _SCSIControllerRecommended As String
    Public Property SCSIControllerRecommended() As String
        Get
            Return _SCSIControllerRecommended
        End Get
        Set(ByVal value As String)
            _SCSIControllerRecommended = value
        End Set
    End Property

    Private _DiskControllerRecommended As String
    Public Property DiskControllerRecommended() As String
        Get
            Return _DiskControllerRecommended
        End Get
        Set(ByVal value As String)
            _DiskControllerRecommended = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list itself, so a caller that adds to it changes this object
    ''' directly. The setter swaps the reference and accepts Nothing, which removes the
    ''' constructor's empty-list guarantee.
    ''' </summary>
    Private _DiskControllersSupported As List(Of [String])
    Public Property DiskControllersSupported() As List(Of [String])
        Get
            Return _DiskControllersSupported
        End Get
        Set(ByVal value As List(Of [String]))
            _DiskControllersSupported = value
        End Set
    End Property

    Private _DiskMaximumNumberSupported As Integer
    Public Property DiskMaximumNumberSupported() As Integer
        Get
            Return _DiskMaximumNumberSupported
        End Get
        Set(ByVal value As Integer)
            _DiskMaximumNumberSupported = value
        End Set
    End Property

    Private _EthernetCardRecommended As String
    Public Property EthernetCardRecommended() As String
        Get
            Return _EthernetCardRecommended
        End Get
        Set(ByVal value As String)
            _EthernetCardRecommended = value
        End Set
    End Property

    ''' <summary>
    ''' Same sharing rules as DiskControllersSupported: reads return the live list and assignment
    ''' replaces the reference.
    ''' </summary>
    Private _EthernetCardsSupported As List(Of [String])
    Public Property EthernetCardsSupported() As List(Of [String])
        Get
            Return _EthernetCardsSupported
        End Get
        Set(ByVal value As List(Of [String]))
            _EthernetCardsSupported = value
        End Set
    End Property

    ''' <summary>
    ''' Each Supports... flag, apart from SupportsWakeOnLan, has a matching ...Specified Boolean.
    ''' All of them default to False, so an unset capability and one set to False look the same
    ''' unless the Specified flag is also consulted.
    ''' </summary>
    Private _SupportsCpuHotAdd As Boolean
    Public Property SupportsCpuHotAdd() As Boolean
        Get
            Return _SupportsCpuHotAdd
        End Get
        Set(ByVal value As Boolean)
            _SupportsCpuHotAdd = value
        End Set
    End Property

    Private _SupportsCpuHotAddSpecified As Boolean
    Public Property SupportsCpuHotAddSpecified() As Boolean
        Get
            Return _SupportsCpuHotAddSpecified
        End Get
        Set(ByVal value As Boolean)
            _SupportsCpuHotAddSpecified = value
        End Set
    End Property

    Private _SupportsCpuHotRemove As Boolean
    Public Property SupportsCpuHotRemove() As Boolean
        Get
            Return _SupportsCpuHotRemove
        End Get
        Set(ByVal value As Boolean)
            _SupportsCpuHotRemove = value
        End Set
    End Property

    Private _SupportsCpuHotRemoveSpecified As Boolean
    Public Property SupportsCpuHotRemoveSpecified() As Boolean
        Get
            Return _SupportsCpuHotRemoveSpecified
        End Get
        Set(ByVal value As Boolean)
            _SupportsCpuHotRemoveSpecified = value
        End Set
    End Property

    Private _SupportsMemoryHotAdd As Boolean
    Public Property SupportsMemoryHotAdd() As Boolean
        Get
            Return _SupportsMemoryHotAdd
        End Get
        Set(ByVal value As Boolean)
            _SupportsMemoryHotAdd = value
        End Set
    End Property

    Private _SupportsMemoryHotAddSpecified As Boolean
    Public Property SupportsMemoryHotAddSpecified() As Boolean
        Get
            Return _SupportsMemoryHotAddSpecified
        End Get
        Set(ByVal value As Boolean)
            _SupportsMemoryHotAddSpecified = value
        End Set
    End Property

    Private _SupportsSlaveDisk As Boolean
    Public Property SupportsSlaveDisk() As Boolean
        Get
            Return _SupportsSlaveDisk
        End Get
        Set(ByVal value As Boolean)
            _SupportsSlaveDisk = value
        End Set
    End Property

    Private _SupportsSlaveDiskSpecified As Boolean
    Public Property SupportsSlaveDiskSpecified() As Boolean
        Get
            Return _SupportsSlaveDiskSpecified
        End Get
        Set(ByVal value As Boolean)
            _SupportsSlaveDiskSpecified = value
        End Set
    End Property

    Private _SupportsVMI As Boolean
    Public Property SupportsVMI() As Boolean
        Get
            Return _SupportsVMI
        End Get
        Set(ByVal value As Boolean)
            _SupportsVMI = value
        End Set
    End Property

    Private _SupportsVMISpecified As Boolean
    Public Property SupportsVMISpecified() As Boolean
        Get
            Return _SupportsVMISpecified
        End Get
        Set(ByVal value As Boolean)
            _SupportsVMISpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other capability flags, this one has no Specified companion. Nothing in this
    ''' class can tell an unset value from an explicit False.
    ''' </summary>
    Private _SupportsWakeOnLan As Boolean
    Public Property SupportsWakeOnLan() As Boolean
        Get
            Return _SupportsWakeOnLan
        End Get
        Set(ByVal value As Boolean)
            _SupportsWakeOnLan = value
        End Set
    End Property

    ''' <summary>
    ''' Starts both collection properties as empty lists so callers can add to them or iterate
    ''' without a Nothing check. Every scalar property keeps its type default: 0, False or Nothing.
    ''' </summary>
    Public Sub New()
        DiskControllersSupported = New List(Of [String])
        EthernetCardsSupported = New List(Of [String])
    End Sub
End Class
