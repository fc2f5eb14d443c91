' Validates connection settings from a dialog by copying them into a new VirtualEnvironment and
' having a short-lived MSHEnvironment try to connect. Failures are logged rather than thrown.
Imports System.Management.Automation.Runspaces
Imports prileno.vCCCommonLib.ExceptionHandler

Public Class MSHDialogs
    Inherits Dialogs.DialogAdministration

#Region "Constructor"

Public Sub New()
MyBase.New(New MSHEnvironment)
End Sub

#End Region

#Region "Overrides"

Public Overrides Sub ValidateEnvironmentSettings(Host$, User$, Password$, Port%, ByRef IsValidate As Boolean)

Try

Using VEInstance As MSHEnvironment = New MSHEnvironment
Dim VEObject As VirtualEnvironment = New VirtualEnvironment
VEObject.ServerAddress = Host
VEObject.Username = User
VEObject.Password = Password
VEObject.Port = Port

' If the connection attempt throws, IsValidate keeps whatever value the caller passed in.
IsValidate = VEInstance.ConnectEnvironment4Job(VEObject)

End Using

Catch ex As Exception

vCCException.LogError(vCCExceptionType.QuestionOK,
ex,
vCCExceptionSource.Dialog_ValidateEnvironmentSettings,
String.Format(MainStrings.GetString("ErrorConnectEnvironment"), VirtualEnvironmentType.MSH.ToString, Host),
True)

End Try

End Sub

#End Region

End Class
