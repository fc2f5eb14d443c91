' Shows a wizard page where the user picks a typical or a custom configuration, and uses that
' choice to show or hide the wizard's custom pages. The constructors load the option labels and
' the header texts from a ResourceManager. Toggling either radio button, or activating the page,
' runs ValidateDetails. ValidateDetails finds the hosting DialogWizardTemplate three parents up,
' sets the visibility of each queued page flagged as custom, and refreshes the wizard's item
' panel. SetProperties restores the choice from a CreatePropertiesToCommit and GetProperties
' writes it back, so CustomPages must be assigned before ValidateDetails runs with a parent
' present.
Imports System.Resources
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs

Namespace Controls.WizardControls
Public Class ConfigurationTypePage
    Inherits System.Windows.Forms.UserControl
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage

    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_intIndex As Integer
    ''' <summary>
    ''' Pages whose visibility this page drives; only entries whose IsCustomPage is True are
    ''' toggled, the rest are left alone.
    ''' </summary>
    Private m_lstCustom As Queue(Of IVECreateWizardPage)
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    ''' <summary>
    ''' Found and cached by ValidateDetails on its first call that has a parent, then reused on
    ''' later calls.
    ''' </summary>
    Private m_WizardForm As DialogWizardTemplate

    Public Property CustomPages() As Queue(Of IVECreateWizardPage)
        Get
            Return Me.m_lstCustom
        End Get
        Set(ByVal value As Queue(Of IVECreateWizardPage))
            Me.m_lstCustom = value
        End Set
    End Property

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return Me.m_bCustom
        End Get
    End Property

    Public ReadOnly Property IsCustomConfiguration() As Boolean
        Get
            Return Me.optCustom.Checked
        End Get
    End Property

    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return Me.m_intIndex
        End Get
        Set(ByVal value As Integer)
            Me.m_intIndex = value
        End Set
    End Property

    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return Me.m_strKey
        End Get
        Set(ByVal value As String)
            Me.m_strKey = value
        End Set
    End Property

    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return Me.m_bVisible
        End Get
        Set(ByVal value As Boolean)
            Me.m_bVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the index's text as the page key, so index 3 gives key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        ' Dieser Aufruf ist für den Designer erforderlich.
        Me.InitializeComponent()

        ' Initialisierungen hinzufügen.
        Me.Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        ' Dieser Aufruf ist für den Designer erforderlich.
        Me.InitializeComponent()

        ' Initialisierungen hinzufügen.
        Me.Initialize(Index, Key, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Every page starts visible; the ResourceManager must supply the four named strings.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        Me.m_bCustom = IsCustom
        Me.PageIndex = Index
        Me.PageKey = Key
        Me.PageIsVisible = True

        'UI Label
        Me.optTypical.Text = Strings.GetString("TypicalLabel")
        Me.optCustom.Text = Strings.GetString("CustomLabel")

        'Strings
        Me.m_strHeader = Strings.GetString("HeaderConfigurationPage")
        Me.m_strTitle = Strings.GetString("TitleConfigurationPage")
    End Sub

    Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
        Get
            Return Me.m_strHeader
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
        Get
            Return Me.m_strTitle
        End Get
    End Property

    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        ' The wizard form sits three container levels above this page, and the cast is tried only
        ' while the cached form is still unset.
        If Not (Me.Parent Is Nothing) AndAlso Me.m_WizardForm Is Nothing Then
            Me.m_WizardForm = DirectCast(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If

        ' Without a parent, e.g. when SetProperties changes the radio buttons before the page is
        ' hosted, no pages are touched and False is returned.
        If m_WizardForm Is Nothing Then
            Return False
        End If

        ' With custom checked, every custom page becomes visible; with typical checked, all are
        ' hidden, in the wizard's state and in each page's own flag alike.
        Dim bOK As Boolean = Me.optCustom.Checked

        For Each Page As IVECreateWizardPage In Me.CustomPages
            If Page.IsCustomPage Then
                m_WizardForm.SetPageVisibleState(Page.PageIndex, bOK)
                Page.PageIsVisible = bOK
            End If
        Next
        m_WizardForm.RefreshItemPanel()
        Return True
    End Function

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        ' Brings the owner form to the front when there is one, otherwise the wizard form itself.
        If Not Me.ParentForm.Owner Is Nothing Then
            Me.ParentForm.Owner.Activate()
        Else
            Me.ParentForm.Activate()
        End If
        ' Next is enabled whenever the wizard form was found, since either option is a valid
        ' answer.
        If Me.ValidateDetails Then
            Me.m_WizardForm.buttonNext.Enabled = True
        End If
    End Sub

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        PropertiesClass.IsCustomConfiguration = Me.optCustom.Checked
    End Sub

    Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos

    End Sub

    ''' <summary>
    ''' Nothing selects typical, so a fresh wizard hides the custom pages once validation runs.
    ''' </summary>
    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        If PropertiesClass Is Nothing Then
            Me.optTypical.Checked = True
            Return
        Else
            If PropertiesClass.IsCustomConfiguration Then
                Me.optCustom.Checked = True
            Else
                Me.optTypical.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both buttons share this handler, so switching options raises it for the button being
    ''' unchecked and the one being checked; the later call sees the final state.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustom.CheckedChanged, optTypical.CheckedChanged
        Me.ValidateDetails()
    End Sub
End Class
End Namespace
