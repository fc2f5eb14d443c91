''' <summary>
''' Public fields that carry the outcome of a task. Until they are assigned, Result is UnKnown, both
''' strings are empty and both machines are Nothing.
''' </summary>
Public Class CopyResult

    Public TaskIdentifier As String = String.Empty
    Public ErrorDescription As String = String.Empty

    Public Result As CloneCreateResults = CloneCreateResults.UnKnown
    Public TargetMachine As VirtualMachine = Nothing
    Public SourceMachine As VirtualMachine = Nothing
End Class
