''' <summary>
''' For readability and maintainability, strongly bind to the ErrorInfo proxy properties
''' </summary>
Public Class ErrorInfoPropertyNames
    'Readability and maintainability
    Public Const CloudProblem As String = "CloudProblem"
    ''' <summary>
    ''' Because the class is Public, other assemblies may reference these constants, and VB copies a
    ''' Const value into each caller when it compiles; a changed string reaches such callers only
    ''' after they are rebuilt.
    ''' </summary>
    Public Const Code As String = "Code"
    Public Const CSMMessageString As String = "CSMMessageString"
    Public Const DetailedCode As String = "DetailedCode"
    Public Const DetailedErrorCode As String = "DetailedErrorCode"
    Public Const DetailedSource As String = "DetailedSource"
    Public Const DisplayableErrorCode As String = "DisplayableErrorCode"
    Public Const ErrorCodeString As String = "ErrorCodeString"
    Public Const ErrorType As String = "ErrorType"
    ''' <summary>
    ''' Inside this class the simple name Exception binds to this constant, so code added here that
    ''' needs the exception type must qualify it as System.Exception.
    ''' </summary>
    Public Const Exception As String = "Exception"
    Public Const ExceptionCausingError As String = "ExceptionCausingError"
    Public Const ExceptionDetails As String = "ExceptionDetails"
    Public Const Formatter As String = "Formatter"
    Public Const GetMessageFormatterHandler As String = "GetMessageFormatterHandler"
    Public Const IsConditionallyTerminating As String = "IsConditionallyTerminating"
    Public Const IsDeploymentBlocker As String = "IsDeploymentBlocker"
    Public Const IsMomAlert As String = "IsMomAlert"
    Public Const IsSuccess As String = "IsSuccess"
    Public Const IsTerminating As String = "IsTerminating"
    Public Const MessageParameters As String = "MessageParameters"
    Public Const MomAlertSeverity As String = "MomAlertSeverity"
    Public Const Problem As String = "Problem"
    Public Const RecommendedAction As String = "RecommendedAction"
    Public Const RecommendedActionCLI As String = "RecommendedActionCLI"
    Public Const ShowDetailedError As String = "ShowDetailedError"

    Public Sub New()

    End Sub
End Class
