''' <summary>
''' Holds the settings of one virtual DVD drive. Both constructors end in the one taking only an ID,
''' which sets every other property to Nothing.
''' </summary>
Public Class MSHVirtualDVDDrive
    Public Property Bus As Nullable(Of Byte)
    Public Property BusType As String
    Public Property Connection As String
    Public Property Description As String
    Public Property HostDrive As String
    Public Property ID As String
    Public Property ISO As String
    Public Property ISOId As String
    Public Property ISOLinked As Nullable(Of Boolean)
    Public Property Lun As Nullable(Of Byte)
    Public Property Name As String

    Public Sub New()
        MyClass.New(String.Empty)
    End Sub

    Public Sub New(id As String)
        MyClass.Bus = Nothing
        MyClass.BusType = Nothing
        MyClass.Connection = Nothing
        MyClass.Description = Nothing
        MyClass.HostDrive = Nothing
        MyClass.ID = id
        MyClass.ISO = Nothing
        MyClass.ISOId = Nothing
        MyClass.ISOLinked = Nothing
        ' Bus and Lun are nullable bytes, so Nothing marks a position that is not known, separate
        ' from 0.
        MyClass.Lun = Nothing
        ' Name is not taken as an argument, so it stays Nothing even though the parameterless
        ' constructor gives ID the value String.Empty.
        MyClass.Name = Nothing
    End Sub
End Class
