' Keeps four rows of adapter controls in step, where each row has a network, subnet, VLAN ID and
' private VLAN ID combo box, each with a label. Picking a network clears the row's other lists,
' then enables and refills them according to the network's isolation type. Picking a subnet
' refills the VLAN list, and picking a VLAN puts its secondary ID into the private VLAN list.
' Setting SelectedIndex or SelectedItem from code raises the next handler in the chain, so whether
' a control is enabled before its upstream list is selected decides whether its own list gets
' refilled. Every handler copies the current selection into the sender's Tag.
Option Strict On

#Region " Imports "

Imports System.ComponentModel

Imports prileno.vCCAPI
Imports prileno.vCCAPI.Wizard
Imports prileno.vVE.SIT
Imports prileno.vVE.Logic
Imports prileno.vVE.API
Imports prileno.vVE.CommonLib

#End Region

Namespace Controls.WizardControls
Partial Public Class NetworkPage
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shared handler for all four network combos, which works out the sender's row and then
    ''' rebuilds that row's subnet, VLAN and private VLAN controls from the selected network item.
    ''' </summary>
    Private Sub networkComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
            Handles cboNetwork2.SelectedIndexChanged, cboNetwork3.SelectedIndexChanged, cboNetwork4.SelectedIndexChanged, cboNetwork1.SelectedIndexChanged

        Dim cbo As ComboBox = CType(sender, ComboBox)
        Dim cboNicSubnet As ComboBox
        Dim lblNicSubnet As Label
        Dim cboNicVLanId As ComboBox
        Dim lblNicVLanId As Label
        Dim cboNicPrivateVLanId As ComboBox
        Dim lblNicPrivateVLanId As Label

        ' Any sender other than rows one to three falls through to row four, so a fifth combo
        ' wired to this handler would silently drive row four.
        If (cbo.Equals(cboNetwork1)) Then
            cboNicSubnet = cboSubnet1
            cboNicVLanId = cboVLanId1
            cboNicPrivateVLanId = cboPrivateVLanId1

            lblNicSubnet = lblSubnet1
            lblNicVLanId = lblVLanId1
            lblNicPrivateVLanId = lblPrivateVLanId1

        ElseIf (cbo.Equals(cboNetwork2)) Then
            cboNicSubnet = cboSubnet2
            cboNicVLanId = cboVLanId2
            cboNicPrivateVLanId = cboPrivateVLanId2

            lblNicSubnet = lblSubnet2
            lblNicVLanId = lblVLanId2
            lblNicPrivateVLanId = lblPrivateVLanId2

        ElseIf (cbo.Equals(cboNetwork3)) Then
            cboNicSubnet = cboSubnet3
            cboNicVLanId = cboVLanId3
            cboNicPrivateVLanId = cboPrivateVLanId3

            lblNicSubnet = lblSubnet3
            lblNicVLanId = lblVLanId3
            lblNicPrivateVLanId = lblPrivateVLanId3

        Else
            cboNicSubnet = cboSubnet4
            cboNicVLanId = cboVLanId4
            cboNicPrivateVLanId = cboPrivateVLanId4

            lblNicSubnet = lblSubnet4
            lblNicVLanId = lblVLanId4
            lblNicPrivateVLanId = lblPrivateVLanId4

        End If
        ' Clearing the list leaves SelectedItem as Nothing, so this guard skips the handler and
        ' Tag keeps the previous selection.
        If (cbo.SelectedItem IsNot Nothing) Then
            cbo.Tag = cbo.SelectedItem

            Dim currNicItem As VEStructureItem

            If (TypeOf cbo.SelectedItem Is VEStructureItem) Then
                currNicItem = CType(cbo.SelectedItem, VEStructureItem)

                ' The lists are emptied before any enabled state changes, so even the early
                ' disabled branch leaves the row blank rather than showing stale subnets or VLANs.
                cboNicSubnet.Items.Clear()
                cboNicSubnet.ResetText()

                cboNicVLanId.Items.Clear()
                cboNicVLanId.ResetText()
                cboNicPrivateVLanId.Items.Clear()
                cboNicPrivateVLanId.ResetText()

                ' An entry whose Identifier equals the text of Guid.Empty disables the whole row
                ' and adds nothing to it.
                If (String.Equals(currNicItem.Identifier, Guid.Empty.ToString())) Then
                    cboNicSubnet.Enabled = False
                    lblNicSubnet.Enabled = False
                    cboNicVLanId.Enabled = False
                    lblNicVLanId.Enabled = False
                    cboNicPrivateVLanId.Enabled = False
                    lblNicPrivateVLanId.Enabled = False
                Else
                    ' An isolation type not listed below leaves the row cleared but keeps each
                    ' control's enabled state from the previous selection.
                    Select Case currNicItem.NetworkIsolationType

                        Case NetworkIsolationTypes.Disabled
                            cboNicSubnet.Enabled = True
                            lblNicSubnet.Enabled = True
                            ' The VLAN combo is disabled before the subnet is selected below. The
                            ' subnet handler checks that flag, so selecting index 0 there leaves
                            ' the VLAN list empty.
                            cboNicVLanId.Enabled = False
                            lblNicVLanId.Enabled = False
                            cboNicPrivateVLanId.Enabled = False
                            lblNicPrivateVLanId.Enabled = False

                            'vVE5-2275    [VMWare]VLAN is not working for VMWare ESX2.1
                            If ((currNicItem.Subnets IsNot Nothing) AndAlso (currNicItem.Subnets.Count > 0)) Then
                                Dim currSubnetItem As VEStructureItem
                                For Each currSubnetItem In currNicItem.Subnets.Values
                                    cboNicSubnet.Items.Add(currSubnetItem)
                                Next
                                cboNicSubnet.DisplayMember = "DisplayName"
                                cboNicSubnet.ValueMember = "Identifier"
                                SetComboBoxDropDownWidth(cboNicSubnet)
                                ' Selecting the first subnet raises
                                ' subnetComboBox_SelectedIndexChanged for this row. That handler
                                ' only updates Tag here, because the VLAN combo is disabled.
                                cboNicSubnet.SelectedIndex = 0
                            End If


                        Case NetworkIsolationTypes.Enabled
                            cboNicSubnet.Enabled = True
                            lblNicSubnet.Enabled = True
                            cboNicVLanId.Enabled = True
                            lblNicVLanId.Enabled = True

                            ' This is only the starting state. Once a VLAN is selected further
                            ' down, vlanIdComboBox_SelectedIndexChanged resets the private VLAN
                            ' controls from that VLAN's IsSecondaryVLanEnabled flag.
                            If (currNicItem.NetworkIsPrivateVLan) Then
                                cboNicPrivateVLanId.Enabled = True
                                lblNicPrivateVLanId.Enabled = True
                            Else
                                cboNicPrivateVLanId.Enabled = False
                                lblNicPrivateVLanId.Enabled = False
                            End If

                            If ((currNicItem.Subnets IsNot Nothing) AndAlso (currNicItem.Subnets.Count > 0)) Then
                                Dim currSubnetItem As VEStructureItem
                                For Each currSubnetItem In currNicItem.Subnets.Values
                                    cboNicSubnet.Items.Add(currSubnetItem)
                                Next
                                cboNicSubnet.DisplayMember = "DisplayName"
                                cboNicSubnet.ValueMember = "Identifier"
                                SetComboBoxDropDownWidth(cboNicSubnet)

                                ' The subnet under the first key is selected, and only its VLANs
                                ' fill the VLAN list. The subnet handler also fills the VLAN list,
                                ' so it is emptied again before this subnet's VLANs are added.
                                Dim key As String = currNicItem.Subnets.Keys(0)
                                Dim subnetItem As VEStructureItem = currNicItem.Subnets(key)
                                cboNicSubnet.SelectedItem = subnetItem
                                cboNicVLanId.Items.Clear()

                                If ((subnetItem.SubnetVLans IsNot Nothing) AndAlso (subnetItem.SubnetVLans.Count > 0)) Then
                                    Dim subnetVLan As VESubnetVLan
                                    For Each subnetVLan In subnetItem.SubnetVLans
                                        cboNicVLanId.Items.Add(subnetVLan)
                                    Next
                                    cboNicVLanId.DisplayMember = "VLanID"
                                    cboNicVLanId.ValueMember = "VLanID"

                                    ' Selecting the first VLAN raises
                                    ' vlanIdComboBox_SelectedIndexChanged, which fills or clears
                                    ' the private VLAN combo for this row.
                                    cboNicVLanId.SelectedIndex = 0
                                End If
                            End If

                        ' Here the VLANs come from the network's LogicalNetwork rather than from a
                        ' subnet. The subnet combo stays disabled and empty, so a subnet selection
                        ' can never overwrite this VLAN list.
                        Case NetworkIsolationTypes.SystemDefined

                            cboNicSubnet.Enabled = False
                            lblNicSubnet.Enabled = False

                            cboNicVLanId.Enabled = True
                            lblNicVLanId.Enabled = True
                            ' The private VLAN combo starts disabled, but selecting index 0 below
                            ' calls the VLAN handler, which enables it again if the first VLAN has
                            ' a secondary VLAN.
                            cboNicPrivateVLanId.Enabled = False
                            lblNicPrivateVLanId.Enabled = False

                            If (currNicItem.LogicalNetwork IsNot Nothing) Then
                                Dim logicalNetwork As VEStructureItem = currNicItem.LogicalNetwork

                                If ((logicalNetwork.SubnetVLans IsNot Nothing) AndAlso (logicalNetwork.SubnetVLans.Count > 0)) Then
                                    Dim subnetVLan As VESubnetVLan
                                    For Each subnetVLan In logicalNetwork.SubnetVLans
                                        cboNicVLanId.Items.Add(subnetVLan)
                                    Next
                                    cboNicVLanId.DisplayMember = "VLanID"
                                    cboNicVLanId.ValueMember = "VLanID"

                                    cboNicVLanId.SelectedIndex = 0
                                End If
                            End If


                    End Select
                End If


            End If

        End If

    End Sub

    ''' <summary>
    ''' Shared handler for the four subnet combos, which maps the sender to its row's VLAN and
    ''' private VLAN combos. No labels are looked up, because this handler does not change any
    ''' enabled state.
    ''' </summary>
    Private Sub subnetComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
            Handles cboSubnet1.SelectedIndexChanged, cboSubnet2.SelectedIndexChanged, cboSubnet3.SelectedIndexChanged, cboSubnet4.SelectedIndexChanged

        Dim cbo As ComboBox = CType(sender, ComboBox)
        Dim cboNicVLanId As ComboBox
        Dim cboNicPrivateVLanId As ComboBox

        If (cbo.Equals(cboSubnet1)) Then
            cboNicVLanId = cboVLanId1
            cboNicPrivateVLanId = cboPrivateVLanId1
        ElseIf (cbo.Equals(cboSubnet2)) Then
            cboNicVLanId = cboVLanId2
            cboNicPrivateVLanId = cboPrivateVLanId2
        ElseIf (cbo.Equals(cboSubnet3)) Then
            cboNicVLanId = cboVLanId3
            cboNicPrivateVLanId = cboPrivateVLanId3
        Else
            cboNicVLanId = cboVLanId4
            cboNicPrivateVLanId = cboPrivateVLanId4
        End If

        If (cbo.SelectedItem IsNot Nothing) Then
            cbo.Tag = cbo.SelectedItem

            ' When the VLAN choice is enabled, the VLAN list follows the selected subnet.
            If (cboNicVLanId.Enabled AndAlso TypeOf cbo.SelectedItem Is VEStructureItem) Then
                Dim subnetItem As VEStructureItem = CType(cbo.SelectedItem, VEStructureItem)
                cboNicVLanId.Items.Clear()
                cboNicVLanId.ResetText()
                ' The private VLAN list is also cleared, because its only entry belonged to the
                ' previous VLAN. If the new subnet has no VLANs, both lists stay empty.
                cboNicPrivateVLanId.Items.Clear()
                cboNicPrivateVLanId.ResetText()

                If ((subnetItem.SubnetVLans IsNot Nothing) AndAlso (subnetItem.SubnetVLans.Count > 0)) Then
                    Dim subnetVLan As VESubnetVLan
                    For Each subnetVLan In subnetItem.SubnetVLans
                        cboNicVLanId.Items.Add(subnetVLan)
                    Next
                    cboNicVLanId.DisplayMember = "VLanID"
                    cboNicVLanId.ValueMember = "VLanID"
                    ' This raises vlanIdComboBox_SelectedIndexChanged, which refills the private
                    ' VLAN combo from the first VLAN of the new subnet.
                    cboNicVLanId.SelectedIndex = 0
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shared handler for the four VLAN combos, which enables or disables the row's private VLAN
    ''' controls depending on the selected VLAN.
    ''' </summary>
    Private Sub vlanIdComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
             Handles cboVLanId1.SelectedIndexChanged, cboVLanId2.SelectedIndexChanged, cboVLanId3.SelectedIndexChanged, cboVLanId4.SelectedIndexChanged

        Dim cboNicVLanId As ComboBox = CType(sender, ComboBox)
        Dim cboNicPrivateVLanId As ComboBox
        Dim lblNicPrivateVLanId As Label

        If (cboNicVLanId.Equals(cboVLanId1)) Then
            cboNicPrivateVLanId = cboPrivateVLanId1
            lblNicPrivateVLanId = lblPrivateVLanId1

        ElseIf (cboNicVLanId.Equals(cboVLanId2)) Then
            cboNicPrivateVLanId = cboPrivateVLanId2
            lblNicPrivateVLanId = lblPrivateVLanId2

        ElseIf (cboNicVLanId.Equals(cboVLanId3)) Then
            cboNicPrivateVLanId = cboPrivateVLanId3
            lblNicPrivateVLanId = lblPrivateVLanId3

        Else
            cboNicPrivateVLanId = cboPrivateVLanId4
            lblNicPrivateVLanId = lblPrivateVLanId4

        End If

        If (cboNicVLanId.SelectedItem IsNot Nothing) Then
            cboNicVLanId.Tag = cboNicVLanId.SelectedItem

            ' Every path that fills a VLAN combo in this class adds VESubnetVLan objects, so this
            ' cast matches what the network and subnet handlers put in.
            Dim subnetVLanItem As VESubnetVLan = CType(cboNicVLanId.SelectedItem, VESubnetVLan)


            ' The private VLAN combo receives the same VESubnetVLan object as the VLAN combo,
            ' displayed through SecondaryVLanID instead of VLanID. It therefore always holds
            ' exactly one entry that tracks the chosen VLAN.
            If (subnetVLanItem.IsSecondaryVLanEnabled) Then
                lblNicPrivateVLanId.Enabled = True
                cboNicPrivateVLanId.Enabled = True
                cboNicPrivateVLanId.Items.Clear()
                cboNicPrivateVLanId.Items.Add(subnetVLanItem)

                cboNicPrivateVLanId.DisplayMember = "SecondaryVLanID"
                cboNicPrivateVLanId.ValueMember = "SecondaryVLanID"

                ' Selecting the single entry raises privateVLanIdComboBox_SelectedIndexChanged,
                ' which records it in that combo's Tag.
                cboNicPrivateVLanId.SelectedIndex = 0
            Else
                ' These two lines override whatever enabled state the network handler chose from
                ' NetworkIsPrivateVLan, so the VLAN's own flag has the final say for that row.
                lblNicPrivateVLanId.Enabled = False
                cboNicPrivateVLanId.Enabled = False

                ' The combo's Tag is not cleared here, so it still holds the last secondary VLAN
                ' item after the list is emptied.
                cboNicPrivateVLanId.Items.Clear()
                cboNicPrivateVLanId.ResetText()

            End If
        End If

    End Sub


    ''' <summary>
    ''' Shared handler for the four private VLAN combos. Its only work is to copy the selection into
    ''' Tag, and it changes no other control.
    ''' </summary>
    Private Sub privateVLanIdComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
            Handles cboPrivateVLanId1.SelectedIndexChanged, cboPrivateVLanId2.SelectedIndexChanged, cboPrivateVLanId3.SelectedIndexChanged, cboPrivateVLanId4.SelectedIndexChanged

        Dim cbo As ComboBox = CType(sender, ComboBox)
        If (cbo.SelectedItem IsNot Nothing) Then
            cbo.Tag = cbo.SelectedItem
        End If
    End Sub

End Class
End Namespace
