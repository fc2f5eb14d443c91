' Implements a Windows guest-customization wizard page where the user chooses whether the guest
' obtains its IPv4 address and its DNS servers via DHCP or uses static DNS server addresses. The
' radio-button handlers keep the choices consistent: a static IP address forces static DNS, and
' DHCP DNS clears and disables both DNS address controls. ValidateDetails runs on activation and
' after each relevant edit, and it toggles the host wizard's Next button. SetCloneProperties loads
' the page from existing GuestCustomizationProperties, GetCloneProperties writes the choices back,
' and GetSummitInfos queues label/value lines for a summary while the page is visible.
Imports System.ComponentModel
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCAPI.Resources
Imports prileno.vCCAPI
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Dialogs

Imports prileno.vVE.GuestCustomization

Namespace Controls.WizardControls

    Public Class WindowsGuestIPv4SettingsPage
        Implements IWizardUserControl
        Implements IWizardUserControlActivated
        Implements IVECreateWizardPage
        Implements IVECreateViaCloneWizardPage
        Implements IVECustomizeGuestOsWizardPage

        Public ReadOnly Property GuestOsFamily() As vVE.GuestCustomization.GuestOsFamily Implements vVE.GuestCustomization.IVECustomizeGuestOsWizardPage.GuestOsFamily
            Get
                ' The page always reports the Windows family, whatever the guest settings are.
                Return vVE.GuestCustomization.GuestOsFamily.Windows
            End Get
        End Property

        ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
            Get
                Return m_Header
            End Get
        End Property

        ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
            Get
                Return m_Title
            End Get
        End Property

        ''' <summary>
        ''' Returns whether the DNS section is acceptable and also pushes that result into the Next
        ''' button of the host wizard. Only static DNS is checked: the preferred server must be a
        ''' valid address, and the alternate server may be blank but must be valid if filled. With
        ''' DHCP DNS the result is always True.
        ''' </summary>
        Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
            Dim ret As Boolean = True

            ' The wizard form is found lazily by walking three parents up the control tree. It
            ' cannot be found in the constructor, where Parent is still Nothing. Until the page is
            ' hosted, the Next button is simply left alone.
            If (m_WizardForm Is Nothing) AndAlso (Not Me.Parent Is Nothing) Then
                m_WizardForm = Me.Parent.Parent.Parent
            End If

            'Validation is only needed for the DNS address part
            'If specify static DNS servers is selected, check if the IP address (if specified) is valid
            If m_SpecifyStaticDnsServersRadioButton.Checked = True Then
                If Not m_PreferredDnsServerIpAddressControl.IsValidIpAddress() Then
                    ret = False
                End If
                ' A blank alternate server is allowed, so only a non-empty alternate field can
                ' make the page invalid.
                If Not m_AlternateDnsServerIpAddressControl.IsEmpty Then
                    If Not m_AlternateDnsServerIpAddressControl.IsValidIpAddress() Then
                        ret = False
                    End If
                End If
            End If

            If Not m_WizardForm Is Nothing Then
                m_WizardForm.buttonNext.Enabled = ret
            End If
            Return ret
        End Function

        ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Re-validates on activation so the Next button matches this page's state, not the state
        ''' left by the previous page.
        ''' </summary>
        Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
            ValidateDetails()
        End Sub

        ''' <summary>
        ''' Copies the page's choices into the clone properties, creating the
        ''' GuestCustomizationProperties object when it is missing. With DHCP DNS, the stored
        ''' preferred and alternate server addresses are not modified.
        ''' </summary>
        Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
            'sets the properties from the page
            If Not (PropertiesClass Is Nothing) Then
                If PropertiesClass.GuestCustomizationProperties Is Nothing Then
                    PropertiesClass.GuestCustomizationProperties = New prileno.vVE.GuestCustomization.GuestCustomizationProperties
                End If
                With PropertiesClass.GuestCustomizationProperties

                    ' Any state other than the DHCP radio button being checked is recorded as a
                    ' static IP address.
                    If m_GetIpViaDhcpRadioButton.Checked = True Then
                        .ObtainIPAddress = ObtainIPAddress.ObtainIPAddressViaDHCP
                    Else
                        .ObtainIPAddress = ObtainIPAddress.DontObtainIPAddressViaDHCP
                    End If

                    If m_GetDnsViaDhcpRadioButton.Checked = True Then
                        .ObtainDNSServerAddress = ObtainDNSServerAddress.ObtainDNSServerAddressViaDHCP
                    Else
                        .ObtainDNSServerAddress = ObtainDNSServerAddress.DontObtainDNSServerAddressViaDHCP
                    End If

                    'If specify static DNS servers is selected, check if the IP addresses (if specified) are valid
                    If m_SpecifyStaticDnsServersRadioButton.Checked = True Then
                        ' Only valid entries are copied, and an empty alternate field clears the
                        ' alternate server. Otherwise the property keeps whatever value it already held.
                        If m_PreferredDnsServerIpAddressControl.IsValidIpAddress() Then
                            .PreferredDNSServerAddress = m_PreferredDnsServerIpAddressControl.IpAddress
                        End If
                        If m_AlternateDnsServerIpAddressControl.IsValidIpAddress() Then
                            .AlternateDNSServerAddress = m_AlternateDnsServerIpAddressControl.IpAddress
                        ElseIf m_AlternateDnsServerIpAddressControl.IsEmpty Then
                            .AlternateDNSServerAddress = Nothing
                        End If
                    End If

                End With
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

        ''' <summary>
        ''' Loads the page from existing properties; nothing changes if either the properties object
        ''' or its GuestCustomizationProperties is Nothing. The IP choice is applied first because
        ''' checking static IP fires the IP handler, which moves the DNS choice to static and
        ''' disables the DHCP DNS option. Only after that is the stored DNS choice applied.
        ''' </summary>
        Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
            If Not (PropertiesClass Is Nothing) Then
                If Not (PropertiesClass.GuestCustomizationProperties Is Nothing) Then
                    With PropertiesClass.GuestCustomizationProperties
                        'Set the obtain IP address via DHCP option
                        If .ObtainIPAddress = ObtainIPAddress.ObtainIPAddressViaDHCP Then
                            m_GetIpViaDhcpRadioButton.Checked = True
                        Else
                            m_GetStaticIpRadioButton.Checked = True
                        End If

                        'Set the obtain DNS server address option
                        If .ObtainDNSServerAddress = ObtainDNSServerAddress.ObtainDNSServerAddressViaDHCP Then
                            m_GetDnsViaDhcpRadioButton.Checked = True
                        Else
                            ' Checking this button unchecks the DHCP DNS button, and that handler
                            ' enables both address controls before the addresses are written.
                            m_SpecifyStaticDnsServersRadioButton.Checked = True
                            'Set the IP addresses in the IP address text boxes
                            SetIpAddress(m_PreferredDnsServerIpAddressControl, .PreferredDNSServerAddress)
                            SetIpAddress(m_AlternateDnsServerIpAddressControl, .AlternateDNSServerAddress)
                        End If
                    End With
                End If
            End If
        End Sub

        Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        End Sub

        ''' <summary>
        ''' Each queued entry has the form "label|value". The label comes from a fixed resource key,
        ''' and for the DHCP choices the value is looked up by the enum member's name. For example,
        ''' IP via DHCP queues the resource for "SumitObtainIPAddress", then "|", then the resource
        ''' for "ObtainIPAddressViaDHCP". A hidden page contributes nothing.
        ''' </summary>
        Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
            'do we need to summit the infos
            If Not PageIsVisible Then
                Return
            End If

            Dim obtainDnsViaDhcp As ObtainDNSServerAddress
            Dim obtainIpViaDhcp As ObtainIPAddress
            'Set the obtain IP address via DHCP option
            If m_GetIpViaDhcpRadioButton.Checked = True Then
                obtainIpViaDhcp = ObtainIPAddress.ObtainIPAddressViaDHCP
            Else
                obtainIpViaDhcp = ObtainIPAddress.DontObtainIPAddressViaDHCP
            End If

            Infos.Enqueue(m_Strings.GetString("SumitObtainIPAddress") + "|" + m_Strings.GetString(obtainIpViaDhcp.ToString))

            'Set the obtain DNS server address option
            If m_GetDnsViaDhcpRadioButton.Checked = True Then
                obtainDnsViaDhcp = ObtainDNSServerAddress.ObtainDNSServerAddressViaDHCP
            Else
                obtainDnsViaDhcp = ObtainDNSServerAddress.DontObtainDNSServerAddressViaDHCP
            End If
            Infos.Enqueue(m_Strings.GetString("SumitObtainDNSServerAddress") + "|" + m_Strings.GetString(obtainDnsViaDhcp.ToString))

            'When we use static dns server addresses there is more information to submit
            If obtainDnsViaDhcp = ObtainDNSServerAddress.DontObtainDNSServerAddressViaDHCP Then
                Infos.Enqueue(m_Strings.GetString("SumitPreferredDNSServer") + "|" + m_PreferredDnsServerIpAddressControl.IpAddress)
                If Not m_AlternateDnsServerIpAddressControl.IsEmpty Then
                    Infos.Enqueue(m_Strings.GetString("SumitAlternateDNSServer") + "|" + m_AlternateDnsServerIpAddressControl.IpAddress)
                End If

            End If

        End Sub

        ''' <summary>
        ''' Fixed at construction from the IsCustom argument; this property has no setter.
        ''' </summary>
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

        ''' <summary>
        ''' Initialize sets this to True, and GetSummitInfos reads it to decide whether the page
        ''' appears in the summary.
        ''' </summary>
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
        End Sub


