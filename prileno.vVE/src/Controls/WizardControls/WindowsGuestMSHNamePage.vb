' Lets the user choose how the Windows guest computer is named (an explicit name or the virtual
' machine's name) and which Windows operating system to customize, from a list given by
' SetOperatingSystems. Both constructors load the localized texts through Initialize and start in
' the virtual-machine-name mode. Every change to the radio buttons, the name text or the combo box
' runs ValidateDetails, which checks the choices and turns the hosting wizard's Next button on or
' off. GetCloneProperties writes the choices into the guest customization properties,
' SetCloneProperties loads them back, and GetSummitInfos adds summary lines. SetOperatingSystems
' must run before SetCloneProperties, or the saved operating system cannot be selected again.
Imports prileno.vCCAPI.Wizard
Imports System.Resources
Imports System.Reflection
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.DataTypes
Imports prileno.vCCAPI.Dialogs
Imports prileno.vVE.GuestCustomization


Namespace Controls.WizardControls
    ''' <summary>
    ''' Serves both the create and the create-via-clone wizards, and always reports the Windows
    ''' guest family.
    ''' </summary>
    Public Class WindowsGuestMSHNamePage
        Inherits System.Windows.Forms.UserControl
        Implements IWizardUserControl
        Implements IWizardUserControlActivated
        Implements IVECreateWizardPage
        Implements IVECreateViaCloneWizardPage
        Implements prileno.vVE.GuestCustomization.IVECustomizeGuestOsWizardPage

        Public Sub New(ByVal Index As Integer, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.Undefined)
            MyBase.new()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            m_VEType = VEType

            ' Add any initialization after the InitializeComponent() call.
            Initialize(Index, Index.ToString(), Strings, IsCustom)

        End Sub 'New

        Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.Undefined)
            MyBase.new()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            m_VEType = VEType

            ' Add any initialization after the InitializeComponent() call.
            Initialize(Index, Key, Strings, IsCustom)

        End Sub 'New

        ''' <summary>
        ''' Shared by both constructors, and runs after InitializeComponent because it writes to the
        ''' designer's controls. Each resource key must exist in the ResourceManager, or GetString
        ''' returns Nothing for that text.
        ''' </summary>
        Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)

            m_Strings = Strings
            m_IsCustomPage = IsCustom
            PageIndex = Index
            PageKey = Key
            ' The page starts visible; GetSummitInfos adds nothing while it is hidden.
            PageIsVisible = True 'startup Page

            m_Header = Strings.GetString("HeaderWindowsGuestMSHNamePage")
            m_Title = Strings.GetString("TitleWindowsGuestMSHNamePage")

            'display strings
            m_ComputerNameGroupBox.Text = Strings.GetString("ComputerNameGroupBox")
            m_EnterNameLabel.Text = Strings.GetString("EnterNameLabel")
            m_RandomComputerNameLabel.Text = Strings.GetString("RandomComputerNameLabel")
            m_NameLengthWarningLabel.Text = Strings.GetString("NameLengthWarningLabel")
            m_UseVMNameLabel.Text = Strings.GetString("UseVMNameLabel")
            m_NameTruncationWarningLabel.Text = Strings.GetString("NameTruncationWarningLabel")
            m_OperatingSystemGroupBox.Text = Strings.GetString("OperatingSystemGroupBox")
            m_OperatingSystemLabel.Text = Strings.GetString("OperatingSystemLabel")

            'default display
            m_EnterNameTextBox.Enabled = False
            m_EnterNameTextBox.Text = String.Empty
            ' Checking this radio button fires its CheckedChanged handler and ValidateDetails. No
            ' parent exists yet, so no wizard form is found and the Next button is not touched.
            m_SameAsVMRadioButton.Checked = True

        End Sub

#Region " Public Implementations of IVECreateWizardPage "

        Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

        End Sub

        ''' <summary>
        ''' Adds "label|value" lines to the caller's queue. With an OS named Win and an explicit
        ''' name PC1 it adds the OS line ending "|Win" and the name line ending "|PC1". In
        ''' virtual-machine-name mode the value is the resource text in angle brackets. With no OS
        ''' selected, no OS line is added.
        ''' </summary>
        Public Sub GetSummitInfos(ByRef Infos As Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
            If Not PageIsVisible Then Return
            Dim item As Object = m_OperatingSystemComboBox.SelectedItem
            If item IsNot Nothing AndAlso TypeOf (item) Is VEOperatingSystem Then
                Dim OperatingSystem = DirectCast(item, VEOperatingSystem)
                Infos.Enqueue(m_Strings.GetString("SummitOperatingSystem") + "|" + OperatingSystem.Name)
            End If
            If m_EnterNameRadioButton.Checked = True Then
                Infos.Enqueue(m_Strings.GetString("SummitComputerName") + "|" + m_EnterNameTextBox.Text)
            Else
                Infos.Enqueue(m_Strings.GetString("SummitComputerName") + "|<" + m_Strings.GetString("SummitUseVirtualMachineNameMode") + ">")
            End If
        End Sub

#End Region

#Region " Operating Systems "
        ''' <summary>
        ''' Replaces all items and shows each by its Name. Sorted orders the items alphabetically by
        ''' that text, so the order of the passed list is not kept. Clearing also removes the
        ''' current selection.
        ''' </summary>
        Public Sub SetOperatingSystems(ByVal windowsOperatingSystems As System.Collections.Generic.List(Of VEOperatingSystem))
            m_OperatingSystemComboBox.Items.Clear()
            m_OperatingSystemComboBox.Items.AddRange(windowsOperatingSystems.ToArray())
            m_OperatingSystemComboBox.DisplayMember = "Name"
            m_OperatingSystemComboBox.Sorted = True
        End Sub
