' Loads settings into a wizard page for up to four virtual network adapters, each held in a fixed
' set of controls: a network combo, an adapter-type combo, connect and wake-on-LAN check boxes,
' and a MAC check box with its text box. SetDefaults must run first, because it fills the four
' adapter-type combos and records the recommended index that the reset branches of the other
' setters fall back to. SetCloneProperties copies a source machine's adapters into the slots, and
' SetProperties loads saved creation properties. Both choose the adapter count through
' cboNicCount, whose change handler enables only the matching NIC tabs. The MAC check box handlers
' keep each text box's enabled state in step with its box, except in create mode.
Imports prileno.vCCCloud
Imports System.ComponentModel
Imports prileno.Exceptions
Imports prileno.Interfaces
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Basic
Imports prileno.vCCAPI.FlexGrid
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCPointerAPI
Imports prileno.vWin.Common
Imports prileno.vWin.Common.Logging
Imports prileno.vVE.Logic
Imports prileno.vVE.Common

Namespace Controls.WizardControls
    Partial Public Class NetworkPage
        Inherits System.Windows.Forms.UserControl
        Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage, IVECreateViaCloneWizardPage

#Region "IVECreateViaCloneWizardPage Implementation"
        ''' <summary>
        ''' Slots are filled by position in the key collection: key 0 feeds slot 1, key 1 feeds slot
        ''' 2, and so on. A source with two networks therefore fills slots 1 and 2 and resets slots
        ''' 3 and 4 to defaults. Each filled slot picks its network by matching Identifier, and its
        ''' adapter type by matching the enum key against the items SetDefaults loaded. When nothing
        ''' matches, the combo keeps what it showed before. A Nothing argument or an empty network
        ''' collection resets all four slots.
        ''' </summary>
        Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
            'Remember the macs of the source machine
            If PropertiesClass IsNot Nothing AndAlso PropertiesClass.Networks IsNot Nothing AndAlso PropertiesClass.Networks.Count <> 0 Then
                ' Kept for other members of the page; the reset branch below clears it to Nothing
                ' so an earlier clone source does not linger.
                m_SourceMachineNetworks = PropertiesClass.Networks
                If PropertiesClass.Networks.Keys.Count >= 1 Then

                    'Network 1 only
                    Dim NetworkAdapter As NetworkAdapterOptions = PropertiesClass.Networks(PropertiesClass.Networks.Keys(0))

                    'Set the network
                    If NetworkAdapter.Network IsNot Nothing Then
                        ' The Tag keeps the source's network object even when no list item has the
                        ' same Identifier; in that case the combo's selection is left as it was.
                        cboNetwork1.Tag = NetworkAdapter.Network
                        ' Linear search that stops at the first item with a matching Identifier,
                        ' so duplicate identifiers resolve to the earliest item in the list.
                        For Each networkItem As VEStructureItem In cboNetwork1.Items
                            If networkItem.Identifier = NetworkAdapter.Network.Identifier Then
                                cboNetwork1.SelectedItem = networkItem
                                Exit For
                            End If
                        Next
                    Else
                        ' With no network on the source adapter, the slot falls back to the first
                        ' listed network. The Count check is needed because setting SelectedIndex
                        ' 0 on an empty combo throws.
                        cboNetwork1.Tag = Nothing
                        If cboNetwork1.Items.Count > 0 Then
                            cboNetwork1.SelectedIndex = 0
                        End If
                    End If

                    'Set the adapter type
                    For Each Controller As KeyValuePair(Of NetworkControllerTypes, String) In cboAdapter1.Items
                        ' The items are the key/value pairs built by SetDefaults, so the enum key
                        ' is compared rather than the display text; if SetDefaults has not run,
                        ' nothing matches.
                        If Controller.Key = NetworkAdapter.AdapterType Then
                            cboAdapter1.SelectedItem = Controller
                            Exit For
                        End If
                    Next

                    'Set wake and connect for HyperV
                    If m_VEType <> VirtualEnvironmentType.HyperV Then
                        ' Connect-at-power-on and wake-on-LAN are copied only for environments
                        ' other than HyperV; under HyperV both check boxes keep their prior state.
                        chkConnect1.Checked = NetworkAdapter.ConnectAtPowerOn
                        chkWoL1.Checked = NetworkAdapter.WakeOnLanEnabled
                    End If

                    'Set the mac information
                    chkMACAddress1.Checked = NetworkAdapter.UseMACAddress
                    ' Setting Checked in code does not raise the Click handlers below, so the text
                    ' box's enabled state is set here directly.
                    txtMacAddress1.Enabled = NetworkAdapter.UseMACAddress
                    ' The text is replaced when the source has a MAC or when MAC use is on. With
                    ' MAC use on but no address, the box is emptied; with both off, the prior text
                    ' stays.
                    If Not String.IsNullOrEmpty(NetworkAdapter.MACAddress) OrElse NetworkAdapter.UseMACAddress Then _
                        txtMacAddress1.Text = NetworkAdapter.MACAddress
                End If

                ' Slots 2 to 4 repeat the slot 1 logic with their own controls; when the source
                ' has fewer adapters, the Else branch resets that slot instead.
                If PropertiesClass.Networks.Keys.Count >= 2 Then

                    'Network 2
                    Dim NetworkAdapter As NetworkAdapterOptions = PropertiesClass.Networks(PropertiesClass.Networks.Keys(1))

                    'Set the network
                    If NetworkAdapter.Network IsNot Nothing Then
                        cboNetwork2.Tag = NetworkAdapter.Network
                        For Each networkItem As VEStructureItem In cboNetwork2.Items
                            If networkItem.Identifier = NetworkAdapter.Network.Identifier Then
                                cboNetwork2.SelectedItem = networkItem
                                Exit For
                            End If
                        Next
                    Else
                        cboNetwork2.Tag = Nothing
                        If cboNetwork2.Items.Count > 0 Then
                            cboNetwork2.SelectedIndex = 0
                        End If
                    End If

                    'Set the adapter type
                    For Each Controller As KeyValuePair(Of NetworkControllerTypes, String) In cboAdapter2.Items
                        If Controller.Key = NetworkAdapter.AdapterType Then
                            cboAdapter2.SelectedItem = Controller
                            Exit For
                        End If
                    Next

                    'Set wake and connect for HyperV
                    If m_VEType <> VirtualEnvironmentType.HyperV Then
                        chkConnect2.Checked = NetworkAdapter.ConnectAtPowerOn
                        chkWoL2.Checked = NetworkAdapter.WakeOnLanEnabled
                    End If

                    'Set the mac information
                    chkMACAddress2.Checked = NetworkAdapter.UseMACAddress
                    txtMacAddress2.Enabled = NetworkAdapter.UseMACAddress
                    If Not String.IsNullOrEmpty(NetworkAdapter.MACAddress) OrElse NetworkAdapter.UseMACAddress Then _
                        txtMacAddress2.Text = NetworkAdapter.MACAddress
                Else
                    ' Resetting clears values left by an earlier call with more adapters: a
                    ' four-adapter source followed by a two-adapter one leaves slots 3 and 4 at
                    ' defaults rather than at the first source's values.
                    cboNetwork2.Tag = Nothing
                    If cboNetwork2.Items.Count > 0 Then
                        cboNetwork2.SelectedIndex = 0
                    End If
                    ' Reset values are the first network, unchecked boxes, empty MAC text and the
                    ' recommended adapter type.
                    chkConnect2.Checked = False
                    chkMACAddress2.Checked = False
                    txtMacAddress2.ResetText()
                    chkWoL2.Checked = False
                    ' m_RecommendedEternetControllerIndex comes from SetDefaults. The Count check
                    ' skips the assignment when the combo holds too few items, for example before
                    ' SetDefaults has filled it.
                    If cboAdapter2.Items.Count > m_RecommendedEternetControllerIndex Then
                        cboAdapter2.SelectedIndex = m_RecommendedEternetControllerIndex
                    End If
                End If

                If PropertiesClass.Networks.Keys.Count >= 3 Then

                    'Network 3
                    Dim NetworkAdapter As NetworkAdapterOptions = PropertiesClass.Networks(PropertiesClass.Networks.Keys(2))

                    'Set the network
                    If NetworkAdapter.Network IsNot Nothing Then
                        cboNetwork3.Tag = NetworkAdapter.Network
                        For Each networkItem As VEStructureItem In cboNetwork3.Items
                            If networkItem.Identifier = NetworkAdapter.Network.Identifier Then
                                cboNetwork3.SelectedItem = networkItem
                                Exit For
                            End If
                        Next
                    Else
                        cboNetwork3.Tag = Nothing
                        If cboNetwork3.Items.Count > 0 Then
                            cboNetwork3.SelectedIndex = 0
                        End If
                    End If

                    'Set the adapter type
                    For Each Controller As KeyValuePair(Of NetworkControllerTypes, String) In cboAdapter3.Items
                        If Controller.Key = NetworkAdapter.AdapterType Then
                            cboAdapter3.SelectedItem = Controller
                            Exit For
                        End If
                    Next

                    'Set wake and connect for HyperV
                    If m_VEType <> VirtualEnvironmentType.HyperV Then
                        chkConnect3.Checked = NetworkAdapter.ConnectAtPowerOn
                        chkWoL3.Checked = NetworkAdapter.WakeOnLanEnabled
                    End If

                    'Set the mac information
                    chkMACAddress3.Checked = NetworkAdapter.UseMACAddress
                    txtMacAddress3.Enabled = NetworkAdapter.UseMACAddress
                    If Not String.IsNullOrEmpty(NetworkAdapter.MACAddress) OrElse NetworkAdapter.UseMACAddress Then _
                        txtMacAddress3.Text = NetworkAdapter.MACAddress
                Else
                    cboNetwork3.Tag = Nothing
                    If cboNetwork3.Items.Count > 0 Then
                        cboNetwork3.SelectedIndex = 0
                    End If
                    chkConnect3.Checked = False
                    chkMACAddress3.Checked = False
                    txtMacAddress3.ResetText()
                    chkWoL3.Checked = False
                    If cboAdapter3.Items.Count > m_RecommendedEternetControllerIndex Then
                        cboAdapter3.SelectedIndex = m_RecommendedEternetControllerIndex
                    End If
                End If

                If PropertiesClass.Networks.Keys.Count >= 4 Then

                    'Network 4
                    Dim NetworkAdapter As NetworkAdapterOptions = PropertiesClass.Networks(PropertiesClass.Networks.Keys(3))

                    'Set the network
                    If NetworkAdapter.Network IsNot Nothing Then
                        cboNetwork4.Tag = NetworkAdapter.Network
                        For Each networkItem As VEStructureItem In cboNetwork4.Items
                            If networkItem.Identifier = NetworkAdapter.Network.Identifier Then
                                cboNetwork4.SelectedItem = networkItem
                                Exit For
                            End If
                        Next
                    Else
                        cboNetwork4.Tag = Nothing
                        If cboNetwork4.Items.Count > 0 Then
                            cboNetwork4.SelectedIndex = 0
                        End If
                    End If

                    'Set the adapter type
                    For Each Controller As KeyValuePair(Of NetworkControllerTypes, String) In cboAdapter4.Items
                        If Controller.Key = NetworkAdapter.AdapterType Then
                            cboAdapter4.SelectedItem = Controller
                            Exit For
                        End If
                    Next

                    'Set wake and connect for HyperV
                    If m_VEType <> VirtualEnvironmentType.HyperV Then
                        chkConnect4.Checked = NetworkAdapter.ConnectAtPowerOn
                        chkWoL4.Checked = NetworkAdapter.WakeOnLanEnabled
                    End If

                    'Set the mac information
                    chkMACAddress4.Checked = NetworkAdapter.UseMACAddress
                    txtMacAddress4.Enabled = NetworkAdapter.UseMACAddress
                    If Not String.IsNullOrEmpty(NetworkAdapter.MACAddress) OrElse NetworkAdapter.UseMACAddress Then _
                        txtMacAddress4.Text = NetworkAdapter.MACAddress
                Else
                    cboNetwork4.Tag = Nothing
                    If cboNetwork4.Items.Count > 0 Then
                        cboNetwork4.SelectedIndex = 0
                    End If
                    chkConnect4.Checked = False
                    chkMACAddress4.Checked = False
                    txtMacAddress4.ResetText()
                    chkWoL4.Checked = False
                    If cboAdapter4.Items.Count > m_RecommendedEternetControllerIndex Then
                        cboAdapter4.SelectedIndex = m_RecommendedEternetControllerIndex
                    End If
                End If

                ' Index 0 of cboNicCount is chosen when the clone keeps the source's networks; its
                ' change handler then disables the NIC tabs.
                If PropertiesClass.UseSameNetworksAsSource Then
                    cboNicCount.SelectedIndex = 0
                Else
                    ' Otherwise the adapter count becomes the index, clamped to the last item.
                    ' With 6 networks and 5 items, Math.Min(6, 4) gives index 4.
                    cboNicCount.SelectedIndex = Math.Min(PropertiesClass.Networks.Count, cboNicCount.Items.Count - 1)
                End If
            Else
                ' With no usable source networks, any earlier source is dropped and defaults are
                ' restored in all four slots, including slot 1, which the branches above never
                ' reset.
                m_SourceMachineNetworks = Nothing
                cboNicCount.SelectedIndex = 0
                cboNetwork1.Tag = Nothing
                If cboNetwork1.Items.Count > 0 Then
                    cboNetwork1.SelectedIndex = 0
                End If
                chkConnect1.Checked = False
                chkMACAddress1.Checked = False
                txtMacAddress1.ResetText()
                chkWoL1.Checked = False
                ' Slot 1 gets the recommended adapter type only when the combo has enough items;
                ' otherwise its previous selection stays.
                If cboAdapter1.Items.Count > m_RecommendedEternetControllerIndex Then
                    cboAdapter1.SelectedIndex = m_RecommendedEternetControllerIndex
                End If
                ' Slots 2 to 4 are reset with the same values as slot 1.
                cboNetwork2.Tag = Nothing
                If cboNetwork2.Items.Count > 0 Then
                    cboNetwork2.SelectedIndex = 0
                End If
                chkConnect2.Checked = False
                chkMACAddress2.Checked = False
                txtMacAddress2.ResetText()
                chkWoL2.Checked = False
                If cboAdapter2.Items.Count > m_RecommendedEternetControllerIndex Then
                    cboAdapter2.SelectedIndex = m_RecommendedEternetControllerIndex
                End If
                cboNetwork3.Tag = Nothing
                If cboNetwork3.Items.Count > 0 Then
                    cboNetwork3.SelectedIndex = 0
                End If
                chkConnect3.Checked = False
                chkMACAddress3.Checked = False
                txtMacAddress3.ResetText()
                chkWoL3.Checked = False
                If cboAdapter3.Items.Count > m_RecommendedEternetControllerIndex Then
                    cboAdapter3.SelectedIndex = m_RecommendedEternetControllerIndex
                End If
                cboNetwork4.Tag = Nothing
                If cboNetwork4.Items.Count > 0 Then
                    cboNetwork4.SelectedIndex = 0
                End If
                chkConnect4.Checked = False
                chkMACAddress4.Checked = False
                txtMacAddress4.ResetText()
                chkWoL4.Checked = False
                If cboAdapter4.Items.Count > m_RecommendedEternetControllerIndex Then
                    cboAdapter4.SelectedIndex = m_RecommendedEternetControllerIndex
                End If
            End If

        End Sub
