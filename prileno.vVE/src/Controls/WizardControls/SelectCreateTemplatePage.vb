' Runs a wizard page where the user either starts a new configuration or picks a stored template
' from a combo box, and hands the chosen settings on to the wizard pages that follow it.
' ValidateDetails compares the selected template key with the last key applied. For a changed key
' that has stored settings, it passes a copy to a BackgroundWorker: DoWork raises
' SelectedTemplateChanging, and RunWorkerCompleted raises SelectedTemplateChanged and calls
' SetProperties on later pages. A new configuration, or a key without stored settings, clears the
' later pages and raises both events with Nothing on the calling thread. WizardPages and
' TemplateSettings are read during validation, so they need to be assigned before the user moves
' on.
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.ExceptionHandler
Imports System.ComponentModel
Imports System.Collections.Generic

Namespace Controls.WizardControls
Public Class SelectCreateTemplatePage
    Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage

    Public Event SelectedTemplateChanging(ByVal templateSettings As CreatePropertiesToCommit)
    Public Event SelectedTemplateChanged(ByVal templateSettings As CreatePropertiesToCommit)

    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_bCloneTempPage As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    Private m_WizardForm As DialogWizardTemplate
    Private m_Strings As Resources.ResourceManager
    Private m_TemplateSettings As Dictionary(Of Integer, CreatePropertiesToCommit)
    ''' <summary>
    ''' Key of the template last pushed to later pages, where -1 means none. For example, validating
    ''' key 5 twice in a row pushes the settings only once, but after this is reset to -1 the same
    ''' key 5 is pushed again.
    ''' </summary>
    Private m_PreviousTemplateKey As Integer = -1
    Private m_WizardPages As Queue(Of IVECreateWizardPage)
    Private m_Connector As VEConnector
    ''' <summary>
    ''' Captured in Initialize on the constructing thread so the worker thread can use the same UI
    ''' culture while event handlers run there.
    ''' </summary>
    Private m_UIThreadCulture As System.Globalization.CultureInfo

#Region "Implementation of IVECreateWizardPage"

    ''' <summary>
    ''' The worker is started before the progress form is shown, and RunWorkerCompleted stops that
    ''' form in its Finally block whether the work succeeded or failed.
    ''' </summary>
    Private Sub RaiseSelectedTemplateChangingAsync(ByVal ShowProgress As Boolean, ByVal currentTemplateSettings As CreatePropertiesToCommit)
        Dim raiseSelectedTemplateWorker As New BackgroundWorker

        AddHandler raiseSelectedTemplateWorker.DoWork, AddressOf raiseSelectedTemplateWorker_DoWork
        AddHandler raiseSelectedTemplateWorker.RunWorkerCompleted, AddressOf raiseSelectedTemplateWorker_RunWorkerCompleted
        raiseSelectedTemplateWorker.WorkerReportsProgress = False
        raiseSelectedTemplateWorker.WorkerSupportsCancellation = False
        raiseSelectedTemplateWorker.RunWorkerAsync(currentTemplateSettings)
        If ShowProgress Then
            VEHelperClass.StartProgressFormModal(Me.ParentForm)
        End If
    End Sub

    ''' <summary>
    ''' Runs on a worker thread, so SelectedTemplateChanging handlers run off the UI thread with the
    ''' copied culture. The same settings object is returned as the result so the completion handler
    ''' can pass it on, including any changes the handlers made to it.
    ''' </summary>
    Private Sub raiseSelectedTemplateWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        If m_UIThreadCulture IsNot Nothing Then
            System.Threading.Thread.CurrentThread.CurrentUICulture = m_UIThreadCulture
        End If
        If TypeOf e.Argument Is CreatePropertiesToCommit Then
            Dim currentTemplateSettings As CreatePropertiesToCommit = DirectCast(e.Argument, CreatePropertiesToCommit)
            RaiseEvent SelectedTemplateChanging(currentTemplateSettings)
            e.Result = currentTemplateSettings
        End If
    End Sub

    ''' <summary>
    ''' Detaches both handlers and disposes the worker before anything else, so each worker is used
    ''' for exactly one run.
    ''' </summary>
    Private Sub raiseSelectedTemplateWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If TypeOf sender Is BackgroundWorker Then
                Dim raiseSelectedTemplateWorker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
                RemoveHandler raiseSelectedTemplateWorker.DoWork, AddressOf raiseSelectedTemplateWorker_DoWork
                RemoveHandler raiseSelectedTemplateWorker.RunWorkerCompleted, AddressOf raiseSelectedTemplateWorker_RunWorkerCompleted
                raiseSelectedTemplateWorker.Dispose()
            End If
            ' A failure in a SelectedTemplateChanging handler reaches this method as e.Error. It
            ' is logged, and the key is reset so the next validation applies the template again
            ' instead of treating it as unchanged.
            If e.Error Is Nothing Then
                If TypeOf e.Result Is CreatePropertiesToCommit Then
                    'raise property-changed-event to let UI act
                    Dim currentTemplateSettings As CreatePropertiesToCommit = DirectCast(e.Result, CreatePropertiesToCommit)
                    RaiseEvent SelectedTemplateChanged(currentTemplateSettings)

                    ' Only pages after this one receive the settings. For example, with this page
                    ' at index 1, a normal page at 2 and a custom page at 3, a non-custom template
                    ' reaches only page 2.
                    For Each objectPage As IVECreateWizardPage In WizardPages
                        If objectPage.PageIndex > PageIndex Then
                            If objectPage.IsCustomPage AndAlso Not currentTemplateSettings.IsCustomConfiguration Then
                                Continue For
                            End If
                            objectPage.SetProperties(currentTemplateSettings)
                        End If
                    Next
                    ' Returning inside Try still runs the Finally block, so the progress form is
                    ' stopped on this path too.
                    Return
                End If
            Else
                vCCException.LogError(vCCExceptionType.ERROR, e.Error, VEHelperClass.GetExceptionSource(m_Connector), _
                        m_Strings.GetString("ErrorLoadTemplate"), True)
                m_PreviousTemplateKey = -1
            End If
        Finally
            VEHelperClass.StopProgressForm()
        End Try
    End Sub

