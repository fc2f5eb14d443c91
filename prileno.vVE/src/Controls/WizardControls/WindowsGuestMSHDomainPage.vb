' Provides a Windows Forms wizard page on which a Windows guest is set to join either a workgroup
' or a domain, and for a domain, which credentials to use: the template's own, a name and password
' typed here, or a run-as account picked from a list. Every radio and text change enables or
' disables the dependent inputs and calls ValidateDetails, which checks the names for forbidden
' characters and switches the host wizard's Next button. SetCloneProperties fills the controls
' from a GuestCustomizationProperties object, and GetCloneProperties writes the choice back,
' clearing every field that does not apply. Run-as accounts are loaded on a BackgroundWorker that
' raises FillRunAsAccounts, and the resulting list feeds a selection dialog. GetSummitInfos adds
' "label|value" lines for the wizard's summary.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region


#Region "Imports Statements"

Imports prileno
Imports prileno.vCCAPI.Wizard
Imports prileno.vVE.GuestCustomization
Imports prileno.vVE.Dialogs

#End Region


Namespace Controls.WizardControls

''' <summary>
''' Takes part in both the create and the clone wizard through its interfaces, but GetProperties and
''' SetProperties are empty, so page data moves only through GetCloneProperties and
''' SetCloneProperties.
''' </summary>
Public Class WindowsGuestMSHDomainPage
	Inherits System.Windows.Forms.UserControl
	Implements IWizardUserControl
	Implements IWizardUserControlActivated
	Implements IVECreateWizardPage
	Implements IVECreateViaCloneWizardPage
	Implements IVECustomizeGuestOsWizardPage

	#Region "Attributes"

	Private m_Header As String
	Private m_Title As String
	Private m_IsCustomPage As Boolean
	Private m_PageIndex As Integer
	Private m_PageIsVisible As Boolean
	Private m_PageKey As String
    ''' <summary>
    ''' Resource strings for every caption, summary label and error message, supplied by the
    ''' constructor.
    ''' </summary>
    Private m_Strings As System.Resources.ResourceManager
    ''' <summary>
    ''' Passed to the run-as selection dialog and used to pick the exception source when a load
    ''' fails.
    ''' </summary>
    Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.vCenterServer
    ''' <summary>
    ''' Found lazily by ValidateDetails from the control tree, so it stays Nothing until the page
    ''' has been placed in the wizard.
    ''' </summary>
    Private m_WizardForm As prileno.vCCCommonLib.Dialogs.DialogWizardTemplate
	Private m_EmptyNewCommandBoxText As String
	''' <summary>
	''' UI culture captured on the UI thread and applied to the worker thread, so strings looked up
	''' while loading accounts use the same language.
	''' </summary>
	Private m_Culture As System.Globalization.CultureInfo
    ''' <summary>
    ''' Set when an account is chosen in the dialog or restored by SetCloneProperties;
    ''' GetCloneProperties copies its name and ID when the run-as option is checked.
    ''' </summary>
    Private m_DomainRunAsAccountSelected As VERunAsAccount

    ' added to return the correct information to the calling dialog.
    Private m_IsCloneTemplatePage As Boolean

#End Region

	#Region "Events"

	''' <summary>
	''' Raised on the BackgroundWorker thread, so the handler runs there and must assign the ByRef
	''' list; if no handler assigns it, the list stays Nothing and no dialog opens.
	''' </summary>
	Public Event FillRunAsAccounts(ByRef accountItemList As List(Of VERunAsAccount))

	#End Region

	#Region "Properties"

	Public ReadOnly Property GuestOsFamily As GuestOsFamily Implements IVECustomizeGuestOsWizardPage.GuestOsFamily
		Get
			Return GuestOsFamily.Windows
		End Get
	End Property

	Public ReadOnly Property HeaderDescription As String Implements IWizardUserControl.HeaderDescription
		Get
			Return m_Header
		End Get
	End Property

	Public ReadOnly Property HeaderTitle As String Implements IWizardUserControl.HeaderTitle
		Get
			Return m_Title
		End Get
	End Property

	''' <summary>
	''' Returns whether the current input can be committed and also enables or disables Next. For
	''' example, workgroup "MY GROUP" fails because of the space, "WORKGROUP" passes, and domain
	''' ".corp.local" fails on its leading dot.
	''' </summary>
	Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
		Dim bValid As Boolean = True

		If m_WorkgroupRadioButton.Checked Then
			' Whitespace-only input trims to empty and fails here; otherwise the loop below scans
			' the untrimmed text, so a leading or trailing space also fails.
			If String.IsNullOrEmpty(m_WorkgroupTextBox.Text.Trim) Then
				bValid = False
			Else
				' Uses the same character set the KeyPress handlers block, which still matters
				' because pasted text does not pass through KeyPress.
				For Each c As Char In m_WorkgroupTextBox.Text
					If c = CChar("\") _
					  OrElse c = CChar("/") _
					  OrElse c = CChar(":") _
					  OrElse c = CChar(",") _
					  OrElse c = CChar(";") _
					  OrElse c = CChar("*") _
					  OrElse c = CChar("+") _
					  OrElse c = CChar("=") _
					  OrElse c = CChar("?") _
					  OrElse c = CChar("""") _
					  OrElse c = CChar(">") _
					  OrElse c = CChar("<") _
					  OrElse c = CChar("[") _
					  OrElse c = CChar("]") _
					  OrElse c = CChar("|") _
					  OrElse Char.IsWhiteSpace(c) Then
						bValid = False
						Exit For
					End If
				Next
			End If
		Else
			If String.IsNullOrEmpty(m_DomainTextBox.Text.Trim) Then
				bValid = False
			ElseIf m_DomainTextBox.Text.Trim.StartsWith(".") Then
				bValid = False
			Else
				For Each c As Char In m_DomainTextBox.Text
					If c = CChar("\") _
					  OrElse c = CChar("/") _
					  OrElse c = CChar(":") _
					  OrElse c = CChar(",") _
					  OrElse c = CChar(";") _
					  OrElse c = CChar("*") _
					  OrElse c = CChar("+") _
					  OrElse c = CChar("=") _
					  OrElse c = CChar("?") _
					  OrElse c = CChar("""") _
					  OrElse c = CChar(">") _
					  OrElse c = CChar("<") _
					  OrElse c = CChar("[") _
					  OrElse c = CChar("]") _
					  OrElse c = CChar("|") _
					  OrElse Char.IsWhiteSpace(c) Then
						bValid = False
						Exit For
					End If
				Next
			End If
			' Typed credentials need a name and matching password and confirmation; two empty
			' passwords are equal and pass, and the name is not checked for characters.
			If m_DomainAdminSpecifyHereRadioButton.Checked Then
				If String.IsNullOrEmpty(m_DomainAdminNameTextBox.Text.Trim) Then
					bValid = False
				End If

				If Not m_DomainAdminPasswordTextBox.Text = m_DomainAdminConfirmPasswordTextBox.Text Then
					bValid = False
				End If
			End If
			' Only the text box is tested, which is filled either by the dialog or by
			' SetCloneProperties together with the selected account.
			If m_DomainAdminRunAsAccountRadioButton.Checked Then
				If String.IsNullOrEmpty(m_DomainRunAsAccountTextBox.Text) Then
					bValid = False
				End If
			End If
		End If

		' Assumes the page sits three levels below the wizard dialog; the lookup runs only once,
		' after which the cached form is reused.
		If m_WizardForm Is Nothing AndAlso Not Parent Is Nothing Then
			m_WizardForm = CType(Parent.Parent.Parent, vCCCommonLib.Dialogs.DialogWizardTemplate)
		End If

		' When the page is not hosted yet, as during construction, the result is only returned.
		If m_WizardForm IsNot Nothing Then
			m_WizardForm.buttonNext.Enabled = bValid
		End If

		Return bValid
	End Function

	Public ReadOnly Property WelcomePage As Boolean Implements IWizardUserControl.WelcomePage
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Recomputes validity whenever the wizard shows this page, so Next reflects the page's own
	''' state rather than the previous page's.
	''' </summary>
	Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
		ValidateDetails()
	End Sub

	''' <summary>
	''' Creates the GuestCustomizationProperties object when it is missing, then writes a consistent
	''' set: the fields of any option not chosen are set to Nothing so stale values from an earlier
	''' pass do not survive.
	''' </summary>
	Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
		If PropertiesClass IsNot Nothing Then
            If PropertiesClass.GuestCustomizationProperties Is Nothing Then PropertiesClass.GuestCustomizationProperties = New GuestCustomizationProperties

			With PropertiesClass.GuestCustomizationProperties
                ' Nothing-valued nullables used to clear the nullable credential-type and
                ' password-flag properties.
                Dim tmpCredentialUseType As Nullable(Of CredentialUseType) = Nothing
                Dim tmpPasswordHasValue As Nullable(Of Boolean) = Nothing

                If m_WorkgroupRadioButton.Checked Then
                    .WorkgroupToJoin = m_WorkgroupTextBox.Text
                    .DomainToJoin = Nothing
                    .JoinDomainCredentialTypeToUse = tmpCredentialUseType
                    .JoinDomainRunAsAccount = Nothing
                    .JoinDomainRunAsAccountId = Nothing
                    .DomainAdminName = Nothing
                    .DomainAdminPassword = Nothing
                    .DomainAdminPasswordHasValue = tmpPasswordHasValue
                Else
                    .WorkgroupToJoin = Nothing
                    .DomainToJoin = m_DomainTextBox.Text
                    ' Each credential option sets JoinDomainCredentialTypeToUse and clears the
                    ' fields belonging to the other two options.
                    If m_DomainAdminOfTemplateRadioButton.Checked Then
                        .JoinDomainCredentialTypeToUse = CredentialUseType.UseCredentialFromTemplate
                        .DomainAdminName = Nothing
                        .DomainAdminPassword = Nothing
                        .DomainAdminPasswordHasValue = tmpPasswordHasValue

                        .JoinDomainRunAsAccount = Nothing
                        .JoinDomainRunAsAccountId = Nothing
                    ElseIf m_DomainAdminSpecifyHereRadioButton.Checked Then
                        .JoinDomainCredentialTypeToUse = CredentialUseType.UseManuallySpecifiedCredential
                        .DomainAdminName = m_DomainAdminNameTextBox.Text
                        ' An empty typed password is stored as Nothing with
                        ' DomainAdminPasswordHasValue False, which separates "typed but empty"
                        ' from the Nothing flag used when no typed credential applies.
                        If String.IsNullOrEmpty(m_DomainAdminPasswordTextBox.Text) Then
                            .DomainAdminPassword = Nothing
                            .DomainAdminPasswordHasValue = False
                        Else
                            .DomainAdminPassword = m_DomainAdminPasswordTextBox.Text
                            .DomainAdminPasswordHasValue = True
                        End If

                        .JoinDomainRunAsAccount = Nothing
                        .JoinDomainRunAsAccountId = Nothing
                    ElseIf m_DomainAdminRunAsAccountRadioButton.Checked Then
                        .JoinDomainCredentialTypeToUse = CredentialUseType.UseRunAsAccount
                        .DomainAdminName = Nothing
                        .DomainAdminPassword = Nothing
                        .DomainAdminPasswordHasValue = tmpPasswordHasValue

                        ' Name and ID come from the stored account object, not from the text box.
                        .JoinDomainRunAsAccount = m_DomainRunAsAccountSelected.Name
                        .JoinDomainRunAsAccountId = m_DomainRunAsAccountSelected.ID
                    End If
                End If

			End With
		End If
	End Sub

    Public Property IsCloneTemplatePage As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_IsCloneTemplatePage
        End Get
        Set(value As Boolean)
            m_IsCloneTemplatePage = value
        End Set
    End Property

	''' <summary>
	''' Filling the controls raises their CheckedChanged and TextChanged handlers, so enablement and
	''' the Next button follow the loaded data without further calls.
	''' </summary>
	Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
		If PropertiesClass IsNot Nothing AndAlso PropertiesClass.GuestCustomizationProperties IsNot Nothing Then
			With PropertiesClass.GuestCustomizationProperties
                ' An empty DomainToJoin means workgroup mode; all domain inputs are blanked and
                ' the credential choice returns to the template default.
                If String.IsNullOrEmpty(.DomainToJoin) Then
                    m_WorkgroupRadioButton.Checked = True
                    If String.IsNullOrEmpty(.WorkgroupToJoin) Then
                        m_WorkgroupTextBox.Text = String.Empty
                    Else
                        m_WorkgroupTextBox.Text = .WorkgroupToJoin
                    End If
					m_DomainTextBox.Text = String.Empty
					m_DomainAdminNameTextBox.Text = String.Empty
					m_DomainAdminPasswordTextBox.Text = String.Empty
					m_DomainAdminConfirmPasswordTextBox.Text = String.Empty
					m_DomainRunAsAccountTextBox.Text = String.Empty
					m_DomainAdminOfTemplateRadioButton.Checked = True
				Else
					m_DomainRadioButton.Checked = True
					m_WorkgroupTextBox.Text = String.Empty
					m_DomainTextBox.Text = .DomainToJoin

                    ' A missing credential type, or any value other than the two handled cases,
                    ' falls back to the template's credentials.
                    If .JoinDomainCredentialTypeToUse.HasValue Then
                        Select Case .JoinDomainCredentialTypeToUse.Value
                            Case CredentialUseType.UseManuallySpecifiedCredential
                                m_DomainAdminSpecifyHereRadioButton.Checked = True
                            Case CredentialUseType.UseRunAsAccount
                                m_DomainAdminRunAsAccountRadioButton.Checked = True
                            Case Else
                                m_DomainAdminOfTemplateRadioButton.Checked = True
                        End Select
                    Else
                        m_DomainAdminOfTemplateRadioButton.Checked = True
                    End If

                    If String.IsNullOrEmpty(.DomainAdminName) Then
                        m_DomainAdminNameTextBox.Text = String.Empty
                    Else
                        m_DomainAdminNameTextBox.Text = .DomainAdminName
                    End If
                    If String.IsNullOrEmpty(.DomainAdminPassword) Then
                        m_DomainAdminPasswordTextBox.Text = String.Empty
                        m_DomainAdminConfirmPasswordTextBox.Text = String.Empty
                    Else
                        m_DomainAdminPasswordTextBox.Text = .DomainAdminPassword
                        ' The confirmation box gets the same password so the match check in
                        ' ValidateDetails passes for restored data.
                        m_DomainAdminConfirmPasswordTextBox.Text = .DomainAdminPassword
                    End If

                    ' The run-as account is restored only when both name and ID exist; the rebuilt
                    ' account carries just those two values, which is all GetCloneProperties reads
                    ' back.
                    If Not String.IsNullOrEmpty(.JoinDomainRunAsAccount) AndAlso Not String.IsNullOrEmpty(.JoinDomainRunAsAccountId) Then
                        m_DomainRunAsAccountTextBox.Text = .JoinDomainRunAsAccount
                        m_DomainRunAsAccountSelected = New VERunAsAccount(.JoinDomainRunAsAccount, .JoinDomainRunAsAccountId, Nothing, Nothing, Nothing)
                    End If
				End If
			End With
		End If
	End Sub

	Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
		' This function is only needed for the interface.
	End Sub

	''' <summary>
	''' Hidden pages add nothing; each entry is "label|value", and for domains the lines added
	''' depend on the checked credential option.
	''' </summary>
	Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
		If PageIsVisible = False Then
			Return
		End If

		If m_WorkgroupRadioButton.Checked Then
            Infos.Enqueue(m_Strings.GetString("SumitWindowsWorkgroupName") + "|" + m_WorkgroupTextBox.Text)
		Else
			Infos.Enqueue(m_Strings.GetString("SummitWindowsDomainName") + "|" + m_DomainTextBox.Text)
			If m_DomainAdminOfTemplateRadioButton.Checked Then
                Infos.Enqueue(m_Strings.GetString("SummitDomainAdminName") + "|<" + m_Strings.GetString("SummitUseJoinDomainAccountOfTemplate") + ">")
            End If
            If m_DomainAdminSpecifyHereRadioButton.Checked Then
                Infos.Enqueue(m_Strings.GetString("SummitDomainAdminName") + "|" + m_DomainAdminNameTextBox.Text)
                ' A fixed mask is shown so the summary never reveals the password or its length.
                Infos.Enqueue(m_Strings.GetString("SummitDomainAdminPassword") + "|********")
            End If
            If m_DomainAdminRunAsAccountRadioButton.Checked Then
                Infos.Enqueue(m_Strings.GetString("SummitJoinDomainRunAs") + "|" + m_DomainRunAsAccountTextBox.Text)
            End If
        End If
	End Sub

	Public ReadOnly Property IsCustomPage As Boolean Implements IVECreateWizardPage.IsCustomPage
		Get
			Return m_IsCustomPage
		End Get
	End Property

	Public Property PageIndex As Integer Implements IVECreateWizardPage.PageIndex
		Get
			Return m_PageIndex
		End Get
		Set(ByVal value As Integer)
			m_PageIndex = value
		End Set
	End Property

	Public Property PageIsVisible As Boolean Implements IVECreateWizardPage.PageIsVisible
		Get
			Return m_PageIsVisible
		End Get
		Set(ByVal Value As Boolean)
			m_PageIsVisible = Value
		End Set
	End Property

	Public Property PageKey As String Implements IVECreateWizardPage.PageKey
		Get
			Return m_PageKey
		End Get
		Set(ByVal Value As String)
			m_PageKey = Value
		End Set
	End Property

	Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
		' This procedure isn't necessary for Virtual Machine
	End Sub

    ''' <summary>
    ''' Uses the index, converted to text, as the page key.
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vCenterServer)
		' This call is required by the Windows Form Designer.
		InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_VEType = VEType
		Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Same as the other constructor but with an explicit key.
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vCenterServer)
		' This call is required by the Windows Form Designer.
		InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_VEType = VEType
		Initialize(Index, Key, Strings, IsCustom)
    End Sub

	''' <summary>
	''' Loads captions, clears every input and disables the credential inputs before the radio
	''' buttons are set, so the CheckedChanged handlers fired at the end find the controls in a
	''' known state.
	''' </summary>
	Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
		m_Strings = Strings
		m_IsCustomPage = IsCustom
		PageIndex = Index
		PageKey = Key

		PageIsVisible = True

		m_Header = m_Strings.GetString("HeaderWindowsGuestDomainPage")
		m_Title = m_Strings.GetString("TitleWindowsGuestDomainPage")

		m_WorkgroupLabel.Text = m_Strings.GetString("WorkgroupLabel")
		m_DomainLabel.Text = m_Strings.GetString("DomainLabel")
		m_DomainAdminOfTemplateLabel.Text = m_Strings.GetString("DomainAdminOfTemplateLabel")
		m_DomainAdminSpecifyHereLabel.Text = m_Strings.GetString("DomainAdminSpecifyHereLabel")
		m_DomainAdminNameLabel.Text = m_Strings.GetString("DomainAdminAccountLabel")
		m_DomainAdminPasswordLabel.Text = m_Strings.GetString("DomainAdminPasswordLabel")
		m_DomainAdminConfirmPasswordLabel.Text = m_Strings.GetString("DomainAdminConfirmPasswordLabel")
        m_DomainAdminRunAsAccountLabel.Text = m_Strings.GetString("DomainAdminRunAsAccountLabel")
        m_DomainRunAsAccountButton.Text = m_Strings.GetString("BrowseRunAsAccountButton")

		m_WorkgroupTextBox.Text = String.Empty
		m_DomainTextBox.Text = String.Empty

		m_DomainAdminNameLabel.Enabled = False
		m_DomainAdminNameTextBox.Enabled = False
        m_DomainAdminNameTextBox.Text = String.Empty

		m_DomainAdminPasswordLabel.Enabled = False
		m_DomainAdminPasswordTextBox.Enabled = False
        m_DomainAdminPasswordTextBox.Text = String.Empty

		m_DomainAdminConfirmPasswordLabel.Enabled = False
        m_DomainAdminConfirmPasswordTextBox.Enabled = False
		m_DomainAdminConfirmPasswordTextBox.Text = String.Empty

		m_DomainRunAsAccountButton.Enabled = False
		m_DomainRunAsAccountTextBox.Enabled = False
		m_DomainRunAsAccountTextBox.Text = String.Empty

		' The template option is checked before the workgroup option, so the domain credential
		' group starts on the template choice and the page then opens in workgroup mode with the
		' domain panel disabled.
		m_DomainAdminOfTemplateRadioButton.Checked = True
		m_WorkgroupRadioButton.Checked = True
	End Sub

	''' <summary>
	''' Started by the browse button; the IsBusy guard keeps a second click from starting another
	''' load while one is pending.
	''' </summary>
	Private Sub StartLoadingRunAsAccounts()
		m_Culture = System.Threading.Thread.CurrentThread.CurrentUICulture

		' Creates a worker only when none is assigned, and turns off progress reporting and
		' cancellation, which this page does not use.
		If m_LoadRunAsAccountsBackgroundWorker Is Nothing Then
			m_LoadRunAsAccountsBackgroundWorker = New System.ComponentModel.BackgroundWorker
		End If
		m_LoadRunAsAccountsBackgroundWorker.WorkerReportsProgress = False
		m_LoadRunAsAccountsBackgroundWorker.WorkerSupportsCancellation = False

		If m_LoadRunAsAccountsBackgroundWorker.IsBusy = False Then
			m_LoadRunAsAccountsBackgroundWorker.RunWorkerAsync()
			' The progress form is shown after the work starts and is closed in
			' RunWorkerCompleted.
			VEHelperClass.StartProgressFormModal(ParentForm)
		End If
	End Sub

	''' <summary>
	''' Runs on a worker thread: it applies the captured culture, asks the event handler for the
	''' accounts and hands them back through e.Result.
	''' </summary>
	Private Sub m_LoadRunAsAccountsBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_LoadRunAsAccountsBackgroundWorker.DoWork
		System.Threading.Thread.CurrentThread.CurrentUICulture = m_Culture

		Dim listOfAccounts As List(Of VERunAsAccount) = Nothing

		RaiseEvent FillRunAsAccounts(listOfAccounts)

		e.Result = listOfAccounts
	End Sub

	''' <summary>
	''' Runs when loading ends; the progress form is closed first so the error message or selection
	''' dialog is not left behind it.
	''' </summary>
	Private Sub m_LoadRunAsAccountsBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_LoadRunAsAccountsBackgroundWorker.RunWorkerCompleted
		VEHelperClass.StopProgressForm()

		' A failure is logged through the shared exception handler with a localized message, and
		' no dialog opens.
		If e.Error IsNot Nothing Then
			vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCCommonLib.ExceptionHandler.vCCExceptionType.ErrorBackgroundTask, e.Error, VEHelperClass.GetExceptionSource(m_VEType), m_Strings.GetString("ErrorLoadTemplate"), True)
		ElseIf TypeOf e.Result Is List(Of VERunAsAccount) Then
			Dim accountItemList As List(Of VERunAsAccount) = CType(e.Result, List(Of VERunAsAccount))
			Using dialog As SelectRunAsAccount = New SelectRunAsAccount()
				dialog.Initialize(m_VEType, accountItemList)
				' Brings the wizard's owner, or the wizard itself, to the front before the modal
				' selection dialog opens over it.
				If ParentForm.Owner IsNot Nothing Then
                    ParentForm.Owner.Activate()
				Else
                    ParentForm.Activate()
				End If

                ' Setting the text raises TextChanged, which revalidates now that a run-as account
                ' exists.
                If dialog.ShowDialog(ParentForm) = DialogResult.OK Then
                    Dim actAccount As VERunAsAccount = dialog.GetSelectedAccount
                    m_DomainRunAsAccountTextBox.Text = actAccount.Name
                    m_DomainRunAsAccountSelected = actAccount
                End If
            End Using
        End If
	End Sub

	''' <summary>
	''' CheckedChanged fires for both the radio being checked and the one being unchecked; acting
	''' only on Checked does the work once per switch.
	''' </summary>
	Private Sub m_WorkgroupRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_WorkgroupRadioButton.CheckedChanged
		If m_WorkgroupRadioButton.Checked Then
			m_DomainAdminTableLayoutPanel.Enabled = False
			m_DomainTextBox.Enabled = False
			m_WorkgroupTextBox.Enabled = True
			ValidateDetails()
		End If
	End Sub

	''' <summary>
	''' Enabling the whole credential panel makes the domain credential options usable; the inputs
	''' inside still follow their own radio handlers.
	''' </summary>
	Private Sub m_DomainRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainRadioButton.CheckedChanged
		If m_DomainRadioButton.Checked Then
			m_DomainAdminTableLayoutPanel.Enabled = True
			m_DomainTextBox.Enabled = True
			m_WorkgroupTextBox.Enabled = False
			ValidateDetails()
		End If
	End Sub

	''' <summary>
	''' Swallows forbidden keystrokes before they reach the box, and a dot when the box is empty, so
	''' "." cannot start a name while "a." is allowed.
	''' </summary>
	Private Sub m_DomainTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_DomainTextBox.KeyPress
		Dim bValid As Boolean = True

		If e.KeyChar = "\"c _
		  OrElse e.KeyChar = "/"c _
		  OrElse e.KeyChar = ":"c _
		  OrElse e.KeyChar = ","c _
		  OrElse e.KeyChar = ";"c _
		  OrElse e.KeyChar = "*"c _
		  OrElse e.KeyChar = "+"c _
		  OrElse e.KeyChar = "="c _
		  OrElse e.KeyChar = "?"c _
		  OrElse e.KeyChar = """"c _
		  OrElse e.KeyChar = ">"c _
		  OrElse e.KeyChar = "<"c _
		  OrElse e.KeyChar = "["c _
		  OrElse e.KeyChar = "]"c _
		  OrElse e.KeyChar = "|"c _
		  OrElse Char.IsWhiteSpace(e.KeyChar) Then
			bValid = False
		End If

		If e.KeyChar = "."c AndAlso String.IsNullOrEmpty(m_DomainTextBox.Text) Then
			bValid = False
		End If

		If Not bValid Then
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' Pasted or programmatic text skips KeyPress, so validation runs again on every change.
	''' </summary>
	Private Sub m_DomainTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainTextBox.TextChanged
		ValidateDetails()
	End Sub

    ''' <summary>
    ''' Applies the same key filter to the workgroup box, including the leading-dot rule.
    ''' </summary>
    Private Sub m_WorkgroupTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_WorkgroupTextBox.KeyPress
        Dim bValid As Boolean = True

        If e.KeyChar = "\"c _
          OrElse e.KeyChar = "/"c _
          OrElse e.KeyChar = ":"c _
          OrElse e.KeyChar = ","c _
          OrElse e.KeyChar = ";"c _
          OrElse e.KeyChar = "*"c _
          OrElse e.KeyChar = "+"c _
          OrElse e.KeyChar = "="c _
          OrElse e.KeyChar = "?"c _
          OrElse e.KeyChar = """"c _
          OrElse e.KeyChar = ">"c _
          OrElse e.KeyChar = "<"c _
          OrElse e.KeyChar = "["c _
          OrElse e.KeyChar = "]"c _
          OrElse e.KeyChar = "|"c _
          OrElse Char.IsWhiteSpace(e.KeyChar) Then
            bValid = False
        End If

        If e.KeyChar = "."c AndAlso String.IsNullOrEmpty(m_WorkgroupTextBox.Text) Then
            bValid = False
        End If

        If Not bValid Then
            e.Handled = True
        End If
    End Sub

    Private Sub m_WorkgroupTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_WorkgroupTextBox.TextChanged
		ValidateDetails()
	End Sub

	Private Sub m_DomainAdminNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminNameTextBox.TextChanged
		ValidateDetails()
	End Sub

	Private Sub m_DomainAdminPasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminPasswordTextBox.TextChanged
		ValidateDetails()
	End Sub

	Private Sub m_DomainAdminConfirmPasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminConfirmPasswordTextBox.TextChanged
		ValidateDetails()
	End Sub

	''' <summary>
	''' Lets each caption label act as its radio's text; PerformClick checks the radio and so runs
	''' its CheckedChanged handler.
	''' </summary>
	Private Sub m_WorkgroupLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_WorkgroupLabel.Click
		m_WorkgroupRadioButton.PerformClick()
	End Sub

	Private Sub m_DomainLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainLabel.Click
		m_DomainRadioButton.PerformClick()
	End Sub

	Private Sub m_DomainAdminOfTemplateLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminOfTemplateLabel.Click
		m_DomainAdminOfTemplateRadioButton.PerformClick()
	End Sub

	Private Sub m_DomainAdminSpecifyHereLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminSpecifyHereLabel.Click
		m_DomainAdminSpecifyHereRadioButton.PerformClick()
	End Sub

	Private Sub m_DomainAdminRunAsAccountLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminRunAsAccountLabel.Click
		m_DomainAdminRunAsAccountRadioButton.PerformClick()
	End Sub

	''' <summary>
	''' Starts loading accounts in the background; the selection dialog opens only when the load
	''' finishes.
	''' </summary>
	Private Sub m_DomainRunAsAccountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainRunAsAccountButton.Click
		StartLoadingRunAsAccounts()
	End Sub

	''' <summary>
	''' The template option has no inputs of its own, so selecting it only revalidates, dropping the
	''' name, password or run-as requirements.
	''' </summary>
	Private Sub m_DomainAdminOfTemplateRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminOfTemplateRadioButton.CheckedChanged
		If m_DomainAdminOfTemplateRadioButton.Checked Then
			ValidateDetails()
		End If
	End Sub

	''' <summary>
	''' The unchecked branch only disables inputs and does not validate, because the newly checked
	''' option's handler does that.
	''' </summary>
	Private Sub m_DomainAdminSpecifyHereRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminSpecifyHereRadioButton.CheckedChanged
		If m_DomainAdminSpecifyHereRadioButton.Checked Then
			m_DomainAdminNameLabel.Enabled = True
			m_DomainAdminNameTextBox.Enabled = True
			m_DomainAdminPasswordLabel.Enabled = True
			m_DomainAdminPasswordTextBox.Enabled = True
			m_DomainAdminConfirmPasswordLabel.Enabled = True
			m_DomainAdminConfirmPasswordTextBox.Enabled = True
			ValidateDetails()
		Else
			m_DomainAdminNameLabel.Enabled = False
			m_DomainAdminNameTextBox.Enabled = False
			m_DomainAdminPasswordLabel.Enabled = False
			m_DomainAdminPasswordTextBox.Enabled = False
			m_DomainAdminConfirmPasswordLabel.Enabled = False
			m_DomainAdminConfirmPasswordTextBox.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Same pattern as the typed-credential option: the browse button and account box are usable
	''' only while this option is checked.
	''' </summary>
	Private Sub m_DomainAdminRunAsAccountRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainAdminRunAsAccountRadioButton.CheckedChanged
		If m_DomainAdminRunAsAccountRadioButton.Checked Then
			m_DomainRunAsAccountButton.Enabled = True
			m_DomainRunAsAccountTextBox.Enabled = True
			ValidateDetails()
		Else
			m_DomainRunAsAccountButton.Enabled = False
			m_DomainRunAsAccountTextBox.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Changes here come from the selection dialog or SetCloneProperties; revalidating clears the
	''' empty run-as failure.
	''' </summary>
	Private Sub m_DomainRunAsAccountTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DomainRunAsAccountTextBox.TextChanged
		ValidateDetails()
	End Sub

#End Region


End Class

End Namespace
