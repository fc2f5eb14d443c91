''' <summary>
''' Public fields that carry a result. Until they are assigned, Result is Unknown, both strings are
''' empty and VMObject is Nothing.
''' </summary>
Public Class GetConsoleResult
    Public Result As FunctionResults = FunctionResults.Unknown
    Public ErrorDescription As String = String.Empty

    Public MissingFile As String = String.Empty

    Public VMObject As VirtualMachine
End Class
