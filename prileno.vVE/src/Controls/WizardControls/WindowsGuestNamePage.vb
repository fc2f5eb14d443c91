' Provides the wizard page that collects Windows guest customization settings: a computer name
' that is either typed in or taken from the VM name, an optional administrator password entered
' twice, and an optional auto-logon count. ValidateDetails runs after every relevant edit and on
' page activation, and it enables or disables the host wizard's Next button to match. In the clone
' flow, SetCloneProperties loads the controls from GuestCustomizationProperties and
' GetCloneProperties writes them back. GetSummitInfos adds "label|value" lines for the summary.
' Both constructors run InitializeComponent before Initialize, because Initialize sets text on the
' designer-created controls.
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib
Imports prileno.vVE.GuestCustomization

Namespace Controls.WizardControls
''' <summary>
''' Implements several wizard interfaces so the same page instance can be used in the create,
''' clone-from-template and guest-customization wizards.
''' </summary>
Public Class WindowsGuestNamePage
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage
    Implements IVECreateViaCloneWizardPage
    Implements IVECustomizeGuestOsWizardPage


#Region "Private Fields"

    ''' <summary>
    ''' Loaded once from resources in Initialize and returned unchanged by HeaderDescription, as
    ''' m_Title is by HeaderTitle.
    ''' </summary>
    Private m_Header As String
    Private m_Title As String

    Private m_IsCustomPage As Boolean
    Private m_PageIndex As Integer
    ''' <summary>
    ''' Set to True in Initialize; while it is False, GetSummitInfos adds nothing to the summary.
    ''' </summary>
    Private m_PageIsVisible As Boolean
    Private m_PageKey As String

    ''' <summary>
    ''' Caller-supplied resource manager; every caption and summary label on this page is looked up
    ''' in it by key.
    ''' </summary>
    Private m_Strings As Resources.ResourceManager

    Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.Auto

    ''' <summary>
    ''' Not set by the constructors; ValidateDetails finds it from the control's ancestors the first
    ''' time the page is parented, then reuses it.
    ''' </summary>
    Private m_WizardForm As DialogWizardTemplate

    Private m_IsCloneTemplatePage As Boolean


#End Region

#Region "Properties"
    Public ReadOnly Property GuestOsFamily() As GuestOsFamily Implements IVECustomizeGuestOsWizardPage.GuestOsFamily
        Get
            ' Constant, so wizards can route this page only to Windows guests.
            Return vVE.GuestCustomization.GuestOsFamily.Windows
        End Get
    End Property


    Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
        Get
            Return m_Header
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
        Get
            Return m_Title
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Returns False if the two password boxes differ, or if a typed name is chosen and is blank,
    ''' contains any listed punctuation, or contains whitespace. For example, "web-01" passes, while
    ''' "web 01" fails at the space. The result also drives the wizard's Next button.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        Dim bIsValid As Boolean = True

        'check to see whether we need to pre-validate here before finish.
        If m_PasswordTextBox.Text <> m_ConfirmPasswordTextBox.Text Then
            bIsValid = False
        End If

        If m_EnterNameRadioButton.Checked Then
            ' Trim is used only for this emptiness test, so "   " is rejected here rather than by
            ' the character loop.
            If String.IsNullOrEmpty(m_EnterNameTextBox.Text.Trim) Then
                bIsValid = False
            Else
                ' Checks the raw text even though KeyPress filters the same characters, because
                ' text assigned in code, such as in SetCloneProperties, never goes through
                ' KeyPress; the loop stops at the first bad character.
                For Each c As Char In m_EnterNameTextBox.Text
                    Select Case c
                        Case "`"c, "~"c, "!"c, "@"c, "#"c, "$"c, "%"c, "^"c, "&"c, "("c, ")"c, "="c
                            bIsValid = False
                            Exit For
                        Case "+"c, "["c, "]"c, "{"c, "}"c, ";"c, "."c, "'"c, ","c, "\"c, "/"c, ":"c
                            bIsValid = False
                            Exit For
                        Case "*"c, "?"c, """"c, ">"c, "<"c, "|"c
                            bIsValid = False
                            Exit For
                        Case Else
                            If Char.IsWhiteSpace(c) Then
                                'whitespace is not permitted!
                                bIsValid = False
                                Exit For
                            End If
                    End Select
                Next
            End If
        End If

        'check the wizardform is non-nothing and if not - set it.
        If m_WizardForm Is Nothing AndAlso Not Me.Parent Is Nothing Then
            ' Relies on the page sitting three parent levels below the DialogWizardTemplate;
            ' before the page is parented, this is skipped and only the result is returned.
            m_WizardForm = Me.Parent.Parent.Parent
        End If

        'Set whether the next button should be enabled or disabled
        If Not m_WizardForm Is Nothing Then
            ' Keeps Next in step with this page's validity on every call, so an invalid page
            ' cannot be advanced.
            m_WizardForm.buttonNext.Enabled = bIsValid
        End If

        Return bIsValid
    End Function


#Region "IWizardUserControl Support"

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

#End Region

#Region "IWizardUserControlActivated Support"

    ''' <summary>
    ''' Revalidates on activation so the shared Next button reflects this page rather than the page
    ''' shown before it.
    ''' </summary>
    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        Me.ValidateDetails()
    End Sub

#End Region

#Region "IVECreateViaCloneWizardPage Support"

    ''' <summary>
    ''' Writes the current selections into the clone properties, creating
    ''' GuestCustomizationProperties if it is absent; a Nothing argument is ignored.
    ''' </summary>
    Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
        If PropertiesClass Is Nothing Then Exit Sub

        If PropertiesClass.GuestCustomizationProperties Is Nothing Then
            PropertiesClass.GuestCustomizationProperties = New GuestCustomization.GuestCustomizationProperties
        End If
        With PropertiesClass.GuestCustomizationProperties
            If m_EnterNameRadioButton.Checked Then
                .ComputerNamingMode = GuestCustomization.ComputerNamingMode.UserDefined
                .ComputerName = m_EnterNameTextBox.Text
            Else
                .ComputerNamingMode = ComputerNamingMode.UseVmName
                ' Cleared so a name typed before the user switched to VM-name mode is not
                ' committed.
                .ComputerName = Nothing
            End If

            ' An empty password is committed as Nothing; SetCloneProperties treats Nothing and
            ' empty the same way.
            If String.IsNullOrEmpty(m_PasswordTextBox.Text) Then
                .AdminPassword = Nothing
            Else
                .AdminPassword = m_PasswordTextBox.Text
            End If
            If m_AutoLogOnCheckBox.Checked Then
                .AutoLogon = True
                ' NumericUpDown.Value is a Decimal, so it is converted; a whole value such as 3
                ' stays 3.
                .AutoLogonNumber = Convert.ToInt32(m_NumberOfLogonsNumericUpDown.Value)
            Else
                .AutoLogon = False
                ' Zeroed when auto-logon is off so that no leftover count is committed.
                .AutoLogonNumber = 0
            End If
        End With
    End Sub

    Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_IsCloneTemplatePage
        End Get
        Set(ByVal value As Boolean)
            m_IsCloneTemplatePage = value
        End Set
    End Property

    ''' <summary>
    ''' Reverse of GetCloneProperties; it does nothing if the properties object or its guest
    ''' customization part is Nothing.
    ''' </summary>
    Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
        If PropertiesClass Is Nothing OrElse PropertiesClass.GuestCustomizationProperties Is Nothing Then Exit Sub

        With PropertiesClass.GuestCustomizationProperties
            'set the computername mode and name
            If .ComputerNamingMode = ComputerNamingMode.UserDefined Then
                m_EnterNameRadioButton.Checked = True
                m_EnterNameTextBox.Text = .ComputerName
            Else
                ' Checking this radio raises the CheckedChanged event of the enter-name radio as
                ' it unchecks, which disables the name box and revalidates.
                m_SameAsVMRadioButton.Checked = True
                m_EnterNameTextBox.Text = String.Empty
            End If

            'set the password
            If String.IsNullOrEmpty(.AdminPassword) Then
                m_PasswordTextBox.Text = String.Empty
                m_ConfirmPasswordTextBox.Text = String.Empty
            Else
                m_PasswordTextBox.Text = .AdminPassword
                ' Both boxes get the same value so the mismatch check in ValidateDetails passes
                ' for a loaded password.
                m_ConfirmPasswordTextBox.Text = .AdminPassword
            End If

            'set autologon and number of logons
            If .AutoLogon Then
                m_AutoLogOnCheckBox.Checked = True
                ' The NumericUpDown throws if AutoLogonNumber lies outside the control's
                ' configured Minimum and Maximum.
                m_NumberOfLogonsNumericUpDown.Value = .AutoLogonNumber
            Else
                ' The spinner value is left as it was; only the checkbox changes, and its handler
                ' disables the spinner.
                m_AutoLogOnCheckBox.Checked = False
            End If

        End With
    End Sub

#End Region

#Region "IVECreateWizardPage Support"

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties

    End Sub

    ''' <summary>
    ''' Each entry is "label|value" with a pipe separator, for example "&lt;computer name
    ''' label&gt;|WEB01". A hidden page contributes nothing.
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        If Me.PageIsVisible = False Then Exit Sub

        If m_EnterNameRadioButton.Checked Then
            Infos.Enqueue(m_Strings.GetString("SummitComputerName") & "|" & m_EnterNameTextBox.Text)
        Else
            Infos.Enqueue(m_Strings.GetString("SummitComputerName") & "|" & _
                            "<" & m_Strings.GetString("SummitUseVirtualMachineNameMode") & ">")
        End If

        ' Always shown as eight asterisks, whether or not a password was entered, so neither the
        ' password nor its length is revealed.
        Infos.Enqueue(m_Strings.GetString("SummitAdminPassword") & "|********")

        If m_AutoLogOnCheckBox.Checked Then
            ' The logon count is listed only when auto-logon is on.
            Infos.Enqueue(m_Strings.GetString("SummitNumberOfLogons") & "|" & m_NumberOfLogonsNumericUpDown.Value)
        End If
    End Sub

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_IsCustomPage
        End Get
    End Property

    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_PageIndex
        End Get
        Set(ByVal value As Integer)
            m_PageIndex = value
        End Set
    End Property

    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_PageIsVisible
        End Get
        Set(ByVal value As Boolean)
            m_PageIsVisible = value
        End Set
    End Property

    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return m_PageKey
        End Get
        Set(ByVal value As String)
            m_PageKey = value
        End Set
    End Property

    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

    End Sub

