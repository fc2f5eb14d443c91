' Declares a Public class of ten String constants, each value equal to its identifier; Option
' Strict, Explicit and Infer Off apply to this file and must stay above the class.
Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' Property names for JobStepProxy
''' </summary>
Public Class JobStepPropertyNames
    'Readability and maintainability
    Public Const Children As String = "Children"
    Public Const Description As String = "Description"
    Public Const EndTime As String = "EndTime"
    Public Const Job As String = "Job"
    Public Const Name As String = "Name"
    Public Const Progress As String = "Progress"
    Public Const ProgressValue As String = "ProgressValue"
    Public Const StartTime As String = "StartTime"
    Public Const Status As String = "Status"
    Public Const StatusString As String = "StatusString"

    Public Sub New()

    End Sub
End Class
