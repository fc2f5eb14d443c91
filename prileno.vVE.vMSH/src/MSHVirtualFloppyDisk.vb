''' <summary>
''' Holds the details of one virtual floppy disk. Both constructors end in the two-argument one,
''' which keeps Name and ID and clears most of the other properties.
''' </summary>
Public Class MSHVirtualFloppyDisk
    Public Property Directory As String
    Public Property HostId As String
    Public Property HostName As String
    Public Property HostType As String
    Public Property ID As String
    Public Property Name As String
    Public Property SharePath As String
    Public Property Size As Nullable(Of Long)
    Public Property State As String

    Public Sub New()
        MyClass.New(String.Empty, String.Empty)
    End Sub

    Public Sub New(name As String, id As String)
        MyClass.Name = name
        MyClass.ID = id
        MyClass.Directory = Nothing
        MyClass.HostId = Nothing
        MyClass.HostName = Nothing
        MyClass.SharePath = Nothing
        ' Size is nullable, so an unknown size stays Nothing rather than reading as 0.
        MyClass.Size = Nothing
        ' HostType is not assigned, but as a String auto-property it already starts as Nothing.
        MyClass.State = Nothing
    End Sub
End Class
