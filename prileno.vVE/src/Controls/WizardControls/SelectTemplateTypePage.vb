Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCAPI

Namespace Controls.WizardControls
    ''' <summary>
    ''' Wizard page choosing between building a new template and cloning one; validating it shows
    ''' the chosen branch's pages and summary page and hides the other's.
    ''' </summary>
    Public Class SelectTemplateTypePage
        Implements IWizardUserControl
        Implements IWizardUserControlActivated
        Implements IVECreateWizardPage

        Private m_bVisible As Boolean
        Private m_bCustom As Boolean
        Private m_intIndex As Integer
        Private m_lstClone As Queue(Of IVECreateViaCloneWizardPage)
        Private m_lstCreate As Queue(Of IVECreateWizardPage)
        Private m_strHeader As String
        Private m_strTitle As String
        Private m_strKey As String
        Private m_WizardForm As prileno.vCCCommonLib.Dialogs.DialogWizardTemplate
        ''' <summary>
        ''' One summary page per branch; both must be set before ValidateDetails finds the wizard
        ''' form, as their PageKey is read there.
        ''' </summary>
        Private m_objSummit As SummitPage
        Private m_objCloneSummit As SummitPage

        Public Property CloneSummitPage() As SummitPage
            Get
                Return m_objCloneSummit
            End Get
            Set(ByVal value As SummitPage)
                m_objCloneSummit = value
            End Set
        End Property

        Public Property CreateSummitPage() As SummitPage
            Get
                Return m_objSummit
            End Get
            Set(ByVal value As SummitPage)
                m_objSummit = value
            End Set
        End Property

        ''' <summary>
        ''' ClonePages and CreatePages must also be set before ValidateDetails finds the wizard
        ''' form, since both are enumerated there.
        ''' </summary>
        Public Property ClonePages() As Queue(Of IVECreateViaCloneWizardPage)
            Get
                Return m_lstClone
            End Get
            Set(ByVal value As Queue(Of IVECreateViaCloneWizardPage))
                m_lstClone = value
            End Set
        End Property

        Public Property CreatePages() As Queue(Of IVECreateWizardPage)
            Get
                Return m_lstCreate
            End Get
            Set(ByVal value As Queue(Of IVECreateWizardPage))
                m_lstCreate = value
            End Set
        End Property

        Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
            Get
                Return m_bCustom
            End Get
        End Property

        ''' <summary>
        ''' optCreate is checked by default, so this is True until the user picks Clone.
        ''' </summary>
        Public ReadOnly Property IsCreateTemplate() As Boolean
            Get
                Return Me.optCreate.Checked
            End Get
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

        ''' <summary>
        ''' Uses the index text as key, so index 3 gets the key "3".
        ''' </summary>
        Public Sub New(ByVal Index As Integer, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.Initialize(Index, Index.ToString, Strings, IsCustom)
        End Sub

        Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.Initialize(Index, Key, Strings, IsCustom)
        End Sub

        Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
            m_bCustom = IsCustom
            Me.PageIndex() = Index
            Me.PageKey() = Key
            Me.PageIsVisible() = True
            Me.optCreate.Text = Strings.GetString("CreateTemplateLabel")
            Me.optClone.Text = Strings.GetString("CloneTemplateLabel")
            m_strHeader = Strings.GetString("HeaderSelectTemplateTypePage")
            m_strTitle = Strings.GetString("TitleSelectTemplateTypePage")
        End Sub

        Public ReadOnly Property HeaderDescription() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderDescription
            Get
                Return m_strHeader
            End Get
        End Property

        Public ReadOnly Property HeaderTitle() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderTitle
            Get
                Return m_strTitle
            End Get
        End Property

        Public Function ValidateDetails() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.ValidateDetails
            ' The wizard form is looked up three parents up and cached after the first find; the
            ' cast expects that ancestor to be a DialogWizardTemplate.
            If Not Me.Parent Is Nothing Then
                If m_WizardForm Is Nothing Then
                    m_WizardForm = CType(Me.Parent.Parent.Parent, prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)
                End If
            End If
            ' Before the page sits in the wizard nothing is changed and False is returned, so
            ' UserControlActivated leaves Next as it is.
            If m_WizardForm Is Nothing Then
                'had to return because form has the focus and is not the parent form
                Return False
            End If

            'since we are creating a template from scratch and through clone then we
            'need to set the visibleState of those pages.
            'In order for the wizard  to skip through cloned pages (selecting to create and not clone)
            'then we need to hide the pages and by controlling this visibility by 
            'property pages we automatically get next page functionality.   We have to
            'document and make this requirement clear.
            'The only other place this is done is in ConfigurationTypePage.
            For Each MyPage As IVECreateWizardPage In Me.CreatePages
                ' The wizard's state by key and the page's own PageIsVisible are kept in step: the
                ' wizard skips pages by key, while SummitPage reads PageIsVisible to choose
                ' summary lines.
                m_WizardForm.SetPageVisibleStateByKey(MyPage.PageKey, Me.optCreate.Checked)
                MyPage.PageIsVisible = Me.optCreate.Checked
            Next
            For Each MyPage As IVECreateWizardPage In Me.ClonePages
                m_WizardForm.SetPageVisibleStateByKey(MyPage.PageKey, Me.optClone.Checked)
                MyPage.PageIsVisible = Me.optClone.Checked
            Next

            'the summit page visibility is determined totally between create and clone.
            'based on the user's selection make the correct summit page visible and hide the other.
            m_WizardForm.SetPageVisibleStateByKey(Me.CreateSummitPage.PageKey, Me.optCreate.Checked)
            m_WizardForm.SetPageVisibleStateByKey(Me.CloneSummitPage.PageKey, Me.optClone.Checked)

            Return True
        End Function

        Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
            Get
                Return False
            End Get
        End Property

        Public Sub UserControlActivated() Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
            ' Validating on activation applies the default Create choice to page visibility before
            ' the user clicks anything.
            If Me.ValidateDetails Then
                m_WizardForm.buttonNext.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' This page has nothing to commit or load; the choice acts through page visibility alone.
        ''' </summary>
        Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties

        End Sub

        ''' <summary>
        ''' Adds no summary lines, so listing this page in a summary queue contributes nothing.
        ''' </summary>
        Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of System.String)) Implements IVECreateWizardPage.GetSummitInfos

        End Sub

        Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

        End Sub

        ''' <summary>
        ''' Handles both buttons, so one switch runs validation twice; each run reads the current
        ''' Checked values, so visibility follows the final selection.
        ''' </summary>
        Private Sub optClone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optClone.CheckedChanged, optCreate.CheckedChanged
            Me.ValidateDetails()
        End Sub
    End Class
End Namespace
