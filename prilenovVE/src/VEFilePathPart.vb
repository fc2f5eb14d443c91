''' <summary>
''' A segment of a path, linked into a single chain through ParentPart and ChildPart, with a
''' separate Childs list for alternatives. GetRootPart follows ParentPart up to the first segment,
''' and GetTopChildPart follows ChildPart down to the last one. GetErroneousPart returns the parent
''' of the last segment when that segment is marked ErrorOccurred, which names the last good segment
''' before the failure, and otherwise returns Nothing.
''' </summary>
Public Class VEFilePathPart
  Public ParentPart As VEFilePathPart
  Public ChildPart As VEFilePathPart
  Public ReadOnly Childs As List(Of VEFilePathPart)
  Public Name As String
  Public PathPartType As VEFilePathPartType
  Public HasChildsMaybe As Boolean

  Public Sub New()
    Me.ParentPart = Nothing
    Me.ChildPart = Nothing
    Me.Name = Nothing
    Me.Childs = New List(Of VEFilePathPart)
    Me.PathPartType = VEFilePathPartType.Unspecified
    Me.HasChildsMaybe = True
  End Sub

  Public Function GetRootPart() As VEFilePathPart
    Dim part As VEFilePathPart = Me
    Do While part.ParentPart IsNot Nothing
      part = part.ParentPart
    Loop
    Return part
  End Function

  Public Function GetTopChildPart() As VEFilePathPart
    Dim part As VEFilePathPart = Me
    Do While part.ChildPart IsNot Nothing
      part = part.ChildPart
    Loop
    Return part
  End Function

  Public Function GetErroneousPart() As VEFilePathPart
    Dim part As VEFilePathPart = Me.GetTopChildPart()
    If part.PathPartType = VEFilePathPartType.ErrorOccurred Then
      Return part.ParentPart
    End If
    Return Nothing
  End Function
End Class
