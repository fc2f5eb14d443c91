''' <summary>
''' Holds nine shared String constants, each value spelling its own identifier, so callers refer to
''' these parameter names through compiler-checked identifiers; the empty public constructor adds no
''' state.
''' </summary>
Public Class CommonCmdletParameterNames

    Public Const Debug As String = "Debug"
    Public Const ErrorAction As String = "ErrorAction"
    Public Const ErrorVariable As String = "ErrorVariable"
    Public Const OutBuffer As String = "OutBuffer"
    Public Const OutVariable As String = "OutVariable"
    Public Const PipelineVariable As String = "PipelineVariable"
    Public Const Verbose As String = "Verbose"
    Public Const WarningAction As String = "WarningAction"
    Public Const WarningVariable As String = "WarningVariable"

    Public Sub New()
    End Sub

End Class
