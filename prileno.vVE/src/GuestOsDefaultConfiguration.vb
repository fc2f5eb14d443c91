''' <summary>
''' Holds one guest operating system's recommended and supported virtual hardware settings: memory
''' bounds, a maximum CPU count, colour depth, disk size, disk and network controllers, and
''' capability flags. Most capability flags have a companion flag with the same name plus
''' "Specified"; SupportsWakeOnLan has none. The class only stores values: nothing checks that the
''' memory recommendation lies within the supported minimum and maximum.
''' </summary>
Public Class GuestOsDefaultConfiguration


  Public Property OsVersionId() As String
  Public Property OsFamilyId() As String
  Public Property OsDisplayName() As String
  Public Property MemoryRecommended() As Integer
  Public Property MemorySupportedMinimum() As Integer
  Public Property MemorySupportedMaximum() As Integer
  Public Property CPUsSupportedMaximumNumber() As Integer
  Public Property ColorDepthRecommended() As Integer
  Public Property DiskSizeRecommended() As Integer
  Public Property SCSIControllerRecommended() As String
  Public Property DiskControllerRecommended() As String
  ''' <summary>
  ''' Starts as a new empty list for each instance, so callers can add entries without creating it
  ''' first.
  ''' </summary>
  Public Property DiskControllersSupported() As New List(Of String)
  Public Property DiskMaximumNumberSupported() As Integer
    Public Property EthernetCardRecommended() As String
    Public Property EthernetCardsSupported() As New List(Of String)

    Public Property SupportsCpuHotAdd() As Boolean
    Public Property SupportsCpuHotAddSpecified() As Boolean

    Public Property SupportsCpuHotRemove() As Boolean
    Public Property SupportsCpuHotRemoveSpecified() As Boolean

    Public Property SupportsMemoryHotAdd() As Boolean
    Public Property SupportsMemoryHotAddSpecified() As Boolean
    Public Property SupportsSlaveDisk() As Boolean

    Public Property SupportsSlaveDiskSpecified() As Boolean
    Public Property SupportsVMI() As Boolean

    Public Property SupportsVMISpecified() As Boolean
    Public Property SupportsWakeOnLan() As Boolean

  End Class
