Namespace Controls.WizardControls
Partial Class NetworkPage
	Inherits System.Windows.Forms.UserControl

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.panTop = New System.Windows.Forms.Panel
        Me.cboNicCount = New System.Windows.Forms.ComboBox
        Me.lblNicCount = New System.Windows.Forms.Label
        Me.tctNICs = New System.Windows.Forms.TabControl
        Me.tbNIC1 = New System.Windows.Forms.TabPage
        Me.tablePanNetwork1 = New System.Windows.Forms.TableLayoutPanel
        Me.lblPrivateVLanId1 = New System.Windows.Forms.Label
        Me.lblVLanId1 = New System.Windows.Forms.Label
        Me.lblSubnet1 = New System.Windows.Forms.Label
        Me.cboNetwork1 = New System.Windows.Forms.ComboBox
        Me.cboPrivateVLanId1 = New System.Windows.Forms.ComboBox
        Me.cboVLanId1 = New System.Windows.Forms.ComboBox
        Me.cboSubnet1 = New System.Windows.Forms.ComboBox
        Me.lblNic1 = New System.Windows.Forms.Label
        Me.cboAdapter1 = New System.Windows.Forms.ComboBox
        Me.lblAdapter1 = New System.Windows.Forms.Label
        Me.chkConnect1 = New System.Windows.Forms.CheckBox
        Me.chkWoL1 = New System.Windows.Forms.CheckBox
        Me.chkMACAddress1 = New System.Windows.Forms.CheckBox
        Me.txtMacAddress1 = New System.Windows.Forms.TextBox
        Me.lblMAC1 = New System.Windows.Forms.Label
        Me.tbNIC2 = New System.Windows.Forms.TabPage
        Me.tablePanNetwork2 = New System.Windows.Forms.TableLayoutPanel
        Me.lblNic2 = New System.Windows.Forms.Label
        Me.txtMacAddress2 = New System.Windows.Forms.TextBox
        Me.cboNetwork2 = New System.Windows.Forms.ComboBox
        Me.lblAdapter2 = New System.Windows.Forms.Label
        Me.chkConnect2 = New System.Windows.Forms.CheckBox
        Me.chkWoL2 = New System.Windows.Forms.CheckBox
        Me.chkMACAddress2 = New System.Windows.Forms.CheckBox
        Me.cboAdapter2 = New System.Windows.Forms.ComboBox
        Me.lblSubnet2 = New System.Windows.Forms.Label
        Me.lblVLanId2 = New System.Windows.Forms.Label
        Me.lblPrivateVLanId2 = New System.Windows.Forms.Label
        Me.cboSubnet2 = New System.Windows.Forms.ComboBox
        Me.cboVLanId2 = New System.Windows.Forms.ComboBox
        Me.cboPrivateVLanId2 = New System.Windows.Forms.ComboBox
        Me.lblMAC2 = New System.Windows.Forms.Label
        Me.tbNIC3 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.cboAdapter3 = New System.Windows.Forms.ComboBox
        Me.chkConnect3 = New System.Windows.Forms.CheckBox
        Me.lblAdapter3 = New System.Windows.Forms.Label
        Me.chkWoL3 = New System.Windows.Forms.CheckBox
        Me.cboNetwork3 = New System.Windows.Forms.ComboBox
        Me.txtMacAddress3 = New System.Windows.Forms.TextBox
        Me.lblNic3 = New System.Windows.Forms.Label
        Me.chkMACAddress3 = New System.Windows.Forms.CheckBox
        Me.lblSubnet3 = New System.Windows.Forms.Label
        Me.lblVLanId3 = New System.Windows.Forms.Label
        Me.lblPrivateVLanId3 = New System.Windows.Forms.Label
        Me.cboSubnet3 = New System.Windows.Forms.ComboBox
        Me.cboVLanId3 = New System.Windows.Forms.ComboBox
        Me.cboPrivateVLanId3 = New System.Windows.Forms.ComboBox
        Me.lblMAC3 = New System.Windows.Forms.Label
        Me.tbNIC4 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.chkConnect4 = New System.Windows.Forms.CheckBox
        Me.chkWoL4 = New System.Windows.Forms.CheckBox
        Me.txtMacAddress4 = New System.Windows.Forms.TextBox
        Me.lblNic4 = New System.Windows.Forms.Label
        Me.cboNetwork4 = New System.Windows.Forms.ComboBox
        Me.chkMACAddress4 = New System.Windows.Forms.CheckBox
        Me.lblAdapter4 = New System.Windows.Forms.Label
        Me.cboAdapter4 = New System.Windows.Forms.ComboBox
        Me.lblSubnet4 = New System.Windows.Forms.Label
        Me.lblVLanId4 = New System.Windows.Forms.Label
        Me.lblPrivateVLanId4 = New System.Windows.Forms.Label
        Me.cboSubnet4 = New System.Windows.Forms.ComboBox
        Me.cboVLanId4 = New System.Windows.Forms.ComboBox
        Me.cboPrivateVLanId4 = New System.Windows.Forms.ComboBox
        Me.lblMAC4 = New System.Windows.Forms.Label
        Me.panTop.SuspendLayout()
        Me.tctNICs.SuspendLayout()
        Me.tbNIC1.SuspendLayout()
        Me.tablePanNetwork1.SuspendLayout()
        Me.tbNIC2.SuspendLayout()
        Me.tablePanNetwork2.SuspendLayout()
        Me.tbNIC3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tbNIC4.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.cboNicCount)
        Me.panTop.Controls.Add(Me.lblNicCount)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(8, 8)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(505, 29)
        Me.panTop.TabIndex = 0
        '
        'cboNicCount
        '
        Me.cboNicCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNicCount.FormattingEnabled = True
        Me.cboNicCount.Location = New System.Drawing.Point(363, 0)
        Me.cboNicCount.Name = "cboNicCount"
        Me.cboNicCount.Size = New System.Drawing.Size(121, 21)
        Me.cboNicCount.TabIndex = 1
        '
        'lblNicCount
        '
        Me.lblNicCount.AutoSize = True
        Me.lblNicCount.Location = New System.Drawing.Point(0, 3)
        Me.lblNicCount.Name = "lblNicCount"
        Me.lblNicCount.Size = New System.Drawing.Size(56, 13)
        Me.lblNicCount.TabIndex = 0
        Me.lblNicCount.Text = "NIC Count"
        '
        'tctNICs
        '
        Me.tctNICs.Controls.Add(Me.tbNIC1)
        Me.tctNICs.Controls.Add(Me.tbNIC2)
        Me.tctNICs.Controls.Add(Me.tbNIC3)
        Me.tctNICs.Controls.Add(Me.tbNIC4)
        Me.tctNICs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tctNICs.Location = New System.Drawing.Point(8, 37)
        Me.tctNICs.Name = "tctNICs"
        Me.tctNICs.SelectedIndex = 0
        Me.tctNICs.Size = New System.Drawing.Size(505, 250)
        Me.tctNICs.TabIndex = 1
        '
        'tbNIC1
        '
        Me.tbNIC1.Controls.Add(Me.tablePanNetwork1)
        Me.tbNIC1.Location = New System.Drawing.Point(4, 22)
        Me.tbNIC1.Name = "tbNIC1"
        Me.tbNIC1.Padding = New System.Windows.Forms.Padding(8)
        Me.tbNIC1.Size = New System.Drawing.Size(497, 224)
        Me.tbNIC1.TabIndex = 0
        Me.tbNIC1.Text = "Network 1"
        Me.tbNIC1.UseVisualStyleBackColor = True
        '
        'tablePanNetwork1
        '
        Me.tablePanNetwork1.AutoSize = True
        Me.tablePanNetwork1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tablePanNetwork1.ColumnCount = 6
        Me.tablePanNetwork1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tablePanNetwork1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tablePanNetwork1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tablePanNetwork1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.tablePanNetwork1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tablePanNetwork1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tablePanNetwork1.Controls.Add(Me.lblPrivateVLanId1, 0, 3)
        Me.tablePanNetwork1.Controls.Add(Me.lblVLanId1, 0, 2)
        Me.tablePanNetwork1.Controls.Add(Me.lblSubnet1, 0, 1)
        Me.tablePanNetwork1.Controls.Add(Me.cboNetwork1, 1, 0)
        Me.tablePanNetwork1.Controls.Add(Me.cboPrivateVLanId1, 1, 3)
        Me.tablePanNetwork1.Controls.Add(Me.cboVLanId1, 1, 2)
        Me.tablePanNetwork1.Controls.Add(Me.cboSubnet1, 1, 1)
        Me.tablePanNetwork1.Controls.Add(Me.lblNic1, 0, 0)
        Me.tablePanNetwork1.Controls.Add(Me.cboAdapter1, 5, 0)
        Me.tablePanNetwork1.Controls.Add(Me.lblAdapter1, 4, 0)
        Me.tablePanNetwork1.Controls.Add(Me.chkConnect1, 0, 5)
        Me.tablePanNetwork1.Controls.Add(Me.chkWoL1, 0, 6)
        Me.tablePanNetwork1.Controls.Add(Me.chkMACAddress1, 0, 7)
        Me.tablePanNetwork1.Controls.Add(Me.txtMacAddress1, 5, 7)
        Me.tablePanNetwork1.Controls.Add(Me.lblMAC1, 2, 7)
        Me.tablePanNetwork1.Dock = System.Windows.Forms.DockStyle.Top
        Me.tablePanNetwork1.Location = New System.Drawing.Point(8, 8)
        Me.tablePanNetwork1.Margin = New System.Windows.Forms.Padding(0)
        Me.tablePanNetwork1.Name = "tablePanNetwork1"
        Me.tablePanNetwork1.RowCount = 8
        Me.tablePanNetwork1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.tablePanNetwork1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork1.Size = New System.Drawing.Size(481, 190)
        Me.tablePanNetwork1.TabIndex = 18
        '
        'lblPrivateVLanId1
        '
        Me.lblPrivateVLanId1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrivateVLanId1.AutoSize = True
        Me.lblPrivateVLanId1.Location = New System.Drawing.Point(3, 88)
        Me.lblPrivateVLanId1.Name = "lblPrivateVLanId1"
        Me.lblPrivateVLanId1.Size = New System.Drawing.Size(65, 13)
        Me.lblPrivateVLanId1.TabIndex = 8
        Me.lblPrivateVLanId1.Text = "PVLan ID 1:"
        '
        'lblVLanId1
        '
        Me.lblVLanId1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVLanId1.AutoSize = True
        Me.lblVLanId1.Location = New System.Drawing.Point(3, 61)
        Me.lblVLanId1.Name = "lblVLanId1"
        Me.lblVLanId1.Size = New System.Drawing.Size(65, 13)
        Me.lblVLanId1.TabIndex = 6
        Me.lblVLanId1.Text = "VLan ID 1:"
        '
        'lblSubnet1
        '
        Me.lblSubnet1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubnet1.AutoSize = True
        Me.lblSubnet1.Location = New System.Drawing.Point(3, 34)
        Me.lblSubnet1.Name = "lblSubnet1"
        Me.lblSubnet1.Size = New System.Drawing.Size(65, 13)
        Me.lblSubnet1.TabIndex = 4
        Me.lblSubnet1.Text = "Subnet 1:"
        '
        'cboNetwork1
        '
        Me.cboNetwork1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tablePanNetwork1.SetColumnSpan(Me.cboNetwork1, 2)
        Me.cboNetwork1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNetwork1.FormattingEnabled = True
        Me.cboNetwork1.Location = New System.Drawing.Point(74, 3)
        Me.cboNetwork1.Name = "cboNetwork1"
        Me.cboNetwork1.Size = New System.Drawing.Size(205, 21)
        Me.cboNetwork1.Sorted = True
        Me.cboNetwork1.TabIndex = 2
        '
        'cboPrivateVLanId1
        '
        Me.cboPrivateVLanId1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tablePanNetwork1.SetColumnSpan(Me.cboPrivateVLanId1, 2)
        Me.cboPrivateVLanId1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrivateVLanId1.FormattingEnabled = True
        Me.cboPrivateVLanId1.Location = New System.Drawing.Point(74, 84)
        Me.cboPrivateVLanId1.Name = "cboPrivateVLanId1"
        Me.cboPrivateVLanId1.Size = New System.Drawing.Size(205, 21)
        Me.cboPrivateVLanId1.Sorted = True
        Me.cboPrivateVLanId1.TabIndex = 8
        '
        'cboVLanId1
        '
        Me.cboVLanId1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tablePanNetwork1.SetColumnSpan(Me.cboVLanId1, 2)
        Me.cboVLanId1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVLanId1.FormattingEnabled = True
        Me.cboVLanId1.Location = New System.Drawing.Point(74, 57)
        Me.cboVLanId1.Name = "cboVLanId1"
        Me.cboVLanId1.Size = New System.Drawing.Size(205, 21)
        Me.cboVLanId1.Sorted = True
        Me.cboVLanId1.TabIndex = 6
        '
        'cboSubnet1
        '
        Me.cboSubnet1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tablePanNetwork1.SetColumnSpan(Me.cboSubnet1, 2)
        Me.cboSubnet1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubnet1.FormattingEnabled = True
        Me.cboSubnet1.Location = New System.Drawing.Point(74, 30)
        Me.cboSubnet1.Name = "cboSubnet1"
        Me.cboSubnet1.Size = New System.Drawing.Size(205, 21)
        Me.cboSubnet1.Sorted = True
        Me.cboSubnet1.TabIndex = 4
        '
        'lblNic1
        '
        Me.lblNic1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNic1.AutoSize = True
        Me.lblNic1.Location = New System.Drawing.Point(3, 7)
        Me.lblNic1.Name = "lblNic1"
        Me.lblNic1.Size = New System.Drawing.Size(65, 13)
        Me.lblNic1.TabIndex = 2
        Me.lblNic1.Text = "Network 1:"
        '
        'cboAdapter1
        '
        Me.cboAdapter1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAdapter1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAdapter1.FormattingEnabled = True
        Me.cboAdapter1.Location = New System.Drawing.Point(357, 3)
        Me.cboAdapter1.Name = "cboAdapter1"
        Me.cboAdapter1.Size = New System.Drawing.Size(121, 21)
        Me.cboAdapter1.TabIndex = 10
        '
        'lblAdapter1
        '
        Me.lblAdapter1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAdapter1.AutoSize = True
        Me.lblAdapter1.Location = New System.Drawing.Point(295, 7)
        Me.lblAdapter1.Name = "lblAdapter1"
        Me.lblAdapter1.Size = New System.Drawing.Size(56, 13)
        Me.lblAdapter1.TabIndex = 10
        Me.lblAdapter1.Text = "Adapter 1:"
        Me.lblAdapter1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkConnect1
        '
        Me.chkConnect1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkConnect1.AutoSize = True
        Me.chkConnect1.Checked = True
        Me.chkConnect1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tablePanNetwork1.SetColumnSpan(Me.chkConnect1, 2)
        Me.chkConnect1.Location = New System.Drawing.Point(3, 121)
        Me.chkConnect1.Name = "chkConnect1"
        Me.chkConnect1.Size = New System.Drawing.Size(96, 17)
        Me.chkConnect1.TabIndex = 12
        Me.chkConnect1.Text = "Connect 1"
        Me.chkConnect1.UseVisualStyleBackColor = True
        '
        'chkWoL1
        '
        Me.chkWoL1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWoL1.AutoSize = True
        Me.tablePanNetwork1.SetColumnSpan(Me.chkWoL1, 2)
        Me.chkWoL1.Location = New System.Drawing.Point(3, 144)
        Me.chkWoL1.Name = "chkWoL1"
        Me.chkWoL1.Size = New System.Drawing.Size(96, 17)
        Me.chkWoL1.TabIndex = 14
        Me.chkWoL1.Text = "Wol 1"
        Me.chkWoL1.UseVisualStyleBackColor = True
        '
        'chkMACAddress1
        '
        Me.chkMACAddress1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMACAddress1.AutoSize = True
        Me.tablePanNetwork1.SetColumnSpan(Me.chkMACAddress1, 2)
        Me.chkMACAddress1.Location = New System.Drawing.Point(3, 168)
        Me.chkMACAddress1.Name = "chkMACAddress1"
        Me.chkMACAddress1.Size = New System.Drawing.Size(96, 17)
        Me.chkMACAddress1.TabIndex = 16
        Me.chkMACAddress1.Text = "Manual MAC 1"
        Me.chkMACAddress1.UseVisualStyleBackColor = True
        '
        'txtMacAddress1
        '
        Me.txtMacAddress1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMacAddress1.Enabled = False
        Me.txtMacAddress1.Location = New System.Drawing.Point(357, 167)
        Me.txtMacAddress1.Name = "txtMacAddress1"
        Me.txtMacAddress1.Size = New System.Drawing.Size(121, 20)
        Me.txtMacAddress1.TabIndex = 18
        '
        'lblMAC1
        '
        Me.lblMAC1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMAC1.AutoSize = True
        Me.tablePanNetwork1.SetColumnSpan(Me.lblMAC1, 3)
        Me.lblMAC1.Location = New System.Drawing.Point(105, 170)
        Me.lblMAC1.Name = "lblMAC1"
        Me.lblMAC1.Size = New System.Drawing.Size(246, 13)
        Me.lblMAC1.TabIndex = 9
        Me.lblMAC1.Text = "MAC Add 1:"
        Me.lblMAC1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbNIC2
        '
        Me.tbNIC2.Controls.Add(Me.tablePanNetwork2)
        Me.tbNIC2.Location = New System.Drawing.Point(4, 22)
        Me.tbNIC2.Name = "tbNIC2"
        Me.tbNIC2.Padding = New System.Windows.Forms.Padding(8)
        Me.tbNIC2.Size = New System.Drawing.Size(497, 224)
        Me.tbNIC2.TabIndex = 1
        Me.tbNIC2.Text = "Network 2"
        Me.tbNIC2.UseVisualStyleBackColor = True
        '
        'tablePanNetwork2
        '
        Me.tablePanNetwork2.AutoSize = True
        Me.tablePanNetwork2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tablePanNetwork2.ColumnCount = 6
        Me.tablePanNetwork2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tablePanNetwork2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tablePanNetwork2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tablePanNetwork2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.tablePanNetwork2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tablePanNetwork2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tablePanNetwork2.Controls.Add(Me.lblNic2, 0, 0)
        Me.tablePanNetwork2.Controls.Add(Me.txtMacAddress2, 5, 7)
        Me.tablePanNetwork2.Controls.Add(Me.cboNetwork2, 1, 0)
        Me.tablePanNetwork2.Controls.Add(Me.lblAdapter2, 4, 0)
        Me.tablePanNetwork2.Controls.Add(Me.chkConnect2, 0, 5)
        Me.tablePanNetwork2.Controls.Add(Me.chkWoL2, 0, 6)
        Me.tablePanNetwork2.Controls.Add(Me.chkMACAddress2, 0, 7)
        Me.tablePanNetwork2.Controls.Add(Me.cboAdapter2, 5, 0)
        Me.tablePanNetwork2.Controls.Add(Me.lblSubnet2, 0, 1)
        Me.tablePanNetwork2.Controls.Add(Me.lblVLanId2, 0, 2)
        Me.tablePanNetwork2.Controls.Add(Me.lblPrivateVLanId2, 0, 3)
        Me.tablePanNetwork2.Controls.Add(Me.cboSubnet2, 1, 1)
        Me.tablePanNetwork2.Controls.Add(Me.cboVLanId2, 1, 2)
        Me.tablePanNetwork2.Controls.Add(Me.cboPrivateVLanId2, 1, 3)
        Me.tablePanNetwork2.Controls.Add(Me.lblMAC2, 2, 7)
        Me.tablePanNetwork2.Dock = System.Windows.Forms.DockStyle.Top
        Me.tablePanNetwork2.Location = New System.Drawing.Point(8, 8)
        Me.tablePanNetwork2.Margin = New System.Windows.Forms.Padding(0)
        Me.tablePanNetwork2.Name = "tablePanNetwork2"
        Me.tablePanNetwork2.RowCount = 8
        Me.tablePanNetwork2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.tablePanNetwork2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tablePanNetwork2.Size = New System.Drawing.Size(481, 190)
        Me.tablePanNetwork2.TabIndex = 9
        '
        'lblNic2
        '
        Me.lblNic2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNic2.AutoSize = True
        Me.lblNic2.Location = New System.Drawing.Point(3, 7)
        Me.lblNic2.Name = "lblNic2"
        Me.lblNic2.Size = New System.Drawing.Size(65, 13)
        Me.lblNic2.TabIndex = 2
        Me.lblNic2.Text = "Network 2:"
        '
        'txtMacAddress2
        '
        Me.txtMacAddress2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMacAddress2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtMacAddress2.Enabled = False
        Me.txtMacAddress2.Location = New System.Drawing.Point(357, 167)
        Me.txtMacAddress2.MaxLength = 17
        Me.txtMacAddress2.Name = "txtMacAddress2"
        Me.txtMacAddress2.Size = New System.Drawing.Size(121, 20)
        Me.txtMacAddress2.TabIndex = 18
        '
        'cboNetwork2
        '
        Me.cboNetwork2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tablePanNetwork2.SetColumnSpan(Me.cboNetwork2, 2)
        Me.cboNetwork2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNetwork2.FormattingEnabled = True
        Me.cboNetwork2.Location = New System.Drawing.Point(74, 3)
        Me.cboNetwork2.Name = "cboNetwork2"
        Me.cboNetwork2.Size = New System.Drawing.Size(205, 21)
        Me.cboNetwork2.Sorted = True
        Me.cboNetwork2.TabIndex = 2
        '
        'lblAdapter2
        '
        Me.lblAdapter2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAdapter2.AutoSize = True
        Me.lblAdapter2.Location = New System.Drawing.Point(295, 7)
        Me.lblAdapter2.Name = "lblAdapter2"
        Me.lblAdapter2.Size = New System.Drawing.Size(56, 13)
        Me.lblAdapter2.TabIndex = 10
        Me.lblAdapter2.Text = "Adapter 2:"
        Me.lblAdapter2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkConnect2
        '
        Me.chkConnect2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkConnect2.AutoSize = True
        Me.chkConnect2.Checked = True
        Me.chkConnect2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tablePanNetwork2.SetColumnSpan(Me.chkConnect2, 2)
        Me.chkConnect2.Location = New System.Drawing.Point(3, 121)
        Me.chkConnect2.Name = "chkConnect2"
        Me.chkConnect2.Size = New System.Drawing.Size(170, 17)
        Me.chkConnect2.TabIndex = 12
        Me.chkConnect2.Text = "Connect 2"
        Me.chkConnect2.UseVisualStyleBackColor = True
        '
        'chkWoL2
        '
        Me.chkWoL2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWoL2.AutoSize = True
        Me.tablePanNetwork2.SetColumnSpan(Me.chkWoL2, 2)
        Me.chkWoL2.Location = New System.Drawing.Point(3, 144)
        Me.chkWoL2.Name = "chkWoL2"
        Me.chkWoL2.Size = New System.Drawing.Size(170, 17)
        Me.chkWoL2.TabIndex = 14
        Me.chkWoL2.Text = "Wol 2"
        Me.chkWoL2.UseVisualStyleBackColor = True
        '
        'chkMACAddress2
        '
        Me.chkMACAddress2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMACAddress2.AutoSize = True
        Me.tablePanNetwork2.SetColumnSpan(Me.chkMACAddress2, 2)
        Me.chkMACAddress2.Location = New System.Drawing.Point(3, 168)
        Me.chkMACAddress2.Name = "chkMACAddress2"
        Me.chkMACAddress2.Size = New System.Drawing.Size(170, 17)
        Me.chkMACAddress2.TabIndex = 16
        Me.chkMACAddress2.Text = "Manual MAC 2"
        Me.chkMACAddress2.UseVisualStyleBackColor = True
        '
        'cboAdapter2
        '
        Me.cboAdapter2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAdapter2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAdapter2.FormattingEnabled = True
        Me.cboAdapter2.Location = New System.Drawing.Point(357, 3)
        Me.cboAdapter2.Name = "cboAdapter2"
        Me.cboAdapter2.Size = New System.Drawing.Size(121, 21)
        Me.cboAdapter2.TabIndex = 10
        '
        'lblSubnet2
        '
        Me.lblSubnet2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubnet2.AutoSize = True
        Me.lblSubnet2.Location = New System.Drawing.Point(3, 34)
        Me.lblSubnet2.Name = "lblSubnet2"
        Me.lblSubnet2.Size = New System.Drawing.Size(65, 13)
        Me.lblSubnet2.TabIndex = 4
        Me.lblSubnet2.Text = "Subnet 2:"
        '
        'lblVLanId2
        '
        Me.lblVLanId2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVLanId2.AutoSize = True
        Me.lblVLanId2.Location = New System.Drawing.Point(3, 61)
        Me.lblVLanId2.Name = "lblVLanId2"
        Me.lblVLanId2.Size = New System.Drawing.Size(65, 13)
        Me.lblVLanId2.TabIndex = 6
        Me.lblVLanId2.Text = "VLan ID 2:"
        '
        'lblPrivateVLanId2
        '
        Me.lblPrivateVLanId2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrivateVLanId2.AutoSize = True
        Me.lblPrivateVLanId2.Location = New System.Drawing.Point(3, 88)
        Me.lblPrivateVLanId2.Name = "lblPrivateVLanId2"
        Me.lblPrivateVLanId2.Size = New System.Drawing.Size(65, 13)
        Me.lblPrivateVLanId2.TabIndex = 8
        Me.lblPrivateVLanId2.Text = "PVLan ID 2:"
        '
        'cboSubnet2
        '
        Me.cboSubnet2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tablePanNetwork2.SetColumnSpan(Me.cboSubnet2, 2)
        Me.cboSubnet2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubnet2.FormattingEnabled = True
        Me.cboSubnet2.Location = New System.Drawing.Point(74, 30)
        Me.cboSubnet2.Name = "cboSubnet2"
        Me.cboSubnet2.Size = New System.Drawing.Size(205, 21)
        Me.cboSubnet2.Sorted = True
        Me.cboSubnet2.TabIndex = 4
        '
        'cboVLanId2
        '
        Me.cboVLanId2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tablePanNetwork2.SetColumnSpan(Me.cboVLanId2, 2)
        Me.cboVLanId2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVLanId2.FormattingEnabled = True
        Me.cboVLanId2.Location = New System.Drawing.Point(74, 57)
        Me.cboVLanId2.Name = "cboVLanId2"
        Me.cboVLanId2.Size = New System.Drawing.Size(205, 21)
        Me.cboVLanId2.Sorted = True
        Me.cboVLanId2.TabIndex = 6
        '
        'cboPrivateVLanId2
        '
        Me.cboPrivateVLanId2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tablePanNetwork2.SetColumnSpan(Me.cboPrivateVLanId2, 2)
        Me.cboPrivateVLanId2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrivateVLanId2.FormattingEnabled = True
        Me.cboPrivateVLanId2.Location = New System.Drawing.Point(74, 84)
        Me.cboPrivateVLanId2.Name = "cboPrivateVLanId2"
        Me.cboPrivateVLanId2.Size = New System.Drawing.Size(205, 21)
        Me.cboPrivateVLanId2.Sorted = True
        Me.cboPrivateVLanId2.TabIndex = 8
        '
        'lblMAC2
        '
        Me.lblMAC2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMAC2.AutoSize = True
        Me.tablePanNetwork2.SetColumnSpan(Me.lblMAC2, 3)
        Me.lblMAC2.Location = New System.Drawing.Point(179, 170)
        Me.lblMAC2.Name = "lblMAC2"
        Me.lblMAC2.Size = New System.Drawing.Size(172, 13)
        Me.lblMAC2.TabIndex = 18
        Me.lblMAC2.Text = "MAC Add 2:"
        Me.lblMAC2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbNIC3
        '
        Me.tbNIC3.Controls.Add(Me.TableLayoutPanel1)
        Me.tbNIC3.Location = New System.Drawing.Point(4, 22)
        Me.tbNIC3.Name = "tbNIC3"
        Me.tbNIC3.Padding = New System.Windows.Forms.Padding(8)
        Me.tbNIC3.Size = New System.Drawing.Size(497, 224)
        Me.tbNIC3.TabIndex = 2
        Me.tbNIC3.Text = "Network 3"
        Me.tbNIC3.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.cboAdapter3, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkConnect3, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAdapter3, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkWoL3, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.cboNetwork3, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtMacAddress3, 5, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblNic3, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkMACAddress3, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSubnet3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblVLanId3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrivateVLanId3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.cboSubnet3, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cboVLanId3, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cboPrivateVLanId3, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMAC3, 2, 7)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(8, 8)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(481, 190)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'cboAdapter3
        '
        Me.cboAdapter3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAdapter3.FormattingEnabled = True
        Me.cboAdapter3.Location = New System.Drawing.Point(357, 3)
        Me.cboAdapter3.Name = "cboAdapter3"
        Me.cboAdapter3.Size = New System.Drawing.Size(121, 21)
        Me.cboAdapter3.TabIndex = 10
        '
        'chkConnect3
        '
        Me.chkConnect3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkConnect3.AutoSize = True
        Me.chkConnect3.Checked = True
        Me.chkConnect3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TableLayoutPanel1.SetColumnSpan(Me.chkConnect3, 2)
        Me.chkConnect3.Location = New System.Drawing.Point(3, 121)
        Me.chkConnect3.Name = "chkConnect3"
        Me.chkConnect3.Size = New System.Drawing.Size(170, 17)
        Me.chkConnect3.TabIndex = 12
        Me.chkConnect3.Text = "Connect 3:"
        Me.chkConnect3.UseVisualStyleBackColor = True
        '
        'lblAdapter3
        '
        Me.lblAdapter3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAdapter3.AutoSize = True
        Me.lblAdapter3.Location = New System.Drawing.Point(295, 7)
        Me.lblAdapter3.Name = "lblAdapter3"
        Me.lblAdapter3.Size = New System.Drawing.Size(56, 13)
        Me.lblAdapter3.TabIndex = 10
        Me.lblAdapter3.Text = "Adapter 3:"
        Me.lblAdapter3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkWoL3
        '
        Me.chkWoL3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWoL3.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.chkWoL3, 2)
        Me.chkWoL3.Location = New System.Drawing.Point(3, 144)
        Me.chkWoL3.Name = "chkWoL3"
        Me.chkWoL3.Size = New System.Drawing.Size(170, 17)
        Me.chkWoL3.TabIndex = 14
        Me.chkWoL3.Text = "Wol 3"
        Me.chkWoL3.UseVisualStyleBackColor = True
        '
        'cboNetwork3
        '
        Me.cboNetwork3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.cboNetwork3, 2)
        Me.cboNetwork3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNetwork3.FormattingEnabled = True
        Me.cboNetwork3.Location = New System.Drawing.Point(74, 3)
        Me.cboNetwork3.Name = "cboNetwork3"
        Me.cboNetwork3.Size = New System.Drawing.Size(205, 21)
        Me.cboNetwork3.Sorted = True
        Me.cboNetwork3.TabIndex = 2
        '
        'txtMacAddress3
        '
        Me.txtMacAddress3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMacAddress3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtMacAddress3.Enabled = False
        Me.txtMacAddress3.Location = New System.Drawing.Point(357, 167)
        Me.txtMacAddress3.MaxLength = 17
        Me.txtMacAddress3.Name = "txtMacAddress3"
        Me.txtMacAddress3.Size = New System.Drawing.Size(121, 20)
        Me.txtMacAddress3.TabIndex = 18
        '
        'lblNic3
        '
        Me.lblNic3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNic3.AutoSize = True
        Me.lblNic3.Location = New System.Drawing.Point(3, 7)
        Me.lblNic3.Name = "lblNic3"
        Me.lblNic3.Size = New System.Drawing.Size(65, 13)
        Me.lblNic3.TabIndex = 2
        Me.lblNic3.Text = "Network 3:"
        '
        'chkMACAddress3
        '
        Me.chkMACAddress3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMACAddress3.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.chkMACAddress3, 2)
        Me.chkMACAddress3.Location = New System.Drawing.Point(3, 168)
        Me.chkMACAddress3.Name = "chkMACAddress3"
        Me.chkMACAddress3.Size = New System.Drawing.Size(170, 17)
        Me.chkMACAddress3.TabIndex = 16
        Me.chkMACAddress3.Text = "Manual MAC 3"
        Me.chkMACAddress3.UseVisualStyleBackColor = True
        '
        'lblSubnet3
        '
        Me.lblSubnet3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubnet3.AutoSize = True
        Me.lblSubnet3.Location = New System.Drawing.Point(3, 34)
        Me.lblSubnet3.Name = "lblSubnet3"
        Me.lblSubnet3.Size = New System.Drawing.Size(65, 13)
        Me.lblSubnet3.TabIndex = 4
        Me.lblSubnet3.Text = "Subnet 3:"
        '
        'lblVLanId3
        '
        Me.lblVLanId3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVLanId3.AutoSize = True
        Me.lblVLanId3.Location = New System.Drawing.Point(3, 61)
        Me.lblVLanId3.Name = "lblVLanId3"
        Me.lblVLanId3.Size = New System.Drawing.Size(65, 13)
        Me.lblVLanId3.TabIndex = 6
        Me.lblVLanId3.Text = "VLan ID 3:"
        '
        'lblPrivateVLanId3
        '
        Me.lblPrivateVLanId3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrivateVLanId3.AutoSize = True
        Me.lblPrivateVLanId3.Location = New System.Drawing.Point(3, 88)
        Me.lblPrivateVLanId3.Name = "lblPrivateVLanId3"
        Me.lblPrivateVLanId3.Size = New System.Drawing.Size(65, 13)
        Me.lblPrivateVLanId3.TabIndex = 8
        Me.lblPrivateVLanId3.Text = "PVLan ID 3:"
        '
        'cboSubnet3
        '
        Me.cboSubnet3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.cboSubnet3, 2)
        Me.cboSubnet3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubnet3.FormattingEnabled = True
        Me.cboSubnet3.Location = New System.Drawing.Point(74, 30)
        Me.cboSubnet3.Name = "cboSubnet3"
        Me.cboSubnet3.Size = New System.Drawing.Size(205, 21)
        Me.cboSubnet3.Sorted = True
        Me.cboSubnet3.TabIndex = 4
        '
        'cboVLanId3
        '
        Me.cboVLanId3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.cboVLanId3, 2)
        Me.cboVLanId3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVLanId3.FormattingEnabled = True
        Me.cboVLanId3.Location = New System.Drawing.Point(74, 57)
        Me.cboVLanId3.Name = "cboVLanId3"
        Me.cboVLanId3.Size = New System.Drawing.Size(205, 21)
        Me.cboVLanId3.Sorted = True
        Me.cboVLanId3.TabIndex = 6
        '
        'cboPrivateVLanId3
        '
        Me.cboPrivateVLanId3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.cboPrivateVLanId3, 2)
        Me.cboPrivateVLanId3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrivateVLanId3.FormattingEnabled = True
        Me.cboPrivateVLanId3.Location = New System.Drawing.Point(74, 84)
        Me.cboPrivateVLanId3.Name = "cboPrivateVLanId3"
        Me.cboPrivateVLanId3.Size = New System.Drawing.Size(205, 21)
        Me.cboPrivateVLanId3.Sorted = True
        Me.cboPrivateVLanId3.TabIndex = 8
        '
        'lblMAC3
        '
        Me.lblMAC3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMAC3.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblMAC3, 3)
        Me.lblMAC3.Location = New System.Drawing.Point(179, 170)
        Me.lblMAC3.Name = "lblMAC3"
        Me.lblMAC3.Size = New System.Drawing.Size(172, 13)
        Me.lblMAC3.TabIndex = 18
        Me.lblMAC3.Text = "MAC Add 3:"
        Me.lblMAC3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbNIC4
        '
        Me.tbNIC4.Controls.Add(Me.TableLayoutPanel2)
        Me.tbNIC4.Location = New System.Drawing.Point(4, 22)
        Me.tbNIC4.Name = "tbNIC4"
        Me.tbNIC4.Padding = New System.Windows.Forms.Padding(8)
        Me.tbNIC4.Size = New System.Drawing.Size(497, 224)
        Me.tbNIC4.TabIndex = 3
        Me.tbNIC4.Text = "Network 4"
        Me.tbNIC4.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 6
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.chkConnect4, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.chkWoL4, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.txtMacAddress4, 5, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.lblNic4, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cboNetwork4, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.chkMACAddress4, 0, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.lblAdapter4, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cboAdapter4, 5, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblSubnet4, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblVLanId4, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblPrivateVLanId4, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.cboSubnet4, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.cboVLanId4, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.cboPrivateVLanId4, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.lblMAC4, 2, 7)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(8, 8)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 8
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(481, 190)
        Me.TableLayoutPanel2.TabIndex = 6
        '
        'chkConnect4
        '
        Me.chkConnect4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkConnect4.AutoSize = True
        Me.chkConnect4.Checked = True
        Me.chkConnect4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TableLayoutPanel2.SetColumnSpan(Me.chkConnect4, 2)
        Me.chkConnect4.Location = New System.Drawing.Point(3, 121)
        Me.chkConnect4.Name = "chkConnect4"
        Me.chkConnect4.Size = New System.Drawing.Size(170, 17)
        Me.chkConnect4.TabIndex = 12
        Me.chkConnect4.Text = "Connect 4"
        Me.chkConnect4.UseVisualStyleBackColor = True
        '
        'chkWoL4
        '
        Me.chkWoL4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWoL4.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.chkWoL4, 2)
        Me.chkWoL4.Location = New System.Drawing.Point(3, 144)
        Me.chkWoL4.Name = "chkWoL4"
        Me.chkWoL4.Size = New System.Drawing.Size(170, 17)
        Me.chkWoL4.TabIndex = 14
        Me.chkWoL4.Text = "Wol 4"
        Me.chkWoL4.UseVisualStyleBackColor = True
        '
        'txtMacAddress4
        '
        Me.txtMacAddress4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMacAddress4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtMacAddress4.Enabled = False
        Me.txtMacAddress4.Location = New System.Drawing.Point(357, 167)
        Me.txtMacAddress4.MaxLength = 17
        Me.txtMacAddress4.Name = "txtMacAddress4"
        Me.txtMacAddress4.Size = New System.Drawing.Size(121, 20)
        Me.txtMacAddress4.TabIndex = 18
        '
        'lblNic4
        '
        Me.lblNic4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNic4.AutoSize = True
        Me.lblNic4.Location = New System.Drawing.Point(3, 7)
        Me.lblNic4.Name = "lblNic4"
        Me.lblNic4.Size = New System.Drawing.Size(65, 13)
        Me.lblNic4.TabIndex = 2
        Me.lblNic4.Text = "Network 4:"
        '
        'cboNetwork4
        '
        Me.cboNetwork4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.SetColumnSpan(Me.cboNetwork4, 2)
        Me.cboNetwork4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNetwork4.FormattingEnabled = True
        Me.cboNetwork4.Location = New System.Drawing.Point(74, 3)
        Me.cboNetwork4.Name = "cboNetwork4"
        Me.cboNetwork4.Size = New System.Drawing.Size(205, 21)
        Me.cboNetwork4.Sorted = True
        Me.cboNetwork4.TabIndex = 2
        '
        'chkMACAddress4
        '
        Me.chkMACAddress4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMACAddress4.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.chkMACAddress4, 2)
        Me.chkMACAddress4.Location = New System.Drawing.Point(3, 168)
        Me.chkMACAddress4.Name = "chkMACAddress4"
        Me.chkMACAddress4.Size = New System.Drawing.Size(170, 17)
        Me.chkMACAddress4.TabIndex = 16
        Me.chkMACAddress4.Text = "Manual MAC 4"
        Me.chkMACAddress4.UseVisualStyleBackColor = True
        '
        'lblAdapter4
        '
        Me.lblAdapter4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAdapter4.AutoSize = True
        Me.lblAdapter4.Location = New System.Drawing.Point(295, 7)
        Me.lblAdapter4.Name = "lblAdapter4"
        Me.lblAdapter4.Size = New System.Drawing.Size(56, 13)
        Me.lblAdapter4.TabIndex = 10
        Me.lblAdapter4.Text = "Adapter 4:"
        Me.lblAdapter4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboAdapter4
        '
        Me.cboAdapter4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAdapter4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAdapter4.FormattingEnabled = True
        Me.cboAdapter4.Location = New System.Drawing.Point(357, 3)
        Me.cboAdapter4.Name = "cboAdapter4"
        Me.cboAdapter4.Size = New System.Drawing.Size(121, 21)
        Me.cboAdapter4.TabIndex = 10
        '
        'lblSubnet4
        '
        Me.lblSubnet4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubnet4.AutoSize = True
        Me.lblSubnet4.Location = New System.Drawing.Point(3, 34)
        Me.lblSubnet4.Name = "lblSubnet4"
        Me.lblSubnet4.Size = New System.Drawing.Size(65, 13)
        Me.lblSubnet4.TabIndex = 4
        Me.lblSubnet4.Text = "Subnet 4:"
        '
        'lblVLanId4
        '
        Me.lblVLanId4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVLanId4.AutoSize = True
        Me.lblVLanId4.Location = New System.Drawing.Point(3, 61)
        Me.lblVLanId4.Name = "lblVLanId4"
        Me.lblVLanId4.Size = New System.Drawing.Size(65, 13)
        Me.lblVLanId4.TabIndex = 6
        Me.lblVLanId4.Text = "VLan ID 4:"
        '
        'lblPrivateVLanId4
        '
        Me.lblPrivateVLanId4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrivateVLanId4.AutoSize = True
        Me.lblPrivateVLanId4.Location = New System.Drawing.Point(3, 88)
        Me.lblPrivateVLanId4.Name = "lblPrivateVLanId4"
        Me.lblPrivateVLanId4.Size = New System.Drawing.Size(65, 13)
        Me.lblPrivateVLanId4.TabIndex = 8
        Me.lblPrivateVLanId4.Text = "PVLan ID 4:"
        '
        'cboSubnet4
        '
        Me.cboSubnet4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.SetColumnSpan(Me.cboSubnet4, 2)
        Me.cboSubnet4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubnet4.FormattingEnabled = True
        Me.cboSubnet4.Location = New System.Drawing.Point(74, 30)
        Me.cboSubnet4.Name = "cboSubnet4"
        Me.cboSubnet4.Size = New System.Drawing.Size(205, 21)
        Me.cboSubnet4.Sorted = True
        Me.cboSubnet4.TabIndex = 4
        '
        'cboVLanId4
        '
        Me.cboVLanId4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.SetColumnSpan(Me.cboVLanId4, 2)
        Me.cboVLanId4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVLanId4.FormattingEnabled = True
        Me.cboVLanId4.Location = New System.Drawing.Point(74, 57)
        Me.cboVLanId4.Name = "cboVLanId4"
        Me.cboVLanId4.Size = New System.Drawing.Size(205, 21)
        Me.cboVLanId4.Sorted = True
        Me.cboVLanId4.TabIndex = 6
        '
        'cboPrivateVLanId4
        '
        Me.cboPrivateVLanId4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.SetColumnSpan(Me.cboPrivateVLanId4, 2)
        Me.cboPrivateVLanId4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrivateVLanId4.FormattingEnabled = True
        Me.cboPrivateVLanId4.Location = New System.Drawing.Point(74, 84)
        Me.cboPrivateVLanId4.Name = "cboPrivateVLanId4"
        Me.cboPrivateVLanId4.Size = New System.Drawing.Size(205, 21)
        Me.cboPrivateVLanId4.Sorted = True
        Me.cboPrivateVLanId4.TabIndex = 8
        '
        'lblMAC4
        '
        Me.lblMAC4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMAC4.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.lblMAC4, 3)
        Me.lblMAC4.Location = New System.Drawing.Point(179, 170)
        Me.lblMAC4.Name = "lblMAC4"
        Me.lblMAC4.Size = New System.Drawing.Size(172, 13)
        Me.lblMAC4.TabIndex = 18
        Me.lblMAC4.Text = "MAC Add 4:"
        Me.lblMAC4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NetworkPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.tctNICs)
        Me.Controls.Add(Me.panTop)
        Me.MinimumSize = New System.Drawing.Size(480, 0)
        Me.Name = "NetworkPage"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Size = New System.Drawing.Size(521, 295)
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.tctNICs.ResumeLayout(False)
        Me.tbNIC1.ResumeLayout(False)
        Me.tbNIC1.PerformLayout()
        Me.tablePanNetwork1.ResumeLayout(False)
        Me.tablePanNetwork1.PerformLayout()
        Me.tbNIC2.ResumeLayout(False)
        Me.tbNIC2.PerformLayout()
        Me.tablePanNetwork2.ResumeLayout(False)
        Me.tablePanNetwork2.PerformLayout()
        Me.tbNIC3.ResumeLayout(False)
        Me.tbNIC3.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.tbNIC4.ResumeLayout(False)
        Me.tbNIC4.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
