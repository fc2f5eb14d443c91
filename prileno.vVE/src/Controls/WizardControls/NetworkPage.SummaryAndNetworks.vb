' Turns the wizard's network settings into summary lines and fills the four NIC network lists from
' the host chosen on the location page. GetSummitInfos reads the current combo, check box and text
' box state and adds "caption|value" strings to the caller's queue, with "|" pairs as separators
' between blocks. SetNetworks reloads the four network lists only when the host identifier
' changes. For each NIC it then calls SelectNetworkFromTag, which reselects the network, subnet
' and VLAN held in that combo's Tag and falls back to the first item when they are missing.
' SetAdapter copies adapter MAC addresses into the MAC text boxes.
Imports prileno.vCCAPI.Controls
Imports prileno.WinCommonLib.Networking
Imports prileno.vCCAPI.Data
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCAPI.Resources

Namespace Controls.WizardControls
Partial Public Class NetworkPage
    Inherits System.Windows.Forms.UserControl
    Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage, IVECreateViaCloneWizardPage

#Region "Variables"
#End Region

    ''' <summary>
    ''' Every entry is "caption|value", where the caption comes from a label or check box text. Each
    ''' combo that is read must have a selection, because an index of -1 fails in Items(). For
    ''' example, NIC count key 3 produces a separator, the NIC 1 block, a separator, the NIC 2
    ''' block, a separator, the NIC 3 block and a closing separator.
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos

        'Get nic count
        Dim oSelectedNicCount As KeyValuePair(Of Integer, String) = DirectCast(Me.cboNicCount.Items(Me.cboNicCount.SelectedIndex), KeyValuePair(Of Integer, String))
        ' Key 0 writes only the NIC count line and returns, so no NIC blocks and no closing
        ' separator are added.
        If oSelectedNicCount.Key = 0 Then
            Infos.Enqueue(Me.lblNicCount.Text + "|" + oSelectedNicCount.Value)
            Exit Sub
        Else
            ' The leading empty pair separates the NIC blocks from whatever the caller queued
            ' before.
            Infos.Enqueue(String.Empty + "|" + String.Empty)
        End If
        'NIC 1
        Infos.Enqueue(Me.lblNic1.Text + "|" + DirectCast(Me.cboNetwork1.Items(Me.cboNetwork1.SelectedIndex), VEStructureItem).DisplayName)
        ' Subnet, VLAN, private VLAN, connect and wake-on-LAN entries are written only for enabled
        ' controls, so a disabled control leaves no line rather than an empty value.
        If Me.cboSubnet1.Enabled Then
            Infos.Enqueue(Me.lblSubnet1.Text + "|" + DirectCast(Me.cboSubnet1.Items(Me.cboSubnet1.SelectedIndex), VEStructureItem).DisplayName)
        End If
        If Me.cboVLanId1.Enabled Then
            Infos.Enqueue(Me.lblVLanId1.Text + "|" + CStr(DirectCast(Me.cboVLanId1.Items(Me.cboVLanId1.SelectedIndex), VESubnetVLan).VLanID))
        End If
        If Me.cboPrivateVLanId1.Enabled Then
            ' The private VLAN line shows SecondaryVLanID, while the VLAN line above shows VLanID
            ' of its own combo's item.
            Infos.Enqueue(Me.lblPrivateVLanId1.Text + "|" + CStr(DirectCast(Me.cboPrivateVLanId1.Items(Me.cboPrivateVLanId1.SelectedIndex), VESubnetVLan).SecondaryVLanID))
        End If
        ' The adapter line is always written and shows the text half of the controller type pair.
        Infos.Enqueue(Me.lblAdapter1.Text + "|" + DirectCast(Me.cboAdapter1.Items(Me.cboAdapter1.SelectedIndex), KeyValuePair(Of NetworkControllerTypes, String)).Value)
        If Me.chkConnect1.Enabled Then
            Infos.Enqueue(Me.chkConnect1.Text + "|" + Me.chkConnect1.Checked.ToString)
        End If
        If Me.chkWoL1.Enabled Then
            Infos.Enqueue(Me.chkWoL1.Text + "|" + Me.chkWoL1.Checked.ToString)
        End If
        ' The MAC check box is always listed as True or False, but the address itself appears only
        ' when the box is checked.
        Infos.Enqueue(Me.chkMACAddress1.Text + "|" + Me.chkMACAddress1.Checked.ToString)
        If Me.chkMACAddress1.Checked Then
            Infos.Enqueue(Me.lblMAC1.Text + "|" + Me.txtMacAddress1.Text)
        End If
        ' Blocks are cumulative: key 2 adds NIC 2, key 3 adds NIC 2 and 3, and each block starts
        ' with its own separator.
        If oSelectedNicCount.Key > 1 Then
            Infos.Enqueue(String.Empty + "|" + String.Empty)
            'NIC 2
            Infos.Enqueue(Me.lblNic2.Text + "|" + DirectCast(Me.cboNetwork2.Items(Me.cboNetwork2.SelectedIndex), VEStructureItem).DisplayName)
            If Me.cboSubnet2.Enabled Then
                Infos.Enqueue(Me.lblSubnet2.Text + "|" + DirectCast(Me.cboSubnet2.Items(Me.cboSubnet2.SelectedIndex), VEStructureItem).DisplayName)
            End If
            If Me.cboVLanId2.Enabled Then
                Infos.Enqueue(Me.lblVLanId2.Text + "|" + CStr(DirectCast(Me.cboVLanId2.Items(Me.cboVLanId2.SelectedIndex), VESubnetVLan).VLanID))
            End If
            If Me.cboPrivateVLanId2.Enabled Then
                Infos.Enqueue(Me.lblPrivateVLanId2.Text + "|" + CStr(DirectCast(Me.cboPrivateVLanId2.Items(Me.cboPrivateVLanId2.SelectedIndex), VESubnetVLan).SecondaryVLanID))
            End If
            Infos.Enqueue(Me.lblAdapter2.Text + "|" + DirectCast(Me.cboAdapter2.Items(Me.cboAdapter2.SelectedIndex), KeyValuePair(Of NetworkControllerTypes, String)).Value)
            If Me.chkConnect2.Enabled Then
                Infos.Enqueue(Me.chkConnect2.Text + "|" + Me.chkConnect2.Checked.ToString)
            End If
            If Me.chkWoL2.Enabled Then
                Infos.Enqueue(Me.chkWoL2.Text + "|" + Me.chkWoL2.Checked.ToString)
            End If
            Infos.Enqueue(Me.chkMACAddress2.Text + "|" + Me.chkMACAddress2.Checked.ToString)
            If Me.chkMACAddress2.Checked Then
                Infos.Enqueue(Me.lblMAC2.Text + "|" + Me.txtMacAddress2.Text)
            End If
        End If
        If oSelectedNicCount.Key > 2 Then
            Infos.Enqueue(String.Empty + "|" + String.Empty)
            'NIC 3
            Infos.Enqueue(Me.lblNic3.Text + "|" + DirectCast(Me.cboNetwork3.Items(Me.cboNetwork3.SelectedIndex), VEStructureItem).DisplayName)
            If Me.cboSubnet3.Enabled Then
                Infos.Enqueue(Me.lblSubnet3.Text + "|" + DirectCast(Me.cboSubnet3.Items(Me.cboSubnet3.SelectedIndex), VEStructureItem).DisplayName)
            End If
            If Me.cboVLanId3.Enabled Then
                Infos.Enqueue(Me.lblVLanId3.Text + "|" + CStr(DirectCast(Me.cboVLanId3.Items(Me.cboVLanId3.SelectedIndex), VESubnetVLan).VLanID))
            End If
            If Me.cboPrivateVLanId3.Enabled Then
                Infos.Enqueue(Me.lblPrivateVLanId3.Text + "|" + CStr(DirectCast(Me.cboPrivateVLanId3.Items(Me.cboPrivateVLanId3.SelectedIndex), VESubnetVLan).SecondaryVLanID))
            End If
            Infos.Enqueue(Me.lblAdapter3.Text + "|" + DirectCast(Me.cboAdapter3.Items(Me.cboAdapter3.SelectedIndex), KeyValuePair(Of NetworkControllerTypes, String)).Value)
            If Me.chkConnect3.Enabled Then
                Infos.Enqueue(Me.chkConnect3.Text + "|" + Me.chkConnect3.Checked.ToString)
            End If
            If Me.chkWoL3.Enabled Then
                Infos.Enqueue(Me.chkWoL3.Text + "|" + Me.chkWoL3.Checked.ToString)
            End If
            Infos.Enqueue(Me.chkMACAddress3.Text + "|" + Me.chkMACAddress3.Checked.ToString)
            If Me.chkMACAddress3.Checked Then
                Infos.Enqueue(Me.lblMAC3.Text + "|" + Me.txtMacAddress3.Text)
            End If
        End If
        ' Only key 4 adds the fourth block, unlike the ">" tests used for NIC 2 and 3.
        If oSelectedNicCount.Key = 4 Then
            Infos.Enqueue(String.Empty + "|" + String.Empty)
            'NIC 4
            Infos.Enqueue(Me.lblNic4.Text + "|" + DirectCast(Me.cboNetwork4.Items(Me.cboNetwork4.SelectedIndex), VEStructureItem).DisplayName)
            If Me.cboSubnet4.Enabled Then
                Infos.Enqueue(Me.lblSubnet4.Text + "|" + DirectCast(Me.cboSubnet4.Items(Me.cboSubnet4.SelectedIndex), VEStructureItem).DisplayName)
            End If
            If Me.cboVLanId4.Enabled Then
                Infos.Enqueue(Me.lblVLanId4.Text + "|" + CStr(DirectCast(Me.cboVLanId4.Items(Me.cboVLanId4.SelectedIndex), VESubnetVLan).VLanID))
            End If
            If Me.cboPrivateVLanId4.Enabled Then
                Infos.Enqueue(Me.lblPrivateVLanId4.Text + "|" + CStr(DirectCast(Me.cboPrivateVLanId4.Items(Me.cboPrivateVLanId4.SelectedIndex), VESubnetVLan).SecondaryVLanID))
            End If
            Infos.Enqueue(Me.lblAdapter4.Text + "|" + DirectCast(Me.cboAdapter4.Items(Me.cboAdapter4.SelectedIndex), KeyValuePair(Of NetworkControllerTypes, String)).Value)
            If Me.chkConnect4.Enabled Then
                Infos.Enqueue(Me.chkConnect4.Text + "|" + Me.chkConnect4.Checked.ToString)
            End If
            If Me.chkWoL4.Enabled Then
                Infos.Enqueue(Me.chkWoL4.Text + "|" + Me.chkWoL4.Checked.ToString)
            End If
            Infos.Enqueue(Me.chkMACAddress4.Text + "|" + Me.chkMACAddress4.Checked.ToString)
            If Me.chkMACAddress4.Checked Then
                Infos.Enqueue(Me.lblMAC4.Text + "|" + Me.txtMacAddress4.Text)
            End If
        End If
        ' The closing separator is added on every path except the key 0 exit.
        Infos.Enqueue(String.Empty + "|" + String.Empty)
    End Sub


    ''' <summary>
    ''' Adapters map to text boxes by sorted position, not by key value, so keys 2 and 5 fill boxes
    ''' 1 and 2. Entries past the fourth are ignored, and boxes without a matching entry keep their
    ''' text. Nothing leaves every box unchanged.
    ''' </summary>
    Public Sub SetAdapter(ByVal Adapter As SortedList(Of Integer, NetworkAdapter))
        If Adapter Is Nothing Then
            Exit Sub
        End If
        If Adapter.Count > 0 Then Me.txtMacAddress1.Text = Adapter.Item(Adapter.Keys(0)).MACAddress
        If Adapter.Count > 1 Then Me.txtMacAddress2.Text = Adapter.Item(Adapter.Keys(1)).MACAddress
        If Adapter.Count > 2 Then Me.txtMacAddress3.Text = Adapter.Item(Adapter.Keys(2)).MACAddress
        If Adapter.Count > 3 Then Me.txtMacAddress4.Text = Adapter.Item(Adapter.Keys(3)).MACAddress

    End Sub

    ''' <summary>
    ''' The network combo's Tag holds the wanted VEStructureItem. nicIndex is zero-based and is
    ''' compared with the NIC count combo's selected index to decide whether a missing item is
    ''' reported. An empty network list changes nothing.
    ''' </summary>
    Private Sub SelectNetworkFromTag(ByVal networkComboBox As System.Windows.Forms.ComboBox, _
                                     ByVal subnetComboBox As System.Windows.Forms.ComboBox, _
                                     ByVal vlanIdComboBox As System.Windows.Forms.ComboBox, _
                                     ByVal nicCountComboBox As System.Windows.Forms.ComboBox, _
                                     ByVal nicIndex As Integer)

        If networkComboBox.Items.Count > 0 Then
            If TypeOf networkComboBox.Tag Is VEStructureItem Then
                Dim vmNetwork As VEStructureItem = DirectCast(networkComboBox.Tag, VEStructureItem)
                ' Matching is by Identifier, so a different instance with the same identifier is
                ' selected.
                For Each oNetwork As VEStructureItem In networkComboBox.Items
                    If String.Compare(oNetwork.Identifier, vmNetwork.Identifier) = 0 Then
                        networkComboBox.SelectedItem = oNetwork
                        Exit For
                    End If
                Next
                Dim oSelectedLogicalNetwork As VEStructureItem = Nothing
                If subnetComboBox.Items.Count > 0 AndAlso _
                   Not vmNetwork.Subnets Is Nothing AndAlso vmNetwork.Subnets.Count > 0 Then
                    ' Only the first subnet of the tagged network is matched.
                    Dim vmSubnet As VEStructureItem = vmNetwork.Subnets.Values(0)
                    Dim notSet As Boolean = True
                    For Each subnet As VEStructureItem In subnetComboBox.Items
                        If String.Equals(subnet.Identifier, vmSubnet.Identifier) Then
                            subnetComboBox.SelectedItem = subnet
                            ' The tagged subnet, not the combo item, becomes the VLAN source, so
                            ' its SubnetVLans are used below.
                            oSelectedLogicalNetwork = vmSubnet
                            notSet = False
                            Exit For
                        End If
                    Next
                    If notSet Then
                        ' A warning appears only when the selected index of the NIC count combo is
                        ' above nicIndex. For example, index 2 warns for nicIndex 0 and 1 but not
                        ' for 2 or 3. The first subnet is selected either way.
                        If nicCountComboBox.SelectedIndex > nicIndex Then
                            System.Windows.Forms.MessageBox.Show(String.Format(m_Strings.GetString("Message.SubnetNotAvailable"), vmSubnet.DisplayName, vmNetwork.DisplayName), prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Application), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        End If
                        subnetComboBox.SelectedIndex = 0
                    End If
                End If
                ' A LogicalNetwork on the tagged network takes priority over the matched subnet as
                ' the VLAN source.
                If Not vmNetwork.LogicalNetwork Is Nothing Then
                    oSelectedLogicalNetwork = vmNetwork.LogicalNetwork
                End If
                If vlanIdComboBox.Items.Count > 0 AndAlso _
                  Not oSelectedLogicalNetwork Is Nothing AndAlso _
                  Not oSelectedLogicalNetwork.SubnetVLans Is Nothing AndAlso _
                  oSelectedLogicalNetwork.SubnetVLans.Count > 0 Then
                    ' Only the first VLAN of the source is matched.
                    Dim vmVLanId As VESubnetVLan = oSelectedLogicalNetwork.SubnetVLans(0)
                    Dim notSet As Boolean = True
                    For Each vlanId As VESubnetVLan In vlanIdComboBox.Items
                        ' Object.Equals compares the VLAN IDs by value and type.
                        If Object.Equals(vlanId.VLanID, vmVLanId.VLanID) Then
                            vlanIdComboBox.SelectedItem = vlanId
                            notSet = False
                            Exit For
                        End If
                    Next
                    If notSet Then
                        If nicCountComboBox.SelectedIndex > nicIndex Then
                            System.Windows.Forms.MessageBox.Show(String.Format(m_Strings.GetString("Message.VLanNotAvailable"), vmVLanId.VLanID, vmNetwork.DisplayName), prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Application), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        End If
                        vlanIdComboBox.SelectedIndex = 0
                    End If
                End If
                ' This check runs after the subnet and VLAN steps, so they are attempted even when
                ' the network itself was not found. The fallback then selects the first entry,
                ' which is the not-connected item on XenServer.
                If networkComboBox.SelectedItem Is Nothing Then
                    If nicCountComboBox.SelectedIndex > nicIndex Then
                        System.Windows.Forms.MessageBox.Show(String.Format(m_Strings.GetString("Message.NetworkNotAvailable"), vmNetwork.DisplayName), prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Application), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    End If
                    networkComboBox.SelectedIndex = 0
                End If
            Else
                ' A Tag without a VEStructureItem simply selects the first network.
                networkComboBox.SelectedIndex = 0
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reading the connected version is best effort: any exception is swallowed, and m_VEVersion
    ''' keeps its previous value.
    ''' </summary>
    Private Sub SetNetworks()
        Try
            m_VEVersion = Me.VMLocationPage.EnvironmentConnector.ConnectedVersion
        Catch ex As Exception
        End Try

        ' The Static local keeps its value across calls on this instance. An unchanged host
        ' identifier exits early and keeps the current lists and selections.
        Static s_sLastHost As String = String.Empty
        If Not Me.VMLocationPage.LocationProperties.Host Is Nothing Then
            If String.Compare(s_sLastHost, Me.VMLocationPage.LocationProperties.Host.Identifier) = 0 Then Exit Sub
            s_sLastHost = Me.VMLocationPage.LocationProperties.Host.Identifier
            ' FillNetworks runs before Host.Networks is read below.
            Me.VMLocationPage.LocationControl.FillNetworks()
        Else
            ' Clearing the remembered host makes the next non-empty host reload, even when it has
            ' the same identifier as before.
            s_sLastHost = String.Empty
        End If

        'NIC 1
        Me.cboNetwork1.Items.Clear()
        ' With no host or no networks the list stays empty, and SelectNetworkFromTag then does
        ' nothing.
        If Not Me.VMLocationPage.LocationProperties.Host Is Nothing AndAlso Not Me.VMLocationPage.LocationProperties.Host.Networks Is Nothing Then
            If Me.m_VEType = VirtualEnvironmentType.XenServer Then
                ' On XenServer a not-connected item with an empty-Guid identifier is put first, so
                ' every index 0 fallback picks it.
                Me.cboNetwork1.Items.Add(New VEStructureItem(m_NetworkNotConnectedDisplayName, Guid.Empty.ToString, VEStructureTypes.LogicalNetwork))
            End If
            For Each oNetwork As VEStructureItem In Me.VMLocationPage.LocationProperties.Host.Networks.Values
                Me.cboNetwork1.Items.Add(oNetwork)
            Next
        End If
        ' DisplayMember and ValueMember are set after filling, and they name the VEStructureItem
        ' properties shown and used as the value.
        Me.cboNetwork1.DisplayMember = "DisplayName"
        Me.cboNetwork1.ValueMember = "Identifier"
        SetComboBoxDropDownWidth(Me.cboNetwork1)
        ' Selection runs after the list is rebuilt, because Items.Clear has dropped the previous
        ' selection.
        SelectNetworkFromTag(Me.cboNetwork1, Me.cboSubnet1, Me.cboVLanId1, Me.cboNicCount, 0)

        'NIC 2
        Me.cboNetwork2.Items.Clear()
        If Not Me.VMLocationPage.LocationProperties.Host Is Nothing AndAlso Not Me.VMLocationPage.LocationProperties.Host.Networks Is Nothing Then
            If Me.m_VEType = VirtualEnvironmentType.XenServer Then
                Me.cboNetwork2.Items.Add(New VEStructureItem(m_NetworkNotConnectedDisplayName, Guid.Empty.ToString, VEStructureTypes.LogicalNetwork))
            End If
            For Each oNetwork As VEStructureItem In Me.VMLocationPage.LocationProperties.Host.Networks.Values
                Me.cboNetwork2.Items.Add(oNetwork)
            Next
        End If
        Me.cboNetwork2.DisplayMember = "DisplayName"
        Me.cboNetwork2.ValueMember = "Identifier"
        SetComboBoxDropDownWidth(Me.cboNetwork2)
        ' NIC 2 uses zero-based index 1 for the warning check.
        SelectNetworkFromTag(Me.cboNetwork2, Me.cboSubnet2, Me.cboVLanId2, Me.cboNicCount, 1)

        'NIC 3
        Me.cboNetwork3.Items.Clear()
        If Not Me.VMLocationPage.LocationProperties.Host Is Nothing AndAlso Not Me.VMLocationPage.LocationProperties.Host.Networks Is Nothing Then
            If Me.m_VEType = VirtualEnvironmentType.XenServer Then
                Me.cboNetwork3.Items.Add(New VEStructureItem(m_NetworkNotConnectedDisplayName, Guid.Empty.ToString, VEStructureTypes.LogicalNetwork))
            End If
            For Each oNetwork As VEStructureItem In Me.VMLocationPage.LocationProperties.Host.Networks.Values
                Me.cboNetwork3.Items.Add(oNetwork)
            Next
        End If
        Me.cboNetwork3.DisplayMember = "DisplayName"
        Me.cboNetwork3.ValueMember = "Identifier"
        SetComboBoxDropDownWidth(Me.cboNetwork3)
        ' NIC 3 uses zero-based index 2.
        SelectNetworkFromTag(Me.cboNetwork3, Me.cboSubnet3, Me.cboVLanId3, Me.cboNicCount, 2)

        'NIC 4
        Me.cboNetwork4.Items.Clear()
        If Not Me.VMLocationPage.LocationProperties.Host Is Nothing AndAlso Not Me.VMLocationPage.LocationProperties.Host.Networks Is Nothing Then
            If Me.m_VEType = VirtualEnvironmentType.XenServer Then
                Me.cboNetwork4.Items.Add(New VEStructureItem(m_NetworkNotConnectedDisplayName, Guid.Empty.ToString, VEStructureTypes.LogicalNetwork))
            End If
            For Each oNetwork As VEStructureItem In Me.VMLocationPage.LocationProperties.Host.Networks.Values
                Me.cboNetwork4.Items.Add(oNetwork)
            Next
        End If
        Me.cboNetwork4.DisplayMember = "DisplayName"
        Me.cboNetwork4.ValueMember = "Identifier"
        SetComboBoxDropDownWidth(Me.cboNetwork4)
        ' NIC 4 uses zero-based index 3, so its warnings need the highest NIC count index.
        SelectNetworkFromTag(Me.cboNetwork4, Me.cboSubnet4, Me.cboVLanId4, Me.cboNicCount, 3)
    End Sub
End Class
End Namespace
