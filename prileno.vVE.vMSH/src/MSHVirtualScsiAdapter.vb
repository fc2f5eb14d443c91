''' <summary>
''' Holds the settings of one virtual SCSI adapter. Both constructors end in the one taking only an
''' ID, which sets every other property to Nothing.
''' </summary>
Public Class MSHVirtualScsiAdapter
    Public Property AdapterID As Nullable(Of Byte)
    Public Property Bus As Nullable(Of Byte)
    Public Property Description As String
    Public Property ID As String
    Public Property Name As String
    Public Property SCSIControllerType As String
    ''' <summary>
    ''' Shared is a keyword, so the brackets are needed to use it as a property name.
    ''' </summary>
    Public Property [Shared] As Nullable(Of Boolean)

    Public Sub New()
        MyClass.New(String.Empty)
    End Sub

    Public Sub New(id As String)
        MyClass.ID = id
        ' AdapterID and Bus are nullable bytes, so Nothing means unset rather than 0.
        MyClass.AdapterID = Nothing
        MyClass.Bus = Nothing
        MyClass.Description = Nothing
        MyClass.Name = Nothing
        MyClass.SCSIControllerType = Nothing
        MyClass.[Shared] = Nothing
    End Sub
End Class
