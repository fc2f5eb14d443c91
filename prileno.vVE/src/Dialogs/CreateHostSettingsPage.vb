' Wizard page that collects a display name, server address and port for a new host, plus an option
' to create structure. Initialize fills the labels from a resource manager, putting TypeCode into
' several texts, and sets the port to 80. It also finds the owning wizard form by walking three
' Parent levels up. Share_TextChanged turns that form's Next button on only when both name and
' address have text. It runs on text edits, in Initialize and on activation. Port entry is held to
' digits at two points, keystrokes and text changes.
Namespace Dialogs
Public Class CreateHostSettingsPage : Inherits System.Windows.Forms.UserControl
    Implements prileno.vCCAPI.Wizard.IWizardUserControl, vCCAPI.Wizard.IWizardUserControlActivated

    Private m_WizardForm As prileno.vCCCommonLib.Dialogs.DialogWizardTemplate
    Private m_strHeader As String = String.Empty
    Private m_strDescription As String = String.Empty

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "IWizardUserControl"
    Public ReadOnly Property HeaderDescription() As String Implements vCCAPI.Wizard.IWizardUserControl.HeaderDescription
        Get
            Return m_strDescription
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements vCCAPI.Wizard.IWizardUserControl.HeaderTitle
        Get
            Return m_strHeader
        End Get
    End Property

    Public ReadOnly Property WelcomePage() As Boolean Implements vCCAPI.Wizard.IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    Public WriteOnly Property ShowPortControls() As Boolean
        Set(ByVal Value As Boolean)
            panPort.Visible = Value
        End Set
    End Property

    Public WriteOnly Property ShowCreateStructureControls() As Boolean
        Set(ByVal Value As Boolean)
            panCreateStructure.Visible = Value
        End Set
    End Property

    Friend Sub Initialize(ByVal MainResources As System.Resources.ResourceManager, ByVal TypeCode As String)
        m_strHeader = MainResources.GetString("GeneralSettings")
        m_strDescription = String.Format(MainResources.GetString("CreateEnvironment.Page1"), TypeCode)
        lblPort.Text = MainResources.GetString("Port")
        lblDisplayName.Text = String.Format(MainResources.GetString("DisplayName"), TypeCode)
        lblServerName.Text = String.Format(MainResources.GetString("ServerAddress"), TypeCode)
        lblCreateStructure.Text = MainResources.GetString("CreateStructure")
        txtPort.Text = "80"
        ' Initialize must run only after the page is nested three levels inside a
        ' DialogWizardTemplate; otherwise Parent is Nothing or the cast fails.
        m_WizardForm = CType(Me.Parent.Parent.Parent, prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)
        ' Sets the Next button from the current fields before the user types anything.
        Share_TextChanged(Nothing, Nothing)
    End Sub

    Public Sub UserControlActivated() Implements vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
        ' Rechecks on activation so the wizard's Next button matches this page's fields each time
        ' it is shown.
        Share_TextChanged(Nothing, Nothing)
    End Sub

    Public Function ValidateDetails() As Boolean Implements vCCAPI.Wizard.IWizardUserControl.ValidateDetails
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' A blank port becomes "0" instead of failing; this method returns True in every case.
            If String.IsNullOrEmpty(txtPort.Text.Trim()) Then txtPort.Text = "0"

            Return True
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function

    Private Sub Textbox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPort.Enter, tbxServerAddress.Enter, tbxDisplayName.Enter
        CType(sender, TextBox).SelectAll()
    End Sub
#End Region

    Private Sub Share_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxDisplayName.TextChanged, tbxServerAddress.TextChanged
        Try
            ' Trim makes whitespace-only input such as "  " count as empty, so Next stays
            ' disabled.
            If tbxDisplayName.Text.Trim.Length > 0 AndAlso tbxServerAddress.Text.Trim.Length > 0 Then
                m_WizardForm.buttonNext.Enabled = True
            Else
                m_WizardForm.buttonNext.Enabled = False
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        ' Control keys such as Backspace pass through; any other non-digit keystroke is dropped.
        If Char.IsControl(e.KeyChar) = False And Char.IsDigit(e.KeyChar) = False Then e.Handled = True
    End Sub

    Private Sub txtPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged
        Dim pC As Char
        ' Catches non-digit text that KeyPress never sees, for example "8a" set through Text, and
        ' replaces the whole value with "0".
        For Each pC In txtPort.Text.ToCharArray
            If Char.IsControl(pC) = False And Char.IsDigit(pC) = False Then
                txtPort.Text = "0"
                txtPort.Focus()
            End If
        Next
    End Sub

End Class
End Namespace
