' Implements a create-wizard page with two options, creating a virtual disk or not, and ties that
' choice to a separate disk-size page held in DiskSizePage. Both constructors load the labels,
' header and title from a ResourceManager through Initialize. When the wizard validates this page,
' the chosen option shows or hides the disk-size page, both in the hosting wizard form and in that
' page's own visibility flag. GetProperties and SetProperties move the choice to and from a
' CreatePropertiesToCommit object, and GetSummitInfos adds a summary line describing it.
Imports prileno.vVELogic.Create
Imports System.Resources
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs

Namespace Controls.WizardControls
Public Class DiskOptions
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage
    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_intIndex As Integer
    ''' <summary>
    ''' The disk-size page whose visibility follows this page's option; it must be assigned before
    ''' ValidateDetails runs, because that method uses it without a Nothing check.
    ''' </summary>
    Private m_objCreateDisk As IVECreateWizardPage
#Region "vCCAPI.IWizardUserControl implementation"
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    ''' <summary>
    ''' Hosting wizard form, found as the parent of the parent of this control's parent and then
    ''' cached by ValidateDetails or UserControlActivated.
    ''' </summary>
    Private m_WizardForm As DialogWizardTemplate
#Region "User variables"
    Private m_Strings As ResourceManager

#End Region

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property

    Public Property DiskSizePage() As IVECreateWizardPage
        Get
            Return m_objCreateDisk
        End Get
        Set(ByVal Value As IVECreateWizardPage)
            m_objCreateDisk = Value
        End Set
    End Property

    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_intIndex
        End Get
        Set(ByVal Value As Integer)
            m_intIndex = Value
        End Set
    End Property

    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return m_strKey
        End Get
        Set(ByVal Value As String)
            m_strKey = Value
        End Set
    End Property

    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_bVisible
        End Get
        Set(ByVal Value As Boolean)
            m_bVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared by both constructors; every page starts visible, and the header and title are read
    ''' here once, so the later property reads need no resource lookup.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        m_bCustom = IsCustom
        m_Strings = Strings
        PageIndex = Index
        PageKey = Key
        PageIsVisible = True
        optCreate.Text = Strings.GetString("CreateVirtualDiskLabel")
        optCreateNot.Text = Strings.GetString("NotCreateVirtualDiskLabel")
        m_strHeader = Strings.GetString("HeaderDiskOptionsPage")
        m_strTitle = Strings.GetString("TitleDiskOptionsPage")
    End Sub
#End Region

#Region "vCCAPI.IWizardUserControl description "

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
        ' The form is looked up only while this control has a parent; if there is no parent and
        ' nothing is cached, the next check fails validation.
        If Me.Parent IsNot Nothing AndAlso m_WizardForm Is Nothing Then m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        If m_WizardForm Is Nothing Then Return False

        ' Checking optCreate shows the disk-size page and clearing it hides it; the wizard and the
        ' page's own flag are both set so that they agree.
        m_WizardForm.SetPageVisibleState(DiskSizePage.PageIndex, optCreate.Checked)
        DiskSizePage.PageIsVisible = optCreate.Checked

        Return True
    End Function

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        If Me.Parent Is Nothing Then Exit Sub
        If m_WizardForm Is Nothing Then m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        ' Next is enabled on every activation, without checking which option is selected.
        m_WizardForm.buttonNext.Enabled = True
    End Sub

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        With PropertiesClass
            If optCreate.Checked Then
                .VirtualDiskOption = VirtualDiskOptions.CreateDisk
            Else
                .VirtualDiskOption = VirtualDiskOptions.CreateWithOutDisk
            End If
        End With
    End Sub

    Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        If optCreate.Checked Then
            ' Each entry joins the create-disk page title and the selected option's label with
            ' ":|"; for example, title T and label L give "T:|L".
            Infos.Enqueue(m_Strings.GetString("TitleCreateDiskPage") & ":|" & optCreate.Text)
        Else
            Infos.Enqueue(m_Strings.GetString("TitleCreateDiskPage") & ":|" & optCreateNot.Text)
        End If


    End Sub

    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        ' Any value other than CreateDisk, including CreateWithOutDisk, selects optCreateNot.
        If PropertiesClass.VirtualDiskOption = VirtualDiskOptions.CreateDisk Then
            optCreate.Checked = True
        Else
            optCreateNot.Checked = True
        End If

    End Sub

#End Region

    Public Sub New(ByVal Index As Integer, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub


    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Initialize(Index, Key, Strings, IsCustom)
    End Sub
End Class
End Namespace
