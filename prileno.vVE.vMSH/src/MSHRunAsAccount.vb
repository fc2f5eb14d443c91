''' <summary>
''' Holds the details of one run-as account as plain properties. Both constructors end in the
''' two-argument one, which keeps Name and ID and sets every other property to Nothing.
''' </summary>
Public Class MSHRunAsAccount
    Public Property Description As String
    Public Property Domain As String
    Public Property ID As String
    Public Property IsBuiltIn As Nullable(Of Boolean)
    Public Property Name As String
    Public Property UserName As String
    Public Property UserRole As String
    Public Property UserRoleId As String

    Public Sub New()
        MyClass.New(String.Empty, String.Empty)
    End Sub

    Public Sub New(name As String, id As String)
        MyClass.Name = name
        MyClass.ID = id
        MyClass.Description = Nothing
        MyClass.Domain = Nothing
        ' IsBuiltIn is nullable, so Nothing here means "not known" and is distinct from False.
        MyClass.IsBuiltIn = Nothing
        MyClass.UserName = Nothing
        MyClass.UserRole = Nothing
        MyClass.UserRoleId = Nothing
    End Sub
End Class
