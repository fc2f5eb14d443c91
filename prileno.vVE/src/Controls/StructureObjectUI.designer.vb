Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StructureObjectUI
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then            
            'Put your custom code here
            Me.Clear()

            'Dispose CommonClass
            If Not (Me.m_clsCommon Is Nothing) Then
                Me.m_clsCommon.Dispose()
                Me.m_clsCommon = Nothing
            End If

            'original dispose code
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StructureObjectUI))
        Me.grbHost = New System.Windows.Forms.GroupBox
        Me.panAccount = New System.Windows.Forms.Panel
        Me.btnAccountBrowsing = New System.Windows.Forms.Button
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblUser = New System.Windows.Forms.Label
        Me.panPort = New System.Windows.Forms.Panel
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.panTop = New System.Windows.Forms.Panel
        Me.txtHostAddress = New System.Windows.Forms.TextBox
        Me.lblHostAddress = New System.Windows.Forms.Label
        Me.panSeparator1 = New System.Windows.Forms.Panel
        Me.panSeparator2 = New System.Windows.Forms.Panel
        Me.tspHost = New System.Windows.Forms.ToolStrip
        Me.tsbStop = New System.Windows.Forms.ToolStripButton
        Me.tsbPause = New System.Windows.Forms.ToolStripButton
        Me.tsbStart = New System.Windows.Forms.ToolStripButton
        Me.tsbReset = New System.Windows.Forms.ToolStripButton
        Me.tssFive = New System.Windows.Forms.ToolStripSeparator
        Me.tsbAktionen = New System.Windows.Forms.ToolStripDropDownButton
        Me.tsbGuestShutdown = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbGuestReboot = New System.Windows.Forms.ToolStripMenuItem
        Me.tssVier = New System.Windows.Forms.ToolStripSeparator
        Me.tsbConvertInVM = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbConvertInTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.tssZwei = New System.Windows.Forms.ToolStripSeparator
        Me.tsbMigrate = New System.Windows.Forms.ToolStripMenuItem
        Me.tssNeun = New System.Windows.Forms.ToolStripSeparator
        Me.tsbClone = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbCloneToTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.tssZehn = New System.Windows.Forms.ToolStripSeparator
        Me.tsbDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbRepairVM = New System.Windows.Forms.ToolStripMenuItem
        Me.tssDrei = New System.Windows.Forms.ToolStripSeparator
        Me.tsbLoadDetails = New System.Windows.Forms.ToolStripMenuItem
        Me.tssOne = New System.Windows.Forms.ToolStripSeparator
        Me.tsbSelectAll = New System.Windows.Forms.ToolStripButton
        Me.tsbSelectNone = New System.Windows.Forms.ToolStripButton
        Me.tssCreateVM = New System.Windows.Forms.ToolStripSeparator
        Me.tsbCreateVM = New System.Windows.Forms.ToolStripButton
        Me.tssThree = New System.Windows.Forms.ToolStripSeparator
        Me.tsbProtokoll = New System.Windows.Forms.ToolStripButton
        Me.tssSix = New System.Windows.Forms.ToolStripSeparator
        Me.tsbFind = New System.Windows.Forms.ToolStripButton
        Me.tsbRefresh = New System.Windows.Forms.ToolStripButton
        Me.tssTwo = New System.Windows.Forms.ToolStripSeparator
        Me.tsbImportStructure = New System.Windows.Forms.ToolStripButton
        Me.tssFour = New System.Windows.Forms.ToolStripSeparator
        Me.tddView = New System.Windows.Forms.ToolStripDropDownButton
        Me.tsbLoadVMs = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbLoadTemplates = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbLoadAll = New System.Windows.Forms.ToolStripMenuItem
        Me.flxVMs = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cmsHost = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmStop = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmPause = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmStart = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmReset = New System.Windows.Forms.ToolStripMenuItem
        Me.tssCinque = New System.Windows.Forms.ToolStripSeparator
        Me.tsmAktionen = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmGuestShutdown = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmGuestReboot = New System.Windows.Forms.ToolStripMenuItem
        Me.tssTre = New System.Windows.Forms.ToolStripSeparator
        Me.tsmConvertInVM = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmConvertInTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.tssOtto = New System.Windows.Forms.ToolStripSeparator
        Me.tsmMigrate = New System.Windows.Forms.ToolStripMenuItem
        Me.tssNove = New System.Windows.Forms.ToolStripSeparator
        Me.tsmClone = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmCloneToTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.tssDieci = New System.Windows.Forms.ToolStripSeparator
        Me.tsmDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRepairVM = New System.Windows.Forms.ToolStripMenuItem
        Me.tssUno = New System.Windows.Forms.ToolStripSeparator
        Me.tsmLoadDetails = New System.Windows.Forms.ToolStripMenuItem
        Me.tssDue = New System.Windows.Forms.ToolStripSeparator
        Me.tsmSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmSelectNone = New System.Windows.Forms.ToolStripMenuItem
        Me.tssCreateVMCM = New System.Windows.Forms.ToolStripSeparator
        Me.tsmCreateVM = New System.Windows.Forms.ToolStripMenuItem
        Me.tssQuattro = New System.Windows.Forms.ToolStripSeparator
        Me.tsmProtokoll = New System.Windows.Forms.ToolStripMenuItem
        Me.tssSei = New System.Windows.Forms.ToolStripSeparator
        Me.tsmFind = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.tspBottom = New System.Windows.Forms.ToolStrip
        Me.tslMessage = New System.Windows.Forms.ToolStripLabel
        Me.tpbLoader = New System.Windows.Forms.ToolStripProgressBar
        Me.tsbCancelAsync = New System.Windows.Forms.ToolStripButton
        Me.grbHost.SuspendLayout()
        Me.panAccount.SuspendLayout()
        Me.panPort.SuspendLayout()
        Me.panTop.SuspendLayout()
        Me.tspHost.SuspendLayout()
        CType(Me.flxVMs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsHost.SuspendLayout()
        Me.tspBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbHost
        '
        Me.grbHost.AutoSize = True
        Me.grbHost.Controls.Add(Me.panAccount)
        Me.grbHost.Controls.Add(Me.panPort)
        Me.grbHost.Controls.Add(Me.panTop)
        Me.grbHost.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbHost.Location = New System.Drawing.Point(0, 0)
        Me.grbHost.Name = "grbHost"
        Me.grbHost.Size = New System.Drawing.Size(977, 139)
        Me.grbHost.TabIndex = 0
        Me.grbHost.TabStop = False
        Me.grbHost.Text = "_Host"
        '
        'panAccount
        '
        Me.panAccount.Controls.Add(Me.btnAccountBrowsing)
        Me.panAccount.Controls.Add(Me.txtPassword)
        Me.panAccount.Controls.Add(Me.txtUser)
        Me.panAccount.Controls.Add(Me.lblPassword)
        Me.panAccount.Controls.Add(Me.lblUser)
        Me.panAccount.Dock = System.Windows.Forms.DockStyle.Top
        Me.panAccount.Location = New System.Drawing.Point(3, 80)
        Me.panAccount.Name = "panAccount"
        Me.panAccount.Size = New System.Drawing.Size(971, 56)
        Me.panAccount.TabIndex = 2
        '
        'btnAccountBrowsing
        '
        Me.btnAccountBrowsing.Location = New System.Drawing.Point(445, 0)
        Me.btnAccountBrowsing.Name = "btnAccountBrowsing"
        Me.btnAccountBrowsing.Size = New System.Drawing.Size(90, 23)
        Me.btnAccountBrowsing.TabIndex = 2
        Me.btnAccountBrowsing.Text = "..."
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(189, 30)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(250, 20)
        Me.txtPassword.TabIndex = 4
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(189, 2)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(250, 20)
        Me.txtUser.TabIndex = 1
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(8, 28)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(172, 23)
        Me.lblPassword.TabIndex = 3
        Me.lblPassword.Text = "_Password"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUser
        '
        Me.lblUser.Location = New System.Drawing.Point(8, 0)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(172, 23)
        Me.lblUser.TabIndex = 0
        Me.lblUser.Text = "_User"
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panPort
        '
        Me.panPort.Controls.Add(Me.txtPort)
        Me.panPort.Controls.Add(Me.lblPort)
        Me.panPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPort.Location = New System.Drawing.Point(3, 52)
        Me.panPort.Name = "panPort"
        Me.panPort.Size = New System.Drawing.Size(971, 28)
        Me.panPort.TabIndex = 1
        '
        'txtPort
        '
        Me.txtPort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtPort.Location = New System.Drawing.Point(189, 0)
        Me.txtPort.MaxLength = 5
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(45, 20)
        Me.txtPort.TabIndex = 1
        Me.txtPort.Text = "80"
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(8, -2)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(172, 23)
        Me.lblPort.TabIndex = 0
        Me.lblPort.Text = "_Port"
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.txtHostAddress)
        Me.panTop.Controls.Add(Me.lblHostAddress)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(3, 16)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(971, 36)
        Me.panTop.TabIndex = 0
        '
        'txtHostAddress
        '
        Me.txtHostAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtHostAddress.Location = New System.Drawing.Point(189, 8)
        Me.txtHostAddress.Name = "txtHostAddress"
        Me.txtHostAddress.Size = New System.Drawing.Size(250, 20)
        Me.txtHostAddress.TabIndex = 1
        '
        'lblHostAddress
        '
        Me.lblHostAddress.Location = New System.Drawing.Point(8, 6)
        Me.lblHostAddress.Name = "lblHostAddress"
        Me.lblHostAddress.Size = New System.Drawing.Size(172, 23)
        Me.lblHostAddress.TabIndex = 0
        Me.lblHostAddress.Text = "_HostAddress"
        Me.lblHostAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panSeparator1
        '
        Me.panSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSeparator1.Location = New System.Drawing.Point(0, 139)
        Me.panSeparator1.Name = "panSeparator1"
        Me.panSeparator1.Size = New System.Drawing.Size(977, 10)
        Me.panSeparator1.TabIndex = 1
        '
        'panSeparator2
        '
        Me.panSeparator2.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSeparator2.Location = New System.Drawing.Point(0, 174)
        Me.panSeparator2.Name = "panSeparator2"
        Me.panSeparator2.Size = New System.Drawing.Size(977, 4)
        Me.panSeparator2.TabIndex = 6
        '
        'tspHost
        '
        Me.tspHost.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tspHost.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbStop, Me.tsbPause, Me.tsbStart, Me.tsbReset, Me.tssFive, Me.tsbAktionen, Me.tssOne, Me.tsbSelectAll, Me.tsbSelectNone, Me.tssCreateVM, Me.tsbCreateVM, Me.tssThree, Me.tsbProtokoll, Me.tssSix, Me.tsbFind, Me.tsbRefresh, Me.tssTwo, Me.tsbImportStructure, Me.tssFour, Me.tddView})
        Me.tspHost.Location = New System.Drawing.Point(0, 149)
        Me.tspHost.Name = "tspHost"
        Me.tspHost.Size = New System.Drawing.Size(977, 25)
        Me.tspHost.TabIndex = 2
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
        'tssFive
        '
        Me.tssFive.Name = "tssFive"
        Me.tssFive.Size = New System.Drawing.Size(6, 25)
        '
        'tsbAktionen
        '
        Me.tsbAktionen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbGuestShutdown, Me.tsbGuestReboot, Me.tssVier, Me.tsbConvertInVM, Me.tsbConvertInTemplate, Me.tssZwei, Me.tsbMigrate, Me.tssNeun, Me.tsbClone, Me.tsbCloneToTemplate, Me.tssZehn, Me.tsbDelete, Me.tsbRepairVM, Me.tssDrei, Me.tsbLoadDetails})
        Me.tsbAktionen.Image = CType(resources.GetObject("tsbAktionen.Image"), System.Drawing.Image)
        Me.tsbAktionen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAktionen.Name = "tsbAktionen"
        Me.tsbAktionen.Size = New System.Drawing.Size(88, 22)
        Me.tsbAktionen.Text = "Functions"
        '
        'tsbGuestShutdown
        '
        Me.tsbGuestShutdown.Name = "tsbGuestShutdown"
        Me.tsbGuestShutdown.Size = New System.Drawing.Size(176, 22)
        Me.tsbGuestShutdown.Text = "GuestShutdown"
        '
        'tsbGuestReboot
        '
        Me.tsbGuestReboot.Name = "tsbGuestReboot"
        Me.tsbGuestReboot.Size = New System.Drawing.Size(176, 22)
        Me.tsbGuestReboot.Text = "GuestReboot"
        '
        'tssVier
        '
        Me.tssVier.Name = "tssVier"
        Me.tssVier.Size = New System.Drawing.Size(173, 6)
        '
        'tsbConvertInVM
        '
        Me.tsbConvertInVM.Name = "tsbConvertInVM"
        Me.tsbConvertInVM.Size = New System.Drawing.Size(176, 22)
        Me.tsbConvertInVM.Text = "ConvertInVM"
        '
        'tsbConvertInTemplate
        '
        Me.tsbConvertInTemplate.Name = "tsbConvertInTemplate"
        Me.tsbConvertInTemplate.Size = New System.Drawing.Size(176, 22)
        Me.tsbConvertInTemplate.Text = "ConvertInTemplate"
        '
        'tssZwei
        '
        Me.tssZwei.Name = "tssZwei"
        Me.tssZwei.Size = New System.Drawing.Size(173, 6)
        '
        'tsbMigrate
        '
        Me.tsbMigrate.Name = "tsbMigrate"
        Me.tsbMigrate.Size = New System.Drawing.Size(176, 22)
        Me.tsbMigrate.Text = "Migrate"
        '
        'tssNeun
        '
        Me.tssNeun.Name = "tssNeun"
        Me.tssNeun.Size = New System.Drawing.Size(173, 6)
        '
        'tsbClone
        '
        Me.tsbClone.Name = "tsbClone"
        Me.tsbClone.Size = New System.Drawing.Size(176, 22)
        Me.tsbClone.Text = "Clone"
        '
        'tsbCloneToTemplate
        '
        Me.tsbCloneToTemplate.Name = "tsbCloneToTemplate"
        Me.tsbCloneToTemplate.Size = New System.Drawing.Size(176, 22)
        Me.tsbCloneToTemplate.Text = "CloneToTemplate"
        '
        'tssZehn
        '
        Me.tssZehn.Name = "tssZehn"
        Me.tssZehn.Size = New System.Drawing.Size(173, 6)
        '
        'tsbDelete
        '
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Size = New System.Drawing.Size(176, 22)
        Me.tsbDelete.Text = "Delete"
        '
        'tsbRepairVM
        '
        Me.tsbRepairVM.Name = "tsbRepairVM"
        Me.tsbRepairVM.Size = New System.Drawing.Size(176, 22)
        Me.tsbRepairVM.Text = "Repair"
        '
        'tssDrei
        '
        Me.tssDrei.Name = "tssDrei"
        Me.tssDrei.Size = New System.Drawing.Size(173, 6)
        '
        'tsbLoadDetails
        '
        Me.tsbLoadDetails.Name = "tsbLoadDetails"
        Me.tsbLoadDetails.Size = New System.Drawing.Size(176, 22)
        Me.tsbLoadDetails.Text = "ShowDetails"
        '
        'tssOne
        '
        Me.tssOne.Name = "tssOne"
        Me.tssOne.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSelectAll
        '
        Me.tsbSelectAll.Image = CType(resources.GetObject("tsbSelectAll.Image"), System.Drawing.Image)
        Me.tsbSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSelectAll.Name = "tsbSelectAll"
        Me.tsbSelectAll.Size = New System.Drawing.Size(75, 22)
        Me.tsbSelectAll.Text = "Select All"
        '
        'tsbSelectNone
        '
        Me.tsbSelectNone.Image = CType(resources.GetObject("tsbSelectNone.Image"), System.Drawing.Image)
        Me.tsbSelectNone.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSelectNone.Name = "tsbSelectNone"
        Me.tsbSelectNone.Size = New System.Drawing.Size(90, 22)
        Me.tsbSelectNone.Text = "Select None"
        '
        'tssCreateVM
        '
        Me.tssCreateVM.Name = "tssCreateVM"
        Me.tssCreateVM.Size = New System.Drawing.Size(6, 25)
        Me.tssCreateVM.Visible = False
        '
        'tsbCreateVM
        '
        Me.tsbCreateVM.Image = CType(resources.GetObject("tsbCreateVM.Image"), System.Drawing.Image)
        Me.tsbCreateVM.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCreateVM.Name = "tsbCreateVM"
        Me.tsbCreateVM.Size = New System.Drawing.Size(80, 22)
        Me.tsbCreateVM.Text = "create VM"
        Me.tsbCreateVM.Visible = False
        '
        'tssThree
        '
        Me.tssThree.Name = "tssThree"
        Me.tssThree.Size = New System.Drawing.Size(6, 25)
        '
        'tsbProtokoll
        '
        Me.tsbProtokoll.Image = CType(resources.GetObject("tsbProtokoll.Image"), System.Drawing.Image)
        Me.tsbProtokoll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbProtokoll.Name = "tsbProtokoll"
        Me.tsbProtokoll.Size = New System.Drawing.Size(75, 22)
        Me.tsbProtokoll.Text = "Protokoll"
        '
        'tssSix
        '
        Me.tssSix.Name = "tssSix"
        Me.tssSix.Size = New System.Drawing.Size(6, 25)
        '
        'tsbFind
        '
        Me.tsbFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbFind.Image = CType(resources.GetObject("tsbFind.Image"), System.Drawing.Image)
        Me.tsbFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbFind.Name = "tsbFind"
        Me.tsbFind.Size = New System.Drawing.Size(23, 22)
        Me.tsbFind.Text = "ToolStripButton1"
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
        'tssTwo
        '
        Me.tssTwo.Name = "tssTwo"
        Me.tssTwo.Size = New System.Drawing.Size(6, 25)
        '
        'tsbImportStructure
        '
        Me.tsbImportStructure.Image = CType(resources.GetObject("tsbImportStructure.Image"), System.Drawing.Image)
        Me.tsbImportStructure.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbImportStructure.Name = "tsbImportStructure"
        Me.tsbImportStructure.Size = New System.Drawing.Size(111, 22)
        Me.tsbImportStructure.Tag = "X"
        Me.tsbImportStructure.Text = "ImportStructure"
        '
        'tssFour
        '
        Me.tssFour.Name = "tssFour"
        Me.tssFour.Size = New System.Drawing.Size(6, 25)
        '
        'tddView
        '
        Me.tddView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbLoadVMs, Me.tsbLoadTemplates, Me.tsbLoadAll})
        Me.tddView.Image = CType(resources.GetObject("tddView.Image"), System.Drawing.Image)
        Me.tddView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tddView.Name = "tddView"
        Me.tddView.Size = New System.Drawing.Size(61, 22)
        Me.tddView.Text = "View"
        '
        'tsbLoadVMs
        '
        Me.tsbLoadVMs.Name = "tsbLoadVMs"
        Me.tsbLoadVMs.Size = New System.Drawing.Size(158, 22)
        Me.tsbLoadVMs.Text = "Load VMs"
        '
        'tsbLoadTemplates
        '
        Me.tsbLoadTemplates.Name = "tsbLoadTemplates"
        Me.tsbLoadTemplates.Size = New System.Drawing.Size(158, 22)
        Me.tsbLoadTemplates.Text = "Load Templates"
        '
        'tsbLoadAll
        '
        Me.tsbLoadAll.Name = "tsbLoadAll"
        Me.tsbLoadAll.Size = New System.Drawing.Size(158, 22)
        Me.tsbLoadAll.Text = "All"
        '
        'flxVMs
        '
        Me.flxVMs.BackColor = System.Drawing.SystemColors.Window
        Me.flxVMs.ColumnInfo = "1,1,0,0,0,85,Columns:"
        Me.flxVMs.ContextMenuStrip = Me.cmsHost
        Me.flxVMs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flxVMs.Location = New System.Drawing.Point(0, 178)
        Me.flxVMs.Name = "flxVMs"
        Me.flxVMs.Rows.Count = 1
        Me.flxVMs.Size = New System.Drawing.Size(977, 499)
        Me.flxVMs.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flxVMs.Styles"))
        Me.flxVMs.TabIndex = 3
        '
        'cmsHost
        '
        Me.cmsHost.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmStop, Me.tsmPause, Me.tsmStart, Me.tsmReset, Me.tssCinque, Me.tsmAktionen, Me.tssDue, Me.tsmSelectAll, Me.tsmSelectNone, Me.tssCreateVMCM, Me.tsmCreateVM, Me.tssQuattro, Me.tsmProtokoll, Me.tssSei, Me.tsmFind, Me.tsmRefresh})
        Me.cmsHost.Name = "cmsHost"
        Me.cmsHost.Size = New System.Drawing.Size(153, 298)
        '
        'tsmStop
        '
        Me.tsmStop.Name = "tsmStop"
        Me.tsmStop.Size = New System.Drawing.Size(131, 22)
        Me.tsmStop.Text = "Stop"
        '
        'tsmPause
        '
        Me.tsmPause.Name = "tsmPause"
        Me.tsmPause.Size = New System.Drawing.Size(131, 22)
        Me.tsmPause.Text = "Pause"
        '
        'tsmStart
        '
        Me.tsmStart.Name = "tsmStart"
        Me.tsmStart.Size = New System.Drawing.Size(131, 22)
        Me.tsmStart.Text = "Start"
        '
        'tsmReset
        '
        Me.tsmReset.Name = "tsmReset"
        Me.tsmReset.Size = New System.Drawing.Size(131, 22)
        Me.tsmReset.Text = "Reset"
        '
        'tssCinque
        '
        Me.tssCinque.Name = "tssCinque"
        Me.tssCinque.Size = New System.Drawing.Size(128, 6)
        '
        'tsmAktionen
        '
        Me.tsmAktionen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmGuestShutdown, Me.tsmGuestReboot, Me.tssTre, Me.tsmConvertInVM, Me.tsmConvertInTemplate, Me.tssOtto, Me.tsmMigrate, Me.tssNove, Me.tsmClone, Me.tsmCloneToTemplate, Me.tssDieci, Me.tsmDelete, Me.tsmRepairVM, Me.tssUno, Me.tsmLoadDetails})
        Me.tsmAktionen.Name = "tsmAktionen"
        Me.tsmAktionen.Size = New System.Drawing.Size(152, 22)
        Me.tsmAktionen.Text = "Functions"
        '
        'tsmGuestShutdown
        '
        Me.tsmGuestShutdown.Name = "tsmGuestShutdown"
        Me.tsmGuestShutdown.Size = New System.Drawing.Size(176, 22)
        Me.tsmGuestShutdown.Text = "GuestShutdown"
        '
        'tsmGuestReboot
        '
        Me.tsmGuestReboot.Name = "tsmGuestReboot"
        Me.tsmGuestReboot.Size = New System.Drawing.Size(176, 22)
        Me.tsmGuestReboot.Text = "GuestReboot"
        '
        'tssTre
        '
        Me.tssTre.Name = "tssTre"
        Me.tssTre.Size = New System.Drawing.Size(173, 6)
        '
        'tsmConvertInVM
        '
        Me.tsmConvertInVM.Name = "tsmConvertInVM"
        Me.tsmConvertInVM.Size = New System.Drawing.Size(176, 22)
        Me.tsmConvertInVM.Text = "ConvertInVM"
        '
        'tsmConvertInTemplate
        '
        Me.tsmConvertInTemplate.Name = "tsmConvertInTemplate"
        Me.tsmConvertInTemplate.Size = New System.Drawing.Size(176, 22)
        Me.tsmConvertInTemplate.Text = "ConvertInTemplate"
        '
        'tssOtto
        '
        Me.tssOtto.Name = "tssOtto"
        Me.tssOtto.Size = New System.Drawing.Size(173, 6)
        '
        'tsmMigrate
        '
        Me.tsmMigrate.Name = "tsmMigrate"
        Me.tsmMigrate.Size = New System.Drawing.Size(176, 22)
        Me.tsmMigrate.Text = "Migrate"
        '
        'tssNove
        '
        Me.tssNove.Name = "tssNove"
        Me.tssNove.Size = New System.Drawing.Size(173, 6)
        '
        'tsmClone
        '
        Me.tsmClone.Name = "tsmClone"
        Me.tsmClone.Size = New System.Drawing.Size(176, 22)
        Me.tsmClone.Text = "Clone"
        '
        'tsmCloneToTemplate
        '
        Me.tsmCloneToTemplate.Name = "tsmCloneToTemplate"
        Me.tsmCloneToTemplate.Size = New System.Drawing.Size(176, 22)
        Me.tsmCloneToTemplate.Text = "CloneToTemplate"
        '
        'tssDieci
        '
        Me.tssDieci.Name = "tssDieci"
        Me.tssDieci.Size = New System.Drawing.Size(173, 6)
        '
        'tsmDelete
        '
        Me.tsmDelete.Name = "tsmDelete"
        Me.tsmDelete.Size = New System.Drawing.Size(176, 22)
        Me.tsmDelete.Text = "Delete"
        '
        'tsmRepairVM
        '
        Me.tsmRepairVM.Name = "tsmRepairVM"
        Me.tsmRepairVM.Size = New System.Drawing.Size(176, 22)
        Me.tsmRepairVM.Text = "Repair"
        '
        'tssUno
        '
        Me.tssUno.Name = "tssUno"
        Me.tssUno.Size = New System.Drawing.Size(173, 6)
        '
        'tsmLoadDetails
        '
        Me.tsmLoadDetails.Name = "tsmLoadDetails"
        Me.tsmLoadDetails.Size = New System.Drawing.Size(176, 22)
        Me.tsmLoadDetails.Text = "LoadDetails"
        '
        'tssDue
        '
        Me.tssDue.Name = "tssDue"
        Me.tssDue.Size = New System.Drawing.Size(128, 6)
        '
        'tsmSelectAll
        '
        Me.tsmSelectAll.Name = "tsmSelectAll"
        Me.tsmSelectAll.Size = New System.Drawing.Size(131, 22)
        Me.tsmSelectAll.Text = "Select All"
        '
        'tsmSelectNone
        '
        Me.tsmSelectNone.Name = "tsmSelectNone"
        Me.tsmSelectNone.Size = New System.Drawing.Size(131, 22)
        Me.tsmSelectNone.Text = "Select None"
        '
        'tssCreateVMCM
        '
        Me.tssCreateVMCM.Name = "tssCreateVMCM"
        Me.tssCreateVMCM.Size = New System.Drawing.Size(128, 6)
        Me.tssCreateVMCM.Visible = False
        '
        'tsmCreateVM
        '
        Me.tsmCreateVM.Name = "tsmCreateVM"
        Me.tsmCreateVM.Size = New System.Drawing.Size(131, 22)
        Me.tsmCreateVM.Text = "Create VM"
        Me.tsmCreateVM.Visible = False
        '
        'tssQuattro
        '
        Me.tssQuattro.Name = "tssQuattro"
        Me.tssQuattro.Size = New System.Drawing.Size(128, 6)
        '
        'tsmProtokoll
        '
        Me.tsmProtokoll.Name = "tsmProtokoll"
        Me.tsmProtokoll.Size = New System.Drawing.Size(131, 22)
        Me.tsmProtokoll.Text = "Protokoll"
        '
        'tssSei
        '
        Me.tssSei.Name = "tssSei"
        Me.tssSei.Size = New System.Drawing.Size(128, 6)
        '
        'tsmFind
        '
        Me.tsmFind.Name = "tsmFind"
        Me.tsmFind.Size = New System.Drawing.Size(131, 22)
        Me.tsmFind.Text = "Find"
        '
        'tsmRefresh
        '
        Me.tsmRefresh.Name = "tsmRefresh"
        Me.tsmRefresh.Size = New System.Drawing.Size(131, 22)
        Me.tsmRefresh.Text = "Refresh"
        '
        'tspBottom
        '
        Me.tspBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tspBottom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tspBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslMessage, Me.tpbLoader, Me.tsbCancelAsync})
        Me.tspBottom.Location = New System.Drawing.Point(0, 677)
        Me.tspBottom.Name = "tspBottom"
        Me.tspBottom.Size = New System.Drawing.Size(977, 25)
        Me.tspBottom.TabIndex = 4
        Me.tspBottom.Text = "ToolStrip1"
        '
        'tslMessage
        '
        Me.tslMessage.Name = "tslMessage"
        Me.tslMessage.Size = New System.Drawing.Size(53, 22)
        Me.tslMessage.Text = "Message"
        '
        'tpbLoader
        '
        Me.tpbLoader.Name = "tpbLoader"
        Me.tpbLoader.Padding = New System.Windows.Forms.Padding(8, 0, 8, 0)
        Me.tpbLoader.Size = New System.Drawing.Size(188, 22)
        Me.tpbLoader.Step = 1
        '
        'tsbCancelAsync
        '
        Me.tsbCancelAsync.AutoSize = False
        Me.tsbCancelAsync.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbCancelAsync.Image = CType(resources.GetObject("tsbCancelAsync.Image"), System.Drawing.Image)
        Me.tsbCancelAsync.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCancelAsync.Name = "tsbCancelAsync"
        Me.tsbCancelAsync.Size = New System.Drawing.Size(75, 22)
        Me.tsbCancelAsync.Text = "Cancel"
        '
        'StructureObjectUI
        '
        Me.Controls.Add(Me.flxVMs)
        Me.Controls.Add(Me.tspBottom)
        Me.Controls.Add(Me.panSeparator2)
        Me.Controls.Add(Me.tspHost)
        Me.Controls.Add(Me.panSeparator1)
        Me.Controls.Add(Me.grbHost)
        Me.Name = "StructureObjectUI"
        Me.Size = New System.Drawing.Size(977, 702)
        Me.grbHost.ResumeLayout(False)
        Me.panAccount.ResumeLayout(False)
        Me.panAccount.PerformLayout()
        Me.panPort.ResumeLayout(False)
        Me.panPort.PerformLayout()
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.tspHost.ResumeLayout(False)
        Me.tspHost.PerformLayout()
        CType(Me.flxVMs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsHost.ResumeLayout(False)
        Me.tspBottom.ResumeLayout(False)
        Me.tspBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grbHost As System.Windows.Forms.GroupBox
    Friend WithEvents panSeparator1 As System.Windows.Forms.Panel
    Friend WithEvents panSeparator2 As System.Windows.Forms.Panel
    Friend WithEvents tspHost As System.Windows.Forms.ToolStrip
    Friend WithEvents flxVMs As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmsHost As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tssOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssDue As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbSelectAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSelectNone As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssQuattro As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSelectNone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbAktionen As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tspBottom As System.Windows.Forms.ToolStrip
    Friend WithEvents tslMessage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tpbLoader As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsbCancelAsync As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssFour As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbGuestShutdown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbGuestReboot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssZwei As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents panAccount As System.Windows.Forms.Panel
    Friend WithEvents panPort As System.Windows.Forms.Panel
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents txtHostAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblHostAddress As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents btnAccountBrowsing As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents tssDrei As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbLoadDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbImportStructure As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssThree As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tssVier As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbConvertInVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbConvertInTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssFive As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmAktionen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmGuestShutdown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmGuestReboot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssTre As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmConvertInVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmConvertInTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssOtto As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssUno As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmLoadDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbProtokoll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssSix As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPause As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssCinque As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmProtokoll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssSei As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbMigrate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssNeun As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbClone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbCloneToTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssZehn As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmMigrate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssNove As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmClone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCloneToTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssDieci As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tddView As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsbLoadVMs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbLoadTemplates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbLoadAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssCreateVM As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCreateVM As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssCreateVMCM As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmCreateVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbRepairVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRepairVM As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