#End Region

#Region "IVECreateWizardPage Implementation"
        ''' <summary>
        ''' Loads creation properties into the page. A Nothing argument selects NIC count index 1
        ''' and the first network in each combo. Otherwise the adapter count becomes the cboNicCount
        ''' index, and each adapter, in the collection's enumeration order, fills the next slot.
        ''' </summary>
        Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
            If PropertiesClass Is Nothing Then
                'If no properties class is found, we default to 1 NIC
                cboNicCount.SelectedIndex = 1
                ' The Count checks avoid setting index 0 on an empty network combo, which would
                ' throw.
                If cboNetwork1.Items.Count > 0 Then
                    cboNetwork1.SelectedIndex = 0
                End If
                If cboNetwork2.Items.Count > 0 Then
                    cboNetwork2.SelectedIndex = 0
                End If
                If cboNetwork3.Items.Count > 0 Then
                    cboNetwork3.SelectedIndex = 0
                End If
                If cboNetwork4.Items.Count > 0 Then
                    cboNetwork4.SelectedIndex = 0
                End If
                ' Connect defaults to on in all four slots, while wake-on-LAN and the adapter
                ' types keep whatever SetDefaults or earlier calls left.
                chkConnect1.Checked = True
                chkConnect2.Checked = True
                chkConnect3.Checked = True
                chkConnect4.Checked = True
                chkMACAddress1.Checked = False
                chkMACAddress2.Checked = False
                chkMACAddress3.Checked = False
                chkMACAddress4.Checked = False
                ' Disabled explicitly because assigning Checked in code does not run the Click
                ' handlers that normally keep the text box in step.
                txtMacAddress1.Enabled = False
                txtMacAddress1.Text = String.Empty
                txtMacAddress2.Enabled = False
                txtMacAddress2.Text = String.Empty
                txtMacAddress3.Enabled = False
                txtMacAddress3.Text = String.Empty
                txtMacAddress4.Enabled = False
                txtMacAddress4.Text = String.Empty
            Else
                'If the properties class is there, we set its property values
                If PropertiesClass.Networks Is Nothing Then
                    ' A missing adapter collection maps to index 0, the same index that disables
                    ' every NIC tab.
                    cboNicCount.SelectedIndex = 0
                Else
                    ' The count doubles as the combo index, so two adapters select index 2.
                    ' Changing SelectedIndex raises cboNicCount_SelectedIndexChanged, which
                    ' enables the tabs for the chosen count.
                    cboNicCount.SelectedIndex = PropertiesClass.Networks.Count
                    ' Counts adapters as they are enumerated so the Select Case can route the
                    ' first to slot 1, the second to slot 2, and so on. A fifth or later adapter
                    ' matches no Case and is ignored.
                    Dim NetworkAdapterCount As Integer = 0
                    For Each cVENetwork As NetworkAdapterOptions In PropertiesClass.Networks.Values
                        NetworkAdapterCount += 1
                        Select Case NetworkAdapterCount
                            Case 1
                                ' Each saved adapter must carry a network, since its Identifier is
                                ' read directly to find the matching item; the Tag keeps the
                                ' object even if no item matches.
                                cboNetwork1.Tag = cVENetwork.Network
                                For Each networkItem As VEStructureItem In cboNetwork1.Items
                                    If networkItem.Identifier = cVENetwork.Network.Identifier Then
                                        cboNetwork1.SelectedItem = networkItem
                                        Exit For
                                    End If
                                Next
                                For Each Controller As KeyValuePair(Of NetworkControllerTypes, String) In cboAdapter1.Items
                                    If Controller.Key = cVENetwork.AdapterType Then
                                        cboAdapter1.SelectedItem = Controller
                                        Exit For
                                    End If
                                Next
                                ' Same HyperV rule as the clone path: the two check boxes are
                                ' copied only for other environment types.
                                If m_VEType <> VirtualEnvironmentType.HyperV Then
                                    chkConnect1.Checked = cVENetwork.ConnectAtPowerOn
                                    chkWoL1.Checked = cVENetwork.WakeOnLanEnabled
                                End If
                                chkMACAddress1.Checked = cVENetwork.UseMACAddress
                                txtMacAddress1.Enabled = cVENetwork.UseMACAddress
                                ' Here the MAC text is replaced only when an address is present,
                                ' so an empty saved address leaves the box's previous text.
                                If Not String.IsNullOrEmpty(cVENetwork.MACAddress) Then
                                    txtMacAddress1.Text = cVENetwork.MACAddress
                                End If
                            Case 2
                                cboNetwork2.Tag = cVENetwork.Network
                                For Each networkItem As VEStructureItem In cboNetwork2.Items
                                    If networkItem.Identifier = cVENetwork.Network.Identifier Then
                                        cboNetwork2.SelectedItem = networkItem
                                        Exit For
                                    End If
                                Next
                                For Each Controller As KeyValuePair(Of NetworkControllerTypes, String) In cboAdapter2.Items
                                    If Controller.Key = cVENetwork.AdapterType Then
                                        cboAdapter2.SelectedItem = Controller
                                        Exit For
                                    End If
                                Next
                                If m_VEType <> VirtualEnvironmentType.HyperV Then
                                    chkConnect2.Checked = cVENetwork.ConnectAtPowerOn
                                    chkWoL2.Checked = cVENetwork.WakeOnLanEnabled
                                End If
                                chkMACAddress2.Checked = cVENetwork.UseMACAddress
                                txtMacAddress2.Enabled = cVENetwork.UseMACAddress
                                If Not String.IsNullOrEmpty(cVENetwork.MACAddress) Then
                                    txtMacAddress2.Text = cVENetwork.MACAddress
                                End If
                            Case 3
                                cboNetwork3.Tag = cVENetwork.Network
                                For Each networkItem As VEStructureItem In cboNetwork3.Items
                                    If networkItem.Identifier = cVENetwork.Network.Identifier Then
                                        cboNetwork3.SelectedItem = networkItem
                                        Exit For
                                    End If
                                Next
                                For Each Controller As KeyValuePair(Of NetworkControllerTypes, String) In cboAdapter3.Items
                                    If Controller.Key = cVENetwork.AdapterType Then
                                        cboAdapter3.SelectedItem = Controller
                                        Exit For
                                    End If
                                Next
                                If m_VEType <> VirtualEnvironmentType.HyperV Then
                                    chkConnect3.Checked = cVENetwork.ConnectAtPowerOn
                                    chkWoL3.Checked = cVENetwork.WakeOnLanEnabled
                                End If
                                chkMACAddress3.Checked = cVENetwork.UseMACAddress
                                txtMacAddress3.Enabled = cVENetwork.UseMACAddress
                                If Not String.IsNullOrEmpty(cVENetwork.MACAddress) Then
                                    txtMacAddress3.Text = cVENetwork.MACAddress
                                End If
                            Case 4
                                cboNetwork4.Tag = cVENetwork.Network
                                For Each networkItem As VEStructureItem In cboNetwork4.Items
                                    If networkItem.Identifier = cVENetwork.Network.Identifier Then
                                        cboNetwork4.SelectedItem = networkItem
                                        Exit For
                                    End If
                                Next
                                For Each Controller As KeyValuePair(Of NetworkControllerTypes, String) In cboAdapter4.Items
                                    If Controller.Key = cVENetwork.AdapterType Then
                                        cboAdapter4.SelectedItem = Controller
                                        Exit For
                                    End If
                                Next
                                If m_VEType <> VirtualEnvironmentType.HyperV Then
                                    chkConnect4.Checked = cVENetwork.ConnectAtPowerOn
                                    chkWoL4.Checked = cVENetwork.WakeOnLanEnabled
                                End If
                                chkMACAddress4.Checked = cVENetwork.UseMACAddress
                                txtMacAddress4.Enabled = cVENetwork.UseMACAddress
                                If Not String.IsNullOrEmpty(cVENetwork.MACAddress) Then
                                    txtMacAddress4.Text = cVENetwork.MACAddress
                                End If
                        End Select
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the adapter-type list from the supported controllers and loads the same array
        ''' into all four adapter combos. Every combo therefore shares one order, and
        ''' m_RecommendedEternetControllerIndex points at the same type in each. Each entry pairs
        ''' the enum value with a display string from m_Strings; the combos show Value and carry
        ''' Key.
        ''' </summary>
        Public Sub SetDefaults(ByVal recommendedEthernetController As NetworkControllerTypes, ByVal supportedEthernetControllers As List(Of NetworkControllerTypes))
            'since we are setting defaults, load up the reasonable defaults...
            Dim Index As Integer = 0
            ' Falls back to index 0 when the recommended controller is not in the supported list.
            ' For example, supported {E1000, VMXNET3} with VMXNET3 recommended gives index 1,
            ' while recommending Flexible gives 0.
            m_RecommendedEternetControllerIndex = Index
            ' One slot per supported controller, filled at the same position, so the list's order
            ' decides the display order.
            Dim NetworkControllers(supportedEthernetControllers.Count - 1) As Object
            For ControllerIndex As Integer = 0 To supportedEthernetControllers.Count - 1
                Dim Controller As NetworkControllerTypes = supportedEthernetControllers(ControllerIndex)
                ' If the recommended type appears more than once, the last occurrence wins.
                If Controller = recommendedEthernetController Then
                    Index = ControllerIndex
                    m_RecommendedEternetControllerIndex = ControllerIndex
                End If
                Select Case Controller
                    Case NetworkControllerTypes.E1000
                        ' The enum member's name is used as the resource key for its display
                        ' string.
                        NetworkControllers(ControllerIndex) = New KeyValuePair(Of NetworkControllerTypes, String)(Controller, m_Strings.GetString("E1000"))
                    Case NetworkControllerTypes.E1000e
                        NetworkControllers(ControllerIndex) = New KeyValuePair(Of NetworkControllerTypes, String)(Controller, m_Strings.GetString("E1000e"))
                    Case NetworkControllerTypes.VMXNET
                        NetworkControllers(ControllerIndex) = New KeyValuePair(Of NetworkControllerTypes, String)(Controller, m_Strings.GetString("VMXNET"))
                    Case NetworkControllerTypes.VMXNET2
                        NetworkControllers(ControllerIndex) = New KeyValuePair(Of NetworkControllerTypes, String)(Controller, m_Strings.GetString("VMXNET2"))
                    Case NetworkControllerTypes.VMXNET3
                        NetworkControllers(ControllerIndex) = New KeyValuePair(Of NetworkControllerTypes, String)(Controller, m_Strings.GetString("VMXNET3"))
                    Case NetworkControllerTypes.Flexible
                        NetworkControllers(ControllerIndex) = New KeyValuePair(Of NetworkControllerTypes, String)(Controller, m_Strings.GetString("Flexible"))
                    Case NetworkControllerTypes.HyperV
                        NetworkControllers(ControllerIndex) = New KeyValuePair(Of NetworkControllerTypes, String)(Controller, m_Strings.GetString("HyperV"))
                    Case NetworkControllerTypes.HyperVLegacy
                        NetworkControllers(ControllerIndex) = New KeyValuePair(Of NetworkControllerTypes, String)(Controller, m_Strings.GetString("HyperVLegacy"))
                End Select
            Next

            ' Clearing first makes repeated calls replace the list rather than append to it.
            cboAdapter1.Items.Clear()
            cboAdapter1.ResetText()
            cboAdapter1.Items.AddRange(NetworkControllers)
            ' Display text comes from each pair's Value, while Key holds the enum value that the
            ' setters compare against.
            cboAdapter1.DisplayMember = "Value"
            cboAdapter1.ValueMember = "Key"
            ' Widened after the items are added, because the width is measured from them.
            SetComboBoxDropDownWidth(cboAdapter1)
            ' Every adapter combo starts on the recommended type.
            cboAdapter1.SelectedIndex = Index

            cboAdapter2.Items.Clear()
            cboAdapter2.ResetText()
            cboAdapter2.Items.AddRange(NetworkControllers)
            cboAdapter2.DisplayMember = "Value"
            cboAdapter2.ValueMember = "Key"
            SetComboBoxDropDownWidth(cboAdapter2)
            cboAdapter2.SelectedIndex = Index

            cboAdapter3.Items.Clear()
            cboAdapter3.ResetText()
            cboAdapter3.Items.AddRange(NetworkControllers)
            cboAdapter3.DisplayMember = "Value"
            cboAdapter3.ValueMember = "Key"
            SetComboBoxDropDownWidth(cboAdapter3)
            cboAdapter3.SelectedIndex = Index

            cboAdapter4.Items.Clear()
            cboAdapter4.ResetText()
            cboAdapter4.Items.AddRange(NetworkControllers)
            cboAdapter4.DisplayMember = "Value"
            cboAdapter4.ValueMember = "Key"
            SetComboBoxDropDownWidth(cboAdapter4)
            cboAdapter4.SelectedIndex = Index
        End Sub

        ''' <summary>
        ''' Stores the flag in m_bCustom for the page's other members.
        ''' </summary>
        Public Sub SetIsCustomPage(ByVal isCustomPage As Boolean)
            m_bCustom = isCustomPage
        End Sub

        ''' <summary>
        ''' Sets a combo's drop-down width to its widest item text, measured in the combo's font.
        ''' With a 120-pixel combo and a widest entry measuring 150, the list opens 150 pixels wide.
        ''' </summary>
        Private Sub SetComboBoxDropDownWidth(ByVal comboBox As ComboBox)
            ' Starting from the combo's own width means a list of short entries never makes the
            ' drop-down narrower than the control.
            Dim width As Integer = comboBox.Width
            Dim grids As Font = comboBox.Font
            For Each Item As Object In comboBox.Items
                Dim value As String = String.Empty
                ' Network items use DisplayName and adapter pairs use Value, the same text the
                ' combos display; anything else falls back to ToString.
                If TypeOf Item Is VEStructureItem Then
                    value = CType(Item, VEStructureItem).DisplayName
                ElseIf TypeOf Item Is KeyValuePair(Of NetworkControllerTypes, String) Then
                    value = CType(Item, KeyValuePair(Of NetworkControllerTypes, String)).Value
                Else
                    value = Item.ToString()
                End If
                ' TextRenderer.MeasureText gives the pixel size of the string drawn in this font;
                ' only its width is compared.
                Dim newWidth As Integer = TextRenderer.MeasureText(value, grids).Width
                If newWidth > width Then
                    width = newWidth
                End If
            Next Item
            comboBox.DropDownWidth = width
        End Sub
#End Region


        ''' <summary>
        ''' Handles changing the NIC selection combo
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub cboNicCount_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboNicCount.SelectedIndexChanged
            'Select the correct tab and adjust the enabled property of the tabs
            Select Case DirectCast(cboNicCount.Items(cboNicCount.SelectedIndex), KeyValuePair(Of Integer, String)).Key
                ' Branches on the item's integer Key, not on SelectedIndex. Key 0 disables the
                ' tabs and shows the first one; keys 1 to 3 enable that many tabs from the left.
                Case 0
                    tctNICs.SelectedTab = Me.tbNIC1
                    tbNIC1.Enabled = False
                    tbNIC2.Enabled = False
                    tbNIC3.Enabled = False
                    tctNICs.TabPages(3).Enabled = False
                Case 1
                    tctNICs.SelectedTab = Me.tbNIC1
                    tbNIC1.Enabled = True
                    tbNIC2.Enabled = False
                    tbNIC3.Enabled = False
                    tbNIC4.Enabled = False
                Case 2
                    ' If the selected tab is one being disabled (index 2 or 3), the view moves
                    ' back to the first tab so it does not rest on a disabled page.
                    If tctNICs.SelectedIndex > 1 Then
                        tctNICs.SelectedTab = Me.tbNIC1
                    End If
                    tbNIC1.Enabled = True
                    tbNIC2.Enabled = True
                    tbNIC3.Enabled = False
                    tbNIC4.Enabled = False
                Case 3
                    If tctNICs.SelectedIndex > 2 Then
                        tctNICs.SelectedTab = Me.tbNIC1
                    End If
                    tbNIC1.Enabled = True
                    tbNIC2.Enabled = True
                    tbNIC3.Enabled = True
                    tbNIC4.Enabled = False
                ' With all four tabs enabled, the current tab stays selected.
                Case 4
                    tbNIC1.Enabled = True
                    tbNIC2.Enabled = True
                    tbNIC3.Enabled = True
                    tbNIC4.Enabled = True
            End Select

        End Sub

        ''' <summary>
        ''' Highlights the combo's text whenever one of the page's combos gains focus, so typing
        ''' replaces it.
        ''' </summary>
        Private Sub ComboBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboNicCount.Enter, cboAdapter1.Enter, cboAdapter2.Enter, cboNetwork2.Enter, cboAdapter3.Enter, cboNetwork3.Enter, cboAdapter4.Enter, cboNetwork4.Enter, cboNetwork1.Enter
            CType(sender, ComboBox).SelectAll()
        End Sub

        ''' <summary>
        ''' The CheckBox toggles Checked before raising Click, so the text box follows the new
        ''' state.
        ''' </summary>
        Private Sub chkMACAddress1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMACAddress1.Click
            ' When m_IsCreate is True, the box's Checked still toggles, but the text box keeps its
            ' current enabled state.
            If m_IsCreate Then
                Exit Sub
            End If

            'toggle the textbox
            txtMacAddress1.Enabled = chkMACAddress1.Checked

        End Sub

        ''' <summary>
        ''' Same as the slot 1 handler, for slot 2's check box and text box.
        ''' </summary>
        Private Sub chkMACAddress2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMACAddress2.Click
            If m_IsCreate Then
                Exit Sub
            End If

            'toggle the textbox
            txtMacAddress2.Enabled = chkMACAddress2.Checked

        End Sub

        ''' <summary>
        ''' Same as the slot 1 handler, for slot 3's check box and text box.
        ''' </summary>
        Private Sub chkMACAddress3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMACAddress3.Click
            If m_IsCreate Then
                Exit Sub
            End If

            'toggle the textbox
            txtMacAddress3.Enabled = chkMACAddress3.Checked

        End Sub

        ''' <summary>
        ''' Same as the slot 1 handler, for slot 4's check box and text box.
        ''' </summary>
        Private Sub chkMACAddress4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMACAddress4.Click
            If m_IsCreate Then
                Exit Sub
            End If

            'toggle the textbox
            txtMacAddress4.Enabled = chkMACAddress4.Checked

        End Sub

    End Class
End Namespace
