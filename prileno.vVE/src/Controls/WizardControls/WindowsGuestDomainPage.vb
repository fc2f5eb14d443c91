' Lets the user choose whether a Windows guest joins a workgroup or a domain, and whether a new
' computer SID is generated. The constructors load localized text from the resource manager and
' start the page in workgroup mode with empty fields. Every field edit, and every change of the
' radio selection, runs ValidateDetails, which checks only the fields of the active mode and
' enables or disables the host wizard's Next button. SetCloneProperties fills the controls from a
' GuestCustomizationProperties object and GetCloneProperties writes them back, clearing the fields
' of the mode not chosen. GetSummitInfos emits label|value lines for a summary, and the
' create-path property methods do nothing.
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vVE.GuestCustomization

Namespace Controls.WizardControls
Public Class WindowsGuestDomainPage
    Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage, IVECreateViaCloneWizardPage, IVECustomizeGuestOsWizardPage

#Region "UC Properties"

    ''' <summary>
    ''' Header and title text are read from resources in Initialize and returned unchanged by
    ''' HeaderDescription and HeaderTitle.
    ''' </summary>
    Private m_Header As String
    Private m_Title As String
    Private m_IsCustomPage As Boolean
    ''' <summary>
    ''' Index and key are set once by Initialize; the first constructor derives the key from the
    ''' index.
    ''' </summary>
    Private m_PageIndex As Integer
    ''' <summary>
    ''' Initialize sets this to True; when it is False, GetSummitInfos adds nothing to the summary.
    ''' </summary>
    Private m_PageIsVisible As Boolean
    Private m_PageKey As String
    Private m_Strings As Resources.ResourceManager
    ''' <summary>
    ''' Holds the VEType passed to a constructor, which defaults to vService when the caller omits
    ''' it.
    ''' </summary>
    Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.vService
    Private m_WizardForm As DialogWizardTemplate
    Private m_EmptyNewCommandBoxText As String

#End Region


#Region "Interface Methods and Properties"

#Region "Reported by: IVECustomizeGuestOsWizardPage"

    ''' <summary>
    ''' Always reports Windows, whatever the state of the controls.
    ''' </summary>
    Public ReadOnly Property GuestOsFamily() As prileno.vVE.GuestCustomization.GuestOsFamily Implements prileno.vVE.GuestCustomization.IVECustomizeGuestOsWizardPage.GuestOsFamily
        Get
            Return GuestCustomization.GuestOsFamily.Windows
        End Get
    End Property