#End Region

#Region " Public Implementations of IVECreateViaCloneWizardPage "
        ''' <summary>
        ''' Creates GuestCustomizationProperties when absent, so later pages get a shared object to
        ''' fill. A Nothing argument is ignored.
        ''' </summary>
        Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties

            If PropertiesClass Is Nothing Then
                Return
            End If

            If PropertiesClass.GuestCustomizationProperties Is Nothing Then
                PropertiesClass.GuestCustomizationProperties = New GuestCustomizationProperties
            End If

            Dim customizationProperties = PropertiesClass.GuestCustomizationProperties

            'computer naming mode and computer name
            If m_EnterNameRadioButton.Checked Then
                customizationProperties.ComputerNamingMode = Guestcustomization.ComputerNamingMode.ExplicitName
                customizationProperties.ComputerName = Me.m_EnterNameTextBox.Text
            Else
                customizationProperties.ComputerNamingMode = Guestcustomization.ComputerNamingMode.UseVirtualMachineName
                ' The name is cleared in this mode so that an earlier explicit name is not carried
                ' along.
                customizationProperties.ComputerName = Nothing
            End If

            'operating system
            Dim item As Object = Me.m_OperatingSystemComboBox.SelectedItem
            ' The OS fields are only overwritten when a system is selected, so earlier values stay
            ' otherwise.
            If item IsNot Nothing AndAlso TypeOf (item) Is VEOperatingSystem Then
                Dim OS = DirectCast(item, VEOperatingSystem)
                customizationProperties.OperatingSystem = OS.Name
                customizationProperties.OperatingSystemId = OS.ID
            End If

        End Sub

        Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
            Get
                Return m_IsCloneTemplatePage
            End Get
            Set(ByVal value As Boolean)
                m_IsCloneTemplatePage = value
            End Set
        End Property

        Private m_IsCloneTemplatePage As Boolean

        ''' <summary>
        ''' Loads the choices back from saved properties. Returns early when either the properties
        ''' or the guest customization are missing, and leaves the page as it is.
        ''' </summary>
        Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties

            If PropertiesClass Is Nothing Then Return
            If PropertiesClass.GuestCustomizationProperties Is Nothing Then Return
            Dim cp = PropertiesClass.GuestCustomizationProperties

            ' Any mode other than ExplicitName is shown as the virtual-machine-name mode. Setting
            ' Checked fires the radio handlers, which enable the text box and validate.
            If cp.ComputerNamingMode = Guestcustomization.ComputerNamingMode.ExplicitName Then
                m_EnterNameRadioButton.Checked = True
                Me.m_EnterNameTextBox.Text = cp.ComputerName
            Else
                m_SameAsVMRadioButton.Checked = True
                Me.m_EnterNameTextBox.Text = String.Empty
            End If

            ' Matches by ID without regard to case, so "abc" selects an item with ID "ABC". The
            ' first match wins. With no match, or an empty ID, the current selection stays.
            If Not String.IsNullOrEmpty(cp.OperatingSystemId) Then
                Dim osID = cp.OperatingSystemId
                ' Casts each item to VEOperatingSystem, so the items must come from
                ' SetOperatingSystems.
                For Each os As VEOperatingSystem In Me.m_OperatingSystemComboBox.Items
                    If [String].Equals(os.ID, osID, StringComparison.InvariantCultureIgnoreCase) Then
                        Me.m_OperatingSystemComboBox.SelectedItem = os
                        Exit For
                    End If
                Next
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Raised by the combo box handler only when the new selection is a VEOperatingSystem.
        ''' </summary>
        Public Event SelectedOperatingSystemChanged(ByVal selectedOperatingSystem As VEOperatingSystem)

        Public ReadOnly Property GuestOsFamily() As prileno.vVE.GuestCustomization.GuestOsFamily Implements prileno.vVE.GuestCustomization.IVECustomizeGuestOsWizardPage.GuestOsFamily
            Get
                Return prileno.vVE.GuestCustomization.GuestOsFamily.Windows
            End Get
        End Property


        Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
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
            Set(ByVal Value As Integer)
                m_PageIndex = Value
            End Set
        End Property

        Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
            Get
                Return m_PageIsVisible
            End Get
            Set(ByVal Value As Boolean)
                m_PageIsVisible = Value
            End Set
        End Property

        Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
            Get
                Return m_PageKey
            End Get
            Set(ByVal Value As String)
                m_PageKey = Value
            End Set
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

        ''' <summary>
        ''' Returns False if the explicit-name mode has an empty or whitespace-only name, or a name
        ''' that holds whitespace or a listed symbol. It also returns False if no operating system
        ''' is selected, in either mode. Letters, digits, "-" and "_" pass, so "web-01" is valid
        ''' while "web 01" and "web.01" are not. The result also sets the wizard's Next button.
        ''' </summary>
        Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
            Dim valid As Boolean = True
            If m_EnterNameRadioButton.Checked Then
                ' Trim makes a name of only spaces count as empty, so it fails here instead of in
                ' the loop.
                If String.IsNullOrEmpty(m_EnterNameTextBox.Text.Trim) Then
                    valid = False
                Else
                    For Each c As Char In m_EnterNameTextBox.Text
                        Select Case c
                            Case "`", "~", "!", "@", "#", "$", "%", "^", "&", "(", ")", "=", "+", "[", "]", "{", "}", ";", ".", "'", ",", "\", "/", ":", "?", """", ">", "<", "|"
                                valid = False
                                Exit For
                        End Select
                        ' This also catches tabs and other whitespace that can arrive by pasting,
                        ' which the KeyPress filter does not see.
                        If Char.IsWhiteSpace(c) Then
                            valid = False
                            Exit For
                        End If
                    Next
                End If
            End If

            ' An operating system is required even when the name comes from the virtual machine.
            Dim item As Object = m_OperatingSystemComboBox.SelectedItem
            If item Is Nothing Then
                valid = False
            End If

            ' The wizard dialog is looked up three parents up, once the page has a parent, and
            ' kept for later calls. Until then only the return value reports the result.
            If m_WizardForm Is Nothing Then
                If Parent IsNot Nothing Then
                    m_WizardForm = CType(Parent.Parent.Parent, prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)
                End If
            End If
            If Not (m_WizardForm Is Nothing) Then
                m_WizardForm.buttonNext.Enabled = valid
            End If
            Return valid
        End Function

        Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
            Get
                ' Return Value
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Validates again when the page is shown, so the Next button matches this page and not the
        ''' one before.
        ''' </summary>
        Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
            ValidateDetails()
        End Sub

        Private m_Header As String
        Private m_Title As String
        Private m_IsCustomPage As Boolean
        Private m_PageIndex As Integer
        Private m_PageIsVisible As Boolean
        Private m_PageKey As String
        Private m_Strings As ResourceManager
        ''' <summary>
        ''' Set from the constructor's optional argument, which defaults to Undefined.
        ''' </summary>
        Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.Undefined

        ' Private reference to the UserControl's WizardForm
        Private m_WizardForm As prileno.vCCCommonLib.Dialogs.DialogWizardTemplate

        ''' <summary>
        ''' Validation runs only when this button becomes checked. When it turns off, the handler of
        ''' the other radio button validates.
        ''' </summary>
        Private Sub m_EnterNameRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_EnterNameRadioButton.CheckedChanged
            If m_EnterNameRadioButton.Checked Then
                m_EnterNameTextBox.Enabled = True
                ValidateDetails()
            Else
                m_EnterNameTextBox.Enabled = False
            End If
        End Sub

        Private Sub m_SameAsVMRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_SameAsVMRadioButton.CheckedChanged
            If m_SameAsVMRadioButton.Checked Then
                ValidateDetails()
            End If
        End Sub

        Private Sub m_EnterNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_EnterNameTextBox.TextChanged
            ValidateDetails()
        End Sub

        ''' <summary>
        ''' Stops the listed symbols and whitespace as they are typed by marking the key handled.
        ''' Other keys, such as backspace, pass through. Pasted text is not filtered here, which is
        ''' why ValidateDetails checks every character again.
        ''' </summary>
        Private Sub m_EnterNameTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_EnterNameTextBox.KeyPress
            Dim valid As Boolean = True
            Select Case e.KeyChar
                Case "`", "~", "!", "@", "#", "$", "%", "^", "&", "(", ")", "=", "+", "[", "]", "{", "}", ";", ".", "'", ",", "\", "/", ":", "?", """", ">", "<", "|"
                    valid = False
            End Select
            If Char.IsWhiteSpace(e.KeyChar) Then
                valid = False
            End If

            'invalid to start a hostname with a dot
            If e.KeyChar = "." Then
                If String.IsNullOrEmpty(m_EnterNameTextBox.Text) Then
                    valid = False
                End If
            End If

            If Not valid Then
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Lets a click on the label select its radio button, like a caption.
        ''' </summary>
        Private Sub m_EnterNameLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_EnterNameLabel.Click
            m_EnterNameRadioButton.PerformClick()
        End Sub

        Private Sub m_UseVMNameLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_UseVMNameLabel.Click
            m_SameAsVMRadioButton.PerformClick()
        End Sub

        ''' <summary>
        ''' Validates after every change, even when the selection becomes empty after Items.Clear,
        ''' so the Next button turns off when no OS is chosen.
        ''' </summary>
        Private Sub m_OperatingSystemComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_OperatingSystemComboBox.SelectedIndexChanged
            If TypeOf (sender) Is ComboBox Then
                Dim comboBox = DirectCast(sender, System.Windows.Forms.ComboBox)
                Dim item As Object = comboBox.SelectedItem
                If item IsNot Nothing AndAlso TypeOf (item) Is VEOperatingSystem Then
                    Dim operatingSystem = DirectCast(item, VEOperatingSystem)
                    RaiseEvent SelectedOperatingSystemChanged(operatingSystem)
                End If
                ValidateDetails()
            End If
        End Sub

    End Class
End Namespace
