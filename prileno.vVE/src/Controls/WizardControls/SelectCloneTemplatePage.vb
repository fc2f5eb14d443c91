' Runs a clone-wizard page that lets the user keep the cloned machine's own configuration or pick
' a stored template, then hands the chosen settings to the environment, location, network and
' options pages. The host must set those four pages, the template list, the template settings and
' the source VM properties before ValidateDetails runs. When a template is chosen, its settings
' are merged with the source VM and validated on a background worker while a progress form shows.
' The completion handler reports the errors, pushes the result to the four pages and raises
' SelectedTemplateChanged.
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.ExceptionHandler
Imports System.Resources
Imports System.Globalization
Imports System.ComponentModel

Namespace Controls.WizardControls
Public Class SelectCloneTemplatePage
    Implements IWizardUserControl
    Implements IVECreateWizardPage
    Implements IVECreateViaCloneWizardPage
    Implements IWizardUserControlActivated

#Region "Member Variables"
    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_bCloneTempPage As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    Private m_WizardForm As DialogWizardTemplate
    Private m_Strings As ResourceManager
    ''' <summary>
    ''' Template settings keyed by the same integer keys that the Templates setter puts in the combo
    ''' box.
    ''' </summary>
    Private m_TemplateSettings As Dictionary(Of Integer, PropertiesToCommit)
    Private m_Location As LocationPage
    Private m_Network As NetworkPage
    Private m_EnvSource As EnvironmentSourcePage
    Private m_Options As CloneOptionsPage
    Private m_VmToCloneProperties As PropertiesToCommit
    Private m_VmToCloneGuestOsDefaults As GuestOsDefaultConfiguration
    ''' <summary>
    ''' Key of the last template sent for validation; -1 means none, so the next template choice is
    ''' always validated again.
    ''' </summary>
    Private m_PreviousTemplateKey As Integer = -1
    Private WithEvents m_bgwLoader As BackgroundWorker
