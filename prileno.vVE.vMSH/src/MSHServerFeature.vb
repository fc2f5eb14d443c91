''' <summary>
''' Holds the details of one server feature as plain properties. Both constructors end in the
''' two-argument one, which keeps Name and ID and clears the rest to Nothing.
''' </summary>
Public Class MSHServerFeature
    Public Property CompatibleOS As String
    Public Property Description As String
    Public Property DisplayName As String
    Public Property ID As String
    Public Property Name As String
    Public Property NumericId As Nullable(Of Int32)
    Public Property ParentServerFeature As String
    Public Property Type As String

    Public Sub New()
        MyClass.New(String.Empty, String.Empty)
    End Sub

    Public Sub New(name As String, id As String)
        MyClass.Name = name
        MyClass.ID = id
        MyClass.Description = Nothing
        MyClass.CompatibleOS = Nothing
        MyClass.DisplayName = Nothing
        ' NumericId is nullable, so an unset value stays Nothing instead of reading as 0.
        MyClass.NumericId = Nothing
        MyClass.ParentServerFeature = Nothing
        MyClass.Type = Nothing
    End Sub

End Class
