''' <summary>
''' Holds the details of one virtual hard disk. Both constructors end in the two-argument one, which
''' sets only Name and ID.
''' </summary>
Public Class MSHVirtualHardDisk
    Public Property Classification As String
    Public Property Description As String
    Public Property Directory As String
    Public Property Enabled As Boolean
    Public Property HostId As String
    Public Property HostName As String
    Public Property HostType As String
    Public Property HostVolume As String
    Public Property HostVolumeId As String
    Public Property ID As String
    Public Property LibraryShareName As String
    Public Property LibraryShareId As String
    ''' <summary>
    ''' MaximumSize and Size are non-nullable ULong values, so they start at 0, and a zero size
    ''' cannot be told apart from one that was never set.
    ''' </summary>
    Public Property MaximumSize As ULong
    Public Property Name As String
    Public Property SANCopyCapable As Boolean
    Public Property SharePath As String
    Public Property Size As ULong
    Public Property State As String
    Public Property VHDFormatType As String
    Public Property VHDType As String
    Public Property VirtualizationPlatform As String

    Public Sub New()
        MyClass.New(String.Empty, String.Empty)
    End Sub

    ''' <summary>
    ''' Every property except Name and ID keeps its type's default: Nothing for strings and False
    ''' for the Booleans Enabled and SANCopyCapable.
    ''' </summary>
    Public Sub New(Name As String, ID As String)
        MyClass.Name = Name
        MyClass.ID = ID
    End Sub
End Class