#End Region

    ''' <summary>
    ''' Raised with the settings now in force, or Nothing when no template or source settings apply.
    ''' </summary>
    Public Event SelectedTemplateChanged(ByVal templateSettings As PropertiesToCommit)
    ''' <summary>
    ''' Raised on the worker thread; a handler can assign or fill the list with messages, which the
    ''' completion handler shows to the user.
    ''' </summary>
    Public Event ValidatingSelectedTemplate(ByVal templateSettings As PropertiesToCommit, ByRef validationErrors As List(Of String))
    ''' <summary>
    ''' Used only to pick the exception source when a validation failure is logged.
    ''' </summary>
    Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMwareVI3

    Public Sub New(ByVal Index As Integer, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMwareVI3)
        InitializeComponent()
        m_VEType = VEType
        Initialize(Index, Index.ToString, Strings, IsCustom, VirtualEnvironmentType.VMwareVI3)
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMwareVI3)
        InitializeComponent()
        m_VEType = VEType
        Initialize(Index, Key, Strings, IsCustom, VirtualEnvironmentType.VMwareVI3)
    End Sub

    ''' <summary>
    ''' Stores page state and loads the option labels, header and title from the resource manager,
    ''' so Strings must hold these keys.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMwareVI3)
        m_bCustom = IsCustom
        m_Strings = Strings
        Me.PageIndex = Index
        Me.PageKey = Key
        Me.PageIsVisible = True
        Me.optNew.Text = Strings.GetString("NewConfigurationLabel")
        Me.optTemplate.Text = Strings.GetString("UseTemplateLabel")
        m_strHeader = Strings.GetString("HeaderSelectCloneTemplatePage")
        m_strTitle = Strings.GetString("TitleSelectCloneTemplatePage")
    End Sub

    ''' <summary>
    ''' Always returns True, so the wizard never stops on this page; its real job is to spread the
    ''' chosen settings to the other pages.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        If optNew.Checked Then
            ' Each page and the event get their own Copy result instead of the shared
            ' m_VmToCloneProperties instance.
            If Not m_VmToCloneProperties Is Nothing Then
                m_EnvSource.SetCloneProperties(m_VmToCloneProperties.Copy())
                m_Location.SetCloneProperties(m_VmToCloneProperties.Copy())
                m_Network.SetCloneProperties(m_VmToCloneProperties.Copy())
                m_Options.SetCloneProperties(m_VmToCloneProperties.Copy())

                RaiseEvent SelectedTemplateChanged(m_VmToCloneProperties.Copy())
            Else
                m_EnvSource.SetCloneProperties(Nothing)
                m_Location.SetCloneProperties(Nothing)
                m_Network.SetCloneProperties(Nothing)
                m_Options.SetCloneProperties(Nothing)

                RaiseEvent SelectedTemplateChanged(Nothing)
            End If
            ' Clearing the key means that switching back to a template later validates it again,
            ' even if it is the same one as before.
            m_PreviousTemplateKey = -1
        Else
            Dim SelectedTemplateKey As Integer = CType(CType(cboTemplates.Items(cboTemplates.SelectedIndex), KeyValuePair(Of Integer, String)).Key, Integer)
            ' Validation runs only when the key has changed: picking key 5 from -1 validates and
            ' stores 5; pressing Next again with 5 still selected does nothing.
            If SelectedTemplateKey <> m_PreviousTemplateKey Then
                m_PreviousTemplateKey = SelectedTemplateKey
                Dim settings As PropertiesToCommit
                If m_TemplateSettings.ContainsKey(SelectedTemplateKey) Then
                    settings = m_TemplateSettings.Item(SelectedTemplateKey).Copy()

                    ' The template supplies the configuration, but the machine item always comes
                    ' from the source VM.
                    If Not m_VmToCloneProperties Is Nothing Then
                        Dim vm As PropertiesToCommit = m_VmToCloneProperties.Copy()
                        settings.VirtualMachineItem = vm.VirtualMachineItem

                        ' A template without networks takes the source VM's networks and is
                        ' flagged to reuse them.
                        If settings.Networks Is Nothing OrElse settings.Networks.Count = 0 Then
                            settings.Networks = vm.Networks
                            settings.UseSameNetworksAsSource = True
                        End If
                    End If

                    ' The pages are updated later, by the completion handler, not here.
                    StartTemplateValidation(settings, True)
                Else
                    ' A key with no stored settings clears all four pages.
                    m_EnvSource.SetCloneProperties(Nothing)
                    m_Location.SetCloneProperties(Nothing)
                    m_Network.SetCloneProperties(Nothing)
                    m_Options.SetCloneProperties(Nothing)

                    RaiseEvent SelectedTemplateChanged(Nothing)
                End If
            End If

        End If

        Return True
    End Function

    Public WriteOnly Property CloneOptionSettingsPage() As CloneOptionsPage
        Set(ByVal value As CloneOptionsPage)
            m_Options = value
        End Set
    End Property

    Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
        Get
            Return m_strHeader
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
        Get
            Return m_strTitle
        End Get
    End Property

    Public WriteOnly Property EnvironmentPage() As EnvironmentSourcePage
        Set(ByVal value As EnvironmentSourcePage)
            m_EnvSource = value
        End Set
    End Property

    Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_bCloneTempPage
        End Get
        Set(ByVal value As Boolean)
            m_bCloneTempPage = value
        End Set
    End Property

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property

    Public WriteOnly Property LocationSettingsPage() As LocationPage
        Set(ByVal value As LocationPage)
            m_Location = value
        End Set
    End Property

    Public WriteOnly Property NetworkSettingsPage() As NetworkPage
        Set(ByVal value As NetworkPage)
            m_Network = value
        End Set
    End Property

    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_intIndex
        End Get
        Set(ByVal value As Integer)
            m_intIndex = value
        End Set
    End Property

    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return m_strKey
        End Get
        Set(ByVal value As String)
            m_strKey = value
        End Set
    End Property

    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_bVisible
        End Get
        Set(ByVal value As Boolean)
            m_bVisible = value
        End Set
    End Property

    Public WriteOnly Property Templates() As Dictionary(Of Integer, String)
        Set(ByVal value As Dictionary(Of Integer, String))
            ' The Finally block also runs after the early Exit Property, so a Nothing list leaves
            ' the combo empty and the template option disabled.
            Try
                cboTemplates.Items.Clear()
                If value Is Nothing Then
                    Exit Property
                End If

                With cboTemplates
                    ' Items are stored as key/value pairs; ValidateDetails casts the selected item
                    ' back to KeyValuePair(Of Integer, String) to read its key.
                    For Each TemplateItem As KeyValuePair(Of Integer, String) In value
                        .Items.Add(TemplateItem)
                    Next
                    .DisplayMember = "Value"
                    .ValueMember = "Key"
                    If .Items.Count > 0 Then
                        ' Selecting the first item makes sure a template is selected whenever the
                        ' template option can be enabled.
                        .SelectedIndex = 0
                    End If
                End With
            Finally
                optTemplate.Enabled = cboTemplates.Items.Count > 0
            End Try
        End Set
    End Property

    Public WriteOnly Property TemplateSettings() As Dictionary(Of Integer, PropertiesToCommit)
        Set(ByVal value As Dictionary(Of Integer, PropertiesToCommit))
            m_TemplateSettings = value
        End Set
    End Property

    Public WriteOnly Property VmToCloneProperties() As PropertiesToCommit
        Set(ByVal value As PropertiesToCommit)
            m_VmToCloneProperties = value
            ' A new source VM changes the merged result, so the next template choice must be
            ' validated again.
            m_PreviousTemplateKey = -1
        End Set
    End Property

    Public WriteOnly Property VmToCloneGuestOsDefaults() As GuestOsDefaultConfiguration
        Set(ByVal value As GuestOsDefaultConfiguration)
            m_VmToCloneGuestOsDefaults = value
        End Set
    End Property

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The wizard form sits three parent levels up and is cached on first activation; Next is
    ''' enabled at once because this page needs no input.
    ''' </summary>
    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        If Me.Parent Is Nothing Then
            Exit Sub
        End If

        'No Null, enable the next button
        If m_WizardForm Is Nothing Then
            m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If
        m_WizardForm.buttonNext.Enabled = True
    End Sub

    ''' <summary>
    ''' These interface members do nothing here; this page sends its result to the other pages
    ''' directly from ValidateDetails and the completion handler.
    ''' </summary>
    Public Sub GetCloneProperties(ByRef PropertiesClass As vVE.PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties

    End Sub

    Public Sub GetProperties(ByRef PropertiesClass As vVE.CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties

    End Sub

    Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos

    End Sub

    Public Sub SetCloneProperties(ByVal PropertiesClass As vVE.PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties

    End Sub

    Public Sub SetProperties(ByVal PropertiesClass As vVE.CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

    End Sub

    ''' <summary>
    ''' A new worker is made for each run and its handlers are removed again when it completes.
    ''' </summary>
    Private Sub StartTemplateValidation(ByVal validationSettings As PropertiesToCommit, ByVal ShowProgress As Boolean)
        Dim bwLoader As New BackgroundWorker
        AddHandler bwLoader.DoWork, AddressOf validationBackgroundWorker_DoWork
        AddHandler bwLoader.RunWorkerCompleted, AddressOf validationBackgroundWorker_RunWorkerCompleted
        bwLoader.WorkerReportsProgress = False
        bwLoader.WorkerSupportsCancellation = False

        ' The caller's UI culture is sent with the settings so that DoWork can apply it to the
        ' worker thread, which does not take it on by itself; localized validation messages then
        ' match the UI.
        Dim Argument As New TemplateValidationArgument(System.Threading.Thread.CurrentThread.CurrentUICulture, validationSettings)
        bwLoader.RunWorkerAsync(Argument)
        ' The owner form, if any, is activated before the progress form is shown. Without
        ' ShowProgress no form is shown, but the completion handler still calls StopProgressForm.
        If ShowProgress Then
            If Not Me.ParentForm.Owner Is Nothing Then
                Me.ParentForm.Owner.Activate()
            Else
                Me.ParentForm.Activate()
            End If
            VEHelperClass.StartProgressFormModal(Me.ParentForm)
        End If
    End Sub

    Private Sub validationBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        If TypeOf (e.Argument) Is TemplateValidationArgument Then
            Dim arg As TemplateValidationArgument = CType(e.Argument, TemplateValidationArgument)
            System.Threading.Thread.CurrentThread.CurrentUICulture = arg.UICulture
            ' Passing a property ByRef in Visual Basic copies the value back afterwards, so a list
            ' that a handler assigns ends up in arg.ValidationErrors.
            RaiseEvent ValidatingSelectedTemplate(arg.TemplateSettings, arg.ValidationErrors)

            e.Result = arg
        End If
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the thread that started it, so the message box and the page
    ''' updates run on the UI thread.
    ''' </summary>
    Private Sub validationBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim settings As PropertiesToCommit = Nothing

        Try
            If TypeOf (sender) Is BackgroundWorker Then
                Dim bwLoader As BackgroundWorker = CType(sender, BackgroundWorker)
                RemoveHandler bwLoader.DoWork, AddressOf validationBackgroundWorker_DoWork
                RemoveHandler bwLoader.RunWorkerCompleted, AddressOf validationBackgroundWorker_RunWorkerCompleted
            End If
            ' On failure the error is logged, the key is reset so the same template can be
            ' retried, and settings stays Nothing, which clears the pages below.
            If Not e.Error Is Nothing Then
                vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.VM_Error, e.Error, VEHelperClass.GetExceptionSource(m_VEType), m_Strings.GetString("ErrorLoadTemplate"), True)
                m_PreviousTemplateKey = -1
                Exit Try
            End If
            If TypeOf (e.Result) Is TemplateValidationArgument Then
                Dim result As TemplateValidationArgument = CType(e.Result, TemplateValidationArgument)
                If Not result.ValidationErrors Is Nothing AndAlso result.ValidationErrors.Count > 0 Then
                    Dim ErrorMessage As String = String.Empty
                    For Each Message As String In result.ValidationErrors
                        ' Messages are joined with a dashed separator line: for "A" and "B" the
                        ' text is A, a new line, the dashes, a new line, then B.
                        If ErrorMessage = String.Empty Then ErrorMessage = Message Else ErrorMessage = String.Format("{0}{1}---------------------------{1}{2}", ErrorMessage, Environment.NewLine, Message)
                    Next
                    MessageBox.Show(Me.ParentForm, ErrorMessage, m_Strings.GetString("ErrorInCloneTemplateHeader"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                ' Settings are applied even when errors were shown; the messages inform but do not
                ' block.
                settings = result.TemplateSettings

            End If
        Finally
            ' Runs on every path, including Exit Try, so the progress form is always closed.
            VEHelperClass.StopProgressForm()
        End Try

        ' This sits outside the Try block, so the pages and the event get the result, or Nothing,
        ' on every path.
        m_EnvSource.SetCloneProperties(settings)
        m_Location.SetCloneProperties(settings)
        m_Network.SetCloneProperties(settings)
        m_Options.SetCloneProperties(settings)

        RaiseEvent SelectedTemplateChanged(settings)
    End Sub

    ''' <summary>
    ''' Handles both option buttons: the template list is usable only while the template option is
    ''' checked.
    ''' </summary>
    Private Sub optNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNew.CheckedChanged, optTemplate.CheckedChanged
        cboTemplates.Enabled = optTemplate.Checked
    End Sub

    ''' <summary>
    ''' Carries the culture, the settings and the validation errors between the UI thread and the
    ''' worker; the error list starts as Nothing and is filled only by event handlers.
    ''' </summary>
    Private Class TemplateValidationArgument
        Private _UICulture As CultureInfo
        Private _TemplateSettings As PropertiesToCommit = Nothing
        Private _ValidationErrors As List(Of String) = Nothing

        Public Property UICulture() As CultureInfo
            Get
                Return _UICulture
            End Get
            Set(ByVal value As CultureInfo)
                _UICulture = value
            End Set
        End Property

        Public Property TemplateSettings() As PropertiesToCommit
            Get
                Return _TemplateSettings
            End Get
            Set(ByVal value As PropertiesToCommit)
                _TemplateSettings = value
            End Set
        End Property

        Public Property ValidationErrors() As List(Of String)
            Get
                Return _ValidationErrors
            End Get
            Set(ByVal value As List(Of String))
                _ValidationErrors = value
            End Set
        End Property

        Public Sub New(ByVal cultureValue As CultureInfo, ByVal settingsValue As PropertiesToCommit)
            UICulture = cultureValue
            TemplateSettings = settingsValue
            ValidationErrors = Nothing
        End Sub
    End Class

End Class
End Namespace