#End Region


#Region "Form Constructor"

    ''' <summary>
    ''' Uses the index as the page key as well; for example, Index 3 gives Key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, _
            ByVal Strings As Resources.ResourceManager, _
            ByVal IsCustom As Boolean, _
            Optional ByVal VEType As vVE.VirtualEnvironmentType = VirtualEnvironmentType.Auto)

        InitializeComponent()

        m_VEType = VEType
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub
    Public Sub New(ByVal Index As Integer, _
            ByVal Key As String, _
            ByVal Strings As Resources.ResourceManager, _
            ByVal IsCustom As Boolean, _
            Optional ByVal VEType As vVE.VirtualEnvironmentType = VirtualEnvironmentType.Auto)

        InitializeComponent()

        m_VEType = VEType
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Stores the page identity and strings, marks the page visible, loads every caption, and
    ''' resets auto-logon to off with a count of 1.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, _
            ByVal Key As String, _
            ByVal Strings As Resources.ResourceManager, _
            ByVal IsCustom As Boolean)

        m_Strings = Strings
        m_IsCustomPage = IsCustom
        Me.PageIndex = Index
        Me.PageKey = Key
        Me.PageIsVisible = True

        m_Header = Strings.GetString("HeaderWindowsGuestNamePage")
        m_Title = Strings.GetString("TitleWindowsGuestNamePage")

        m_ComputerNameGroupBox.Text = m_Strings.GetString("ComputerNameGroupBox")

        m_EnterNameLabel.Text = m_Strings.GetString("EnterNameLabel")
        m_NameLengthWarningLabel.Text = m_Strings.GetString("NameLengthWarningLabel")
        m_UseVMNameLabel.Text = m_Strings.GetString("UseVMNameLabel")
        m_NameTruncationWarningLabel.Text = m_Strings.GetString("NameTruncationWarningLabel")

        m_AdminPasswordGroupBox.Text = m_Strings.GetString("AdminPasswordGroupBox")

        m_AdminPasswordDescriptionLabel.Text = m_Strings.GetString("AdminPasswordDescriptionLabel")
        m_PasswordLabel.Text = m_Strings.GetString("PasswordLabel")
        m_ConfirmPasswordLabel.Text = m_Strings.GetString("ConfirmPasswordLabel")
        m_AutoLogOnCheckBox.Text = m_Strings.GetString("AutoLogOnCheckBox")
        m_NumberOfLogonsLabel.Text = m_Strings.GetString("NumberOfLogonsLabel")

        m_AutoLogOnCheckBox.Checked = False
        ' Disabled here as well, because setting Checked to False does not raise CheckedChanged
        ' when it is already False.
        m_NumberOfLogonsNumericUpDown.Enabled = False
        m_NumberOfLogonsNumericUpDown.Value = 1
    End Sub

#End Region

#Region "Control Event Handlers"
    Private Sub m_PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_PasswordTextBox.TextChanged
        Me.ValidateDetails()
    End Sub
    Private Sub m_ConfirmPasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ConfirmPasswordTextBox.TextChanged
        Me.ValidateDetails()
    End Sub
    ''' <summary>
    ''' Only the enter-name radio is handled; switching to the VM-name radio still reaches this
    ''' handler when this radio becomes unchecked.
    ''' </summary>
    Private Sub m_EnterNameRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_EnterNameRadioButton.CheckedChanged
        If m_EnterNameRadioButton.Checked Then
            m_EnterNameTextBox.Enabled = True
        Else
            m_EnterNameTextBox.Enabled = False
        End If
        Me.ValidateDetails()
    End Sub
    Private Sub m_EnterNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_EnterNameTextBox.TextChanged
        Me.ValidateDetails()
    End Sub
    ''' <summary>
    ''' No revalidation is needed, because the logon count plays no part in ValidateDetails.
    ''' </summary>
    Private Sub m_AutoLogOnCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AutoLogOnCheckBox.CheckedChanged
        If m_AutoLogOnCheckBox.Checked Then
            m_NumberOfLogonsNumericUpDown.Enabled = True
        Else
            m_NumberOfLogonsNumericUpDown.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Rejects forbidden keystrokes by marking them handled, using the same character sets as
    ''' ValidateDetails. Control keys such as Backspace are not listed, so they still work.
    ''' </summary>
    Private Sub m_EnterNameTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_EnterNameTextBox.KeyPress
        Dim bIsValid As Boolean = True

        Select Case e.KeyChar
            Case "`"c, "~"c, "!"c, "@"c, "#"c, "$"c, "%"c, "^"c, "&"c, "("c, ")"c, "="c
                bIsValid = False
            Case "+"c, "["c, "]"c, "{"c, "}"c, ";"c, "."c, "'"c, ","c, "\"c, "/"c, ":"c
                bIsValid = False
            Case "*"c, "?"c, """"c, ">"c, "<"c, "|"c
                bIsValid = False
            Case Else
                If Char.IsWhiteSpace(e.KeyChar) Then
                    'whitespace is not permitted!
                    bIsValid = False
                End If
        End Select

        If e.KeyChar = "."c AndAlso String.IsNullOrEmpty(m_EnterNameTextBox.Text) Then
            bIsValid = False
        End If

        If Not bIsValid Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lets the label act as a click target for its radio button; the next handler does the same
    ''' for the VM-name option.
    ''' </summary>
    Private Sub m_EnterNameLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_EnterNameLabel.Click
        m_EnterNameRadioButton.PerformClick()
    End Sub
    Private Sub m_UseVMNameLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_UseVMNameLabel.Click
        m_SameAsVMRadioButton.PerformClick()
    End Sub
#End Region

End Class
End Namespace
