' Collects the options applied after creation: saving the result as a named template in a template
' folder, choosing a router service, and powering on or converting to a template afterwards.
' RouterServices and TemplateFolder feed UserControlActivated, which enables or disables the
' matching controls, and ValidateDetails checks the template name before the wizard moves on.
' SetProperties loads a CreatePropertiesToCommit into the controls, GetProperties copies them
' back, and GetSummitInfos queues "label|value" summary lines. The wizard dialog is found by
' walking three parents up and is cached in m_WizardForm.
Imports prileno.vCCCommonLib.Factory
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.Helper
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCAPI.Resources
Namespace Controls.WizardControls
''' <summary>
''' Wizard page for the creation options, whose index, key and visibility are stored for the wizard
''' through IVECreateWizardPage.
''' </summary>
Public Class OptionsPage
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage

#Region "private members"

    ''' <summary>
    ''' Item that is filled with the typed name and target folder during validation, so the name
    ''' rules can be checked against it.
    ''' </summary>
    Private m_TreeItem As TreeNodeItem
    Private m_TempFolder As TreeNodeItem
    Private m_Routers As Dictionary(Of Integer, String)
    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    Private m_WizardForm As DialogWizardTemplate

#End Region

#Region "public members"

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property

    ''' <summary>
    ''' Template mode hides the top panel and also stamps its Tag with "1"; GetSummitInfos tests the
    ''' Tag, not Visible, to leave out the save-as-template lines.
    ''' </summary>
    Public WriteOnly Property IsTemplate() As Boolean
        Set(ByVal value As Boolean)
            panTop.Visible = Not value
            If value Then
                panTop.Tag = "1"
            Else
                panTop.Tag = Nothing
            End If
        End Set
    End Property
#End Region

#Region "public properties"
    Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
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

    Public Property RouterServices() As Dictionary(Of Integer, String)
        Get
            Return m_Routers
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            ' Each pair becomes one combo item showing Value and carrying Key, and the first item
            ' is selected. Assigning Nothing stores it but leaves the combo's current items in
            ' place.
            m_Routers = value
            If m_Routers IsNot Nothing Then
                With cboServiceRouters
                    .Items.Clear()
                    For Each keyValue As KeyValuePair(Of Integer, String) In m_Routers
                        .Items.Add(keyValue)
                    Next
                    .DisplayMember = "Value"
                    .ValueMember = "Key"
                    If .Items.Count > 0 Then
                        .SelectedIndex = 0
                    End If
                End With
            End If

        End Set
    End Property

    ''' <summary>
    ''' Reads the item at the current selection; with no items it returns key 0 and an empty name,
    ''' which GetProperties then passes on as the router.
    ''' </summary>
    Public ReadOnly Property SelectedRouterService() As KeyValuePair(Of Integer, String)
        Get
            If cboServiceRouters.Items.Count > 0 Then
                Return CType(cboServiceRouters.Items.Item(cboServiceRouters.SelectedIndex), KeyValuePair(Of Integer, String))
            Else
                Dim keyValue As New KeyValuePair(Of Integer, String)(0, String.Empty)
                Return keyValue
            End If
        End Get
    End Property


    Public Property TemplateFolder() As TreeNodeItem
        Get
            Return m_TempFolder
        End Get
        Set(ByVal value As TreeNodeItem)
            m_TempFolder = value
        End Set
    End Property
    Public Property TreenodeItem4Check() As TreeNodeItem
        Get
            Return m_TreeItem
        End Get
        Set(ByVal value As TreeNodeItem)
            m_TreeItem = value
        End Set
    End Property
#End Region

#Region "constructors"

    ''' <summary>
    ''' The key defaults to the index as text, so index 3 gives key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        MyBase.New()
        InitializeComponent()
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        MyBase.New()
        InitializeComponent()
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

#End Region

#Region "private methods"

    ''' <summary>
    ''' Shared by both constructors: stores index, key and custom flag, marks the page visible,
    ''' loads every caption from the given resource manager, and creates the empty item that
    ''' ValidateDetails fills.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        m_bCustom = IsCustom
        Me.PageIndex = Index
        Me.PageKey = Key
        Me.PageIsVisible = True

        grbVQA.Text = Strings.GetString("Options")
        lblTemplateName.Text = Strings.GetString("NameLabel")
        lblInfoMessage.Text = Strings.GetString("MessagevQAOptions")
        lblRouter.Text = Strings.GetString("RouterServiceLabel")
        chkSaveAsTemplate.Text = Strings.GetString("SaveAsTemplate")
        chkPowerOn.Text = Strings.GetString("PowerOnVM")
        chkConvertToTemplate.Text = Strings.GetString("ConvertToTemplate")
        m_strHeader = Strings.GetString("HeaderOptionsPage")
        m_strTitle = Strings.GetString("TitleOptionsPage")
        TreenodeItem4Check = New TreeNodeItem

    End Sub


#End Region

