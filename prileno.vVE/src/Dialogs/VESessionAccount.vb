' Asks for a user name and password to open a session to a virtual environment, and offers a
' checkbox to save the account. Initialize fills the labels and title from resources and enables
' the save checkbox only if the current principal's role allows editing the global session account
' for that environment type. The browse button fills the user name from a user and group picker.
' OK stays disabled until both fields contain non-blank text. Both buttons share one handler that
' only closes the form, and callers read the entered values through the properties.
Imports prileno.WinCommonLibC.Controls
Imports prileno.vCCCommonLib
Imports prileno.vCCAPI
Imports prileno.vCCCommonLib.Utility
Imports prileno.vCCCommonLib.User
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib.Factory
Imports prileno.vCCCommonLib.Factory.Security
Imports prileno.vSIT
Imports prileno.vCCCommonLib.Controls

Namespace Dialogs
Public Class VESessionAccount
    #Region "Proerties"

    Public ReadOnly Property Password() As String
        Get
            Password = tbxPasswordShare.Text
        End Get
    End Property

    Public ReadOnly Property SaveAccount() As Boolean
        Get
            SaveAccount = chkSave.Checked
        End Get
    End Property

    ''' <summary>
    ''' The setter selects all of the text, so the user's first keystroke replaces the preset name.
    ''' </summary>
    Public Property Username() As String
        Get
            Username = tbxUserNameShare.Text
        End Get
        Set(ByVal Value As String)
            tbxUserNameShare.Text = Value
            tbxUserNameShare.SelectAll()
        End Set
    End Property

    #End Region

    #Region "Events"

    Private Sub btnAccountBrowsing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccountBrowsing.Click
        Dim dlgADUser As prileno.vCCCommonLib.Dialogs.DialogUserAndGroup = Nothing, ItemAD As SecurityListViewItem
        ' Any exception from the picker is caught and ignored, leaving the user name unchanged.
        ' The Finally block still disposes the dialog.
        Try
            dlgADUser = New prileno.vCCCommonLib.Dialogs.DialogUserAndGroup(prileno.vCCCommonLib.Dialogs.ADBrowseType.Users, True, SecurityObjectDisplayType.DomainNT4)
            If dlgADUser.ShowDialog() = DialogResult.OK Then
                ItemAD = dlgADUser.ListViewSelectedItem
                If Not (ItemAD Is Nothing) Then
                    ' Builds the account in "DOMAIN\name" form from the selected entry, for
                    ' example "CORP" and "admin" give "CORP\admin".
                    tbxUserNameShare.Text = ItemAD.DomainNT4 & "\" & ItemAD.Name
                End If
            End If
        Catch ex As System.Exception
        Finally
            If Not (dlgADUser Is Nothing) Then dlgADUser.Dispose()
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click, cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub tbxPasswordShare_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxPasswordShare.TextChanged, tbxUserNameShare.TextChanged
        ' Runs for changes in either field. For example, a user name of "  " trims to length 0, so
        ' OK is disabled.
        cmdOK.Enabled = tbxUserNameShare.Text.Trim().Length > 0 And tbxPasswordShare.Text.Trim().Length > 0
    End Sub

    #End Region

    #Region "Methoden"

    Public Sub Initialize(ByVal VEType As VirtualEnvironmentType, ByVal AddressOfEnvironment As String)
        Dim StringManager As System.Resources.ResourceManager
        Dim vCCPrinciple As vCCPrincipal

        ' Strings are looked up in the vVEResources assembly. GetString returns Nothing for a
        ' missing key.
        StringManager = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", Reflection.Assembly.Load("vVEResources"))

        Me.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Password) & " " & AddressOfEnvironment
        lblUserNameShare.Text = StringManager.GetString("UserName")
        lblPasswordShare.Text = StringManager.GetString("Password")
        chkSave.Text = StringManager.GetString("SaveAccount")

        ' The cast throws InvalidCastException if the thread principal is not a vCCPrincipal.
        vCCPrinciple = CType(System.Threading.Thread.CurrentPrincipal, vCCPrincipal)

        'Rechte für das Speichern des globalen Accounts prüfen
        Select Case VEType
            ' For environment types not listed here, chkSave keeps whatever enabled state it
            ' already had.
            Case VirtualEnvironmentType.VirtualMachineVMware
                chkSave.Enabled = vCCPrinciple.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.vVEEditGlobalSessionAccountVMware.ToString())
            Case VirtualEnvironmentType.VirtualMachineXen
                chkSave.Enabled = vCCPrinciple.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.vVEEditGlobalSessionAccountXen.ToString())
            Case VirtualEnvironmentType.VirtualMachineMicrosoft
                chkSave.Enabled = vCCPrinciple.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.vVEEditGlobalSessionAccountMSH.ToString())
        End Select

        cmdOK.Text = vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Ok)
        cmdCancel.Text = vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel)

    End Sub

    #End Region

End Class
End Namespace