#End Region

#Region "Implementation of IWizardUserControl"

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

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property

    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_intIndex
        End Get
        Set(ByVal enumIndex As Integer)
            m_intIndex = enumIndex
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
        Set(ByVal enumIndex As Boolean)
            m_bVisible = enumIndex
        End Set
    End Property

    Public Property WizardPages() As Queue(Of IVECreateWizardPage)
        Get
            Return m_WizardPages
        End Get
        Set(ByVal value As Queue(Of IVECreateWizardPage))
            m_WizardPages = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the combo with KeyValuePair items that show Value and carry Key, then selects the
    ''' first item. A Nothing value just empties the list.
    ''' </summary>
    Public WriteOnly Property Templates() As Dictionary(Of Integer, String)
        Set(ByVal value As Dictionary(Of Integer, String))
            Try
                cboTemplates.Items.Clear()
                If value Is Nothing Then
                    Return
                End If
                With cboTemplates
                    For Each template As KeyValuePair(Of Integer, String) In value
                        .Items.Add(template)
                    Next
                    .DisplayMember = "Value"
                    .ValueMember = "Key"
                    If .Items.Count > 0 Then
                        .SelectedIndex = 0
                    End If
                End With
            Finally
                ' Runs even for Nothing or an empty dictionary, so the template option is disabled
                ' whenever the combo has no entries.
                optTemplate.Enabled = cboTemplates.Items.Count > 0
            End Try
        End Set
    End Property

    Public WriteOnly Property TemplateSettings() As Dictionary(Of Integer, CreatePropertiesToCommit)
        Set(ByVal value As Dictionary(Of Integer, CreatePropertiesToCommit))
            m_TemplateSettings = value
        End Set
    End Property

    Public WriteOnly Property Connector() As VEConnector
        Set(ByVal value As VEConnector)
            m_Connector = value
        End Set
    End Property

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties

    End Sub

    Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos

    End Sub

    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

    End Sub

    ''' <summary>
    ''' Expects to be hosted three parent levels below a DialogWizardTemplate and caches that form
    ''' after the first lookup. Next is always enabled because both options are valid choices.
    ''' </summary>
    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        ' Reference to the wizard-handling form
        If Parent Is Nothing Then Exit Sub
        If m_WizardForm Is Nothing Then
            m_WizardForm = DirectCast(Parent.Parent.Parent, DialogWizardTemplate)
        End If

        m_WizardForm.buttonNext.Enabled = True
    End Sub

    ''' <summary>
    ''' Always returns True, so the page never blocks moving on. Its work is deciding which settings
    ''' the later pages receive.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        'select or create template page
        If optNew.Checked Then
            For Each objectPage As IVECreateWizardPage In WizardPages
                If objectPage.PageIndex > PageIndex Then
                    'set the configuration parameters to 'nothing' to discard default-values that where entered on custom-pages
                    objectPage.SetProperties(Nothing)
                End If
            Next
            'fire selected template changed (template selection has been reseted to create a new configuration)
            RaiseEvent SelectedTemplateChanging(Nothing)
            RaiseEvent SelectedTemplateChanged(Nothing)
            ' Reset so that switching back to a template later pushes its settings even if it is
            ' the same key as before.
            m_PreviousTemplateKey = -1
        Else
            ' The selected item must be a KeyValuePair(Of Integer, String) as added by Templates.
            ' optTemplate is enabled only when the combo has items, and the setter selects index
            ' 0.
            Dim currentTemplateKey As Integer = DirectCast(cboTemplates.Items(cboTemplates.SelectedIndex), KeyValuePair(Of Integer, String)).Key
            ' When the key has not changed, nothing is pushed, so values later pages already hold
            ' are left untouched.
            If currentTemplateKey <> m_PreviousTemplateKey Then
                m_PreviousTemplateKey = currentTemplateKey
                'get current template settings from dictonary
                If m_TemplateSettings.ContainsKey(currentTemplateKey) Then
                    ' The object returned by Copy, not the dictionary entry itself, is what
                    ' travels to the event handlers and the later pages.
                    Dim currentTemplateSettings As CreatePropertiesToCommit = m_TemplateSettings(currentTemplateKey).Copy()
                    ' Returns without waiting for the worker; later pages are updated only when
                    ' RunWorkerCompleted runs.
                    RaiseSelectedTemplateChangingAsync(True, currentTemplateSettings)
                Else
                    For Each objectPage As IVECreateWizardPage In WizardPages
                        If objectPage.PageIndex > PageIndex Then
                            'set the configuration parameters to 'nothing' to discard default-values that where entered on custom-pages
                            objectPage.SetProperties(Nothing)
                        End If
                    Next
                    'fire selected template changed (template selection has been reseted to create a new configuration)
                    RaiseEvent SelectedTemplateChanging(Nothing)
                    RaiseEvent SelectedTemplateChanged(Nothing)
                End If

            End If
        End If


        Return True
    End Function

#End Region

#Region "Control Stuff"

    ''' <summary>
    ''' Uses the index text as the page key, so index 3 gives the key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        InitializeComponent()
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)

        ' Dieser Aufruf ist für den Designer.
        InitializeComponent()

        ' Fügen Sie die Initialisierung nach dem InitializeComponent()-Aufruf hinzu.
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Both constructors call this after InitializeComponent, because it writes to the radio
    ''' buttons that InitializeComponent creates.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, _
                           ByVal IsCustom As Boolean)
        m_bCustom = IsCustom
        m_Strings = Strings
        Me.PageIndex = Index
        Me.PageKey = Key
        Me.PageIsVisible = True

        optNew.Text = Strings.GetString("NewConfigurationLabel")
        optTemplate.Text = Strings.GetString("UseTemplateLabel")

        m_strHeader = Strings.GetString("HeaderSelectCloneTemplatePage")
        m_strTitle = Strings.GetString("TitleSelectCloneTemplatePage")

        ' Recorded here because the worker thread does not otherwise share this thread's UI
        ' culture.
        m_UIThreadCulture = System.Threading.Thread.CurrentThread.CurrentUICulture
    End Sub
#End Region

#Region "control events"
    ''' <summary>
    ''' One handler serves both radio buttons, keeping the combo enabled only while the template
    ''' option is checked.
    ''' </summary>
    Private Sub optNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNew.CheckedChanged, optTemplate.CheckedChanged
        cboTemplates.Enabled = optTemplate.Checked
    End Sub
#End Region

End Class
End Namespace