#Region "implemented"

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

    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        ' The dialog sits three levels up the parent chain and is looked up once; a page not yet
        ' parented fails validation.
        If (Me.Parent IsNot Nothing) AndAlso (m_WizardForm Is Nothing) Then
            m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If
        If (m_WizardForm Is Nothing) Then
            Return False
        End If

        ' With save-as-template unchecked the page always passes, since the other options need no
        ' checks.
        If chkSaveAsTemplate.Checked Then
            If String.IsNullOrEmpty(txtName.Text) Then
                Return False
            End If

            ' Placing the item under TemplateFolder lets the text rules compare it with that
            ' folder's contents. TemplateFolder is set whenever this box can be ticked, because
            ' UserControlActivated disables it when the folder is Nothing.
            Me.TreenodeItem4Check.ParentId = TemplateFolder.Id
            Me.TreenodeItem4Check.ParentTreeNodeItem = Me.TemplateFolder
            Me.TreenodeItem4Check.Text = txtName.Text

            ' A name already used for this object type shows a message and fails. Otherwise
            ' CheckItemTextRules must report NoError, and any other result falls through to the
            ' False below.
            If DataItemsDb.GetDataItemByName(Me.TreenodeItem4Check.ObjectType, txtName.Text) Is Nothing Then
                If TreeNodeHelper.CheckItemTextRules(m_WizardForm, TopicTypes.Template, TreenodeItem4Check, txtName.Text, TemplateFolder, True, False, False, False) = NewDialog.ValidateResults.NoError Then
                    Return True
                End If
            Else
                With ResourcesAccessor.StandardStrings
                    MessageBox.Show(String.Format(.GetString(StandardStringTypes.ItemAlreadyExist), txtName.Text), .GetString(StandardStringTypes.Message), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End With
            End If

            Return False

        End If


        Return True
    End Function

#End Region

#Region "IVECreateWizardPage"


    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Runs each time the page is shown. Save-as-template needs a folder, and the router, power-on
    ''' and convert controls need at least one router; with none, the info panel is shown instead.
    ''' Next is enabled whatever the options are.
    ''' </summary>
    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        chkSaveAsTemplate.Enabled = ((Not Me.TemplateFolder Is Nothing))
        Dim bFlag As Boolean = Me.RouterServices IsNot Nothing AndAlso Me.RouterServices.Count > 0
        panInfo.Visible = Not bFlag
        cboServiceRouters.Enabled = bFlag
        chkPowerOn.Enabled = bFlag
        chkConvertToTemplate.Enabled = bFlag

        If (Me.Parent IsNot Nothing) AndAlso (m_WizardForm Is Nothing) Then
            m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If
        If (m_WizardForm Is Nothing) Then
            Return
        End If

        m_WizardForm.buttonNext.Enabled = True
    End Sub

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        With PropertiesClass
            ' When unchecked, SaveAsTemplateName is left at whatever the properties object already
            ' held.
            If chkSaveAsTemplate.Checked Then
                .SaveAsTemplateName = txtName.Text
            End If

            .PowerOnAfterCreate = chkPowerOn.Checked
            .ConvertToTemplateAfterCreate = chkConvertToTemplate.Checked
            ' The selected pair supplies both router fields, so with no routers the index is 0.
            Dim keyValue As KeyValuePair(Of Integer, String) = Me.SelectedRouterService
            PropertiesClass.vQARouterIndex = keyValue.Key
            PropertiesClass.vQARouterName = keyValue.Value
        End With
    End Sub

    ''' <summary>
    ''' Each entry is "caption|value", for example the power-on caption followed by "|True".
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        With Infos
            If panTop.Tag Is Nothing Then
                .Enqueue(chkSaveAsTemplate.Text & "|" & chkSaveAsTemplate.Checked.ToString)
                If chkSaveAsTemplate.Checked Then
                    .Enqueue(lblTemplateName.Text & "|" & txtName.Text)
                End If
            End If

            ' The router and the two post-create options are listed only when a router is
            ' selected.
            If cboServiceRouters.SelectedIndex >= 0 Then
                .Enqueue(lblRouter.Text & "|" & Me.SelectedRouterService.Value)
                .Enqueue(chkPowerOn.Text & "|" & chkPowerOn.Checked.ToString)
                .Enqueue(chkConvertToTemplate.Text & "|" & chkConvertToTemplate.Checked.ToString)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Nothing resets the three check boxes but keeps the typed name. Given an object, an empty
    ''' template name leaves the save-as-template box as it was.
    ''' </summary>
    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

        If PropertiesClass Is Nothing Then
            chkPowerOn.Checked = False
            chkConvertToTemplate.Checked = False
            chkSaveAsTemplate.Checked = False
        Else
            chkPowerOn.Checked = PropertiesClass.PowerOnAfterCreate
            chkConvertToTemplate.Checked = PropertiesClass.ConvertToTemplateAfterCreate

            If Not String.IsNullOrEmpty(PropertiesClass.SaveAsTemplateName) Then
                chkSaveAsTemplate.Checked = True
                txtName.Text = PropertiesClass.SaveAsTemplateName
            End If
        End If
    End Sub
#End Region

#Region "private EventHandler"

    ''' <summary>
    ''' Converting to a template turns power-on off and locks it. Clearing the convert box enables
    ''' power-on again without restoring its earlier state.
    ''' </summary>
    Private Sub chkConvertToTemplate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConvertToTemplate.CheckedChanged
        chkPowerOn.Enabled = Not chkConvertToTemplate.Checked
        If Not chkPowerOn.Enabled Then
            chkPowerOn.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the name box usable only while saving as a template is ticked.
    ''' </summary>
    Private Sub chkSaveAsTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaveAsTemplate.Click
        txtName.Enabled = chkSaveAsTemplate.Checked
    End Sub

    ''' <summary>
    ''' Selecting the whole name on focus lets typing replace it in one go.
    ''' </summary>
    Private Sub txtName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Enter
        txtName.SelectAll()
    End Sub
#End Region


End Class
End Namespace
