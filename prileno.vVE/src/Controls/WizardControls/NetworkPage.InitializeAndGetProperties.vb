' Builds and reads a wizard page where the user sets up to four virtual network adapters for a new
' or cloned machine. The constructors run Initialize, which loads localized labels, fills the
' NIC-count and adapter-type lists, and hides the per-NIC controls that do not apply to the
' environment type. When the page is shown, UserControlActivated refreshes the network lists
' through SetNetworks and enables the wizard's Next button. ValidateDetails checks and rewrites
' any manual MAC addresses. GetProperties or GetCloneProperties then turn the chosen count into a
' SortedList of adapter options through GetAdapterList and GetAdapter. For cloning,
' Initialize4Clone must run after construction so that count entry 0 means "use the source
' machine's networks".
Imports prileno.vCCAPI.VirtualCenter
Imports prileno.vVE.Logic
Imports prileno.vVE.Logic.API
Imports prileno.vCCAPI.Resources
Imports prileno.vCCAPI
Imports prileno.WinCommonLib
Imports prileno.WinCommonLib.Networking
Imports prileno.WinCommonLib.Common
Imports prileno.WinCommonLib.Controls

Namespace Controls.WizardControls
Partial Public Class NetworkPage
    Inherits UserControl
    Implements Wizard.IWizardUserControl, Wizard.IWizardUserControlActivated, IVECreateWizardPage, IVECreateViaCloneWizardPage

#Region "Class Level Variables"
    Private m_RecommendedEternetControllerIndex As Integer = 0

#End Region

#Region "Private properties"
    ''' <summary>
    ''' Set by the constructors before Initialize runs. It decides which adapter types are offered,
    ''' which per-NIC controls are hidden and disabled, and whether ValidateDetails range-checks MAC
    ''' addresses.
    ''' </summary>
    Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMware
    ''' <summary>
    ''' Only compared against vSphere6 in ValidateDetails. A non-Hyper-V value whose enum number is
    ''' lower than vSphere6 turns on the MAC range check.
    ''' </summary>
    Private m_VEVersion As VirtualEnvironmentVersion = VirtualEnvironmentVersion.VMWare_vSphere6
#End Region

#Region "Properties"
    ''' <summary>
    ''' Setting True records the flag and locks all four MAC text boxes. Setting False only records
    ''' the flag and does not re-enable boxes that were locked earlier.
    ''' </summary>
    Public WriteOnly Property IsMultiCreate() As Boolean
        Set(ByVal value As Boolean)
            m_IsCreate = value
            If value Then
                txtMacAddress1.Enabled = False
                txtMacAddress2.Enabled = False
                txtMacAddress3.Enabled = False
                txtMacAddress4.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Initialize sets index, key and visibility. The wizard reads them through the
    ''' IVECreateWizardPage contract.
    ''' </summary>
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

    Public Property VMLocationPage() As LocationPage
        Get
            Return m_objLocation
        End Get
        Set(ByVal value As LocationPage)
            m_objLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Always False, so the wizard treats this page as an ordinary step rather than a welcome page.
    ''' </summary>
    Public ReadOnly Property WelcomePage() As Boolean Implements Wizard.IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property


#End Region

#Region "Public Methods"