#End Region

    Public ReadOnly Property HeaderDescription() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderDescription
        Get
            Return m_Header
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderTitle
        Get
            Return m_Title
        End Get
    End Property

    ''' <summary>
    ''' Returns True only if the selected mode's fields pass. Workgroup mode needs non-blank text
    ''' with no forbidden character or whitespace. Domain mode needs a non-blank domain that does
    ''' not start with "." after trimming, the same character rules, matching password boxes and a
    ''' non-blank admin name. Example: domain "corp.local", admin "admin", both passwords "x"
    ''' passes, while " corp" fails on its space. Each call also sets the Next button as a side
    ''' effect.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.ValidateDetails
        Dim SOK As Boolean = True
        Dim C As Char

        If m_WorkgroupRadioButton.Checked Then
            If String.IsNullOrEmpty(m_WorkgroupTextBox.Text.Trim) Then
                SOK = False
            Else
                ' Loops over the untrimmed text, so leading or trailing spaces fail here through
                ' Char.IsWhiteSpace even after the trimmed emptiness check passes. Example: " WG"
                ' is rejected.
                For Each C In m_WorkgroupTextBox.Text
                    If (C = "\"c OrElse C = "/"c OrElse C = ":"c OrElse _
                        C = ","c OrElse C = ";"c OrElse C = "*"c OrElse _
                        C = "+"c OrElse C = "="c OrElse C = "?"c OrElse _
                        C = """"c OrElse C = ">"c OrElse C = "<"c OrElse _
                        C = "["c OrElse C = "]"c OrElse C = "|"c OrElse _
                        Char.IsWhiteSpace(C)) Then
                        SOK = False
                        Exit For
                    End If
                Next
            End If
        Else
            If String.IsNullOrEmpty(m_DomainTextBox.Text.Trim) Then
                SOK = False
            ElseIf m_DomainTextBox.Text.Trim.StartsWith(".") Then
                SOK = False
            Else
                For Each C In m_DomainTextBox.Text
                    If (C = "\"c OrElse C = "/"c OrElse C = ":"c OrElse _
                        C = ","c OrElse C = ";"c OrElse C = "*"c OrElse _
                        C = "+"c OrElse C = "="c OrElse C = "?"c OrElse _
                        C = """"c OrElse C = ">"c OrElse C = "<"c OrElse _
                        C = "["c OrElse C = "]"c OrElse C = "|"c OrElse _
                        Char.IsWhiteSpace(C)) Then
                        SOK = False
                        Exit For
                    End If
                Next
            End If
            ' Only a mismatch fails here: two empty password boxes compare equal, so a blank
            ' password is accepted.
            If m_DomainAdminPasswordTextBox.Text <> m_DomainAdminConfirmPasswordTextBox.Text Then
                SOK = False
            End If
            If String.IsNullOrEmpty(m_DomainAdminNameTextBox.Text.Trim) Then
                SOK = False
            End If
        End If

        ' Finds the wizard on first use by assuming the page sits exactly three parents below a
        ' DialogWizardTemplate; CType throws if the hierarchy differs. Before the page has a
        ' parent, the result is still returned but no button changes.
        If m_WizardForm Is Nothing AndAlso Not Me.Parent Is Nothing Then
            m_WizardForm = CType(Parent.Parent.Parent, DialogWizardTemplate)
        End If
        If Not m_WizardForm Is Nothing Then
            m_WizardForm.buttonNext.Enabled = SOK
        End If

        Return SOK
    End Function

    Public ReadOnly Property WelcomePage() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Revalidating on activation makes Next reflect this page's current fields when the page is
    ''' shown, rather than a state left over from earlier.
    ''' </summary>
    Public Sub UserControlActivated() Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
        ValidateDetails()
    End Sub

#Region "Reported by: IVECreateViaCloneWizardPage"

    Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_IsCloneTemplatePage
        End Get
        Set(ByVal value As Boolean)
            m_IsCloneTemplatePage = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing argument is ignored, and missing GuestCustomizationProperties are created. Only
    ''' the selected mode's fields are written and the others are set to Nothing, so the workgroup
    ''' and domain are never both filled. Text is copied untrimmed, and the SID flag is written in
    ''' both modes.
    ''' </summary>
    Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
        If Not PropertiesClass Is Nothing Then
            If PropertiesClass.GuestCustomizationProperties Is Nothing Then
                PropertiesClass.GuestCustomizationProperties = New GuestCustomizationProperties
            End If

            With PropertiesClass.GuestCustomizationProperties
                If m_WorkgroupRadioButton.Checked Then
                    .WorkgroupToJoin = m_WorkgroupTextBox.Text
                    .DomainToJoin = Nothing
                    .DomainAdminName = Nothing
                    .DomainAdminPassword = Nothing
                Else
                    .WorkgroupToJoin = Nothing
                    .DomainToJoin = m_DomainTextBox.Text
                    .DomainAdminName = m_DomainAdminNameTextBox.Text
                    .DomainAdminPassword = m_DomainAdminPasswordTextBox.Text
                End If

                .GenerateNewComputerSid = m_GenerateNewSIDCheckBox.Checked
            End With
        End If
    End Sub

    ''' <summary>
    ''' The mode follows DomainToJoin: empty or Nothing selects workgroup, otherwise domain.
    ''' Example: DomainToJoin "corp" with WorkgroupToJoin "WG" selects domain mode and clears the
    ''' workgroup box, so "WG" is dropped. The confirmation box receives the same password, so
    ''' ValidateDetails' equality check passes. Each Checked or Text assignment raises its change
    ''' event, which enables the right boxes and revalidates.
    ''' </summary>
    Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
        If Not PropertiesClass Is Nothing AndAlso Not PropertiesClass.GuestCustomizationProperties Is Nothing Then
            With PropertiesClass.GuestCustomizationProperties
                If String.IsNullOrEmpty(.DomainToJoin) Then
                    m_WorkgroupRadioButton.Checked = True

                    If String.IsNullOrEmpty(.WorkgroupToJoin) Then
                        m_WorkgroupTextBox.Text = String.Empty
                    Else
                        m_WorkgroupTextBox.Text = .WorkgroupToJoin
                    End If
                    m_DomainTextBox.Text = String.Empty
                    m_DomainAdminNameTextBox.Text = String.Empty
                    m_DomainAdminPasswordTextBox.Text = String.Empty
                    m_DomainAdminConfirmPasswordTextBox.Text = String.Empty
                Else
                    m_DomainRadioButton.Checked = True
                    m_WorkgroupTextBox.Text = String.Empty
                    m_DomainTextBox.Text = .DomainToJoin
                    m_DomainAdminNameTextBox.Text = .DomainAdminName
                    m_DomainAdminPasswordTextBox.Text = .DomainAdminPassword
                    m_DomainAdminConfirmPasswordTextBox.Text = .DomainAdminPassword
                End If

                m_GenerateNewSIDCheckBox.Checked = .GenerateNewComputerSid
            End With
        End If
    End Sub

    ''' <summary>
    ''' Backing field for IsCloneTemplatePage; no other code in this class reads it.
    ''' </summary>
    Private m_IsCloneTemplatePage As Boolean

#End Region

#Region "Reported by: IVECreateWizardPage"

    ''' <summary>
    ''' On the create path the page contributes nothing; its data flows only through the clone
    ''' methods and the summary.
    ''' </summary>
    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        'do nothing
    End Sub

    ''' <summary>
    ''' Infos must be non-Nothing while the page is visible. Each entry is "label|value", and the
    ''' password is always shown as eight asterisks. Example: workgroup "WG" with the SID box
    ''' checked adds two entries, ending "|WG" and "|True".
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        If Not PageIsVisible Then Exit Sub
        If m_WorkgroupRadioButton.Checked Then
            Infos.Enqueue(String.Concat(m_Strings.GetString("SumitWindowsWorkgroupName"), "|", m_WorkgroupTextBox.Text))
        Else
            Infos.Enqueue(String.Concat(m_Strings.GetString("SummitWindowsDomainName"), "|", m_DomainTextBox.Text))
            Infos.Enqueue(String.Concat(m_Strings.GetString("SummitDomainAdminName"), "|", m_DomainAdminNameTextBox.Text))
            Infos.Enqueue(String.Concat(m_Strings.GetString("SummitDomainAdminPassword"), "|********"))
        End If
        Infos.Enqueue(String.Concat(m_Strings.GetString("SummitGenerateNewSID"), "|", m_GenerateNewSIDCheckBox.Checked.ToString))
    End Sub

    ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_IsCustomPage
        End Get
    End Property

    Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_PageIndex
        End Get
        Set(ByVal value As Integer)
            m_PageIndex = value
        End Set
    End Property

    Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_PageIsVisible
        End Get
        Set(ByVal value As Boolean)
            m_PageIsVisible = value
        End Set
    End Property

    Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return m_PageKey
        End Get
        Set(ByVal value As String)
            m_PageKey = value
        End Set
    End Property

    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        'do nothing
    End Sub

#End Region

#End Region


#Region "UC Instances"

    ''' <summary>
    ''' Uses Index.ToString as the page key, so index 3 gets key "3". InitializeComponent must run
    ''' before Initialize, because Initialize writes to the designer-created controls.
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vService)
        InitializeComponent()
        m_VEType = VEType
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vService)
        InitializeComponent()
        m_VEType = VEType
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Strings must be non-Nothing, because every label is read from it. The SID checkbox is not
    ''' reset here and keeps its designer state.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        m_Strings = Strings
        m_IsCustomPage = IsCustom
        PageIndex = Index
        PageKey = Key

        PageIsVisible = True
        m_Header = m_Strings.GetString("HeaderWindowsGuestDomainPage")
        m_Title = m_Strings.GetString("TitleWindowsGuestDomainPage")

        m_DomainGroupBox.Text = m_Strings.GetString("DomainGroupBox")
        m_WorkgroupLabel.Text = m_Strings.GetString("WorkgroupLabel")
        m_DomainLabel.Text = m_Strings.GetString("DomainLabel")

        m_DomainJoinDescriptionLabel.Text = m_Strings.GetString("DomainJoinDescriptionLabel")
        m_DomainAdminAccountLabel.Text = m_Strings.GetString("DomainAdminAccountLabel")
        m_DomainAdminPasswordLabel.Text = m_Strings.GetString("DomainAdminPasswordLabel")
        m_DomainAdminConfirmPasswordLabel.Text = m_Strings.GetString("DomainAdminConfirmPasswordLabel")

        m_SIDGroupBox.Text = m_Strings.GetString("SIDGroupBox")
        m_GenerateNewSIDLabel.Text = m_Strings.GetString("GenerateNewSIDLabel")
        m_GenerateNewSIDDescriptionLabel.Text = m_Strings.GetString("GenerateNewSIDDescriptionLabel")

        ' Enabling and disabling the domain boxes happens in CheckedChanged, which fires only when
        ' this assignment actually changes the value.
        m_WorkgroupRadioButton.Checked = True
        m_WorkgroupTextBox.Text = String.Empty

        m_DomainTextBox.Text = String.Empty

        m_DomainAdminNameTextBox.Text = String.Empty

        m_DomainAdminPasswordTextBox.Text = String.Empty

        m_DomainAdminConfirmPasswordTextBox.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Enables only the boxes of the selected mode, so disabled fields cannot be edited while they
    ''' are ignored. It then revalidates, because the set of checked fields has just changed.
    ''' </summary>
    Private Sub m_WorkgroupRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_WorkgroupRadioButton.CheckedChanged
        If m_WorkgroupRadioButton.Checked Then
            m_WorkgroupTextBox.Enabled = True
            m_DomainTextBox.Enabled = False
            m_DomainAdminNameTextBox.Enabled = False
            m_DomainAdminPasswordTextBox.Enabled = False
            m_DomainAdminConfirmPasswordTextBox.Enabled = False
        Else
            m_WorkgroupTextBox.Enabled = False
            m_DomainTextBox.Enabled = True
            m_DomainAdminNameTextBox.Enabled = True
            m_DomainAdminPasswordTextBox.Enabled = True
            m_DomainAdminConfirmPasswordTextBox.Enabled = True
        End If

        ValidateDetails()
    End Sub

    ''' <summary>
    ''' Suppresses, through e.Handled, the same forbidden characters and whitespace that
    ''' ValidateDetails rejects. A dot is blocked only when the box is empty, so a dot typed at the
    ''' start of existing text gets through and is caught later by ValidateDetails.
    ''' </summary>
    Private Sub m_DomainTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_DomainTextBox.KeyPress
        Dim OK As Boolean = True
        If (e.KeyChar = "\"c OrElse e.KeyChar = "/"c OrElse e.KeyChar = ":"c OrElse _
            e.KeyChar = ","c OrElse e.KeyChar = ";"c OrElse e.KeyChar = "*"c OrElse _
            e.KeyChar = "+"c OrElse e.KeyChar = "="c OrElse e.KeyChar = "?"c OrElse _
            e.KeyChar = """"c OrElse e.KeyChar = ">"c OrElse e.KeyChar = "<"c OrElse _
            e.KeyChar = "["c OrElse e.KeyChar = "]"c OrElse e.KeyChar = "|"c OrElse _
            Char.IsWhiteSpace(e.KeyChar)) Then
            OK = False
        End If
        If e.KeyChar = "."c AndAlso String.IsNullOrEmpty(m_DomainTextBox.Text) Then
            OK = False
        End If
        If Not OK Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Revalidates on every change, including pastes and programmatic assignments that KeyPress
    ''' never sees.
    ''' </summary>
    Private Sub m_DomainTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DomainTextBox.TextChanged
        ValidateDetails()
    End Sub

    ''' <summary>
    ''' Applies the domain box's keystroke rules to the workgroup name, including blocking a dot
    ''' typed into an empty box.
    ''' </summary>
    Private Sub m_WorkgroupTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_WorkgroupTextBox.KeyPress
        Dim OK As Boolean = True
        If (e.KeyChar = "\"c OrElse e.KeyChar = "/"c OrElse e.KeyChar = ":"c OrElse _
            e.KeyChar = ","c OrElse e.KeyChar = ";"c OrElse e.KeyChar = "*"c OrElse _
            e.KeyChar = "+"c OrElse e.KeyChar = "="c OrElse e.KeyChar = "?"c OrElse _
            e.KeyChar = """"c OrElse e.KeyChar = ">"c OrElse e.KeyChar = "<"c OrElse _
            e.KeyChar = "["c OrElse e.KeyChar = "]"c OrElse e.KeyChar = "|"c OrElse _
            Char.IsWhiteSpace(e.KeyChar)) Then
            OK = False
        End If
        If e.KeyChar = "."c AndAlso String.IsNullOrEmpty(m_WorkgroupTextBox.Text) Then
            OK = False
        End If

        If Not OK Then
            e.Handled = True
        End If
    End Sub

    Private Sub m_WorkgroupTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_WorkgroupTextBox.TextChanged
        ValidateDetails()
    End Sub

    ''' <summary>
    ''' Each credential edit revalidates, so Next follows the admin name and password match
    ''' keystroke by keystroke.
    ''' </summary>
    Private Sub m_DomainAdminNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DomainAdminNameTextBox.TextChanged
        ValidateDetails()
    End Sub

    Private Sub m_DomainAdminPasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DomainAdminPasswordTextBox.TextChanged
        ValidateDetails()
    End Sub

    Private Sub m_DomainAdminConfirmPasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DomainAdminConfirmPasswordTextBox.TextChanged
        ValidateDetails()
    End Sub

    ''' <summary>
    ''' Clicking the label acts as a click on its radio button, which raises CheckedChanged when the
    ''' selection changes.
    ''' </summary>
    Private Sub m_WorkgroupLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_WorkgroupLabel.Click
        m_WorkgroupRadioButton.PerformClick()
    End Sub

    Private Sub m_DomainLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DomainLabel.Click
        m_DomainRadioButton.PerformClick()
    End Sub

    ''' <summary>
    ''' The label toggles the checkbox directly rather than through PerformClick. Either way
    ''' CheckedChanged fires, but nothing here revalidates, because the SID flag is not validated.
    ''' </summary>
    Private Sub m_GenerateNewSIDLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_GenerateNewSIDLabel.Click
        m_GenerateNewSIDCheckBox.Checked = Not m_GenerateNewSIDCheckBox.Checked
    End Sub

#End Region

End Class
End Namespace
