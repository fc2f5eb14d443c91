' Provides a wizard page where the user enters a name and a description, used by both the create
' and the create-via-clone wizard flows. Label, header and title texts come from the
' ResourceManager passed to the constructor. The Set and Get property methods move the two text
' boxes to and from the commit objects, and GetSummitInfos supplies summary lines. The host
' wizard's Next button is enabled only while the name is non-blank; this is checked when the page
' is activated and on each name change, with the host found three Parent levels up.
#Region "Imports"

Imports System.Resources
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs

#End Region

Namespace Controls.WizardControls

Public Class NameDescriptionPage
    Inherits UserControl
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage
    Implements IVECreateViaCloneWizardPage

    ''' <summary>
    ''' Assigned only in Initialize, which both constructors call, so IsTemplate and
    ''' SetCloneNameReadOnly can read from it afterwards.
    ''' </summary>
    Private m_Strings As ResourceManager
    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property
    ''' <summary>
    ''' Setting True replaces the header with the template text. Setting False leaves the current
    ''' header as it is and does not restore the default.
    ''' </summary>
    Public WriteOnly Property IsTemplate() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                m_strHeader = m_Strings.GetString("HeaderNameDescriptionTemplatePage")
            End If
        End Set
    End Property

    Friend ReadOnly Property GetDescription() As String
        Get
            Return txtDesc.Text
        End Get
    End Property
    Friend ReadOnly Property GetName() As String
        Get
            Return txtName.Text
        End Get
    End Property
    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_bCloneTempPage As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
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


    Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_bCloneTempPage
        End Get
        Set(ByVal value As Boolean)
            m_bCloneTempPage = value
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


    Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_bVisible
        End Get
        Set(ByVal value As Boolean)
            m_bVisible = value
        End Set
    End Property

    Public WriteOnly Property SetName() As String
        Set(ByVal value As String)
            txtName.Text = value
        End Set
    End Property

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get

    End Property

    ''' <summary>
    ''' The key defaults to the index's text, so index 3 gives key "3".
    ''' </summary>
    Sub New(ByVal Index As Integer, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        ' Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        ' Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Every page starts visible. Header and title are read once here; only IsTemplate changes the
    ''' header later.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        m_Strings = Strings


        m_bCustom = IsCustom
        PageIndex = Index
        PageKey = Key
        PageIsVisible = True

        lblName.Text = Strings.GetString("NameLabel")
        lblDesc.Text = Strings.GetString("DescriptionLabel")

        m_strHeader = Strings.GetString("HeaderNameDescriptionPage")
        m_strTitle = Strings.GetString("TitleNameDescriptionPage")

    End Sub


    ''' <summary>
    ''' Copies the raw text without trimming, so surrounding spaces reach the commit object.
    ''' </summary>
    Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
        PropertiesClass.VMName = txtName.Text
        PropertiesClass.VMDescription = txtDesc.Text
    End Sub

    Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        With PropertiesClass
            .VMName = txtName.Text
            .VMDescription = txtDesc.Text
        End With

    End Sub

    ''' <summary>
    ''' Each entry joins label and value with "|", so a label "Name:" and the value "VM1" give
    ''' "Name:|VM1". A hidden page adds no entries.
    ''' </summary>
    Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        'Get Info
        If PageIsVisible = False Then Exit Sub
        Infos.Enqueue(lblName.Text & "|" & txtName.Text)
        Infos.Enqueue(lblDesc.Text & "|" & txtDesc.Text)
    End Sub

    ''' <summary>
    ''' Fills the name from the "Name" resource plus a fixed " +-Clone" suffix and disables the box.
    ''' Nothing in this page enables it again.
    ''' </summary>
    Sub SetCloneNameReadOnly()
        txtName.Text = m_Strings.GetString("Name") & " +-Clone"
        txtName.Enabled = False
    End Sub

    ''' <summary>
    ''' Passing Nothing clears both boxes. Changing txtName raises TextChanged, which rechecks the
    ''' Next button.
    ''' </summary>
    Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
        If PropertiesClass Is Nothing = False Then
            txtDesc.Text = PropertiesClass.VMDescription
            txtName.Text = PropertiesClass.VMName
        Else
            txtDesc.Text = String.Empty
            txtName.Text = String.Empty
        End If

    End Sub

    Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        If PropertiesClass Is Nothing = False Then
            txtDesc.Text = PropertiesClass.VMDescription
            txtName.Text = PropertiesClass.VMName
        Else
            txtDesc.Text = String.Empty
            txtName.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Calls the handler directly with empty arguments so the Next button matches the name when the
    ''' page is shown, even if the text was set while another page was current.
    ''' </summary>
    Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        Share_TextChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' A name of only spaces fails, because "  " trims to an empty string.
    ''' </summary>
    Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        Return (String.IsNullOrEmpty(txtName.Text.Trim()) = False)
    End Function

#Region "Event Handlers"
    ''' <summary>
    ''' Selects all existing text on focus, so typing replaces it.
    ''' </summary>
    Private Sub Textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Enter, txtDesc.Enter
        CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>
    ''' The host wizard, cached by Share_TextChanged on its first successful cast.
    ''' </summary>
    Private m_WizardForm As DialogWizardTemplate


    ''' <summary>
    ''' Only name changes are handled, so the description never affects the Next button. If the
    ''' control is not yet placed three levels deep, the lookup or cast throws; the exception is
    ''' caught and the button state stays unchanged.
    ''' </summary>
    Private Sub Share_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        Try
            If m_WizardForm Is Nothing Then
                m_WizardForm = CType(Parent.Parent.Parent, DialogWizardTemplate)
            End If
            If String.IsNullOrEmpty(txtName.Text.Trim()) = False Then
                m_WizardForm.buttonNext.Enabled = True
            Else
                m_WizardForm.buttonNext.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
End Namespace
