Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCCommonLib.ProgressForm
Imports prileno.vVE.COMMON
Imports prileno.vVE.Dialogs
Imports prileno.vVE.GuestCustomization
Imports prileno.vVE.Settings

Namespace Controls.WizardControls
''' <summary>
''' This wizard page sets how the Windows guest's local administrator is credentialed (from the
''' template, explicitly, or through a run-as account) and optionally enables autologon. It reads
''' from and writes to GuestCustomizationProperties.
''' </summary>
Public Class WindowsGuestMSHAdminAutologonPage
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage
    Implements IVECreateViaCloneWizardPage
    Implements prileno.vVE.GuestCustomization.IVECustomizeGuestOsWizardPage

    Private m_Header As String
    Private m_Title As String
    Private m_IsCustomPage As Boolean

    Private m_IsCloneTemplatePage As Boolean
    Private m_PageIndex As Integer
    Private m_PageIsVisible As Boolean

    Private m_PageKey As String                                   'Implements IWizardUserControl
    Private m_Strings As Resources.ResourceManager                 'Language string ressources
    Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.vSphere

    Private m_WizardForm As DialogWizardTemplate

    Private m_Culture As Globalization.CultureInfo                'Contains the current culture information
    'is used if the UI Thread changed
    Private m_ShowAdministratorAccountName As Boolean

    ''' <summary>
    ''' This is Nothing until the first Browse click. It selects which field a loaded account is
    ''' written to.
    ''' </summary>
    Private m_RunAsAccountBrowsed As RunAsAccountType? 'wird gesetzt, wenn die Run As Account Liste geladen wird.

    'Speichert den ausgewählten Account ab.
    Private m_AdminRunAsAccountSelected As VERunAsAccount
    'Speichert den ausgewählten Account ab.
    Private m_AutologonRunAsAccountSelected As VERunAsAccount

    ''' <summary>
    ''' This marks which Browse button started the current run-as account load.
    ''' </summary>
    Private Enum RunAsAccountType
        ''' <summary>
        ''' Run As Account wurde für Admin-Konto gebraucht.
        ''' </summary>
        Admin = 0

        ''' <summary>
        ''' Run As Account wurde für Autologon gebraucht.
        ''' </summary>
        Autologon
    End Enum

    ''' <summary>
    ''' Consumers supply the run-as account list through this event. It is raised on the background
    ''' worker thread.
    ''' </summary>
    Public Event FillRunAsAccounts(ByRef accountItemList As List(Of VERunAsAccount))

    Public ReadOnly Property GuestOsFamily() As prileno.vVE.GuestCustomization.GuestOsFamily Implements prileno.vVE.GuestCustomization.IVECustomizeGuestOsWizardPage.GuestOsFamily
        Get
            ' This page only ever applies to Windows guests.
            Return prileno.vVE.GuestCustomization.GuestOsFamily.Windows
        End Get
    End Property

    ''' <summary>
    ''' Gets the header description for this page.
    ''' </summary>
    ''' <value>The header of the page</value>
    Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
        Get
            Return m_Header
        End Get
    End Property

    ''' <summary>
    ''' Gets the title to display next to the wizard icon for this page.
    ''' </summary>
    ''' <value>The title of the page</value>
    Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
        Get
            Return m_Title
        End Get
    End Property

    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails

#Region " Variables "

        Dim NoErrors As Boolean = True
