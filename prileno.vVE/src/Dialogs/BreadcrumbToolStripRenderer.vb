' Supplies two pieces of wizard UI: a tool-strip renderer that picks the arrow direction for
' drop-down items, and a wizard page that collects an account name and password for creating an
' environment. The page gets its texts and account choices from Initialize, which must run after
' the page sits inside the wizard form. From then on, the page turns the wizard's Next button on
' only while both fields hold non-blank text. Validation is handed to whichever handler listens to
' ValidateEnvironmentDatas.
Option Strict On

Namespace Dialogs
Public Class BreadcrumbToolStripRenderer
    Inherits ToolStripProfessionalRenderer

    Protected Overrides Sub OnRenderArrow(ByVal e As ToolStripArrowRenderEventArgs)
        ' Only drop-down items are redirected; any other item is drawn with the direction it
        ' arrived with.
        If TypeOf e.Item Is ToolStripDropDownItem Then
            'We want a right pointing arrow
            e.Direction = ArrowDirection.Right

            Dim item As ToolStripDropDownItem = CType(e.Item, ToolStripDropDownItem)
            'If we have a DropDownButton draw a left pointing arrow
            If TypeOf item Is ToolStripDropDownButton AndAlso item.HasDropDownItems Then
                'See if we have a seperator in our dropdown, if so use a left pointing arrow
                For Each tsi As ToolStripItem In item.DropDown.Items
                    If TypeOf tsi Is ToolStripSeparator Then
                        'We want a left pointing arrow
                        e.Direction = ArrowDirection.Left
                        ' One separator is enough to settle the direction, so the rest of the
                        ' items are not scanned.
                        Exit For
                    End If
                Next
            End If
        End If

        ' The base renderer draws with the direction set above, so the direction must be chosen
        ' before this call.
        MyBase.OnRenderArrow(e)
    End Sub

    ''' <summary>
    ''' Only delegates to the base, so the image margin is drawn as the professional renderer draws
    ''' it.
    ''' </summary>
    Protected Overrides Sub OnRenderImageMargin(ByVal e As ToolStripRenderEventArgs)
        MyBase.OnRenderImageMargin(e)
    End Sub
End Class


#Region "Create Environment Wizard"

    Public Class CreateEnvironmentAccount
    Implements prileno.vCCAPI.Wizard.IWizardUserControl, prileno.vCCAPI.Wizard.IWizardUserControlActivated

    ''' <summary>
    ''' Assigned in Initialize and used by Share_TextChanged to switch the Next button; until then
    ''' it is Nothing.
    ''' </summary>
    Private m_WizardForm As prileno.vCCCommonLib.Dialogs.DialogWizardTemplate

    Private m_strHeader As String = String.Empty
    Private m_strDescription As String = String.Empty

    ''' <summary>
    ''' ByRef lets the listener write the validation result back into the caller's variable.
    ''' </summary>
    Friend Event ValidateEnvironmentDatas(ByRef IsValidate As Boolean)

    Public Sub New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property HeaderTitle() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderTitle
        Get
            Return m_strHeader
        End Get
    End Property

    Public ReadOnly Property HeaderDescription() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderDescription
        Get
            Return m_strDescription
        End Get
    End Property

    Public ReadOnly Property WelcomePage() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    Friend Sub Initialize(ByVal MainResources As System.Resources.ResourceManager, ByVal TypeCode As String)
        m_strHeader = MainResources.GetString("GeneralSettings")
        ' TypeCode fills the format placeholder in the page description.
        m_strDescription = String.Format(MainResources.GetString("CreateEnvironment.Page2"), TypeCode)

        lblPasswordShare.Text = MainResources.GetString("Password")
        lblUserNameShare.Text = MainResources.GetString("UserName")
        lblOptions.Text = MainResources.GetString("AccountType")
        btnAccountBrowsing.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Browse)

        With cboAccountOptions
            ' Each entry pairs a use-case value with its display text; DisplayMember and
            ' ValueMember below make the combo show the text and expose the enum value.
            .Items.Add(New KeyValuePair(Of VEAccountUseCase, String)(VEAccountUseCase.UseCaseLocalEnvironment, String.Format(MainResources.GetString("VEAccountUseCase1"), prileno.vCCAPI.User.vCCUser.GetUserIdentity().FullName))) ' this user
            .Items.Add(New KeyValuePair(Of VEAccountUseCase, String)(VEAccountUseCase.UseCaseAdministratorToOthers, MainResources.GetString("VEAccountUseCase0")))
            .Items.Add(New KeyValuePair(Of VEAccountUseCase, String)(VEAccountUseCase.UseCaseNone, MainResources.GetString("VEAccountUseCase2"))) 'None
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Index 2 is the third item added, so the default choice is UseCaseNone.
            .SelectedIndex = 2
        End With

        ' Walks three parents up and casts, so Initialize throws unless the page is nested exactly
        ' that deep inside a DialogWizardTemplate.
        m_WizardForm = CType(Parent.Parent.Parent, prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)
        ' Sets the Next button's first state; with both boxes empty it starts disabled.
        Share_TextChanged(Nothing, Nothing)
    End Sub

    Public Sub UserControlActivated() Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
        ' Recomputes the Next button each time the page is activated, so it reflects this page's
        ' fields.
        Share_TextChanged(Nothing, Nothing)
    End Sub

    Public Function ValidateDetails() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.ValidateDetails
        Dim blnRetOK As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor

            ' If no handler is attached, blnRetOK keeps its default False and the page fails
            ' validation.
            RaiseEvent ValidateEnvironmentDatas(blnRetOK)

            Return blnRetOK
        Finally
            ' Finally restores the cursor even when a handler throws.
            Cursor.Current = Cursors.Default
        End Try
    End Function

    Private Sub btnAccountBrowsing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccountBrowsing.Click
        Try
            ' Any exception from the browse dialog is swallowed and the user-name box is left as
            ' it was.
            Using dlgAD As New prileno.vCCCommonLib.Dialogs.DialogUserAndGroup(prileno.vCCCommonLib.Dialogs.ADBrowseType.Users, True, prileno.WinCommonLibC.Controls.SecurityObjectDisplayType.DisplayName)
                If dlgAD.ShowDialog() = DialogResult.OK Then
                    Dim lviUser As prileno.WinCommonLibC.Controls.SecurityListViewItem = dlgAD.ListViewSelectedItem
                    If lviUser IsNot Nothing Then
                        tbxUserNameShare.Text = lviUser.DomainNT4 & "\" & lviUser.Name
                    End If
                End If
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Textbox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxPasswordShare.Enter, tbxUserNameShare.Enter
        ' The cast only holds because this handler is wired to the two TextBox controls alone.
        Dim tbxT As TextBox = CType(sender, TextBox)
        tbxT.SelectAll()
    End Sub

    Private Sub Share_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxUserNameShare.TextChanged, tbxPasswordShare.TextChanged
        Try
            ' Trimming makes whitespace-only input count as empty, so a password of "  " keeps
            ' Next disabled.
            If tbxUserNameShare.Text.Trim.Length > 0 AndAlso tbxPasswordShare.Text.Trim.Length > 0 Then
                m_WizardForm.buttonNext.Enabled = True
            Else
                m_WizardForm.buttonNext.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class

#End Region

End Namespace
