' A wizard page where the user decides whether to add a SCSI controller and picks one of four
' controller types shown as radio buttons. The constructors store the ResourceManager and load
' localized labels; SetDefaults later reuses it to mark unsupported types and pre-select the
' recommended one. SetProperties copies a CreatePropertiesToCommit into the controls,
' GetProperties copies the controls back into it, and GetSummitInfos queues "label:|value" summary
' lines. The checkbox's CheckedChanged handler enables or disables the radio buttons, and
' UserControlActivated finds the hosting wizard form and enables its Next button.
Imports System.ComponentModel
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCAPI.Wizard
Imports System.Resources


Namespace Controls.WizardControls
Public Class SCSIControllerOptionsPage
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage

    ''' <summary>
    ''' Reads the checkbox directly, so it always matches the value GetProperties writes to
    ''' AddSCSIController.
    ''' </summary>
    Friend ReadOnly Property AddSCSIController() As Boolean
        Get
            Return Me.chkSCSIController.Checked
        End Get
    End Property

    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    ''' <summary>
    ''' Looked up lazily on the first activation that has a parent, then reused.
    ''' </summary>
    Private m_WizardForm As DialogWizardTemplate    'Reference to the hosting form
    ''' <summary>
    ''' Kept from construction because SetDefaults fetches its label texts through it after
    ''' Initialize has run.
    ''' </summary>
    Private m_Strings As ResourceManager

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

    ''' <summary>
    ''' The key defaults to the index as text, so index 3 gives the key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Shared by both constructors. The option labels set here are the plain texts; SetDefaults may
    ''' later overwrite them with suffixed versions.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        m_Strings = Strings
        m_bCustom = IsCustom
        PageIndex = Index
        PageKey = Key
        PageIsVisible = True
        Me.chkSCSIController.Text = Strings.GetString("AddSCSIController")
        Me.optOption1.Text = Strings.GetString("BusLogicParallel")
        Me.optOption2.Text = Strings.GetString("LSILogicParallel")
        Me.optOption3.Text = Strings.GetString("LSILogicSAS")
        Me.optOption4.Text = Strings.GetString("VMwareParavirtual")

        m_strHeader = Strings.GetString("HeaderSCSIControllerOptionsPage")
        m_strTitle = Strings.GetString("TitleSCSIControllerOptionsPage")
    End Sub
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

    ''' <summary>
    ''' Performs no checks, so this page never blocks the wizard from moving on.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails

        Return True

    End Function

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The form is taken as the third ancestor up the Parent chain; CType throws if that ancestor
    ''' is not a DialogWizardTemplate.
    ''' </summary>
    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        If Not Me.Parent Is Nothing Then

            ' Find the hosting form.
            If m_WizardForm Is Nothing Then m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If
        ' This should never happen, but do not continue if m_WizardForm is still nothing.
        If m_WizardForm Is Nothing Then Return

        ' Next is enabled unconditionally because no input on this page is required.
        m_WizardForm.buttonNext.Enabled = True
    End Sub

    ''' <summary>
    ''' The controller type is written even when the checkbox is unchecked, so a later SetProperties
    ''' restores the same radio choice.
    ''' </summary>
    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        With PropertiesClass
            .AddSCSIController = Me.chkSCSIController.Checked

            ' Select Case True takes the first checked option; if none is checked,
            ' SCSIControllerType keeps whatever value it already had.
            Select Case True

                Case Me.optOption1.Checked
                    .SCSIControllerType = SCSIControllerTypes.BusLogicParallel

                Case Me.optOption2.Checked
                    .SCSIControllerType = SCSIControllerTypes.LSILogicParallel

                Case Me.optOption3.Checked
                    .SCSIControllerType = SCSIControllerTypes.LSILogicSAS

                Case Me.optOption4.Checked
                    .SCSIControllerType = SCSIControllerTypes.VMwareParavirtual
            End Select
        End With
    End Sub
    ''' <summary>
    ''' With the checkbox checked, the entry uses the page title and the selected option's current
    ''' Text, which after SetDefaults may carry the not-recommended suffix; if no option is checked,
    ''' nothing is queued.
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos

        If Me.chkSCSIController.Checked Then
            Select Case True

                Case Me.optOption1.Checked
                    Infos.Enqueue(m_strTitle & ":|" & _
                                    Me.optOption1.Text)

                Case Me.optOption2.Checked
                    Infos.Enqueue(m_strTitle & ":|" & _
                                    Me.optOption2.Text)

                Case Me.optOption3.Checked
                    Infos.Enqueue(m_strTitle & ":|" & _
                                    Me.optOption3.Text)

                Case Me.optOption4.Checked
                    Infos.Enqueue(m_strTitle & ":|" & _
                                    Me.optOption4.Text)
            End Select
        Else
            ' The Boolean is concatenated as text, so this always yields the checkbox label
            ' followed by ":|False".
            Infos.Enqueue(Me.chkSCSIController.Text & ":|" & Me.chkSCSIController.Checked)
        End If
    End Sub

    ''' <summary>
    ''' A Nothing argument leaves the controls as they are. Changing the checkbox state here raises
    ''' CheckedChanged, which updates the radio buttons' Enabled state.
    ''' </summary>
    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        If PropertiesClass IsNot Nothing Then
            'getting proposal infos from PropertiesClass, setting them to UI
            Me.chkSCSIController.Checked = PropertiesClass.AddSCSIController
            ' A type outside these four cases leaves every radio button unchanged.
            Select Case PropertiesClass.SCSIControllerType
                Case SCSIControllerTypes.BusLogicParallel
                    Me.optOption1.Checked = True
                Case SCSIControllerTypes.LSILogicParallel
                    Me.optOption2.Checked = True
                Case SCSIControllerTypes.LSILogicSAS
                    Me.optOption3.Checked = True
                Case SCSIControllerTypes.VMwareParavirtual
                    Me.optOption4.Checked = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Every label first gets the suffix, then each supported type gets its plain text back. For
    ''' example, a supported list holding only LSILogicSAS leaves option 3 plain and shows the other
    ''' three as "text (not-recommended text)". An empty list suffixes all four and pre-selects
    ''' none.
    ''' </summary>
    Public Sub SetDefaults(ByVal recommendedSCSIControllerType As SCSIControllerTypes, ByVal supportedSCSIControllerTypes As List(Of SCSIControllerTypes))

        ' These are the same resource keys Initialize uses, so the plain texts match the labels
        ' set at construction.
        Const SCSIControllerNotRecommended As String = "SCSIControllerNotRecommended"
        Dim notRecommendedText As String

        Const BusLogicParallel As String = "BusLogicParallel"
        Dim busLogicParallelText As String

        Const LSILogicParallel As String = "LSILogicParallel"
        Dim lsiLogicParallelText As String

        Const LSILogicSAS As String = "LSILogicSAS"
        Dim lsiLogicSASText As String

        Const VMwareParavirtual As String = "VMwareParavirtual"
        Dim vmwareParavirtualText As String


        'get filtered strings for every ControllerType and mark it as something which should not be choosen
        notRecommendedText = m_Strings.GetString(SCSIControllerNotRecommended)
        busLogicParallelText = m_Strings.GetString(BusLogicParallel)
        lsiLogicParallelText = m_Strings.GetString(LSILogicParallel)
        lsiLogicSASText = m_Strings.GetString(LSILogicSAS)
        vmwareParavirtualText = m_Strings.GetString(VMwareParavirtual)

        ' The format produces "plain text (not-recommended text)".
        Me.optOption1.Text = String.Format("{0} ({1})", busLogicParallelText, notRecommendedText)
        Me.optOption2.Text = String.Format("{0} ({1})", lsiLogicParallelText, notRecommendedText)
        Me.optOption3.Text = String.Format("{0} ({1})", lsiLogicSASText, notRecommendedText)
        Me.optOption4.Text = String.Format("{0} ({1})", vmwareParavirtualText, notRecommendedText)

        ' set the plain text for every supported type
        For Each type As SCSIControllerTypes In supportedSCSIControllerTypes
            Select Case type
                Case SCSIControllerTypes.BusLogicParallel
                    Me.optOption1.Text = busLogicParallelText
                Case SCSIControllerTypes.LSILogicParallel
                    Me.optOption2.Text = lsiLogicParallelText
                Case SCSIControllerTypes.LSILogicSAS
                    Me.optOption3.Text = lsiLogicSASText
                Case SCSIControllerTypes.VMwareParavirtual
                    Me.optOption4.Text = vmwareParavirtualText
            End Select
        Next

        ' if recommendation is supported by server pre-check SCSI controller type
        If supportedSCSIControllerTypes.Contains(recommendedSCSIControllerType) Then
            Select Case recommendedSCSIControllerType
                Case SCSIControllerTypes.BusLogicParallel
                    Me.optOption1.Checked = True
                Case SCSIControllerTypes.LSILogicParallel
                    Me.optOption2.Checked = True
                Case SCSIControllerTypes.LSILogicSAS
                    Me.optOption3.Checked = True
                Case SCSIControllerTypes.VMwareParavirtual
                    Me.optOption4.Checked = True
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Runs only when the state changes, so the radio buttons' initial Enabled state comes from the
    ''' designer until the first toggle or a SetProperties call that changes the checkbox. Disabled
    ''' buttons keep their Checked state, which is why GetProperties still reports a type.
    ''' </summary>
    Private Sub chkSCSIController_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSCSIController.CheckedChanged

        'disable/enable radiobuttons
        optOption1.Enabled = chkSCSIController.Checked
        optOption2.Enabled = chkSCSIController.Checked
        optOption3.Enabled = chkSCSIController.Checked
        optOption4.Enabled = chkSCSIController.Checked

    End Sub
End Class
End Namespace