#End Region 'Variables

        'Check the user name and the password confirmation
        If m_AdminCredentialSpecifyHereRadioButton.Checked Then 'die Prüfung ist notwendig weil Clone Templates asynchron aktualisiert werden.
            ' The user name is required only when the field is shown. The password may be empty,
            ' but it must equal the confirmation.
            If m_ShowAdministratorAccountName AndAlso String.IsNullOrEmpty(m_UserNameTextBox.Text) Then
                NoErrors = False
            End If
            If m_PasswordTextBox.Text <> m_ConfirmPasswordTextBox.Text Then
                NoErrors = False
            End If
        End If

        If m_AdminCredentialRunAsAccountRadioButton.Checked Then 'die Prüfung ist notwendig weil Clone Templates asynchron aktualisiert werden.
            If String.IsNullOrEmpty(m_AdminRunAsAccountTextBox.Text) Then
                NoErrors = False
            End If
        End If

        ' Autologon requires a run-as account. The number of logons needs no check because the
        ' control limits it to 1..100.
        If m_AutologonCheckBox.Checked Then
            If String.IsNullOrEmpty(m_AutologonRunAsAccountTextBox.Text) Then
                NoErrors = False
            End If
        End If

        'The following line is common for all VirtualEnvironmentTypes and can be applied here:
        '
        'Enable or disable the Next Page button based on the result in the NoErrors variable
        If m_WizardForm Is Nothing Then
            ' In the designer Parent is still Nothing, so the page must not look up the wizard
            ' form there.
            If Not Parent Is Nothing Then 'Im Designer gibt es noch keine Eltern, deshlab gibt es hier eine Nothing-Prüfung
                'Get the WizardForm object reference from the parent UserControl,
                'The parent object is in this case Panel is placed on it by vCC
                m_WizardForm = CType(Parent.Parent.Parent, prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)
            End If
        End If
        If Not m_WizardForm Is Nothing Then
            ' Next is enabled only while every check for the selected options passes. Each input
            ' change handler calls this method, so the button follows the current input.
            m_WizardForm.buttonNext.Enabled = NoErrors
        End If

        Return NoErrors
    End Function

    ''' <summary>
    ''' Denotes that this page is not a WelcomePage
    ''' </summary>
    ''' <value>returns FALSE on this pages and TRUE on the welcome page</value>
    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' This method loops while it is visible when selectabled by the user.
    ''' </summary>
    ''' <remarks>
    ''' Use this method to execute some code periodically.  It is a good idea
    ''' to put a return statement at the beginning of the procedure unless you want
    ''' all of the code in the procedure to be executed repeatidly and without end.
    ''' </remarks>
    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        ' This revalidates on activation so Next matches this page's state whenever it is shown.
        ValidateDetails()
    End Sub

    ''' <summary>
    ''' After the properties of a guest template is loaded, populate this page with those properties fo the
    ''' selected guest template.
    ''' </summary>
    ''' <param name="PropertiesClass" />
    Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
        'save properties
        If PropertiesClass IsNot Nothing Then
            If PropertiesClass.GuestCustomizationProperties Is Nothing Then
                ' The guest customization properties are created on first use so the assignments
                ' below always have a target.
                PropertiesClass.GuestCustomizationProperties = New GuestCustomizationProperties
            End If
            ' This is a reference to the object inside PropertiesClass, so every assignment below
            ' changes the caller's properties directly.
            Dim TempProperties As GuestCustomizationProperties = PropertiesClass.GuestCustomizationProperties
            If m_AdminCredentialOfTemplateRadioButton.Checked Then
                TempProperties.AdminCredentialTypeToUse = CredentialUseType.FromTemplate
                ' The explicit and run-as fields are cleared so values from another credential
                ' type do not carry over.
                TempProperties.Admin = Nothing
                TempProperties.AdminPassword = Nothing
                TempProperties.AdminPasswordHasValue = Nothing
                TempProperties.AdminPasswordRunAsAccount = Nothing
                TempProperties.AdminPasswordRunAsAccountId = Nothing
            ElseIf m_AdminCredentialSpecifyHereRadioButton.Checked Then
                TempProperties.AdminCredentialTypeToUse = CredentialUseType.Explicit
                TempProperties.Admin = m_UserNameTextBox.Text
                ' An empty password is stored as Nothing with AdminPasswordHasValue False, so
                ' "explicit, no password" is recorded separately from FromTemplate.
                If String.IsNullOrEmpty(m_PasswordTextBox.Text) Then
                    TempProperties.AdminPassword = Nothing
                    TempProperties.AdminPasswordHasValue = False
                Else
                    TempProperties.AdminPassword = m_PasswordTextBox.Text
                    TempProperties.AdminPasswordHasValue = True
                End If
                TempProperties.AdminPasswordRunAsAccount = Nothing
                TempProperties.AdminPasswordRunAsAccountId = Nothing
            ElseIf m_AdminCredentialRunAsAccountRadioButton.Checked Then
                TempProperties.AdminCredentialTypeToUse = CredentialUseType.RunAsAccount
                TempProperties.Admin = Nothing
                TempProperties.AdminPassword = Nothing
                TempProperties.AdminPasswordHasValue = Nothing
                ' With no account selected, the run-as name and id keep whatever the properties
                ' object already held.
                If Not m_AdminRunAsAccountSelected Is Nothing Then
                    TempProperties.AdminPasswordRunAsAccount = m_AdminRunAsAccountSelected.Name
                    TempProperties.AdminPasswordRunAsAccountId = m_AdminRunAsAccountSelected.ID
                End If
            End If
            If m_AutologonCheckBox.Checked Then
                TempProperties.AutoLogon = True
                ' The control shows no decimal places and ranges from 1 to 100, so the value is
                ' already whole. For example, 3 becomes 3.
                TempProperties.AutoLogonNumber = Convert.ToInt32(m_NumberOfLogonsNumericUpDown.Value)
                ' With no account selected, AutoLogonCredential and AutoLogonCredentialId keep
                ' whatever the properties object already held.
                If Not m_AutologonRunAsAccountSelected Is Nothing Then
                    TempProperties.AutoLogonCredential = m_AutologonRunAsAccountSelected.Name
                    TempProperties.AutoLogonCredentialId = m_AutologonRunAsAccountSelected.ID
                End If
            Else
                TempProperties.AutoLogon = False
                TempProperties.AutoLogonNumber = 0
            End If
        End If
    End Sub

    Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_IsCloneTemplatePage
        End Get
        Set(ByVal value As Boolean)
            m_IsCloneTemplatePage = value
        End Set
    End Property

    Public Property ShowAdministratorAccountName() As Boolean
        Get
            Return m_ShowAdministratorAccountName
        End Get
        Set(ByVal value As Boolean)
            m_ShowAdministratorAccountName = value
            If value Then
                m_UserNameLabel.Visible = True
                m_UserNameTextBox.Visible = True
            Else
                ' Hiding also disables the fields. Showing does not enable them; the SpecifyHere
                ' radio handler enables them the next time that option is checked.
                m_UserNameLabel.Visible = False
                m_UserNameTextBox.Visible = False
                m_UserNameLabel.Enabled = False
                m_UserNameTextBox.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Populates this page with those properties of a guest template.
    ''' </summary>
    ''' <param name="PropertiesClass" />
    Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
        'copy settings to page controls
        If PropertiesClass IsNot Nothing Then
            If PropertiesClass.GuestCustomizationProperties IsNot Nothing Then
                Dim TempProperties As GuestCustomizationProperties = PropertiesClass.GuestCustomizationProperties
                'pre-fill credential type to use
                Select Case TempProperties.AdminCredentialTypeToUse
                    Case CredentialUseType.Explicit
                        ' Setting Checked raises the CheckedChanged handlers, which enable the
                        ' matching controls and revalidate. All three radio buttons share one
                        ' panel, so checking one unchecks the others.
                        m_AdminCredentialSpecifyHereRadioButton.Checked = True
                    Case CredentialUseType.RunAsAccount
                        m_AdminCredentialRunAsAccountRadioButton.Checked = True
                    Case Else
                        m_AdminCredentialOfTemplateRadioButton.Checked = True
                End Select

                ' A hidden user name field is left untouched.
                If m_ShowAdministratorAccountName Then
                    'Pre-fill user name
                    If String.IsNullOrEmpty(TempProperties.Admin) Then
                        m_UserNameTextBox.Text = String.Empty
                    Else
                        m_UserNameTextBox.Text = TempProperties.Admin
                    End If
                End If
                'Pre-fill password
                If String.IsNullOrEmpty(TempProperties.AdminPassword) Then
                    ' Both boxes get the same value so the confirmation check in ValidateDetails
                    ' passes after pre-filling.
                    m_PasswordTextBox.Text = String.Empty
                    m_ConfirmPasswordTextBox.Text = String.Empty
                Else
                    m_PasswordTextBox.Text = TempProperties.AdminPassword
                    m_ConfirmPasswordTextBox.Text = TempProperties.AdminPassword
                End If

                'Pre-fill local admin run as account.
                If Not String.IsNullOrEmpty(TempProperties.AdminPasswordRunAsAccount) AndAlso Not String.IsNullOrEmpty(TempProperties.AdminPasswordRunAsAccountId) Then
                    m_AdminRunAsAccountTextBox.Text = TempProperties.AdminPasswordRunAsAccount
                    m_AdminRunAsAccountSelected = New VERunAsAccount(TempProperties.AdminPasswordRunAsAccount, TempProperties.AdminPasswordRunAsAccountId, Nothing, Nothing, Nothing)
                Else
                    m_AdminRunAsAccountTextBox.Text = String.Empty
                    m_AdminRunAsAccountSelected = Nothing
                End If

                'Pre-fill Autologon check box
                If TempProperties.AutoLogon Then
                    m_AutologonCheckBox.Checked = True
                    ' NumericUpDown.Value throws ArgumentOutOfRangeException outside
                    ' Minimum..Maximum. Minimum is 1 and Maximum is the default 100, so an
                    ' AutoLogonNumber of 0 or above 100 fails here.
                    m_NumberOfLogonsNumericUpDown.Value = Convert.ToDecimal(TempProperties.AutoLogonNumber)
                Else
                    m_AutologonCheckBox.Checked = False
                End If

                'Pre-fill autologon run as account.
                If Not String.IsNullOrEmpty(TempProperties.AutoLogonCredential) AndAlso Not String.IsNullOrEmpty(TempProperties.AutoLogonCredentialId) Then
                    m_AutologonRunAsAccountTextBox.Text = TempProperties.AutoLogonCredential
                    m_AutologonRunAsAccountSelected = New VERunAsAccount(TempProperties.AutoLogonCredential, TempProperties.AutoLogonCredentialId, Nothing, Nothing, Nothing)
                Else
                    m_AutologonRunAsAccountTextBox.Text = String.Empty
                    m_AutologonRunAsAccountSelected = Nothing
                End If
            End If
        End If
    End Sub

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        'currently not used on this page
    End Sub

    Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        ' A hidden page adds nothing to the summary.
        If Not PageIsVisible Then
            Return
        End If

        'write all summits information
        If m_AdminCredentialOfTemplateRadioButton.Checked Then
            ' Summary entries use the format "label|value". When a value is not shown, a localized
            ' placeholder in angle brackets replaces it.
            Infos.Enqueue(m_Strings.GetString("SummitLocalAdministrator") + "|" + "<" + m_Strings.GetString("SummitUseLocalAdminOfTemplate") + ">")
        End If
        If m_AdminCredentialSpecifyHereRadioButton.Checked Then
            If m_ShowAdministratorAccountName Then
                Infos.Enqueue(m_Strings.GetString("SummitLocalAdministrator") + "|" + m_UserNameTextBox.Text)
            Else
                Infos.Enqueue(m_Strings.GetString("SummitLocalAdministrator") + "|" + "<" + m_Strings.GetString("SummitUseLocalAdminSpecified") + ">")
            End If
            ' The password is always shown as eight asterisks, so its length is not revealed.
            Infos.Enqueue(m_Strings.GetString("SummitAdminPassword") + "|" + "********")
        End If

        If m_AdminCredentialRunAsAccountRadioButton.Checked Then
            Infos.Enqueue(m_Strings.GetString("SummitLocalAdministratorRunAs") + "|" + m_AdminRunAsAccountTextBox.Text)
        End If

        If m_AutologonCheckBox.Checked Then
            ' CStr formats the decimal using the current culture.
            Infos.Enqueue(m_Strings.GetString("SummitNumberOfLogons") + "|" + CStr(m_NumberOfLogonsNumericUpDown.Value))
            Infos.Enqueue(m_Strings.GetString("SummitAutologonRunAsAccount") + "|" + m_AutologonRunAsAccountTextBox.Text)
        End If

    End Sub

    ''' <summary>
    ''' Denotes that this page is a Custom page
    ''' </summary>
    ''' <value>Returns true/false based on it being displayed</value>
    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_IsCustomPage
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the index of this page relative to the order in which the page was added to the main form.
    ''' </summary>
    ''' <value>The index of the page</value>
    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_PageIndex
        End Get
        Set(ByVal value As Integer)
            m_PageIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that indicates whether or not the page should be displayed.
    ''' </summary>
    ''' <value>True = Visible, False = Not visible</value>
    ''' <remarks>
    ''' By default, PageIsVisible is true. If PageIsVisible is set to false when
    ''' a page is being displayed the framework will automatically move to the next
    ''' page.  This can be usfull to show and hide pages on selection of values 
    ''' on earlier pages.
    ''' </remarks>
    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_PageIsVisible
        End Get
        Set(ByVal value As Boolean)
            m_PageIsVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a key to use when identifying this page.  
    ''' </summary>
    ''' <value>The key Propertyof the page</value>
    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Set(ByVal value As String)
            m_PageKey = value
        End Set
        Get
            Return m_PageKey
        End Get
    End Property

    ''' <summary>
    ''' Use this method to copy the properties from the page to the commit classes.
    ''' </summary>
    ''' <param name="PropertiesClass">Class containing the Virtual Machine Provosinon Time(VMPT) Templates properties that can be set</param>
    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        'currently not used on this page
    End Sub


#Region " Events "

    ''' <summary>
    ''' Default member initialization
    ''' </summary>
    ''' <param name="Index">Index of the page</param>
    ''' <param name="Strings">Resource manager for VE strings</param>
    ''' <param name="IsCustom">Sets a value indicating whether this page is a custom page or not</param>
    ''' <param name="VEType">Designates the type of the Virtual Environment</param>
    Public Sub New(ByVal Index As Integer _
                   , ByVal Strings As Resources.ResourceManager _
                   , ByVal IsCustom As Boolean _
                   , Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vSphere)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'This call is mandatory and contains the VirtualEnvironmentType
        m_VEType = VEType

        'Initializes the user control
        Initialize(Index, Index.ToString, Strings, IsCustom)

    End Sub


    ''' <summary>
    ''' Default member initialization
    ''' </summary>
    ''' <param name="Index">Index of the page</param>
    ''' <param name="Key">Keytext Property of the page</param>
    ''' <param name="Strings">Resource manager for VE strings</param>
    ''' <param name="IsCustom">Sets whether or not the page is a custom page or not</param>
    ''' <param name="VEType">Designates the type of the Virtual Environment</param>
    Public Sub New(ByVal Index As Integer _
                   , ByVal Key As String _
                   , ByVal Strings As Resources.ResourceManager _
                   , ByVal IsCustom As Boolean _
                   , Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vSphere)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'This call is mandatory and contains the VirtualEnvironmentType
        m_VEType = VEType

        Initialize(Index, Key, Strings, IsCustom)


    End Sub
    ''' <summary>
    ''' Both constructors call this after InitializeComponent, since it writes to the designer
    ''' controls.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        'Store the Strings and IsCustom in the member variables
        m_Strings = Strings
        m_IsCustomPage = IsCustom
        m_RunAsAccountBrowsed = Nothing 'Noch kein Wert

        'Set properties common to all pages
        PageIndex = Index
        PageKey = Key
        PageIsVisible = True

        'Load the Header and Title text from the resource manager
        m_Header = Strings.GetString("HeaderLocalAdminPage")
        m_Title = Strings.GetString("TitleLocalAdminPage")

        'pre-fill texts
        m_AdminCredentialOfTemplateLabel.Text = Strings.GetString("AdminCredentialOfTemplateLabel")
        m_AdminCredentialSpecifyHereLabel.Text = Strings.GetString("AdminCredentialSpecifyHereLabel")
        m_UserNameLabel.Text = Strings.GetString("UserName")
        m_PasswordLabel.Text = Strings.GetString("PasswordLabel")
        m_ConfirmPasswordLabel.Text = Strings.GetString("ConfirmPasswordLabel")
        m_AdminRunAsAccountLabel.Text = Strings.GetString("AdminCredentialRunAsAccountLabel")
        m_AdminRunAsAccountButton.Text = Strings.GetString("BrowseRunAsAccountButton")
        m_AutologonLabel.Text = Strings.GetString("AutologonLabel")
        m_NumberOfLogonsLabel.Text = Strings.GetString("NumberOfLogonsLabel")
        m_AutologonRunAsAccountLabel.Text = Strings.GetString("AutologonRunAsAccountLabel")
        m_AutologonRunAsAccountButton.Text = Strings.GetString("BrowseRunAsAccountButton")

        'prefill controls
        m_AdminCredentialOfTemplateRadioButton.Checked = True
        ' Checking this radio fires its handler during construction. Parent is still Nothing then,
        ' so ValidateDetails only computes its result.
        ShowAdministratorAccountName = False
        m_PasswordLabel.Enabled = False
        m_PasswordTextBox.Enabled = False
        m_ConfirmPasswordLabel.Enabled = False
        m_ConfirmPasswordTextBox.Enabled = False
        m_AdminRunAsAccountButton.Enabled = False
        m_AdminRunAsAccountTextBox.Enabled = False
        ' Setting Checked to False when it is already False raises no CheckedChanged, so the
        ' autologon controls are disabled explicitly below.
        m_AutologonCheckBox.Checked = False 'turn off
        m_NumberOfLogonsLabel.Enabled = False
        m_NumberOfLogonsNumericUpDown.Enabled = False
        ' This overrides the designer value of 100 with the minimum of 1.
        m_NumberOfLogonsNumericUpDown.Value = 1
        m_AutologonRunAsAccountButton.Enabled = False
        m_AutologonRunAsAccountLabel.Enabled = False
        m_AutologonRunAsAccountTextBox.Enabled = False


    End Sub

    ''' <summary>
    ''' Starts the thread for loading the Run As Accounts.
    ''' </summary>
    Private Sub StartLoadingRunAsAccounts()
        'Get the culture information for passing into the m_LoadRunAsAccountsBackgroundWorker_DoWork
        m_Culture = System.Threading.Thread.CurrentThread.CurrentUICulture

        If m_LoadRunAsAccountsBackgroundWorker Is Nothing Then
            m_LoadRunAsAccountsBackgroundWorker = New System.ComponentModel.BackgroundWorker
        End If

        m_LoadRunAsAccountsBackgroundWorker.WorkerReportsProgress = False
        m_LoadRunAsAccountsBackgroundWorker.WorkerSupportsCancellation = False
        ' RunWorkerAsync throws InvalidOperationException on a busy worker. A second click while
        ' loading neither starts another load nor opens a second progress form.
        If Not m_LoadRunAsAccountsBackgroundWorker.IsBusy Then
            'Asynchronously load the run as accounts if a thread is not already started
            m_LoadRunAsAccountsBackgroundWorker.RunWorkerAsync()
            VEHelperClass.StartProgressFormModal(Me.ParentForm)
        End If
    End Sub

    ''' <summary>
    ''' Raised when the user modified the user name text.
    ''' </summary>
    ''' <param name="sender">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <param name="e">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <remarks></remarks>
    Private Sub m_UserNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_UserNameTextBox.TextChanged
        ValidateDetails()
    End Sub

    ''' <summary>
    ''' Raised when the user modified the password text.
    ''' </summary>
    ''' <param name="sender">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <param name="e">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <remarks></remarks>
    Private Sub m_PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_PasswordTextBox.TextChanged
        ValidateDetails()
    End Sub

    ''' <summary>
    ''' Raised when the user modified the confirmed password text.
    ''' </summary>
    ''' <param name="sender">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <param name="e">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <remarks></remarks>
    Private Sub m_ConfirmPasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ConfirmPasswordTextBox.TextChanged
        ValidateDetails()
    End Sub

    ''' <summary>
    ''' Raised when the user checks or unchecks the autologon checkbox.
    ''' </summary>
    ''' <param name="sender">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <param name="e">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <remarks></remarks>
    Private Sub m_AutologOnCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_AutologonCheckBox.CheckedChanged
        If m_AutologonCheckBox.Checked Then
            m_NumberOfLogonsLabel.Enabled = True
            m_NumberOfLogonsNumericUpDown.Enabled = True
            m_AutologonRunAsAccountButton.Enabled = True
            m_AutologonRunAsAccountLabel.Enabled = True
            m_AutologonRunAsAccountTextBox.Enabled = True
        Else
            m_NumberOfLogonsLabel.Enabled = False
            m_NumberOfLogonsNumericUpDown.Enabled = False
            m_AutologonRunAsAccountButton.Enabled = False
            m_AutologonRunAsAccountLabel.Enabled = False
            m_AutologonRunAsAccountTextBox.Enabled = False
        End If
        ValidateDetails()
    End Sub

    ''' <summary>
    ''' Raised if the Administrator Credential of Template Label was clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_AdminCredentialOfTemplateLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AdminCredentialOfTemplateLabel.Click
        m_AdminCredentialOfTemplateRadioButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Raised if the Administrator Credential Specify Here Label was clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_AdminCredentialSpecifyHereLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AdminCredentialSpecifyHereLabel.Click
        m_AdminCredentialSpecifyHereRadioButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Raised if the Administrator Run As Account Label was clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_AdminRunAsAccountLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AdminRunAsAccountLabel.Click
        m_AdminCredentialRunAsAccountRadioButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Raised if the Autologon Label was clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_AutologonLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AutologonLabel.Click
        ' Changing Checked raises CheckedChanged, which enables or disables the autologon controls
        ' and revalidates.
        m_AutologonCheckBox.Checked = Not m_AutologonCheckBox.Checked 'Toggle Wert
    End Sub

    ''' <summary>
    ''' Raised if the Administrator Credential Radio Button selection was changed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_AdminCredentialRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                      m_AdminCredentialSpecifyHereRadioButton.CheckedChanged
        If m_AdminCredentialSpecifyHereRadioButton.Checked Then
            If m_ShowAdministratorAccountName Then
                m_UserNameLabel.Enabled = True
                m_UserNameTextBox.Enabled = True
            End If
            m_PasswordLabel.Enabled = True
            m_PasswordTextBox.Enabled = True
            m_ConfirmPasswordLabel.Enabled = True
            m_ConfirmPasswordTextBox.Enabled = True
            ValidateDetails()
        Else
            ' When the user name is hidden, the ShowAdministratorAccountName setter has already
            ' disabled it.
            If m_ShowAdministratorAccountName Then
                m_UserNameLabel.Enabled = False
                m_UserNameTextBox.Enabled = False
            End If
            m_PasswordLabel.Enabled = False
            m_PasswordTextBox.Enabled = False
            m_ConfirmPasswordLabel.Enabled = False
            m_ConfirmPasswordTextBox.Enabled = False
        End If
    End Sub
    Private Sub m_AdminCredentialRunAsAccountRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_AdminCredentialRunAsAccountRadioButton.CheckedChanged
        If m_AdminCredentialRunAsAccountRadioButton.Checked Then
            m_AdminRunAsAccountButton.Enabled = True
            m_AdminRunAsAccountTextBox.Enabled = True
            ValidateDetails()
        Else
            ' Disabling does not clear the chosen run-as account; GetCloneProperties ignores it
            ' unless this option is checked.
            m_AdminRunAsAccountButton.Enabled = False
            m_AdminRunAsAccountTextBox.Enabled = False
        End If
    End Sub

    Private Sub m_AdminCredentialOfTemplateRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AdminCredentialOfTemplateRadioButton.CheckedChanged
        ' Unchecking needs no validation here, because the newly checked radio's handler
        ' validates.
        If m_AdminCredentialOfTemplateRadioButton.Checked Then
            ValidateDetails()
        End If
    End Sub

    Private Sub m_AdminRunAsAccountButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AdminRunAsAccountButton.Click
        ' This must be set before loading starts, because RunWorkerCompleted reads it to decide
        ' which field receives the chosen account. If a load is already running, the click only
        ' retargets the pending result to the admin field.
        m_RunAsAccountBrowsed = RunAsAccountType.Admin

        'Laden der Run As Accounts starten.
        StartLoadingRunAsAccounts()

    End Sub

    Private Sub m_AutologonRunAsAccountButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AutologonRunAsAccountButton.Click
        ' This must be set before loading starts. If a load is already running, the pending result
        ' goes to the autologon field instead.
        m_RunAsAccountBrowsed = RunAsAccountType.Autologon

        'Laden der Run As Accounts starten.
        StartLoadingRunAsAccounts()
    End Sub

    ''' <summary>
    ''' Loads the Run As Accounts in a separate thread... loading the run as accounts might take some time so we are showing a progress form
    ''' while the run as accounts are loaded
    ''' </summary>
    ''' <param name="sender">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <param name="e">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <remarks></remarks>
    Private Sub m_LoadRunAsAccountsBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_LoadRunAsAccountsBackgroundWorker.DoWork
        'Synchronize the current culture with the UI thrad culture
        System.Threading.Thread.CurrentThread.CurrentUICulture = m_Culture

        ' The handler must assign this list, because the event passes it ByRef. If no handler is
        ' attached, or none assigns it, e.Result stays Nothing.
        Dim accountItemList As List(Of VERunAsAccount) = Nothing

        ' This is raised on the worker thread, so handlers of FillRunAsAccounts run off the UI
        ' thread and must not touch controls directly.
        RaiseEvent FillRunAsAccounts(accountItemList)

        e.Result = accountItemList
    End Sub

    ''' <summary>
    ''' Raised if the loading of run as acounts is completed
    ''' </summary>
    ''' <param name="sender">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <param name="e">wurde für diesen Event nicht berücksichtigt.</param>
    ''' <remarks></remarks>
    Private Sub m_LoadRunAsAccountsBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_LoadRunAsAccountsBackgroundWorker.RunWorkerCompleted
        ' This runs first on every outcome (error, no list, or list), so the progress form started
        ' in StartLoadingRunAsAccounts is always closed before the error is logged or the dialog
        ' is shown.
        VEHelperClass.StopProgressForm()

        'stop report
        If e.Error IsNot Nothing Then
            ' Failures inside a FillRunAsAccounts handler arrive here as e.Error; they are logged
            ' and no dialog is shown.
            vCCException.LogError(vCCExceptionType.ErrorException, e.Error, VEHelperClass.GetExceptionSource(m_VEType), m_Strings.GetString("ErrorLoadTemplate"), True)
        ElseIf TypeOf e.Result Is List(Of VERunAsAccount) Then
            Dim accountItemList As List(Of VERunAsAccount) = CType(e.Result, List(Of VERunAsAccount))
            Dim form As SelectRunAsAccount = Nothing
            Try
                form = New SelectRunAsAccount
                form.Initialize(m_VEType, accountItemList)
                'always activate parents top most form
                If Me.ParentForm.Owner IsNot Nothing Then
                    Me.ParentForm.Owner.Activate()
                Else
                    Me.ParentForm.Activate()
                End If
                ' Any result other than OK leaves the previous selection and text unchanged.
                If form.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
                    Dim account As VERunAsAccount = form.GetSelectedAccount
                    ' The target is not reset after use. It keeps the last browsed type until the
                    ' next button click.
                    If m_RunAsAccountBrowsed.HasValue Then
                        If m_RunAsAccountBrowsed.Value = RunAsAccountType.Admin Then
                            ' Setting Text raises TextChanged, which revalidates. The box is
                            ' ReadOnly, so only this handler and SetCloneProperties change it.
                            m_AdminRunAsAccountTextBox.Text = account.Name
                            m_AdminRunAsAccountSelected = account
                        ElseIf m_RunAsAccountBrowsed.Value = RunAsAccountType.Autologon Then
                            m_AutologonRunAsAccountTextBox.Text = account.Name
                            m_AutologonRunAsAccountSelected = account
                        End If
                    End If
                End If
            Finally
                If form IsNot Nothing Then
                    ' The dialog is disposed whatever ShowDialog returns, and also if an exception
                    ' is thrown.
                    form.Dispose()
                End If
            End Try
        End If
    End Sub

    Private Sub m_AdminRunAsAccountTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_AdminRunAsAccountTextBox.TextChanged
        ValidateDetails()
    End Sub

    Private Sub m_AutologonRunAsAccountTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_AutologonRunAsAccountTextBox.TextChanged
        ValidateDetails()
    End Sub
#End Region

End Class
End Namespace
