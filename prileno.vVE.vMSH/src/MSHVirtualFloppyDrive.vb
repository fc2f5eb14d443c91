''' <summary>
''' Describes one virtual floppy drive. The drive can point to an MSHVirtualFloppyDisk through its
''' VirtualFloppyDisk property.
''' </summary>
Public Class MSHVirtualFloppyDrive
    Public Property Connection As String
    Public Property Description As String
    Public Property ID As String
    Public Property Name As String
    Public Property VirtualFloppyDisk As MSHVirtualFloppyDisk

    Public Sub New()
        MyClass.New(String.Empty)
    End Sub

    Public Sub New(id As String)
        MyClass.ID = id
        MyClass.Connection = Nothing
        MyClass.Description = Nothing
        MyClass.Name = Nothing
        ' No disk is attached at construction, so callers must check VirtualFloppyDisk for Nothing
        ' before using it.
        MyClass.VirtualFloppyDisk = Nothing
    End Sub
End Class