#Region "Members"

        ''' <summary>
        ''' Header and title are resolved once from the resource manager in Initialize and returned
        ''' by the wizard header properties.
        ''' </summary>
        Private m_Header, m_Title As String
        Private m_IsCustomPage As Boolean
        Private m_PageIndex As Integer
        Private m_PageIsVisible As Boolean
        Private m_PageKey As String
        ''' <summary>
        ''' Supplies every caption, summary label and error format used by the page, so it must be
        ''' set before any of them is read.
        ''' </summary>
        Private m_Strings As System.Resources.ResourceManager
        Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.vVE
        ''' <summary>
        ''' Set lazily by ValidateDetails from the control hierarchy; it stays Nothing while the
        ''' page has no parent.
        ''' </summary>
        Private m_WizardForm As DialogWizardTemplate
        Private m_IsCloneTemplatePage As Boolean
#End Region


#Region "Constructors"

        ''' <summary>
        ''' Uses the page index's text as the page key, so index 3 gives key "3".
        ''' InitializeComponent must come first because Initialize writes captions and states into
        ''' the designer controls.
        ''' </summary>
        Sub New(ByVal Index As Integer, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vVE)
            InitializeComponent()
            m_VEType = VEType
            Initialize(Index, Index.ToString, Strings, IsCustom)
        End Sub

        Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vVE)
            InitializeComponent()
            m_VEType = VEType
            Initialize(Index, Key, Strings, IsCustom)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Stores the identity fields, loads all captions from the resource manager and applies the
        ''' defaults of DHCP for both IP and DNS. A missing resource key is looked up just like any
        ''' other, so every key used here must exist in the supplied resources.
        ''' </summary>
        Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)

            'set the strings
            m_Strings = Strings

            'we are a custom page
            m_IsCustomPage = IsCustom

            'set the page index
            Me.PageIndex = Index

            'set the key
            Me.PageKey = Key

            'set our visible flag to true
            Me.PageIsVisible = True

            'set the strings
            m_Header = m_Strings.GetString("HeaderWindowsGuestIPv4SettingsPage")
            m_Title = m_Strings.GetString("TitleWindowsGuestIPv4SettingsPage")
            m_Ipv4SettingsGroupBox.Text = m_Strings.GetString("Ipv4SettingsGroupBox")
            m_GetIpViaDhcpLabel.Text = m_Strings.GetString("GetIpViaDhcpLabel")
            m_GetStaticIpLabel.Text = m_Strings.GetString("GetStaticIpLabel")
            m_DnsSettingsGroupBox.Text = m_Strings.GetString("DnsSettingsGroupBox")
            m_GetDnsViaDhcpLabel.Text = m_Strings.GetString("GetDnsViaDhcpLabel")
            m_SpecifyStaticDnsServersLabel.Text = m_Strings.GetString("SpecifyStaticDnsServersLabel")
            m_PreferredDnsServerLabel.Text = m_Strings.GetString("PreferredDnsServerLabel")
            m_AlternateDnsServerLabel.Text = m_Strings.GetString("AlternateDnsServerLabel")

            'Set default settings
            '- Obtain IP address via dhcp
            '- Obtain DNS server address via dhcp
            m_GetIpViaDhcpRadioButton.Enabled = True
            ' Checking the radio buttons can raise their CheckedChanged handlers here, which call
            ' ValidateDetails. Because the page is not yet parented, that call does not touch any
            ' Next button.
            m_GetIpViaDhcpRadioButton.Checked = True
            m_GetDnsViaDhcpLabel.Enabled = True
            m_GetDnsViaDhcpRadioButton.Checked = True
            ' Both DNS address controls start disabled to match the DHCP DNS default; the DNS
            ' handler enables them when static DNS is chosen.
            m_PreferredDnsServerIpAddressControl.Enabled = False
            m_AlternateDnsServerIpAddressControl.Enabled = False

        End Sub

        ''' <summary>
        ''' Writes an address into the control and treats a rejected value as a user notice rather
        ''' than an error. The control is cleared first so it never keeps a partly applied value.
        ''' </summary>
        Private Sub SetIpAddress(ByVal addressControl As IpAddressControl, ByVal address As String)
            Try
                addressControl.IpAddress = address
            Catch ae As ArgumentException

                ' Clear the control.
                addressControl.IpAddress = Nothing

                ' Display a "notice" message, which the user may or may not have
                ' any control over.
                Dim caption As String = _
                    vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.NoticeTitle)
                Dim message As String
                ' ArgumentOutOfRangeException derives from ArgumentException, so it must be tested
                ' for explicitly. It produces the range message with the control's minimum and
                ' maximum addresses, while any other ArgumentException produces the parse message.
                If TypeOf ae Is ArgumentOutOfRangeException Then
                    message = String.Format(m_Strings.GetString("ErrorIpAddressOutOfRange2"), address, _
                                            addressControl.MinimumAddress, addressControl.MaximumAddress)
                Else
                    message = String.Format(m_Strings.GetString("ErrorParsingIpAddress"), address)
                End If
                MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Also runs when this button becomes unchecked, because the static IP button was chosen. A
        ''' static IP address cannot be combined with DHCP DNS, so the DNS choice is moved to static
        ''' and the DHCP DNS option is disabled. Going back to DHCP re-enables that option but
        ''' leaves the current DNS choice alone.
        ''' </summary>
        Private Sub m_GetIpViaDhcpRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_GetIpViaDhcpRadioButton.CheckedChanged
            If m_GetIpViaDhcpRadioButton.Checked = True Then
                m_GetDnsViaDhcpRadioButton.Enabled = True
            Else
                If m_GetDnsViaDhcpRadioButton.Checked = True Then
                    m_SpecifyStaticDnsServersRadioButton.Checked = True
                End If
                m_GetDnsViaDhcpRadioButton.Enabled = False
            End If

            ValidateDetails()
        End Sub

        ''' <summary>
        ''' DHCP DNS clears and disables both address controls, so stale static entries are neither
        ''' validated nor submitted. Static DNS only enables them, keeping any text already entered.
        ''' </summary>
        Private Sub m_GetDnsViaDhcpRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_GetDnsViaDhcpRadioButton.CheckedChanged
            If m_GetDnsViaDhcpRadioButton.Checked = True Then
                m_PreferredDnsServerIpAddressControl.Enabled = False
                m_PreferredDnsServerIpAddressControl.ResetText()
                m_AlternateDnsServerIpAddressControl.Enabled = False
                m_AlternateDnsServerIpAddressControl.ResetText()
            Else
                m_PreferredDnsServerIpAddressControl.Enabled = True
                m_AlternateDnsServerIpAddressControl.Enabled = True
            End If

            ValidateDetails()
        End Sub

        ''' <summary>
        ''' Shared by both DNS controls. It reports one octet outside its allowed range;
        ''' FieldRange(0) and FieldRange(1) give the lower and upper bounds shown in the message.
        ''' </summary>
        Private Sub DnsServerIPAddressControl_IpAddressFieldOutOfRange(ByVal sender As Object, ByVal args As IpAddressFieldOutOfRangeEventArgs) Handles m_PreferredDnsServerIpAddressControl.IpAddressFieldOutOfRange, m_AlternateDnsServerIpAddressControl.IpAddressFieldOutOfRange
            Dim message As String = String.Format( _
                                        m_Strings.GetString("ErrorIpAddressFieldOutOfRange"), _
                                        args.FieldValue, args.FieldRange(0), args.FieldRange(1))

            Dim caption As String = _
                vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.NoticeTitle)

            MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

        ''' <summary>
        ''' Re-validates after every field edit in either DNS control, so the Next button follows
        ''' the typing.
        ''' </summary>
        Private Sub DnsServerIPAddressControl_IPAddressFieldChanged(ByVal sender As Object, ByVal args As EventArgs) Handles m_PreferredDnsServerIpAddressControl.IPAddressFieldChanged, m_AlternateDnsServerIpAddressControl.IPAddressFieldChanged
            ValidateDetails()
        End Sub

        ''' <summary>
        ''' Clicking a caption label behaves like clicking its radio button, so the CheckedChanged
        ''' handlers and validation run in the same way.
        ''' </summary>
        Private Sub m_GetIpViaDhcpLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_GetIpViaDhcpLabel.Click
            m_GetIpViaDhcpRadioButton.PerformClick()
        End Sub

        Private Sub m_GetStaticIpLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_GetStaticIpLabel.Click
            m_GetStaticIpRadioButton.PerformClick()
        End Sub

        Private Sub m_GetDnsViaDhcpLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_GetDnsViaDhcpLabel.Click
            m_GetDnsViaDhcpRadioButton.PerformClick()
        End Sub

        Private Sub m_SpecifyStaticDnsServersLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SpecifyStaticDnsServersLabel.Click
            m_SpecifyStaticDnsServersRadioButton.PerformClick()
        End Sub

#End Region

    End Class

End Namespace
