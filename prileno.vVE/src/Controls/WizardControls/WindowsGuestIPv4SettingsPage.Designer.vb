Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WindowsGuestIPv4SettingsPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.m_Ipv4SettingsGroupBox = New System.Windows.Forms.GroupBox
        Me.m_GeneralTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_GetIpViaDhcpRadioButton = New System.Windows.Forms.RadioButton
        Me.m_GetStaticIpRadioButton = New System.Windows.Forms.RadioButton
        Me.m_GetStaticIpLabel = New System.Windows.Forms.Label
        Me.m_GetIpViaDhcpLabel = New System.Windows.Forms.Label
        Me.m_PreferredDnsServerLabel = New System.Windows.Forms.Label
        Me.m_AlternateDnsServerLabel = New System.Windows.Forms.Label
        Me.m_DnsSettingsGroupBox = New System.Windows.Forms.GroupBox
        Me.m_DnsServerSettingsTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_GetDnsViaDhcpRadioButton = New System.Windows.Forms.RadioButton
        Me.m_SpecifyStaticDnsServersRadioButton = New System.Windows.Forms.RadioButton
        Me.m_GetDnsViaDhcpLabel = New System.Windows.Forms.Label
        Me.m_SpecifyStaticDnsServersLabel = New System.Windows.Forms.Label
        Me.m_AlternateDnsServerIpAddressControl = New prileno.vVE.Controls.WizardControls.IpAddressControl
        Me.m_PreferredDnsServerIpAddressControl = New prileno.vVE.Controls.WizardControls.IpAddressControl
        Me.m_Ipv4SettingsGroupBox.SuspendLayout()
        Me.m_GeneralTableLayoutPanel.SuspendLayout()
        Me.m_DnsSettingsGroupBox.SuspendLayout()
        Me.m_DnsServerSettingsTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_Ipv4SettingsGroupBox
        '
        Me.m_Ipv4SettingsGroupBox.AutoSize = True
        Me.m_Ipv4SettingsGroupBox.Controls.Add(Me.m_GeneralTableLayoutPanel)
        Me.m_Ipv4SettingsGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_Ipv4SettingsGroupBox.Location = New System.Drawing.Point(5, 5)
        Me.m_Ipv4SettingsGroupBox.Name = "m_Ipv4SettingsGroupBox"
        Me.m_Ipv4SettingsGroupBox.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.m_Ipv4SettingsGroupBox.Size = New System.Drawing.Size(555, 63)
        Me.m_Ipv4SettingsGroupBox.TabIndex = 0
        Me.m_Ipv4SettingsGroupBox.TabStop = False
        Me.m_Ipv4SettingsGroupBox.Text = "IP Address Settings"
        '
        'm_GeneralTableLayoutPanel
        '
        Me.m_GeneralTableLayoutPanel.AutoSize = True
        Me.m_GeneralTableLayoutPanel.ColumnCount = 2
        Me.m_GeneralTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_GeneralTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_GeneralTableLayoutPanel.Controls.Add(Me.m_GetIpViaDhcpRadioButton, 0, 0)
        Me.m_GeneralTableLayoutPanel.Controls.Add(Me.m_GetStaticIpRadioButton, 0, 1)
        Me.m_GeneralTableLayoutPanel.Controls.Add(Me.m_GetStaticIpLabel, 1, 1)
        Me.m_GeneralTableLayoutPanel.Controls.Add(Me.m_GetIpViaDhcpLabel, 1, 0)
        Me.m_GeneralTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_GeneralTableLayoutPanel.Location = New System.Drawing.Point(12, 19)
        Me.m_GeneralTableLayoutPanel.Name = "m_GeneralTableLayoutPanel"
        Me.m_GeneralTableLayoutPanel.RowCount = 2
        Me.m_GeneralTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_GeneralTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_GeneralTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.m_GeneralTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.m_GeneralTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.m_GeneralTableLayoutPanel.Size = New System.Drawing.Size(531, 38)
        Me.m_GeneralTableLayoutPanel.TabIndex = 0
        '
        'm_GetIpViaDhcpRadioButton
        '
        Me.m_GetIpViaDhcpRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GetIpViaDhcpRadioButton.AutoSize = True
        Me.m_GetIpViaDhcpRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.m_GetIpViaDhcpRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_GetIpViaDhcpRadioButton.Name = "m_GetIpViaDhcpRadioButton"
        Me.m_GetIpViaDhcpRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_GetIpViaDhcpRadioButton.TabIndex = 0
        Me.m_GetIpViaDhcpRadioButton.TabStop = True
        Me.m_GetIpViaDhcpRadioButton.UseVisualStyleBackColor = True
        '
        'm_GetStaticIpRadioButton
        '
        Me.m_GetStaticIpRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GetStaticIpRadioButton.AutoSize = True
        Me.m_GetStaticIpRadioButton.Location = New System.Drawing.Point(3, 22)
        Me.m_GetStaticIpRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_GetStaticIpRadioButton.Name = "m_GetStaticIpRadioButton"
        Me.m_GetStaticIpRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_GetStaticIpRadioButton.TabIndex = 1
        Me.m_GetStaticIpRadioButton.TabStop = True
        Me.m_GetStaticIpRadioButton.UseVisualStyleBackColor = True
        '
        'm_GetStaticIpLabel
        '
        Me.m_GetStaticIpLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GetStaticIpLabel.AutoSize = True
        Me.m_GetStaticIpLabel.Location = New System.Drawing.Point(17, 22)
        Me.m_GetStaticIpLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_GetStaticIpLabel.Name = "m_GetStaticIpLabel"
        Me.m_GetStaticIpLabel.Size = New System.Drawing.Size(511, 13)
        Me.m_GetStaticIpLabel.TabIndex = 3
        Me.m_GetStaticIpLabel.Text = "Obtain static IP addresses as specified on the General Tab"
        Me.m_GetStaticIpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_GetIpViaDhcpLabel
        '
        Me.m_GetIpViaDhcpLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GetIpViaDhcpLabel.AutoSize = True
        Me.m_GetIpViaDhcpLabel.Location = New System.Drawing.Point(17, 3)
        Me.m_GetIpViaDhcpLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_GetIpViaDhcpLabel.Name = "m_GetIpViaDhcpLabel"
        Me.m_GetIpViaDhcpLabel.Size = New System.Drawing.Size(511, 13)
        Me.m_GetIpViaDhcpLabel.TabIndex = 2
        Me.m_GetIpViaDhcpLabel.Text = "Obtain IP addresses via DHCP"
        Me.m_GetIpViaDhcpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_PreferredDnsServerLabel
        '
        Me.m_PreferredDnsServerLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_PreferredDnsServerLabel.AutoSize = True
        Me.m_PreferredDnsServerLabel.Location = New System.Drawing.Point(17, 43)
        Me.m_PreferredDnsServerLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_PreferredDnsServerLabel.Name = "m_PreferredDnsServerLabel"
        Me.m_PreferredDnsServerLabel.Size = New System.Drawing.Size(111, 13)
        Me.m_PreferredDnsServerLabel.TabIndex = 4
        Me.m_PreferredDnsServerLabel.Text = "Preferred DNS server:"
        Me.m_PreferredDnsServerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_AlternateDnsServerLabel
        '
        Me.m_AlternateDnsServerLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_AlternateDnsServerLabel.AutoSize = True
        Me.m_AlternateDnsServerLabel.Location = New System.Drawing.Point(17, 66)
        Me.m_AlternateDnsServerLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_AlternateDnsServerLabel.Name = "m_AlternateDnsServerLabel"
        Me.m_AlternateDnsServerLabel.Size = New System.Drawing.Size(111, 13)
        Me.m_AlternateDnsServerLabel.TabIndex = 5
        Me.m_AlternateDnsServerLabel.Text = "Alternate DNS server:"
        Me.m_AlternateDnsServerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DnsSettingsGroupBox
        '
        Me.m_DnsSettingsGroupBox.AutoSize = True
        Me.m_DnsSettingsGroupBox.Controls.Add(Me.m_DnsServerSettingsTableLayoutPanel)
        Me.m_DnsSettingsGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_DnsSettingsGroupBox.Location = New System.Drawing.Point(5, 68)
        Me.m_DnsSettingsGroupBox.Name = "m_DnsSettingsGroupBox"
        Me.m_DnsSettingsGroupBox.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.m_DnsSettingsGroupBox.Size = New System.Drawing.Size(555, 109)
        Me.m_DnsSettingsGroupBox.TabIndex = 1
        Me.m_DnsSettingsGroupBox.TabStop = False
        Me.m_DnsSettingsGroupBox.Text = "DNS Server Settings"
        '
        'm_DnsServerSettingsTableLayoutPanel
        '
        Me.m_DnsServerSettingsTableLayoutPanel.AutoSize = True
        Me.m_DnsServerSettingsTableLayoutPanel.ColumnCount = 4
        Me.m_DnsServerSettingsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_DnsServerSettingsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_DnsServerSettingsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.50443!))
        Me.m_DnsServerSettingsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 88.49557!))
        Me.m_DnsServerSettingsTableLayoutPanel.Controls.Add(Me.m_GetDnsViaDhcpRadioButton, 0, 0)
        Me.m_DnsServerSettingsTableLayoutPanel.Controls.Add(Me.m_SpecifyStaticDnsServersRadioButton, 0, 1)
        Me.m_DnsServerSettingsTableLayoutPanel.Controls.Add(Me.m_AlternateDnsServerIpAddressControl, 3, 3)
        Me.m_DnsServerSettingsTableLayoutPanel.Controls.Add(Me.m_PreferredDnsServerIpAddressControl, 3, 2)
        Me.m_DnsServerSettingsTableLayoutPanel.Controls.Add(Me.m_AlternateDnsServerLabel, 1, 3)
        Me.m_DnsServerSettingsTableLayoutPanel.Controls.Add(Me.m_PreferredDnsServerLabel, 1, 2)
        Me.m_DnsServerSettingsTableLayoutPanel.Controls.Add(Me.m_GetDnsViaDhcpLabel, 1, 0)
        Me.m_DnsServerSettingsTableLayoutPanel.Controls.Add(Me.m_SpecifyStaticDnsServersLabel, 1, 1)
        Me.m_DnsServerSettingsTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_DnsServerSettingsTableLayoutPanel.Location = New System.Drawing.Point(12, 19)
        Me.m_DnsServerSettingsTableLayoutPanel.Name = "m_DnsServerSettingsTableLayoutPanel"
        Me.m_DnsServerSettingsTableLayoutPanel.RowCount = 4
        Me.m_DnsServerSettingsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DnsServerSettingsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DnsServerSettingsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DnsServerSettingsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DnsServerSettingsTableLayoutPanel.Size = New System.Drawing.Size(531, 84)
        Me.m_DnsServerSettingsTableLayoutPanel.TabIndex = 0
        '
        'm_GetDnsViaDhcpRadioButton
        '
        Me.m_GetDnsViaDhcpRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GetDnsViaDhcpRadioButton.AutoSize = True
        Me.m_GetDnsViaDhcpRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.m_GetDnsViaDhcpRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_GetDnsViaDhcpRadioButton.Name = "m_GetDnsViaDhcpRadioButton"
        Me.m_GetDnsViaDhcpRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_GetDnsViaDhcpRadioButton.TabIndex = 0
        Me.m_GetDnsViaDhcpRadioButton.TabStop = True
        Me.m_GetDnsViaDhcpRadioButton.UseVisualStyleBackColor = True
        '
        'm_SpecifyStaticDnsServersRadioButton
        '
        Me.m_SpecifyStaticDnsServersRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_SpecifyStaticDnsServersRadioButton.AutoSize = True
        Me.m_SpecifyStaticDnsServersRadioButton.Location = New System.Drawing.Point(3, 22)
        Me.m_SpecifyStaticDnsServersRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_SpecifyStaticDnsServersRadioButton.Name = "m_SpecifyStaticDnsServersRadioButton"
        Me.m_SpecifyStaticDnsServersRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_SpecifyStaticDnsServersRadioButton.TabIndex = 1
        Me.m_SpecifyStaticDnsServersRadioButton.TabStop = True
        Me.m_SpecifyStaticDnsServersRadioButton.UseVisualStyleBackColor = True
        '
        'm_GetDnsViaDhcpLabel
        '
        Me.m_GetDnsViaDhcpLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GetDnsViaDhcpLabel.AutoSize = True
        Me.m_DnsServerSettingsTableLayoutPanel.SetColumnSpan(Me.m_GetDnsViaDhcpLabel, 3)
        Me.m_GetDnsViaDhcpLabel.Location = New System.Drawing.Point(17, 3)
        Me.m_GetDnsViaDhcpLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_GetDnsViaDhcpLabel.Name = "m_GetDnsViaDhcpLabel"
        Me.m_GetDnsViaDhcpLabel.Size = New System.Drawing.Size(511, 13)
        Me.m_GetDnsViaDhcpLabel.TabIndex = 2
        Me.m_GetDnsViaDhcpLabel.Text = "Obtain DNS server addresses via DHCP"
        Me.m_GetDnsViaDhcpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_SpecifyStaticDnsServersLabel
        '
        Me.m_SpecifyStaticDnsServersLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_SpecifyStaticDnsServersLabel.AutoSize = True
        Me.m_DnsServerSettingsTableLayoutPanel.SetColumnSpan(Me.m_SpecifyStaticDnsServersLabel, 3)
        Me.m_SpecifyStaticDnsServersLabel.Location = New System.Drawing.Point(17, 22)
        Me.m_SpecifyStaticDnsServersLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_SpecifyStaticDnsServersLabel.Name = "m_SpecifyStaticDnsServersLabel"
        Me.m_SpecifyStaticDnsServersLabel.Size = New System.Drawing.Size(511, 13)
        Me.m_SpecifyStaticDnsServersLabel.TabIndex = 3
        Me.m_SpecifyStaticDnsServersLabel.Text = "Use the following DNS server addresses:"
        Me.m_SpecifyStaticDnsServersLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_AlternateDnsServerIpAddressControl
        '
        Me.m_AlternateDnsServerIpAddressControl.AutoSize = True
        Me.m_AlternateDnsServerIpAddressControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_AlternateDnsServerIpAddressControl.BackColor = System.Drawing.SystemColors.Window
        Me.m_AlternateDnsServerIpAddressControl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.m_AlternateDnsServerIpAddressControl.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_AlternateDnsServerIpAddressControl.IpAddress = Nothing
        Me.m_AlternateDnsServerIpAddressControl.Location = New System.Drawing.Point(180, 64)
        Me.m_AlternateDnsServerIpAddressControl.MaximumAddress = "223.255.255.255"
        Me.m_AlternateDnsServerIpAddressControl.MinimumAddress = "1.0.0.0"
        Me.m_AlternateDnsServerIpAddressControl.Name = "m_AlternateDnsServerIpAddressControl"
        Me.m_AlternateDnsServerIpAddressControl.Size = New System.Drawing.Size(183, 17)
        Me.m_AlternateDnsServerIpAddressControl.TabIndex = 14
        '
        'm_PreferredDnsServerIpAddressControl
        '
        Me.m_PreferredDnsServerIpAddressControl.AutoSize = True
        Me.m_PreferredDnsServerIpAddressControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_PreferredDnsServerIpAddressControl.BackColor = System.Drawing.SystemColors.Window
        Me.m_PreferredDnsServerIpAddressControl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.m_PreferredDnsServerIpAddressControl.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_PreferredDnsServerIpAddressControl.IpAddress = Nothing
        Me.m_PreferredDnsServerIpAddressControl.Location = New System.Drawing.Point(180, 41)
        Me.m_PreferredDnsServerIpAddressControl.MaximumAddress = "223.255.255.255"
        Me.m_PreferredDnsServerIpAddressControl.MinimumAddress = "1.0.0.0"
        Me.m_PreferredDnsServerIpAddressControl.Name = "m_PreferredDnsServerIpAddressControl"
        Me.m_PreferredDnsServerIpAddressControl.Size = New System.Drawing.Size(183, 17)
        Me.m_PreferredDnsServerIpAddressControl.TabIndex = 13
        '
        'WindowsGuestIPv4SettingsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.m_DnsSettingsGroupBox)
        Me.Controls.Add(Me.m_Ipv4SettingsGroupBox)
        Me.Name = "WindowsGuestIPv4SettingsPage"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(565, 255)
        Me.m_Ipv4SettingsGroupBox.ResumeLayout(False)
        Me.m_Ipv4SettingsGroupBox.PerformLayout()
        Me.m_GeneralTableLayoutPanel.ResumeLayout(False)
        Me.m_GeneralTableLayoutPanel.PerformLayout()
        Me.m_DnsSettingsGroupBox.ResumeLayout(False)
        Me.m_DnsSettingsGroupBox.PerformLayout()
        Me.m_DnsServerSettingsTableLayoutPanel.ResumeLayout(False)
        Me.m_DnsServerSettingsTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_Ipv4SettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents m_GeneralTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_GetIpViaDhcpRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_GetStaticIpRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_GetIpViaDhcpLabel As System.Windows.Forms.Label
    Friend WithEvents m_GetStaticIpLabel As System.Windows.Forms.Label
    Friend WithEvents m_PreferredDnsServerLabel As System.Windows.Forms.Label
    Friend WithEvents m_AlternateDnsServerLabel As System.Windows.Forms.Label
    Friend WithEvents m_PreferredDnsServerIpAddressControl As IpAddressControl
    Friend WithEvents m_AlternateDnsServerIpAddressControl As IpAddressControl
    Friend WithEvents m_DnsSettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents m_DnsServerSettingsTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_GetDnsViaDhcpRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_SpecifyStaticDnsServersRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_GetDnsViaDhcpLabel As System.Windows.Forms.Label
    Friend WithEvents m_SpecifyStaticDnsServersLabel As System.Windows.Forms.Label
End Class
End Namespace
