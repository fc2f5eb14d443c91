Imports prileno.vCCCommonLib.Dialogs
Namespace Controls.WizardControls
''' <summary>
''' This class provides the select template page used in the create VM wizard
''' </summary>
Public Class SelectTemplatePage
    Implements prileno.vCCAPI.Wizard.IWizardUserControl, prileno.vCCAPI.Wizard.IWizardUserControlActivated, IVECreateWizardPage, IVECreateViaCloneWizardPage

#Region "Vars"
    Private m_PageIsVisible As Boolean
    Private m_IsCustomPage As Boolean
    Private m_PageIndex As Integer
    Private m_lstClone As Queue(Of IVECreateViaCloneWizardPage)
    Private m_lstCreate As Queue(Of IVECreateWizardPage)
    Private m_HeaderDescription As String
    Private m_HeaderTitle As String
    Private m_strKey As String
    Private m_WizardForm As DialogWizardTemplate
    Private m_objSummit As SummitPage
    Private m_objCloneSummit As SummitPage
    Private m_CreateTemplateSettings As Dictionary(Of Integer, CreatePropertiesToCommit)
    Private m_CloneTemplateSettings As Dictionary(Of Integer, PropertiesToCommit)
    Private m_IsCloneTempPage As Boolean
    Private m_Wizard As prileno.vVE.Dialogs.CreateVMWizard

#End Region

#Region "Properties"

    ''' <summary>
    ''' Property for the CreateVMWizard.
    ''' </summary>
    Public Property Wizard() As prileno.vVE.Dialogs.CreateVMWizard
        Get
            Return Me.m_Wizard
        End Get
        Set(ByVal value As prileno.vVE.Dialogs.CreateVMWizard)
            Me.m_Wizard = value
        End Set
    End Property

    Public Property CloneSummitPage() As SummitPage
        Get
            Return Me.m_objCloneSummit
        End Get
        Set(ByVal value As SummitPage)
            Me.m_objCloneSummit = value
        End Set
    End Property
    Public Property CreateSummitPage() As SummitPage
        Get
            Return Me.m_objSummit
        End Get
        Set(ByVal value As SummitPage)
            Me.m_objSummit = value
        End Set
    End Property

    Public Property ClonePages() As Queue(Of IVECreateViaCloneWizardPage)
        Get
            Return Me.m_lstClone
        End Get
        Set(ByVal value As Queue(Of IVECreateViaCloneWizardPage))
            Me.m_lstClone = value
        End Set
    End Property

    Public Property CreatePages() As Queue(Of IVECreateWizardPage)
        Get
            Return Me.m_lstCreate
        End Get
        Set(ByVal value As Queue(Of IVECreateWizardPage))
            Me.m_lstCreate = value
        End Set
    End Property

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return Me.m_IsCustomPage
        End Get
    End Property

    ''' <summary>
    ''' Provides the create template radio button state
    ''' </summary>
    Public ReadOnly Property IsCreateTemplate() As Boolean
        Get
            ' This is True for a page the user never touched, since Initialize checks the create
            ' button.
            Return Me.m_CreateTemplateRadioButton.Checked
        End Get
    End Property

    ''' <summary>
    '''     This property is used by DialogWizardTemplate to verify the order in which pages are displayed
    ''' </summary>
    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return Me.m_PageIndex
        End Get
        Set(ByVal Value As Integer)
            Me.m_PageIndex = Value
        End Set
    End Property
    ''' <summary>
    '''   This defines the Key to be used in page manipulation using DialogWizardTemplate.
    ''' </summary>
    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return Me.m_strKey
        End Get
        Set(ByVal Value As String)
            Me.m_strKey = Value
        End Set
    End Property

    ''' <summary>
    '''  This property controls if a page is to be displayed to the user or not  in the wizard path.
    ''' </summary>
    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return Me.m_PageIsVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_PageIsVisible = Value
        End Set
    End Property

    Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_IsCloneTempPage
        End Get
        Set(ByVal Value As Boolean)
            m_IsCloneTempPage = Value
        End Set
    End Property
    ''' <summary>
    ''' Set create templates
    ''' </summary>
    Public WriteOnly Property CreateTemplates() As Dictionary(Of Integer, String)
        Set(ByVal value As Dictionary(Of Integer, String))
            Try
                ' Clearing first makes each assignment replace the list rather than append to it.
                ' A Nothing value leaves the list empty.
                m_CreateTemplatesComboBox.Items.Clear()
                If Not value Is Nothing Then
                    For Each Item As KeyValuePair(Of Integer, String) In value
                        m_CreateTemplatesComboBox.Items.Add(Item)
                    Next
                    ' These names bind to the KeyValuePair properties. The combo shows the
                    ' template name, and the Key is what looks up the matching entry in the
                    ' settings dictionary.
                    m_CreateTemplatesComboBox.DisplayMember = "Value"
                    m_CreateTemplatesComboBox.ValueMember = "Key"
                    If m_CreateTemplatesComboBox.Items.Count > 0 Then
                        ' Picking the first entry raises SelectedIndexChanged, which runs
                        ' ValidateDetails again.
                        m_CreateTemplatesComboBox.SelectedIndex = 0
                    End If
                End If
            Finally
                ' This runs even if filling the list throws. The combo is enabled only while its
                ' radio button is checked and it holds at least one item.
                If m_CreateTemplateRadioButton.Checked() Then
                    m_CreateTemplatesComboBox.Enabled = (m_CreateTemplatesComboBox.Items.Count > 0)
                Else
                    m_CreateTemplatesComboBox.Enabled = False
                End If
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Set create template settings
    ''' </summary>
    Public WriteOnly Property CreateTemplateSettings() As Dictionary(Of Integer, CreatePropertiesToCommit)
        Set(ByVal value As Dictionary(Of Integer, CreatePropertiesToCommit))
            ' Keys here must match the keys given to CreateTemplates. A selected template with no
            ' entry leaves GetProperties and GetSummitInfos with nothing to return.
            m_CreateTemplateSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Set clone templates
    ''' </summary>
    Public WriteOnly Property CloneTemplates() As Dictionary(Of Integer, String)
        Set(ByVal value As Dictionary(Of Integer, String))
            Try
                ' Clearing first makes each assignment replace the list. A Nothing value leaves
                ' the list empty.
                m_CloneTemplatesComboBox.Items.Clear()
                If Not value Is Nothing Then
                    For Each Item As KeyValuePair(Of Integer, String) In value
                        m_CloneTemplatesComboBox.Items.Add(Item)
                    Next
                    m_CloneTemplatesComboBox.DisplayMember = "Value"
                    m_CloneTemplatesComboBox.ValueMember = "Key"
                    If m_CloneTemplatesComboBox.Items.Count > 0 Then
                        ' Picking the first entry raises SelectedIndexChanged, which runs
                        ' ValidateDetails again.
                        m_CloneTemplatesComboBox.SelectedIndex = 0
                    End If
                End If
            Finally
                ' This runs even if filling the list throws. The combo is enabled only while the
                ' clone radio button is checked and has items.
                If m_CloneTemplateRadioButton.Checked Then
                    m_CloneTemplatesComboBox.Enabled = (m_CloneTemplatesComboBox.Items.Count > 0)
                Else
                    m_CloneTemplatesComboBox.Enabled = False
                End If
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Set clone template settings
    ''' </summary>
    Public WriteOnly Property CloneTemplateSettings() As Dictionary(Of Integer, PropertiesToCommit)
        Set(ByVal value As Dictionary(Of Integer, PropertiesToCommit))
            ' Keys here must match the keys given to CloneTemplates. A selected template with no
            ' entry leaves GetCloneProperties with nothing to return.
            m_CloneTemplateSettings = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' This constructor provides the appropriate environment to use this page indepenently, and if necessary in a customized path.
    ''' </summary>
    ''' <param name="Index">The order in which the page should be displayed.</param>
    ''' <param name="Strings">The resource string to be used to display localized text on the GUI.</param>
    ''' <param name="IsCustom">Set if this page is to be used in a custom path created by the concatenation of different pages. See DialogWizardTemplate for more information.</param>
    Public Sub New(ByVal Index As Integer, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The key defaults to the index as text, for example index 2 gives key "2".
        Initialize(Index, Index.ToString(), Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' This constructor provides the appropriate environment to use this page indepenently, and if necessary in a customized path
    ''' </summary>
    ''' <param name="Index">The order in which the page should be displayed</param>
    ''' <param name="Key">A string that can be used to reference the page</param>
    ''' <param name="Strings">The string resource to be used on the GUI</param>
    ''' <param name="IsCustom">Set if this page is to be used is a custom path</param>
    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Initialize(Index, Key, Strings, IsCustom)
    End Sub

#End Region

#Region "Overloads"

    ''' <summary>
    ''' This method will initialize class' variables, such as resource strings, visibility and index settings for usage with DialogTemplateWizard.
    ''' </summary>
    ''' <param name="Index">The order in which the page should be displayed</param>
    ''' <param name="Key">A string that can be used to reference the page</param>
    ''' <param name="Strings">The string resource to be used on the GUI</param>
    ''' <param name="isCustomPage">Set if this page is to be used is a custom path</param>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal isCustomPage As Boolean)
        ' Is this to be used as a custom page path ?
        m_IsCustomPage = isCustomPage

        ' Page Index
        PageIndex = Index

        ' Page Key
        PageKey = Key

        ' Page is visible
        PageIsVisible = True

        ' If a resource name is missing, GetString returns Nothing and the label shows no text.
        m_CreateTemplateLabel.Text = Strings.GetString("CreateTemplateLabel")
        m_CloneTemplateLabel.Text = Strings.GetString("CloneTemplateLabel")

        m_HeaderDescription = Strings.GetString("HeaderSelectTemplateTypePage")
        m_HeaderTitle = Strings.GetString("TitleSelectTemplateTypePage")

        ' Create is the default mode. Both radio buttons share the table panel, so checking one
        ' unchecks the other.
        m_CreateTemplateRadioButton.Checked = True
    End Sub

#End Region

#Region "Accessors"

    ''' <summary>
    '''  Provide access to the page's header description
    ''' </summary>
    ''' <remarks>The page's header description</remarks>
    Public ReadOnly Property HeaderDescription() As String Implements vCCAPI.Wizard.IWizardUserControl.HeaderDescription
        Get
            Return Me.m_HeaderDescription
        End Get
    End Property

    ''' <summary>
    '''  Provide access to the page's header title
    ''' </summary>
    ''' <returns>The page's header title</returns>
    Public ReadOnly Property HeaderTitle() As String Implements vCCAPI.Wizard.IWizardUserControl.HeaderTitle
        Get
            Return Me.m_HeaderTitle
        End Get
    End Property

    ''' <summary>
    '''   Provide a control if all required fields have been filled by the user. 
    ''' </summary>
    ''' <returns>True if required fields have been filled and the page is valid.</returns>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        'Find the wizard form hosting this page
        If Me.Parent IsNot Nothing AndAlso m_WizardForm Is Nothing Then
            ' Assumes the page sits exactly three parent levels below the wizard form. CType
            ' throws if that ancestor is not a DialogWizardTemplate. Once found, the form is
            ' cached, so later calls skip this walk.
            m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If

        ' Until the page has a parent, validation always fails. UserControlActivated then leaves
        ' the Next button alone.
        If m_WizardForm Is Nothing Then
            Return False
        End If

        ' Only the list for the checked radio button is checked. The other list may be empty
        ' without blocking the page.
        If m_CloneTemplateRadioButton.Checked Then
            If Not m_CloneTemplatesComboBox.Items Is Nothing AndAlso m_CloneTemplatesComboBox.Items.Count > 0 AndAlso Not m_CloneTemplatesComboBox.SelectedItem Is Nothing Then
                Return True
            Else
                Return False
            End If
        Else
            If Not m_CreateTemplatesComboBox.Items Is Nothing AndAlso m_CreateTemplatesComboBox.Items.Count > 0 AndAlso Not m_CreateTemplatesComboBox.SelectedItem Is Nothing Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Property to determine if the page is WelcomePage or not
    ''' </summary>
    Public ReadOnly Property WelcomePage() As Boolean Implements vCCAPI.Wizard.IWizardUserControl.WelcomePage
        Get
            ' This page is never the wizard's welcome page.
            Return False
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Method that will be called when the page is activated
    ''' </summary>
    Public Sub UserControlActivated() Implements vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
        ' This only ever turns Next on. When validation fails, the button keeps whatever state the
        ' wizard gave it.
        If Me.ValidateDetails Then
            Me.m_WizardForm.buttonNext.Enabled = True
        End If
    End Sub

    ''' <summary>
    '''   Provides the page's internal method for setting PropertiesToCommit - PropertiesToCommmit holds the pages properies. 
    ''' </summary>
    ''' <param name="PropertiesClass">A class that will hold the page's properties. </param>
    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

    End Sub

    ''' <summary>
    ''' If CreateTemplate radiobutton is clicked, find the create settings, then use create wizard to set the create summit strings 
    ''' </summary>
    ''' <param name="Infos">The queue to be filled with strings of information for the summit page.</param>
    Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        'Create templates radiobutton is clicked
        If m_CreateTemplateRadioButton.Checked AndAlso _
                Not Me.m_CreateTemplatesComboBox.SelectedItem Is Nothing AndAlso _
                    TypeOf Me.m_CreateTemplatesComboBox.SelectedItem Is KeyValuePair(Of Integer, String) Then

            ' The combo items are KeyValuePair entries, so Key is the same integer used in the
            ' settings dictionary.
            Dim key As Integer = CType(Me.m_CreateTemplatesComboBox.SelectedItem, KeyValuePair(Of Integer, String)).Key
            If m_CreateTemplateSettings IsNot Nothing AndAlso m_CreateTemplateSettings.ContainsKey(key) Then
                Dim settings As CreatePropertiesToCommit = m_CreateTemplateSettings(key)
                If Not m_Wizard Is Nothing Then
                    ' Infos is replaced, not added to. If there is no matching settings entry or
                    ' no wizard, the caller's queue is left as it was.
                    Infos = m_Wizard.GetCreateSummitStrings(settings)
                End If
            End If

            'Clone template radiobutton is clicked
        ElseIf m_CloneTemplateRadioButton.Checked AndAlso _
                Not Me.m_CloneTemplatesComboBox.SelectedItem Is Nothing AndAlso _
                    TypeOf Me.m_CloneTemplatesComboBox.SelectedItem Is KeyValuePair(Of Integer, String) Then

            Dim key As Integer = CType(Me.m_CloneTemplatesComboBox.SelectedItem, KeyValuePair(Of Integer, String)).Key
            If m_CloneTemplateSettings IsNot Nothing AndAlso m_CloneTemplateSettings.ContainsKey(key) Then
                Dim settings As PropertiesToCommit = m_CloneTemplateSettings(key)
                If Not m_Wizard Is Nothing Then
                    ' Infos is replaced, not added to. If there is no matching settings entry or
                    ' no wizard, the caller's queue is left as it was.
                    Infos = m_Wizard.GetCloneSummitStrings(settings)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    '''   Provides the page's internal method for setting PropertiesToCommit - PropertiesToCommmit holds the pages properies. 
    ''' </summary>
    ''' <param name="PropertiesClass">A class that will hold the page's properties. </param>
    Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties

    End Sub

    ''' <summary>
    '''   Provides the page's required values. 
    ''' </summary>
    ''' <param name="PropertiesClass">A class that will hold the page's properties. </param>
    Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
        ' With the create button checked or nothing selected, PropertiesClass is returned
        ' unchanged.
        If m_CloneTemplateRadioButton.Checked AndAlso _
                Not Me.m_CloneTemplatesComboBox.SelectedItem Is Nothing AndAlso _
                    TypeOf Me.m_CloneTemplatesComboBox.SelectedItem Is KeyValuePair(Of Integer, String) Then

            Dim key As Integer = CType(Me.m_CloneTemplatesComboBox.SelectedItem, KeyValuePair(Of Integer, String)).Key
            If m_CloneTemplateSettings IsNot Nothing AndAlso m_CloneTemplateSettings.ContainsKey(key) Then
                ' This hands back the result of Copy, not the stored dictionary entry itself.
                PropertiesClass = m_CloneTemplateSettings(key).Copy
            End If
        End If
    End Sub

    ''' <summary>
    ''' If CreateTemplate radiobutton is clicked, find the create settings
    ''' </summary>
    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        ' With the clone button checked or nothing selected, PropertiesClass is returned
        ' unchanged.
        If m_CreateTemplateRadioButton.Checked AndAlso _
                Not Me.m_CreateTemplatesComboBox.SelectedItem Is Nothing AndAlso _
                    TypeOf Me.m_CreateTemplatesComboBox.SelectedItem Is KeyValuePair(Of Integer, String) Then

            Dim key As Integer = CType(Me.m_CreateTemplatesComboBox.SelectedItem, KeyValuePair(Of Integer, String)).Key
            If m_CreateTemplateSettings IsNot Nothing AndAlso m_CreateTemplateSettings.ContainsKey(key) Then
                ' This hands back the result of Copy, not the stored dictionary entry itself.
                PropertiesClass = m_CreateTemplateSettings(key).Copy
            End If
        End If
    End Sub


    ''' <summary>
    ''' When selected and the combo box is enabled, select the template type
    ''' </summary>
    Private Sub m_CloneTemplateRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CloneTemplateRadioButton.CheckedChanged
        ' This one handler covers both directions. Checking the create button unchecks this one
        ' and raises the same event, so the create button needs no handler of its own.
        If m_CloneTemplateRadioButton.Checked Then
            ' An empty list stays disabled, so the user cannot open an empty drop-down.
            If m_CloneTemplatesComboBox.Items.Count > 0 Then
                m_CloneTemplatesComboBox.Enabled = True
            End If
            m_CreateTemplatesComboBox.Enabled = False
        Else
            m_CloneTemplatesComboBox.Enabled = False
            If m_CreateTemplatesComboBox.Items.Count > 0 Then
                m_CreateTemplatesComboBox.Enabled = True
            End If
        End If
        ' The result sets the Next button, so switching to an empty or unselected list blocks it.
        Dim isValid As Boolean = ValidateDetails()
        If m_WizardForm IsNot Nothing Then
            m_WizardForm.buttonNext.Enabled = isValid
        End If
    End Sub


    ''' <summary>
    ''' When the create template label is clicked, perform the radio buttons click event, which will set off the checkChange event 
    ''' (we need to do this since the radio button is in one cell and the combobox is in another) 
    ''' </summary>
    Private Sub m_CreateTemplateLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CreateTemplateLabel.Click
        m_CreateTemplateRadioButton.PerformClick()
    End Sub

    ''' <summary>
    ''' When the clone template label is clicked, perform the radio buttons click event, which will set off the checkChange event
    ''' (we need to do this since the radio button is in one cell and the combobox is in another) 
    ''' </summary>
    Private Sub m_CloneTemplateLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CloneTemplateLabel.Click
        m_CloneTemplateRadioButton.PerformClick()
    End Sub

    Private Sub m_CreateTemplatesComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CreateTemplatesComboBox.SelectedIndexChanged
        ' The result is discarded. The call only refreshes the cached wizard form lookup.
        ValidateDetails()
    End Sub

    Private Sub m_CloneTemplatesComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CloneTemplatesComboBox.SelectedIndexChanged
        ' The result is discarded. The call only refreshes the cached wizard form lookup.
        ValidateDetails()
    End Sub

End Class
End Namespace