#Region "Initialize"
    ''' <summary>
    ''' Uses the index text as the page key, so index 3 gives key "3". InitializeComponent must run
    ''' first because Initialize writes to the designer-created controls.
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMware)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_VEType = VEType

        'Initialize the control
        Me.Initialize(Index, Index.ToString(), Strings, IsCustom)
    End Sub
    ''' <summary>
    ''' Same as the other constructor, except that the caller supplies the page key instead of
    ''' deriving it from the index.
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMware)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_VEType = VEType

        'Initialize the control
        Me.Initialize(Index, Key, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Runs once per instance from a constructor. m_VEType must already be set here, because it
    ''' picks the adapter list and the controls to hide. This is also the only place the MAC
    ''' text-box handlers are attached, so each is attached once.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)

        'hang on to the strings
        m_Strings = Strings
        m_bCustom = IsCustom

        PageIndex = Index
        PageKey = Key
        PageIsVisible = True
        ' GetAdapterList returns this field when cloning with NIC count 0, so it stays Nothing
        ' until something else fills it.
        m_SourceMachineNetworks = Nothing

        ' Starts the page on the first adapter tab.
        tctNICs.SelectTab(0)

        ' Stores the display name for the "not connected" choice so that other members of the
        ' class can reuse it.
        m_NetworkNotConnectedDisplayName = m_Strings.GetString("NetworkNotConnectedDummyDisplayName")

        'load strings
        m_strHeader = Strings.GetString("HeaderNetworkPage")
        m_strTitle = Strings.GetString("TitleNetworkPage")
        lblAdapter1.Text = Strings.GetString("AdapterLabel")
        lblAdapter2.Text = Strings.GetString("AdapterLabel")
        lblAdapter3.Text = Strings.GetString("AdapterLabel")
        lblAdapter4.Text = Strings.GetString("AdapterLabel")
        lblMAC1.Text = Strings.GetString("MACAddress")
        lblMAC2.Text = Strings.GetString("MACAddress")
        lblMAC3.Text = Strings.GetString("MACAddress")
        lblMAC4.Text = Strings.GetString("MACAddress")
        ' NICLabel is a format string with one placeholder, filled with the tab number 1 to 4.
        tbNIC1.Text = String.Format(Strings.GetString("NICLabel"), "1")
        tbNIC2.Text = String.Format(Strings.GetString("NICLabel"), "2")
        tbNIC3.Text = String.Format(Strings.GetString("NICLabel"), "3")
        tbNIC4.Text = String.Format(Strings.GetString("NICLabel"), "4")
        lblNic1.Text = Strings.GetString("NetworkLabel")
        lblNic2.Text = Strings.GetString("NetworkLabel")
        lblNic3.Text = Strings.GetString("NetworkLabel")
        lblNic4.Text = Strings.GetString("NetworkLabel")
        lblSubnet1.Text = Strings.GetString("SubnetLabel")
        lblSubnet2.Text = Strings.GetString("SubnetLabel")
        lblSubnet3.Text = Strings.GetString("SubnetLabel")
        lblSubnet4.Text = Strings.GetString("SubnetLabel")
        lblVLanId1.Text = Strings.GetString("VLanIdLabel")
        lblVLanId2.Text = Strings.GetString("VLanIdLabel")
        lblVLanId3.Text = Strings.GetString("VLanIdLabel")
        lblVLanId4.Text = Strings.GetString("VLanIdLabel")
        lblPrivateVLanId1.Text = Strings.GetString("PrivateVLanIdLabel")
        lblPrivateVLanId2.Text = Strings.GetString("PrivateVLanIdLabel")
        lblPrivateVLanId3.Text = Strings.GetString("PrivateVLanIdLabel")
        lblPrivateVLanId4.Text = Strings.GetString("PrivateVLanIdLabel")
        lblNicCount.Text = Strings.GetString("NumberOfNICs")

        chkConnect1.Text = Strings.GetString("ConnectPowerOnLabel")
        chkConnect2.Text = Strings.GetString("ConnectPowerOnLabel")
        chkConnect3.Text = Strings.GetString("ConnectPowerOnLabel")
        chkConnect4.Text = Strings.GetString("ConnectPowerOnLabel")
        chkMACAddress1.Text = Strings.GetString("UseManualMACAddress")
        chkMACAddress2.Text = Strings.GetString("UseManualMACAddress")
        chkMACAddress3.Text = Strings.GetString("UseManualMACAddress")
        chkMACAddress4.Text = Strings.GetString("UseManualMACAddress")
        chkWoL1.Text = Strings.GetString("EnableWOL")
        chkWoL2.Text = Strings.GetString("EnableWOL")
        chkWoL3.Text = Strings.GetString("EnableWOL")
        chkWoL4.Text = Strings.GetString("EnableWOL")

        ' Each item is a KeyValuePair whose Key is the NIC count that GetAdapterList reads; the
        ' display text is only shown to the user. Index 0 has key 0, meaning no NICs, or "from
        ' source" after Initialize4Clone. SelectedIndex 1 makes one NIC the default.
        With Me.cboNicCount
            .Items.Clear()
            .Items.Add(New KeyValuePair(Of Integer, String)(0, Strings.GetString("None")))
            .Items.Add(New KeyValuePair(Of Integer, String)(1, "1"))
            .Items.Add(New KeyValuePair(Of Integer, String)(2, "2"))
            .Items.Add(New KeyValuePair(Of Integer, String)(3, "3"))
            .Items.Add(New KeyValuePair(Of Integer, String)(4, "4"))
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedIndex = 1
        End With

        'new vmx values
        Dim adapterList() As Object
        ' Hyper-V offers two types with Generation2 first. This matters because each adapter combo
        ' later selects index 1.
        If m_VEType = VirtualEnvironmentType.HyperV Then
            adapterList = New Object() {New KeyValuePair(Of NetworkControllerTypes, String)(NetworkControllerTypes.Generation2, Strings.GetString("HyperV")), New KeyValuePair(Of NetworkControllerTypes, String)(NetworkControllerTypes.Generation1, Strings.GetString("HyperVLegacy"))}

            ' Wake-on-LAN and connect-at-power-on are hidden and disabled on Hyper-V. GetAdapter
            ' copies these check boxes only when they are Enabled, so the options keep their
            ' default values there.
            chkWoL1.Visible = False
            chkWoL2.Visible = False
            chkWoL3.Visible = False
            chkWoL4.Visible = False

            chkWoL1.Enabled = False
            chkWoL2.Enabled = False
            chkWoL3.Enabled = False
            chkWoL4.Enabled = False

            chkConnect1.Visible = False
            chkConnect2.Visible = False
            chkConnect3.Visible = False
            chkConnect4.Visible = False

            chkConnect1.Enabled = False
            chkConnect2.Enabled = False
            chkConnect3.Enabled = False
            chkConnect4.Enabled = False
        Else
            'add "E1000" and "VMXNET3" to the list of network adapter types
            adapterList = New Object() {New KeyValuePair(Of NetworkControllerTypes, String)(NetworkControllerTypes.Flexible, Strings.GetString("Flexible")), New KeyValuePair(Of NetworkControllerTypes, String)(NetworkControllerTypes.E1000, Strings.GetString("E1000")), _
                                        New KeyValuePair(Of NetworkControllerTypes, String)(NetworkControllerTypes.Vmxnet2, Strings.GetString("VMXNET2")), New KeyValuePair(Of NetworkControllerTypes, String)(NetworkControllerTypes.Vmxnet3, Strings.GetString("VMXNET3"))}

            ' On non-Hyper-V environments the subnet, VLAN and private VLAN pickers are hidden and
            ' disabled. GetAdapter reads the subnet and VLAN combos only when they are Enabled, so
            ' they add nothing to the result.
            lblSubnet1.Visible = False
            lblSubnet2.Visible = False
            lblSubnet3.Visible = False
            lblSubnet4.Visible = False

            cboSubnet1.Visible = False
            cboSubnet2.Visible = False
            cboSubnet3.Visible = False
            cboSubnet4.Visible = False

            lblVLanId1.Visible = False
            lblVLanId2.Visible = False
            lblVLanId3.Visible = False
            lblVLanId4.Visible = False

            cboVLanId1.Visible = False
            cboVLanId2.Visible = False
            cboVLanId3.Visible = False
            cboVLanId4.Visible = False

            lblPrivateVLanId1.Visible = False
            lblPrivateVLanId2.Visible = False
            lblPrivateVLanId3.Visible = False
            lblPrivateVLanId4.Visible = False

            cboPrivateVLanId1.Visible = False
            cboPrivateVLanId2.Visible = False
            cboPrivateVLanId3.Visible = False
            cboPrivateVLanId4.Visible = False

            lblSubnet1.Enabled = False
            lblSubnet2.Enabled = False
            lblSubnet3.Enabled = False
            lblSubnet4.Enabled = False

            cboSubnet1.Enabled = False
            cboSubnet2.Enabled = False
            cboSubnet3.Enabled = False
            cboSubnet4.Enabled = False

            lblVLanId1.Enabled = False
            lblVLanId2.Enabled = False
            lblVLanId3.Enabled = False
            lblVLanId4.Enabled = False

            cboVLanId1.Enabled = False
            cboVLanId2.Enabled = False
            cboVLanId3.Enabled = False
            cboVLanId4.Enabled = False

            lblPrivateVLanId1.Enabled = False
            lblPrivateVLanId2.Enabled = False
            lblPrivateVLanId3.Enabled = False
            lblPrivateVLanId4.Enabled = False

            cboPrivateVLanId1.Enabled = False
            cboPrivateVLanId2.Enabled = False
            cboPrivateVLanId3.Enabled = False
            cboPrivateVLanId4.Enabled = False

        End If




        'set up cboAdapter1
        Me.cboAdapter1.Items.AddRange(adapterList)
        Me.cboAdapter1.DisplayMember = "Value"
        Me.cboAdapter1.ValueMember = "Key"
        ' Index 1 is the second entry of whichever list was built. Example: on VMware this is
        ' E1000, and on Hyper-V it is the legacy Generation1 entry. The same default is applied to
        ' all four adapters.
        Me.cboAdapter1.SelectedIndex = 1

        'set up cboAdapter2
        Me.cboAdapter2.Items.AddRange(adapterList)
        Me.cboAdapter2.DisplayMember = "Value"
        Me.cboAdapter2.ValueMember = "Key"
        Me.cboAdapter2.SelectedIndex = 1

        'set up cboAdapter3
        Me.cboAdapter3.Items.AddRange(adapterList)
        Me.cboAdapter3.DisplayMember = "Value"
        Me.cboAdapter3.ValueMember = "Key"
        Me.cboAdapter3.SelectedIndex = 1

        'set up cboAdapter4
        Me.cboAdapter4.Items.AddRange(adapterList)
        Me.cboAdapter4.DisplayMember = "Value"
        Me.cboAdapter4.ValueMember = "Key"
        Me.cboAdapter4.SelectedIndex = 1

        ' Attaches the shared CWinHandlers routines to the Enter and KeyPress events of each MAC
        ' text box.
        AddHandler txtMacAddress1.Enter, AddressOf CWinHandlers.TextboxSelect
        AddHandler txtMacAddress1.KeyPress, AddressOf CWinHandlers.MacAddressTextbox_KeyPress

        AddHandler txtMacAddress2.Enter, AddressOf CWinHandlers.TextboxSelect
        AddHandler txtMacAddress2.KeyPress, AddressOf CWinHandlers.MacAddressTextbox_KeyPress

        AddHandler txtMacAddress3.Enter, AddressOf CWinHandlers.TextboxSelect
        AddHandler txtMacAddress3.KeyPress, AddressOf CWinHandlers.MacAddressTextbox_KeyPress

        AddHandler txtMacAddress4.Enter, AddressOf CWinHandlers.TextboxSelect
        AddHandler txtMacAddress4.KeyPress, AddressOf CWinHandlers.MacAddressTextbox_KeyPress


    End Sub
    ''' <summary>
    ''' Must run after Initialize, because it relabels count item 0 and keeps its key at 0.
    ''' Selecting it makes GetCloneProperties report "use source networks" until the user picks a
    ''' real count.
    ''' </summary>
    Public Sub Initialize4Clone()
        With Me.cboNicCount
            .Items(0) = New KeyValuePair(Of Integer, String)(0, m_Strings.GetString("FromSource"))
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Checks NIC 1 to 4 in order and stops at the first bad address. On failure it shows a
    ''' message, switches to that NIC's tab, focuses the box and returns False. A box is checked
    ''' only when its manual-MAC check box is ticked and its text is not empty. NICs beyond the
    ''' selected count are checked too. Valid text is rewritten in place, so GetAdapter later reads
    ''' the normalized form.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        'mac address validation
        If Me.chkMACAddress1.Checked AndAlso (Not String.IsNullOrEmpty(Me.txtMacAddress1.Text)) Then
            If Not CValidate.IsMacAddress(Me.txtMacAddress1.Text) Then
                ' The MAC label text, with its mnemonic "&" and trailing ":" removed, is inserted
                ' into the message so the user can tell which field failed.
                MessageBox.Show(String.Format(m_Strings.GetString("Message.WrongMacAddress"), Me.lblMAC1.Text.Replace("&", String.Empty).Replace(":", String.Empty)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.tctNICs.SelectTab(0)
                Me.txtMacAddress1.Focus()
                Return False
            Else
                ' Dashes become colons so that both separator styles end up in one form.
                Me.txtMacAddress1.Text = Me.txtMacAddress1.Text.Replace("-", ":")

                ' A bare 12-character value is split into six 2-character pairs. Example:
                ' "001122AABBCC" becomes "00:11:22:AA:BB:CC". Text without separators of any other
                ' length is left as typed.
                If Me.txtMacAddress1.Text.IndexOf(":") < 0 Then
                    If Me.txtMacAddress1.Text.Length = 12 Then
                        Dim bytText(5) As String
                        bytText(0) = Me.txtMacAddress1.Text.Substring(0, 2)
                        bytText(1) = Me.txtMacAddress1.Text.Substring(2, 2)
                        bytText(2) = Me.txtMacAddress1.Text.Substring(4, 2)
                        bytText(3) = Me.txtMacAddress1.Text.Substring(6, 2)
                        bytText(4) = Me.txtMacAddress1.Text.Substring(8, 2)
                        bytText(5) = Me.txtMacAddress1.Text.Substring(10, 2)
                        Me.txtMacAddress1.Text = String.Join(":", bytText)
                    End If
                End If

                ' Removes the separators and parses the rest as hexadecimal. Twelve hex digits are
                ' at most 2^48 − 1, which fits easily in a Long.
                Dim bm As Long = Long.Parse(Me.txtMacAddress1.Text.Replace(":", String.Empty), Globalization.NumberStyles.HexNumber)
                ' The range rule applies only to non-Hyper-V environments whose version enum
                ' number is below vSphere6. Otherwise any address that passed IsMacAddress is
                ' accepted.
                If m_VEType <> VirtualEnvironmentType.HyperV AndAlso CInt(m_VEVersion) < CInt(VirtualEnvironmentVersion.VMWare_vSphere6) Then
                    ' Both bounds are inclusive. A value below the first or above the second is
                    ' rejected, and "<br>" in the message resource becomes a line break.
                    If bm < 345040224256 OrElse bm > 345044418559 Then
                        MessageBox.Show(String.Format(m_Strings.GetString("Message.MACAddressOutOfRange").Replace("<br>", Environment.NewLine), Me.lblMAC1.Text.Replace("&", String.Empty).Replace(":", String.Empty)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.tctNICs.SelectTab(0)
                        Me.txtMacAddress1.Focus()
                        Return False
                    End If

                End If
            End If
        End If

        ' Same validation and normalization for NIC 2, which lives on tab index 1.
        If Me.chkMACAddress2.Checked AndAlso (Not String.IsNullOrEmpty(Me.txtMacAddress2.Text)) Then
            If Not CValidate.IsMacAddress(Me.txtMacAddress2.Text) Then
                MessageBox.Show(String.Format(m_Strings.GetString("Message.WrongMacAddress"), Me.lblMAC2.Text.Replace("&", String.Empty).Replace(":", String.Empty)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.tctNICs.SelectTab(1)
                Me.txtMacAddress2.Focus()
                Return False
            Else
                Me.txtMacAddress2.Text = Me.txtMacAddress2.Text.Replace("-", ":")

                If Me.txtMacAddress2.Text.IndexOf(":") < 0 Then
                    If Me.txtMacAddress2.Text.Length = 12 Then
                        Dim bytText(5) As String
                        bytText(0) = Me.txtMacAddress2.Text.Substring(0, 2)
                        bytText(1) = Me.txtMacAddress2.Text.Substring(2, 2)
                        bytText(2) = Me.txtMacAddress2.Text.Substring(4, 2)
                        bytText(3) = Me.txtMacAddress2.Text.Substring(6, 2)
                        bytText(4) = Me.txtMacAddress2.Text.Substring(8, 2)
                        bytText(5) = Me.txtMacAddress2.Text.Substring(10, 2)
                        Me.txtMacAddress2.Text = String.Join(":", bytText)
                    End If
                End If

                Dim bm As Long = Long.Parse(Me.txtMacAddress2.Text.Replace(":", String.Empty), Globalization.NumberStyles.HexNumber)
                If m_VEType <> VirtualEnvironmentType.HyperV AndAlso CInt(m_VEVersion) < CInt(VirtualEnvironmentVersion.VMWare_vSphere6) Then
                    If bm < 345040224256 OrElse bm > 345044418559 Then
                        MessageBox.Show(String.Format(m_Strings.GetString("Message.MACAddressOutOfRange").Replace("<br>", Environment.NewLine), Me.lblMAC2.Text.Replace("&", String.Empty).Replace(":", String.Empty)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.tctNICs.SelectTab(1)
                        Me.txtMacAddress2.Focus()
                        Return False
                    End If

                End If
            End If
        End If

        ' Same validation and normalization for NIC 3, which lives on tab index 2.
        If Me.chkMACAddress3.Checked AndAlso (Not String.IsNullOrEmpty(Me.txtMacAddress3.Text)) Then
            If Not CValidate.IsMacAddress(Me.txtMacAddress3.Text) Then
                MessageBox.Show(String.Format(m_Strings.GetString("Message.WrongMacAddress"), Me.lblMAC3.Text.Replace("&", String.Empty).Replace(":", String.Empty)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.tctNICs.SelectTab(2)
                Me.txtMacAddress3.Focus()
                Return False
            Else
                Me.txtMacAddress3.Text = Me.txtMacAddress3.Text.Replace("-", ":")

                If Me.txtMacAddress3.Text.IndexOf(":") < 0 Then
                    If Me.txtMacAddress3.Text.Length = 12 Then
                        Dim bytText(5) As String
                        bytText(0) = Me.txtMacAddress3.Text.Substring(0, 2)
                        bytText(1) = Me.txtMacAddress3.Text.Substring(2, 2)
                        bytText(2) = Me.txtMacAddress3.Text.Substring(4, 2)
                        bytText(3) = Me.txtMacAddress3.Text.Substring(6, 2)
                        bytText(4) = Me.txtMacAddress3.Text.Substring(8, 2)
                        bytText(5) = Me.txtMacAddress3.Text.Substring(10, 2)
                        Me.txtMacAddress3.Text = String.Join(":", bytText)
                    End If
                End If

                Dim bm As Long = Long.Parse(Me.txtMacAddress3.Text.Replace(":", String.Empty), Globalization.NumberStyles.HexNumber)
                If m_VEType <> VirtualEnvironmentType.HyperV AndAlso CInt(m_VEVersion) < CInt(VirtualEnvironmentVersion.VMWare_vSphere6) Then
                    If bm < 345040224256 OrElse bm > 345044418559 Then
                        MessageBox.Show(String.Format(m_Strings.GetString("Message.MACAddressOutOfRange").Replace("<br>", Environment.NewLine), Me.lblMAC3.Text.Replace("&", String.Empty).Replace(":", String.Empty)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.tctNICs.SelectTab(2)
                        Me.txtMacAddress3.Focus()
                        Return False
                    End If

                End If
            End If
        End If

        ' Same validation and normalization for NIC 4, which lives on tab index 3.
        If Me.chkMACAddress4.Checked AndAlso (Not String.IsNullOrEmpty(Me.txtMacAddress4.Text)) Then
            If Not CValidate.IsMacAddress(Me.txtMacAddress4.Text) Then
                MessageBox.Show(String.Format(m_Strings.GetString("Message.WrongMacAddress"), Me.lblMAC4.Text.Replace("&", String.Empty).Replace(":", String.Empty)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.tctNICs.SelectTab(3)
                Me.txtMacAddress4.Focus()
                Return False
            Else
                Me.txtMacAddress4.Text = Me.txtMacAddress4.Text.Replace("-", ":")

                If Me.txtMacAddress4.Text.IndexOf(":") < 0 Then
                    If Me.txtMacAddress4.Text.Length = 12 Then
                        Dim bytText(5) As String
                        bytText(0) = Me.txtMacAddress4.Text.Substring(0, 2)
                        bytText(1) = Me.txtMacAddress4.Text.Substring(2, 2)
                        bytText(2) = Me.txtMacAddress4.Text.Substring(4, 2)
                        bytText(3) = Me.txtMacAddress4.Text.Substring(6, 2)
                        bytText(4) = Me.txtMacAddress4.Text.Substring(8, 2)
                        bytText(5) = Me.txtMacAddress4.Text.Substring(10, 2)
                        Me.txtMacAddress4.Text = String.Join(":", bytText)
                    End If
                End If

                Dim bm As Long = Long.Parse(Me.txtMacAddress4.Text.Replace(":", String.Empty), Globalization.NumberStyles.HexNumber)
                If m_VEType <> VirtualEnvironmentType.HyperV AndAlso CInt(m_VEVersion) < CInt(VirtualEnvironmentVersion.VMWare_vSphere6) Then
                    If bm < 345040224256 OrElse bm > 345044418559 Then
                        MessageBox.Show(String.Format(m_Strings.GetString("Message.MACAddressOutOfRange").Replace("<br>", Environment.NewLine), Me.lblMAC4.Text.Replace("&", String.Empty).Replace(":", String.Empty)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.tctNICs.SelectTab(3)
                        Me.txtMacAddress4.Focus()
                        Return False
                    End If

                End If
            End If
        End If


        ' Reached only when every ticked, non-empty MAC box is valid, or when no box needed
        ' checking.
        Return True
    End Function

    ''' <summary>
    ''' Brings the top window forward, preferring the owner of the parent form. It then rebuilds the
    ''' network lists before the Next button is enabled.
    ''' </summary>
    Public Sub UserControlActivated() Implements Wizard.IWizardUserControlActivated.UserControlActivated
        If Me.ParentForm.Owner IsNot Nothing Then
            Me.ParentForm.Owner.Activate()
        Else
            Me.ParentForm.Activate()
        End If

        'then set up networks and the adapter list for these networks
        SetNetworks()

        'Enable/disable buttons as needed
        If Me.Parent IsNot Nothing Then
            ' The wizard form is cached on the first activation. The page is assumed to sit three
            ' parents below a DialogWizardTemplate, and CType throws if that ancestor is another
            ' type.
            If m_WizardForm Is Nothing Then
                m_WizardForm = CType(Me.Parent.Parent.Parent, vCCCommonLib.Dialogs.DialogWizardTemplate)
            End If
        End If

        ' With no parent on the first call, nothing is cached and Next is left as it was.
        If m_WizardForm Is Nothing Then Exit Sub
        m_WizardForm.buttonNext.Enabled = True
    End Sub

    ''' <summary>
    ''' The create path never falls back to source networks, so a count of 0 yields Nothing.
    ''' </summary>
    Public Function GetAdapterList() As SortedList(Of Integer, NetworkAdapterOptions)
        Return GetAdapterList(False)
    End Function
    Public Function GetAdapterList(ByVal useSourceMachineNetworks As Boolean) As SortedList(Of Integer, NetworkAdapterOptions)
        ' Reads the Key of the selected count item, not its display text, so a relabelled item 0
        ' still means 0.
        Dim numNICs As Integer = CInt(CType(Me.cboNicCount.Items(Me.cboNicCount.SelectedIndex), KeyValuePair(Of Integer, String)).Key)
        Dim res As New SortedList(Of Integer, NetworkAdapterOptions)

        ' Count 0 returns m_SourceMachineNetworks only when the caller asks for source networks,
        ' and Nothing otherwise. No per-NIC controls are read in this case.
        If numNICs = 0 Then
            If useSourceMachineNetworks Then
                Return m_SourceMachineNetworks
            End If

            Return Nothing
        End If

        Dim adapter1 As NetworkAdapterOptions = GetAdapter(Me.cboNetwork1, Me.cboSubnet1, Me.cboVLanId1, Me.cboAdapter1, chkConnect1, chkWoL1, chkMACAddress1, txtMacAddress1)
        ' Using res.Count as the key gives consecutive keys from 0. Example: a count of 3 yields
        ' keys 0, 1 and 2 for NICs 1 to 3.
        res.Add(res.Count, adapter1)

        If numNICs > 1 Then
            Dim adapter2 As NetworkAdapterOptions = GetAdapter(Me.cboNetwork2, Me.cboSubnet2, Me.cboVLanId2, Me.cboAdapter2, chkConnect2, chkWoL2, chkMACAddress2, txtMacAddress2)
            res.Add(res.Count, adapter2)
        End If

        If numNICs > 2 Then
            Dim adapter3 As NetworkAdapterOptions = GetAdapter(Me.cboNetwork3, Me.cboSubnet3, Me.cboVLanId3, Me.cboAdapter3, chkConnect3, chkWoL3, chkMACAddress3, txtMacAddress3)
            res.Add(res.Count, adapter3)
        End If
        ' The count list tops out at 4, so this equals "more than three".
        If numNICs = 4 Then
            Dim adapter4 As NetworkAdapterOptions = GetAdapter(Me.cboNetwork4, Me.cboSubnet4, Me.cboVLanId4, Me.cboAdapter4, chkConnect4, chkWoL4, chkMACAddress4, txtMacAddress4)
            res.Add(res.Count, adapter4)
        End If

        Return res
    End Function
    ''' <summary>
    ''' Builds one adapter's options from its row of controls. The private VLAN combo is not passed
    ''' in, so the VLAN always comes from vlanIdComboBox.
    ''' </summary>
    Private Function GetAdapter(ByVal networkComboBox As ComboBox, ByVal subnetComboBox As ComboBox, ByVal vlanIdComboBox As ComboBox, ByVal adapterTypeComboBox As ComboBox, ByVal connectCheckBox As CheckBox, ByVal wakeOnLanCheckBox As CheckBox, ByVal manualMACAddressCheckBox As CheckBox, ByVal macAddressTextBox As TextBox) As NetworkAdapterOptions
        Dim res As New NetworkAdapterOptions

        If networkComboBox.SelectedItem IsNot Nothing Then
            ' Works on the result of Copy() rather than on the list item itself, because the
            ' fields below are cleared and replaced.
            Dim network As VEStructureItem = DirectCast(networkComboBox.SelectedItem, VEStructureItem).Copy()
            ' An item whose identifier equals the empty GUID text (compared case-insensitively)
            ' leaves res.Network unset, but the other options are still filled.
            If Not String.Equals(network.Identifier, Guid.Empty.ToString, StringComparison.InvariantCultureIgnoreCase) Then

                ' VEStructureItem is a reference type, so the trimming below also changes what
                ' res.Network holds.
                res.Network = network

                ' Subnet isolation keeps only the chosen subnet. The logical network and full
                ' subnet list are dropped, then Subnets is rebuilt with one entry keyed by the
                ' subnet identifier, holding at most one VLAN.
                If network.NetworkIsolationType = NetworkIsolationTypes.SubnetVLans OrElse network.NetworkIsolationType = NetworkIsolationTypes.SubnetPrivateVLans Then
                    'now we need to add the subnet and vlan id
                    network.LogicalNetwork = Nothing
                    network.Subnets = Nothing

                    ' A disabled or empty subnet combo leaves Subnets as Nothing, and the VLAN
                    ' combo is then not read.
                    If subnetComboBox.Enabled AndAlso subnetComboBox.SelectedItem IsNot Nothing Then
                        Dim subnet As VEStructureItem = DirectCast(subnetComboBox.SelectedItem, VEStructureItem).Copy()

                        network.Subnets = New SortedList(Of String, VEStructureItem)
                        network.Subnets.Add(subnet.Identifier, subnet)

                        ' The subnet was already added by reference, so clearing and refilling its
                        ' VLAN list changes the stored entry.
                        subnet.SubnetVLans = Nothing

                        If vlanIdComboBox.Enabled AndAlso vlanIdComboBox.SelectedItem IsNot Nothing Then
                            Dim vlan As VESubnetVLan = DirectCast(vlanIdComboBox.SelectedItem, VESubnetVLan)

                            subnet.SubnetVLans = New List(Of VESubnetVLan)
                            subnet.SubnetVLans.Add(vlan)
                        End If
                    End If
                ElseIf network.NetworkIsolationType = NetworkIsolationTypes.LogicalNetworkVLans Then
                    ' For logical-network VLANs, a copy of the logical network replaces the
                    ' original, with its subnets and VLANs cleared and only the chosen VLAN added.
                    ' If LogicalNetwork is Nothing, the network is kept without trimming.
                    If network.LogicalNetwork IsNot Nothing Then
                        'now we need to add just the vlanId

                        Dim LogicalNetwork As VEStructureItem = network.LogicalNetwork.Copy()

                        LogicalNetwork.Subnets = Nothing
                        LogicalNetwork.SubnetVLans = Nothing
                        network.LogicalNetwork = LogicalNetwork

                        If vlanIdComboBox.Enabled AndAlso vlanIdComboBox.SelectedItem IsNot Nothing Then
                            Dim vlan As VESubnetVLan = DirectCast(vlanIdComboBox.SelectedItem, VESubnetVLan)

                            LogicalNetwork.SubnetVLans = New List(Of VESubnetVLan)
                            LogicalNetwork.SubnetVLans.Add(vlan)
                        End If
                    End If
                End If
            End If
        End If

        ' The adapter type comes from the Key of the selected item. This depends on the combo
        ' having a selection, which Initialize provides through index 1.
        res.AdapterType = CType(CType(adapterTypeComboBox.Items(adapterTypeComboBox.SelectedIndex), KeyValuePair(Of NetworkControllerTypes, String)).Key, NetworkControllerTypes)

        ' The connect and Wake-on-LAN values are copied only when their check boxes are enabled.
        ' Disabled boxes, as on Hyper-V, leave the option defaults untouched.
        If connectCheckBox.Enabled Then
            res.ConnectAtPowerOn = connectCheckBox.Checked
        End If

        res.UseMACAddress = manualMACAddressCheckBox.Checked

        ' The MAC text is copied as it stands, so ValidateDetails must run first to normalize it.
        ' With the manual option off, MACAddress is left unset.
        If res.UseMACAddress Then
            res.MACAddress = macAddressTextBox.Text
        End If

        If wakeOnLanCheckBox.Enabled Then
            res.WakeOnLanEnabled = wakeOnLanCheckBox.Checked
        End If


        Return res
    End Function

    ''' <summary>
    ''' The create path always turns off the default network controller, clears any existing list,
    ''' then assigns a fresh one. A count of 0 leaves Networks as Nothing.
    ''' </summary>
    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties

        With PropertiesClass
            .UseDefaultNetworkController = False

            If .Networks IsNot Nothing Then
                .Networks.Clear()
            End If

            .Networks = GetAdapterList()
        End With
    End Sub

    ''' <summary>
    ''' The clone path clears the old list and records whether the source networks are reused. With
    ''' count 0 it assigns m_SourceMachineNetworks as Networks.
    ''' </summary>
    Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties

        With PropertiesClass
            If .Networks IsNot Nothing Then
                .Networks.Clear()
            End If

            'determine if we are to use the netwroks from the source machine
            Dim useSourceMachineNetworks As Boolean
            ' This tests SelectedIndex while GetAdapterList tests the item Key. Both agree because
            ' item 0 is the only one with key 0.
            If Me.cboNicCount.SelectedIndex = 0 Then
                useSourceMachineNetworks = True
            Else
                useSourceMachineNetworks = False
            End If
            .UseSameNetworksAsSource = useSourceMachineNetworks
            .Networks = GetAdapterList(useSourceMachineNetworks)
        End With

    End Sub

#End Region


#End Region

End Class
End Namespace
