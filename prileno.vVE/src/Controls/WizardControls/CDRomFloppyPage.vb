' A wizard page that lets the user choose between no CD-ROM/DVD drive and an IDE one, and whether
' to attach a floppy, and carries those choices to and from a CreatePropertiesToCommit object.
' Initialize loads the label texts and combo items from the resource manager and selects IDE.
' SetProperties restores a stored choice, or resets to defaults when given Nothing. GetProperties
' writes the current choice back, and GetSummitInfos queues "label|value" lines for a summary.
' Because the combo holds KeyValuePair items, every read casts SelectedItem back to that pair
' type.
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Dialogs
Imports System.Collections.Generic

Namespace Controls.WizardControls
Public Class CDRomFloppyPage
    Inherits System.Windows.Forms.UserControl
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage

#Region "Member Variables"

    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    Private m_WizardForm As DialogWizardTemplate
    Private m_Strings As Resources.ResourceManager

    Private m_objSCSI As SCSIControllerOptionsPage

    ''' <summary>
    ''' Reads the enum key of the selected combo pair. If nothing is selected, CType of Nothing to
    ''' this structure yields a default pair, so the result is the default CDRomTypes value rather
    ''' than an exception.
    ''' </summary>
    Public ReadOnly Property CDRomType() As CDRomTypes
        Get
            Return CType(cboTypes.SelectedItem, KeyValuePair(Of CDRomTypes, String)).Key
        End Get
    End Property

#End Region

#Region "IMAHeaderPage Properties"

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

    Public Property SCSIOptions() As SCSIControllerOptionsPage
        Get
            Return m_objSCSI
        End Get
        Set(ByVal value As SCSIControllerOptionsPage)
            m_objSCSI = value
        End Set
    End Property

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

#End Region

#Region "Public Methods"

    Public Sub New(ByVal Index As Integer, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)

        '______________________________________________________________________________
        ' Purpose: Initializes all variables
        ' parameters: All constructor properties
        '______________________________________________________________________________

        Call MyBase.New()

        'This call is required by the Windows Form Designer.
        Call InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Initialize(Index, Index.ToString, Strings, IsCustom)

    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)

        '______________________________________________________________________________
        ' Purpose: Initializes all variables
        ' parameters: All constructor properties
        '______________________________________________________________________________

        Call MyBase.New()

        'This call is required by the Windows Form Designer.
        Call InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Initialize(Index, Key, Strings, IsCustom)

    End Sub

    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)


        '______________________________________________________________________________
        ' Purpose: Initializes all variables
        ' parameters: All constructor properties
        '______________________________________________________________________________
        m_bCustom = IsCustom
        m_Strings = Strings
        PageIndex = Index
        PageKey = Key
        PageIsVisible = True
        chkFloppy.Text = Strings.GetString("AttachFloppy")
        lblCDRom.Text = Strings.GetString("CDRomLabel")
        m_strHeader = Strings.GetString("HeaderFloppyCDRomPage")
        m_strTitle = Strings.GetString("TitleFloppyCDRomPage")

        ' Each item is a KeyValuePair. DisplayMember "Value" shows the localized text, and
        ' ValueMember "Key" carries the enum value.
        With cboTypes
            .Items.Clear()
            .Items.Add(New KeyValuePair(Of CDRomTypes, String)(CDRomTypes.None, Strings.GetString("NoCDRomDVDDrive")))
            ' Ampersands are stripped from the IDE resource text so the combo shows it without
            ' them.
            .Items.Add(New KeyValuePair(Of CDRomTypes, String)(CDRomTypes.IDE, Strings.GetString("IDE").Replace("&", String.Empty)))
            ' None is added first and IDE second, so index 1 makes IDE the default selection.
            .SelectedIndex = 1
            .DisplayMember = "Value"
            .ValueMember = "Key"
        End With

    End Sub

#Region "IWizardUserControl Implementations"

    ''' <summary>
    ''' Always returns True, so this page never blocks the wizard from moving on.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails

        '______________________________________________________________________________
        ' Purpose: Used to valida the data of this user control is valid
        '______________________________________________________________________________

        Return True

    End Function

    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated

        '______________________________________________________________________________
        ' Purpose: Executes on activation of this User Control
        '______________________________________________________________________________

        ' Set Form. The GetParent of the this form in the wizard form has
        ' lost it's base objects. So we trick it by using the parent objects instead
        If Parent Is Nothing Then Exit Sub
        ' The host form is found three parent levels up and cached after the first activation.
        ' CType throws InvalidCastException if that ancestor is not a DialogWizardTemplate.
        If m_WizardForm Is Nothing Then m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        m_WizardForm.buttonNext.Enabled = True

    End Sub

#End Region

#Region "IVECreateWizardPage Implementations"

    ''' <summary>
    ''' Only sets members on the passed object, so PropertiesClass must not be Nothing. The cast has
    ''' the same no-selection behaviour as CDRomType.
    ''' </summary>
    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        With PropertiesClass
            .AttachFloppy = chkFloppy.Checked
            .CDRomType = CType(cboTypes.SelectedItem, KeyValuePair(Of CDRomTypes, String)).Key
        End With
    End Sub

    Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        ' A hidden page contributes nothing to the summary queue.
        If Not PageIsVisible Then Exit Sub
        ' With IDE selected and the floppy unchecked, this queues lblCDRom.Text & "|" & the IDE
        ' display text. The next line then queues chkFloppy.Text & "|False", since
        ' Boolean.ToString gives "True" or "False".
        Infos.Enqueue(String.Concat(lblCDRom.Text, "|", CType(cboTypes.SelectedItem, KeyValuePair(Of CDRomTypes, String)).Value))
        Infos.Enqueue(String.Concat(chkFloppy.Text, "|", chkFloppy.Checked.ToString))
    End Sub

    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        ' Nothing means there are no stored settings, so the controls return to their defaults:
        ' floppy off and IDE selected.
        If PropertiesClass Is Nothing Then
            chkFloppy.Checked = False
            ' IDE is located by its key rather than by a fixed index. IndexOf finds the pair
            ' because KeyValuePair compares by value.
            For Each kvp As KeyValuePair(Of CDRomTypes, String) In cboTypes.Items
                If kvp.Key = CDRomTypes.IDE Then
                    cboTypes.SelectedIndex = cboTypes.Items.IndexOf(kvp)
                End If
            Next
        Else
            chkFloppy.Checked = PropertiesClass.AttachFloppy
            ' If the stored CDRomType matches no item, the loop changes nothing and the previous
            ' selection stays.
            For Each kvp As KeyValuePair(Of CDRomTypes, String) In cboTypes.Items
                If kvp.Key = PropertiesClass.CDRomType Then
                    cboTypes.SelectedIndex = cboTypes.Items.IndexOf(kvp)
                End If
            Next
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
