Namespace Controls
Partial Class ServerClientUI
	Inherits System.Windows.Forms.UserControl

#Region " Component Designer generated code "

	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServerClientUI))
		Me.panSeparator2 = New System.Windows.Forms.Panel
		Me.tspHost = New System.Windows.Forms.ToolStrip
		Me.tsbStop = New System.Windows.Forms.ToolStripButton
		Me.tsbPause = New System.Windows.Forms.ToolStripButton
		Me.tsbStart = New System.Windows.Forms.ToolStripButton
		Me.tsbReset = New System.Windows.Forms.ToolStripButton
		Me.tssUno = New System.Windows.Forms.ToolStripSeparator
		Me.tsbOperation = New System.Windows.Forms.ToolStripDropDownButton
		Me.tsbGuestShutdown = New System.Windows.Forms.ToolStripMenuItem
		Me.tsbGuestReboot = New System.Windows.Forms.ToolStripMenuItem
		Me.tssDue = New System.Windows.Forms.ToolStripSeparator
		Me.tsbConvertInVM = New System.Windows.Forms.ToolStripMenuItem
		Me.tsbConvertInTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.tssTre = New System.Windows.Forms.ToolStripSeparator
		Me.tsbMigrate = New System.Windows.Forms.ToolStripMenuItem
		Me.tssSette = New System.Windows.Forms.ToolStripSeparator
		Me.tsbClone = New System.Windows.Forms.ToolStripMenuItem
		Me.tsbCloneToTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.tssOtto = New System.Windows.Forms.ToolStripSeparator
		Me.tsbDeleteVM = New System.Windows.Forms.ToolStripMenuItem
		Me.tsbRepairVM = New System.Windows.Forms.ToolStripMenuItem
		Me.tssCinque = New System.Windows.Forms.ToolStripSeparator
		Me.tsbProtokoll = New System.Windows.Forms.ToolStripButton
		Me.tssConsole = New System.Windows.Forms.ToolStripSeparator
		Me.tsbConsole = New System.Windows.Forms.ToolStripButton
		Me.tssSei = New System.Windows.Forms.ToolStripSeparator
		Me.tsbRefresh = New System.Windows.Forms.ToolStripButton
		Me.tssQuattro = New System.Windows.Forms.ToolStripSeparator
		Me.tsbCreateVMs = New System.Windows.Forms.ToolStripDropDownButton
		Me.tsbCreateDirectly = New System.Windows.Forms.ToolStripMenuItem
		Me.tsbCreateNewConfig = New System.Windows.Forms.ToolStripMenuItem
		Me.tsbCreateViaClone = New System.Windows.Forms.ToolStripMenuItem
		Me.tsbAssign = New System.Windows.Forms.ToolStripButton
		Me.tsbRemoveAssign = New System.Windows.Forms.ToolStripButton
		Me.tssEdit = New System.Windows.Forms.ToolStripSeparator
		Me.tsbEdit = New System.Windows.Forms.ToolStripButton
		Me.tsbCopyTemplate = New System.Windows.Forms.ToolStripButton
		Me.cmsServerClient = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.tsmStop = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmPause = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmStart = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmReset = New System.Windows.Forms.ToolStripMenuItem
		Me.tssOne = New System.Windows.Forms.ToolStripSeparator
		Me.tsmGuestShutdown = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmGuestReboot = New System.Windows.Forms.ToolStripMenuItem
		Me.tssTwo = New System.Windows.Forms.ToolStripSeparator
		Me.tsmConvertInVM = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmConvertInTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.tssThree = New System.Windows.Forms.ToolStripSeparator
		Me.tsmMigrate = New System.Windows.Forms.ToolStripMenuItem
		Me.tssSeven = New System.Windows.Forms.ToolStripSeparator
		Me.tsmClone = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmCloneToTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.tssFive = New System.Windows.Forms.ToolStripSeparator
		Me.tsmProtokoll = New System.Windows.Forms.ToolStripMenuItem
		Me.tssCMConsole = New System.Windows.Forms.ToolStripSeparator
		Me.tsmConsole = New System.Windows.Forms.ToolStripMenuItem
		Me.tssSix = New System.Windows.Forms.ToolStripSeparator
		Me.tsmRefresh = New System.Windows.Forms.ToolStripMenuItem
		Me.tssFour = New System.Windows.Forms.ToolStripSeparator
		Me.tsmCreateVMs = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmCreateDirectly = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmCreateNewConfig = New System.Windows.Forms.ToolStripMenuItem
		Me.cmCreateViaClone = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmAssign = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmRemoveAssign = New System.Windows.Forms.ToolStripMenuItem
		Me.tssCMEdit = New System.Windows.Forms.ToolStripSeparator
		Me.cmEdit = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmCopyTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.tssEight = New System.Windows.Forms.ToolStripSeparator
		Me.tsmDeleteVM = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmRepairVM = New System.Windows.Forms.ToolStripMenuItem
		Me.panControl = New System.Windows.Forms.Panel
		Me.tspBottom = New System.Windows.Forms.ToolStrip
		Me.tslMessage = New System.Windows.Forms.ToolStripLabel
		Me.tpbLoader = New System.Windows.Forms.ToolStripProgressBar
		Me.grbStatus = New System.Windows.Forms.GroupBox
		Me.panStatusbox = New System.Windows.Forms.Panel
		Me.picStatus = New System.Windows.Forms.PictureBox
		Me.txtStatus = New System.Windows.Forms.TextBox
		Me.lblVMStatus = New System.Windows.Forms.Label
		Me.panStatus = New System.Windows.Forms.Panel
		Me.tspHost.SuspendLayout()
		Me.cmsServerClient.SuspendLayout()
		Me.tspBottom.SuspendLayout()
		Me.grbStatus.SuspendLayout()
		Me.panStatusbox.SuspendLayout()
		CType(Me.picStatus, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'panSeparator2
		'
		Me.panSeparator2.Dock = System.Windows.Forms.DockStyle.Top
		Me.panSeparator2.Location = New System.Drawing.Point(0, 25)
		Me.panSeparator2.Name = "panSeparator2"
		Me.panSeparator2.Size = New System.Drawing.Size(750, 4)
		Me.panSeparator2.TabIndex = 35
		'
		'tspHost
		'
		Me.tspHost.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.tspHost.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbStop, Me.tsbPause, Me.tsbStart, Me.tsbReset, Me.tssUno, Me.tsbOperation, Me.tssCinque, Me.tsbProtokoll, Me.tssConsole, Me.tsbConsole, Me.tssSei, Me.tsbRefresh, Me.tssQuattro, Me.tsbCreateVMs, Me.tsbAssign, Me.tsbRemoveAssign, Me.tssEdit, Me.tsbEdit, Me.tsbCopyTemplate})
		Me.tspHost.Location = New System.Drawing.Point(0, 0)
		Me.tspHost.Name = "tspHost"
		Me.tspHost.Size = New System.Drawing.Size(750, 25)
		Me.tspHost.TabIndex = 34
		Me.tspHost.TabStop = True
		Me.tspHost.Text = "ToolStrip1"
		'
		'tsbStop
		'
		Me.tsbStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsbStop.Image = CType(resources.GetObject("tsbStop.Image"), System.Drawing.Image)
		Me.tsbStop.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbStop.Name = "tsbStop"
		Me.tsbStop.Size = New System.Drawing.Size(23, 22)
		Me.tsbStop.Text = "Stop"
		'
		'tsbPause
		'
		Me.tsbPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsbPause.Image = CType(resources.GetObject("tsbPause.Image"), System.Drawing.Image)
		Me.tsbPause.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbPause.Name = "tsbPause"
		Me.tsbPause.Size = New System.Drawing.Size(23, 22)
		Me.tsbPause.Text = "Pause"
		'
		'tsbStart
		'
		Me.tsbStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsbStart.Image = CType(resources.GetObject("tsbStart.Image"), System.Drawing.Image)
		Me.tsbStart.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbStart.Name = "tsbStart"
		Me.tsbStart.Size = New System.Drawing.Size(23, 22)
		Me.tsbStart.Text = "Start"
		'
		'tsbReset
		'
		Me.tsbReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsbReset.Image = CType(resources.GetObject("tsbReset.Image"), System.Drawing.Image)
		Me.tsbReset.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbReset.Name = "tsbReset"
		Me.tsbReset.Size = New System.Drawing.Size(23, 22)
		Me.tsbReset.Text = "Reset"
		'
		'tssUno
		'
		Me.tssUno.Name = "tssUno"
		Me.tssUno.Size = New System.Drawing.Size(6, 25)
		'
		'tsbOperation
		'
		Me.tsbOperation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbGuestShutdown, Me.tsbGuestReboot, Me.tssDue, Me.tsbConvertInVM, Me.tsbConvertInTemplate, Me.tssTre, Me.tsbMigrate, Me.tssSette, Me.tsbClone, Me.tsbCloneToTemplate, Me.tssOtto, Me.tsbDeleteVM, Me.tsbRepairVM})
		Me.tsbOperation.Image = CType(resources.GetObject("tsbOperation.Image"), System.Drawing.Image)
		Me.tsbOperation.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbOperation.Name = "tsbOperation"
		Me.tsbOperation.Size = New System.Drawing.Size(84, 22)
		Me.tsbOperation.Text = "Operation"
		'
		'tsbGuestShutdown
		'
		Me.tsbGuestShutdown.Name = "tsbGuestShutdown"
		Me.tsbGuestShutdown.Size = New System.Drawing.Size(167, 22)
		Me.tsbGuestShutdown.Text = "Guest Shutdown"
		'
		'tsbGuestReboot
		'
		Me.tsbGuestReboot.Name = "tsbGuestReboot"
		Me.tsbGuestReboot.Size = New System.Drawing.Size(167, 22)
		Me.tsbGuestReboot.Text = "Guest Reboot"
		'
		'tssDue
		'
		Me.tssDue.Name = "tssDue"
		Me.tssDue.Size = New System.Drawing.Size(164, 6)
		'
		'tsbConvertInVM
		'
		Me.tsbConvertInVM.Name = "tsbConvertInVM"
		Me.tsbConvertInVM.Size = New System.Drawing.Size(167, 22)
		Me.tsbConvertInVM.Text = "ConvertInVM"
		'
		'tsbConvertInTemplate
		'
		Me.tsbConvertInTemplate.Name = "tsbConvertInTemplate"
		Me.tsbConvertInTemplate.Size = New System.Drawing.Size(167, 22)
		Me.tsbConvertInTemplate.Text = "ConvertInTemplate"
		'
		'tssTre
		'
		Me.tssTre.Name = "tssTre"
		Me.tssTre.Size = New System.Drawing.Size(164, 6)
		'
		'tsbMigrate
		'
		Me.tsbMigrate.Name = "tsbMigrate"
		Me.tsbMigrate.Size = New System.Drawing.Size(167, 22)
		Me.tsbMigrate.Text = "Migrate"
		'
		'tssSette
		'
		Me.tssSette.Name = "tssSette"
		Me.tssSette.Size = New System.Drawing.Size(164, 6)
		'
		'tsbClone
		'
		Me.tsbClone.Name = "tsbClone"
		Me.tsbClone.Size = New System.Drawing.Size(167, 22)
		Me.tsbClone.Text = "Clone"
		'
		'tsbCloneToTemplate
		'
		Me.tsbCloneToTemplate.Name = "tsbCloneToTemplate"
		Me.tsbCloneToTemplate.Size = New System.Drawing.Size(167, 22)
		Me.tsbCloneToTemplate.Text = "Clone to template"
		'
		'tssOtto
		'
		Me.tssOtto.Name = "tssOtto"
		Me.tssOtto.Size = New System.Drawing.Size(164, 6)
		'
		'tsbDeleteVM
		'
		Me.tsbDeleteVM.Name = "tsbDeleteVM"
		Me.tsbDeleteVM.Size = New System.Drawing.Size(167, 22)
		Me.tsbDeleteVM.Text = "Delete"
		'
		'tsbRepairVM
		'
		Me.tsbRepairVM.Name = "tsbRepairVM"
		Me.tsbRepairVM.Size = New System.Drawing.Size(167, 22)
		Me.tsbRepairVM.Text = "Repair"
		'
		'tssCinque
		'
		Me.tssCinque.Name = "tssCinque"
		Me.tssCinque.Size = New System.Drawing.Size(6, 25)
		'
		'tsbProtokoll
		'
		Me.tsbProtokoll.Image = CType(resources.GetObject("tsbProtokoll.Image"), System.Drawing.Image)
		Me.tsbProtokoll.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbProtokoll.Name = "tsbProtokoll"
		Me.tsbProtokoll.Size = New System.Drawing.Size(68, 22)
		Me.tsbProtokoll.Text = "Protokoll"
		'
		'tssConsole
		'
		Me.tssConsole.Name = "tssConsole"
		Me.tssConsole.Size = New System.Drawing.Size(6, 25)
		'
		'tsbConsole
		'
		Me.tsbConsole.Image = CType(resources.GetObject("tsbConsole.Image"), System.Drawing.Image)
		Me.tsbConsole.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbConsole.Name = "tsbConsole"
		Me.tsbConsole.Size = New System.Drawing.Size(77, 22)
		Me.tsbConsole.Text = "Console..."
		'
		'tssSei
		'
		Me.tssSei.Name = "tssSei"
		Me.tssSei.Size = New System.Drawing.Size(6, 25)
		'
		'tsbRefresh
		'
		Me.tsbRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsbRefresh.Image = CType(resources.GetObject("tsbRefresh.Image"), System.Drawing.Image)
		Me.tsbRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbRefresh.Name = "tsbRefresh"
		Me.tsbRefresh.Size = New System.Drawing.Size(23, 22)
		Me.tsbRefresh.Text = "Refresh"
		'
		'tssQuattro
		'
		Me.tssQuattro.Name = "tssQuattro"
		Me.tssQuattro.Size = New System.Drawing.Size(6, 25)
		'
		'tsbCreateVMs
		'
		Me.tsbCreateVMs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCreateDirectly, Me.tsbCreateNewConfig, Me.tsbCreateViaClone})
		Me.tsbCreateVMs.Image = CType(resources.GetObject("tsbCreateVMs.Image"), System.Drawing.Image)
		Me.tsbCreateVMs.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbCreateVMs.Name = "tsbCreateVMs"
		Me.tsbCreateVMs.Size = New System.Drawing.Size(69, 22)
		Me.tsbCreateVMs.Tag = "X"
		Me.tsbCreateVMs.Text = "Create"
		'
		'tsbCreateDirectly
		'
		Me.tsbCreateDirectly.Name = "tsbCreateDirectly"
		Me.tsbCreateDirectly.Size = New System.Drawing.Size(154, 22)
		Me.tsbCreateDirectly.Text = "Directly"
		'
		'tsbCreateNewConfig
		'
		Me.tsbCreateNewConfig.Name = "tsbCreateNewConfig"
		Me.tsbCreateNewConfig.Size = New System.Drawing.Size(154, 22)
		Me.tsbCreateNewConfig.Text = "Configuration"
		'
		'tsbCreateViaClone
		'
		Me.tsbCreateViaClone.Name = "tsbCreateViaClone"
		Me.tsbCreateViaClone.Size = New System.Drawing.Size(154, 22)
		Me.tsbCreateViaClone.Text = "Create via Clone"
		'
		'tsbAssign
		'
		Me.tsbAssign.Image = CType(resources.GetObject("tsbAssign.Image"), System.Drawing.Image)
		Me.tsbAssign.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbAssign.Name = "tsbAssign"
		Me.tsbAssign.Size = New System.Drawing.Size(58, 22)
		Me.tsbAssign.Text = "Assign"
		'
		'tsbRemoveAssign
		'
		Me.tsbRemoveAssign.Image = CType(resources.GetObject("tsbRemoveAssign.Image"), System.Drawing.Image)
		Me.tsbRemoveAssign.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbRemoveAssign.Name = "tsbRemoveAssign"
		Me.tsbRemoveAssign.Size = New System.Drawing.Size(99, 22)
		Me.tsbRemoveAssign.Text = "Remove assign"
		'
		'tssEdit
		'
		Me.tssEdit.Name = "tssEdit"
		Me.tssEdit.Size = New System.Drawing.Size(6, 25)
		'
		'tsbEdit
		'
		Me.tsbEdit.Image = CType(resources.GetObject("tsbEdit.Image"), System.Drawing.Image)
		Me.tsbEdit.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbEdit.Name = "tsbEdit"
		Me.tsbEdit.Size = New System.Drawing.Size(45, 22)
		Me.tsbEdit.Text = "Edit"
		'
		'tsbCopyTemplate
		'
		Me.tsbCopyTemplate.Image = CType(resources.GetObject("tsbCopyTemplate.Image"), System.Drawing.Image)
		Me.tsbCopyTemplate.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsbCopyTemplate.Name = "tsbCopyTemplate"
		Me.tsbCopyTemplate.Size = New System.Drawing.Size(52, 22)
		Me.tsbCopyTemplate.Text = "Copy"
		'
		'cmsServerClient
		'
		Me.cmsServerClient.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmStop, Me.tsmPause, Me.tsmStart, Me.tsmReset, Me.tssOne, Me.tsmGuestShutdown, Me.tsmGuestReboot, Me.tssTwo, Me.tsmConvertInVM, Me.tsmConvertInTemplate, Me.tssThree, Me.tsmMigrate, Me.tssSeven, Me.tsmClone, Me.tsmCloneToTemplate, Me.tssFive, Me.tsmProtokoll, Me.tssCMConsole, Me.tsmConsole, Me.tssSix, Me.tsmRefresh, Me.tssFour, Me.tsmCreateVMs, Me.tsmAssign, Me.tsmRemoveAssign, Me.tssCMEdit, Me.cmEdit, Me.tsmCopyTemplate, Me.tssEight, Me.tsmDeleteVM, Me.tsmRepairVM})
		Me.cmsServerClient.Name = "cmsHost"
		Me.cmsServerClient.Size = New System.Drawing.Size(168, 526)
		'
		'tsmStop
		'
		Me.tsmStop.Name = "tsmStop"
		Me.tsmStop.Size = New System.Drawing.Size(167, 22)
		Me.tsmStop.Text = "Stop"
		'
		'tsmPause
		'
		Me.tsmPause.Name = "tsmPause"
		Me.tsmPause.Size = New System.Drawing.Size(167, 22)
		Me.tsmPause.Text = "Pause"
		'
		'tsmStart
		'
		Me.tsmStart.Name = "tsmStart"
		Me.tsmStart.Size = New System.Drawing.Size(167, 22)
		Me.tsmStart.Text = "Start"
		'
		'tsmReset
		'
		Me.tsmReset.Name = "tsmReset"
		Me.tsmReset.Size = New System.Drawing.Size(167, 22)
		Me.tsmReset.Text = "Reset"
		'
		'tssOne
		'
		Me.tssOne.Name = "tssOne"
		Me.tssOne.Size = New System.Drawing.Size(164, 6)
		'
		'tsmGuestShutdown
		'
		Me.tsmGuestShutdown.Name = "tsmGuestShutdown"
		Me.tsmGuestShutdown.Size = New System.Drawing.Size(167, 22)
		Me.tsmGuestShutdown.Text = "GuestShutdown"
		'
		'tsmGuestReboot
		'
		Me.tsmGuestReboot.Name = "tsmGuestReboot"
		Me.tsmGuestReboot.Size = New System.Drawing.Size(167, 22)
		Me.tsmGuestReboot.Text = "GuestReboot"
		'
		'tssTwo
		'
		Me.tssTwo.Name = "tssTwo"
		Me.tssTwo.Size = New System.Drawing.Size(164, 6)
		'
		'tsmConvertInVM
		'
		Me.tsmConvertInVM.Name = "tsmConvertInVM"
		Me.tsmConvertInVM.Size = New System.Drawing.Size(167, 22)
		Me.tsmConvertInVM.Text = "ConvertInVm"
		'
		'tsmConvertInTemplate
		'
		Me.tsmConvertInTemplate.Name = "tsmConvertInTemplate"
		Me.tsmConvertInTemplate.Size = New System.Drawing.Size(167, 22)
		Me.tsmConvertInTemplate.Text = "ConvertInTemplate"
		'
		'tssThree
		'
		Me.tssThree.Name = "tssThree"
		Me.tssThree.Size = New System.Drawing.Size(164, 6)
		'
		'tsmMigrate
		'
		Me.tsmMigrate.Name = "tsmMigrate"
		Me.tsmMigrate.Size = New System.Drawing.Size(167, 22)
		Me.tsmMigrate.Text = "Migrate"
		'
		'tssSeven
		'
		Me.tssSeven.Name = "tssSeven"
		Me.tssSeven.Size = New System.Drawing.Size(164, 6)
		'
		'tsmClone
		'
		Me.tsmClone.Name = "tsmClone"
		Me.tsmClone.Size = New System.Drawing.Size(167, 22)
		Me.tsmClone.Text = "Clone"
		'
		'tsmCloneToTemplate
		'
		Me.tsmCloneToTemplate.Name = "tsmCloneToTemplate"
		Me.tsmCloneToTemplate.Size = New System.Drawing.Size(167, 22)
		Me.tsmCloneToTemplate.Text = "CloneToTemplate"
		'
		'tssFive
		'
		Me.tssFive.Name = "tssFive"
		Me.tssFive.Size = New System.Drawing.Size(164, 6)
		'
		'tsmProtokoll
		'
		Me.tsmProtokoll.Name = "tsmProtokoll"
		Me.tsmProtokoll.Size = New System.Drawing.Size(167, 22)
		Me.tsmProtokoll.Text = "Protokoll"
		'
		'tssCMConsole
		'
		Me.tssCMConsole.Name = "tssCMConsole"
		Me.tssCMConsole.Size = New System.Drawing.Size(164, 6)
		'
		'tsmConsole
		'
		Me.tsmConsole.Name = "tsmConsole"
		Me.tsmConsole.Size = New System.Drawing.Size(167, 22)
		Me.tsmConsole.Text = "Console..."
		'
		'tssSix
		'
		Me.tssSix.Name = "tssSix"
		Me.tssSix.Size = New System.Drawing.Size(164, 6)
		'
		'tsmRefresh
		'
		Me.tsmRefresh.Name = "tsmRefresh"
		Me.tsmRefresh.Size = New System.Drawing.Size(167, 22)
		Me.tsmRefresh.Text = "Refresh"
		'
		'tssFour
		'
		Me.tssFour.Name = "tssFour"
		Me.tssFour.Size = New System.Drawing.Size(164, 6)
		'
		'tsmCreateVMs
		'
		Me.tsmCreateVMs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCreateDirectly, Me.tsmCreateNewConfig, Me.cmCreateViaClone})
		Me.tsmCreateVMs.Name = "tsmCreateVMs"
		Me.tsmCreateVMs.Size = New System.Drawing.Size(167, 22)
		Me.tsmCreateVMs.Text = "Create"
		'
		'tsmCreateDirectly
		'
		Me.tsmCreateDirectly.Name = "tsmCreateDirectly"
		Me.tsmCreateDirectly.Size = New System.Drawing.Size(154, 22)
		Me.tsmCreateDirectly.Text = "Directly"
		'
		'tsmCreateNewConfig
		'
		Me.tsmCreateNewConfig.Name = "tsmCreateNewConfig"
		Me.tsmCreateNewConfig.Size = New System.Drawing.Size(154, 22)
		Me.tsmCreateNewConfig.Text = "Configuration"
		'
		'cmCreateViaClone
		'
		Me.cmCreateViaClone.Name = "cmCreateViaClone"
		Me.cmCreateViaClone.Size = New System.Drawing.Size(154, 22)
		Me.cmCreateViaClone.Text = "Create via Clone"
		'
		'tsmAssign
		'
		Me.tsmAssign.Name = "tsmAssign"
		Me.tsmAssign.Size = New System.Drawing.Size(167, 22)
		Me.tsmAssign.Text = "Assign"
		'
		'tsmRemoveAssign
		'
		Me.tsmRemoveAssign.Name = "tsmRemoveAssign"
		Me.tsmRemoveAssign.Size = New System.Drawing.Size(167, 22)
		Me.tsmRemoveAssign.Text = "Remove assign"
		'
		'tssCMEdit
		'
		Me.tssCMEdit.Name = "tssCMEdit"
		Me.tssCMEdit.Size = New System.Drawing.Size(164, 6)
		'
		'cmEdit
		'
		Me.cmEdit.Name = "cmEdit"
		Me.cmEdit.Size = New System.Drawing.Size(167, 22)
		Me.cmEdit.Text = "Edit"
		'
		'tsmCopyTemplate
		'
		Me.tsmCopyTemplate.Name = "tsmCopyTemplate"
		Me.tsmCopyTemplate.Size = New System.Drawing.Size(167, 22)
		Me.tsmCopyTemplate.Text = "Copy"
		'
		'tssEight
		'
		Me.tssEight.Name = "tssEight"
		Me.tssEight.Size = New System.Drawing.Size(164, 6)
		'
		'tsmDeleteVM
		'
		Me.tsmDeleteVM.Name = "tsmDeleteVM"
		Me.tsmDeleteVM.Size = New System.Drawing.Size(167, 22)
		Me.tsmDeleteVM.Text = "Delete"
		'
		'tsmRepairVM
		'
		Me.tsmRepairVM.Name = "tsmRepairVM"
		Me.tsmRepairVM.Size = New System.Drawing.Size(167, 22)
		Me.tsmRepairVM.Text = "Repair"
		'
		'panControl
		'
		Me.panControl.Dock = System.Windows.Forms.DockStyle.Fill
		Me.panControl.Location = New System.Drawing.Point(0, 92)
		Me.panControl.MinimumSize = New System.Drawing.Size(0, 50)
		Me.panControl.Name = "panControl"
		Me.panControl.Size = New System.Drawing.Size(750, 166)
		Me.panControl.TabIndex = 36
		'
		'tspBottom
		'
		Me.tspBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.tspBottom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.tspBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslMessage, Me.tpbLoader})
		Me.tspBottom.Location = New System.Drawing.Point(0, 233)
		Me.tspBottom.Name = "tspBottom"
		Me.tspBottom.Size = New System.Drawing.Size(750, 25)
		Me.tspBottom.TabIndex = 39
		Me.tspBottom.Text = "ToolStrip1"
		Me.tspBottom.Visible = False
		'
		'tslMessage
		'
		Me.tslMessage.Name = "tslMessage"
		Me.tslMessage.Size = New System.Drawing.Size(49, 22)
		Me.tslMessage.Text = "Message"
		'
		'tpbLoader
		'
		Me.tpbLoader.Name = "tpbLoader"
		Me.tpbLoader.Padding = New System.Windows.Forms.Padding(8, 0, 8, 0)
		Me.tpbLoader.Size = New System.Drawing.Size(316, 22)
		Me.tpbLoader.Step = 1
		'
		'grbStatus
		'
		Me.grbStatus.Controls.Add(Me.panStatusbox)
		Me.grbStatus.Dock = System.Windows.Forms.DockStyle.Top
		Me.grbStatus.Location = New System.Drawing.Point(0, 29)
		Me.grbStatus.Name = "grbStatus"
		Me.grbStatus.Size = New System.Drawing.Size(750, 55)
		Me.grbStatus.TabIndex = 40
		Me.grbStatus.TabStop = False
		Me.grbStatus.Text = "GroupBox1"
		'
		'panStatusbox
		'
		Me.panStatusbox.AutoSize = True
		Me.panStatusbox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.panStatusbox.Controls.Add(Me.picStatus)
		Me.panStatusbox.Controls.Add(Me.txtStatus)
		Me.panStatusbox.Controls.Add(Me.lblVMStatus)
		Me.panStatusbox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.panStatusbox.Location = New System.Drawing.Point(3, 16)
		Me.panStatusbox.Name = "panStatusbox"
		Me.panStatusbox.Padding = New System.Windows.Forms.Padding(8)
		Me.panStatusbox.Size = New System.Drawing.Size(744, 36)
		Me.panStatusbox.TabIndex = 1
		'
		'picStatus
		'
		Me.picStatus.Location = New System.Drawing.Point(478, 8)
		Me.picStatus.Name = "picStatus"
		Me.picStatus.Size = New System.Drawing.Size(20, 20)
		Me.picStatus.TabIndex = 2
		Me.picStatus.TabStop = False
		'
		'txtStatus
		'
		Me.txtStatus.Enabled = False
		Me.txtStatus.Location = New System.Drawing.Point(180, 8)
		Me.txtStatus.Name = "txtStatus"
		Me.txtStatus.Size = New System.Drawing.Size(290, 20)
		Me.txtStatus.TabIndex = 1
		'
		'lblVMStatus
		'
		Me.lblVMStatus.Location = New System.Drawing.Point(8, 6)
		Me.lblVMStatus.Name = "lblVMStatus"
		Me.lblVMStatus.Size = New System.Drawing.Size(197, 23)
		Me.lblVMStatus.TabIndex = 0
		Me.lblVMStatus.Text = "VMStatus"
		Me.lblVMStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'panStatus
		'
		Me.panStatus.Dock = System.Windows.Forms.DockStyle.Top
		Me.panStatus.Location = New System.Drawing.Point(0, 84)
		Me.panStatus.Name = "panStatus"
		Me.panStatus.Size = New System.Drawing.Size(750, 8)
		Me.panStatus.TabIndex = 41
		'
		'ServerClientUI
		'
		Me.ContextMenuStrip = Me.cmsServerClient
		Me.Controls.Add(Me.tspBottom)
		Me.Controls.Add(Me.panControl)
		Me.Controls.Add(Me.panStatus)
		Me.Controls.Add(Me.grbStatus)
		Me.Controls.Add(Me.panSeparator2)
		Me.Controls.Add(Me.tspHost)
		Me.MinimumSize = New System.Drawing.Size(750, 200)
		Me.Name = "ServerClientUI"
		Me.Size = New System.Drawing.Size(750, 258)
		Me.tspHost.ResumeLayout(False)
		Me.tspHost.PerformLayout()
		Me.cmsServerClient.ResumeLayout(False)
		Me.tspBottom.ResumeLayout(False)
		Me.tspBottom.PerformLayout()
		Me.grbStatus.ResumeLayout(False)
		Me.grbStatus.PerformLayout()
		Me.panStatusbox.ResumeLayout(False)
		Me.panStatusbox.PerformLayout()
		CType(Me.picStatus, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region

End Class
End Namespace
