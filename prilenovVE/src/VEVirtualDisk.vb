''' <summary>
''' Describes a virtual disk by Name and ID, where the parameterless constructor leaves ID empty.
''' Clone simply delegates to Copy, which copies Name and ID, copies Datastore through its own Copy
''' when one is present, and shares the same Tag object by reference.
''' </summary>
Public Class VEVirtualDisk
  Implements ICloneable

  Public Tag As Object
  Public Datastore As VEStructureItem
  Public Name As String
  Public ID As String
  Public Sub New()
    Me.New(String.Empty)
  End Sub
  Public Sub New(id As String)
    Me.Tag = Nothing
    Me.Datastore = Nothing
    Me.Name = String.Empty
    Me.ID = id
  End Sub
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return Me.Copy()
  End Function
  Public Function Copy() As VEVirtualDisk
    Dim VEVD As New VEVirtualDisk
    With VEVD
      .Tag = Me.Tag
      If Me.Datastore IsNot Nothing Then .Datastore = Me.Datastore.Copy
      .Name = Me.Name
      .ID = Me.ID

    End With
    Return VEVD
  End Function
End Class
