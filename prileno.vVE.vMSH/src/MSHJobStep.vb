' One node in a job's step tree: Children nests sub-steps, and JobID names the owning job by ID.
' Children starts as Nothing.
Option Strict On
Option Explicit On

Public Class MSHJobStep

    Public Property Children As List(Of MSHJobStep)
    Public Property Description As String
    Public Property EndTime As DateTime?
    Public Property JobID As String
    Public Property Name As String
    Public Property Progress As String
    Public Property ProgressValue As Integer?
    Public Property StartTime As DateTime?
    Public Property Status As String
    Public Property StatusString As String

End Class
