Imports prileno.vCCCommonLib.ExceptionHandler
Namespace prileno.vVE.vVM
    ''' <summary>
    ''' Class for extended admin GUI
    ''' </summary>
    Public Class ESXDialogs
        Inherits vVE.Dialogs.DialogAdministration
        ''' <summary>
        ''' Constructor for ESXDialogs.
        ''' </summary>
        Public Sub New()
            ' The base administration dialog is given an ESX environment, so its shared logic
            ' works against the ESX type.
            MyBase.New(New ESXEnvironment)
        End Sub
        ''' <summary>
        ''' Checks specific settings needed for virtual environments before the virtual environment 
        ''' is inserted.
        ''' </summary>
        ''' <param name="ServerAddress">The server to check.</param>
        ''' <param name="User">User for the environment</param>
        ''' <param name="Password">Password for the environment</param>
        ''' <param name="port">Port used for the enviroment</param>
        ''' <param name="IsValidate">Returns a value which defines that the environment was either 
        ''' validated correctly or not</param>
        ''' <remarks>If an environment is not validated correctly, it can't be inserted in 
        ''' vision.</remarks>
        Public Overrides Sub ValidateEnvironmentSettings(ByVal ServerAddress As String, ByVal User As String, ByVal Password As String, ByVal Port As Integer, ByRef IsValidate As Boolean)
            Try
                ' A new connector is used for each check, and Using disposes it even when the
                ' check throws.
                Using VEConnector As New ESXEnvironment
                    ' Check if the server and the database is accessible
                    IsValidate = VEConnector.CheckEnvironmentSettings(ServerAddress, User, Password, Port)
                End Using
            Catch ex As Exception
                ' On failure the error is logged and shown in a message box instead of being
                ' rethrown, and IsValidate keeps the value the caller passed in.
                vCCException.LogError(exceptionSource:=vCCExceptionSource.ManageEnvironment, _
                                      exception:=ex, _
                                      exceptionType:=vCCExceptionType.ConnectionFailed, _
                                      MessageString:=String.Format(MainStrings.GetString("ErrorConnectEnvironment"), _
                                                                   VirtualEnvironmentType.ESX.ToString, ServerAddress), _
                                                                   ShowMsgBox:=True)
            End Try
        End Sub
    End Class
End Namespace
