Namespace Controls
	Partial Class FarmFolderUI
		Inherits System.Windows.Forms.UserControl

		'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
				Clear()
				m_clsEnvironment = Nothing
                If m_clsCommon IsNot Nothing Then
                    m_clsCommon.Dispose()
                    m_clsCommon = Nothing
                End If
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

#Region " Windows Form Designer generated code "

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.IContainer

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FarmFolderUI))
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
            Me.tssDrei = New System.Windows.Forms.ToolStripSeparator
            Me.tsbLoadDetails = New System.Windows.Forms.ToolStripMenuItem
            Me.tssOne = New System.Windows.Forms.ToolStripSeparator
            Me.tsbSelectAll = New System.Windows.Forms.ToolStripButton
            Me.tsbSelectNone = New System.Windows.Forms.ToolStripButton
            Me.tssThree = New System.Windows.Forms.ToolStripSeparator
            Me.tsbRefresh = New System.Windows.Forms.ToolStripButton
            Me.tssCreate = New System.Windows.Forms.ToolStripSeparator
            Me.tsbCreateVMs = New System.Windows.Forms.ToolStripDropDownButton
            Me.tsbCreateDirectly = New System.Windows.Forms.ToolStripMenuItem
            Me.tsbCreateNewConfig = New System.Windows.Forms.ToolStripMenuItem
            Me.tsbCreateViaClone = New System.Windows.Forms.ToolStripMenuItem
            Me.tsbAssign = New System.Windows.Forms.ToolStripButton
            Me.tsbRemoveAssignment = New System.Windows.Forms.ToolStripButton
            Me.tssFour = New System.Windows.Forms.ToolStripSeparator
            Me.tddView = New System.Windows.Forms.ToolStripDropDownButton
            Me.tsbLoadVMs = New System.Windows.Forms.ToolStripMenuItem
            Me.tsbLoadTemplates = New System.Windows.Forms.ToolStripMenuItem
            Me.tsbLoadVMsTemplates = New System.Windows.Forms.ToolStripMenuItem
            Me.tsbLoadNoAssignments = New System.Windows.Forms.ToolStripMenuItem
            Me.tsbLoadAll = New System.Windows.Forms.ToolStripMenuItem
            Me.flxVMs = New C1.Win.C1FlexGrid.C1FlexGrid
            Me.cmsHost = New System.Windows.Forms.ContextMenuStrip(Me.components)
            Me.tsmStop = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmPause = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmStart = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmReset = New System.Windows.Forms.ToolStripMenuItem
            Me.tssCinque = New System.Windows.Forms.ToolStripSeparator
            Me.tsmSelectAll = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmSelectNone = New System.Windows.Forms.ToolStripMenuItem
            Me.tssQuattro = New System.Windows.Forms.ToolStripSeparator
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
            Me.tssUno = New System.Windows.Forms.ToolStripSeparator
            Me.tsmLoadDetails = New System.Windows.Forms.ToolStripMenuItem
            Me.tssDue = New System.Windows.Forms.ToolStripSeparator
            Me.tsmRefresh = New System.Windows.Forms.ToolStripMenuItem
            Me.tssSei = New System.Windows.Forms.ToolStripSeparator
            Me.tsmCreateVMs = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmCreateDirectly = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmCreateNewConfig = New System.Windows.Forms.ToolStripMenuItem
            Me.cmCreateViaClone = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmAssign = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmRemoveAssignment = New System.Windows.Forms.ToolStripMenuItem
            Me.tspBottom = New System.Windows.Forms.ToolStrip
            Me.tslMessage = New System.Windows.Forms.ToolStripLabel
            Me.tpbLoader = New System.Windows.Forms.ToolStripProgressBar
            Me.tsbCancelAsync = New System.Windows.Forms.ToolStripButton
            Me.tsbRepairVM = New System.Windows.Forms.ToolStripMenuItem
            Me.tsmRepairVM = New System.Windows.Forms.ToolStripMenuItem
            Me.tspHost.SuspendLayout()
            CType(Me.flxVMs, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.cmsHost.SuspendLayout()
            Me.tspBottom.SuspendLayout()
            Me.SuspendLayout()
            '
            'panSeparator2
            '
            Me.panSeparator2.Dock = System.Windows.Forms.DockStyle.Top
            Me.panSeparator2.Location = New System.Drawing.Point(0, 25)
            Me.panSeparator2.Name = "panSeparator2"
            Me.panSeparator2.Size = New System.Drawing.Size(977, 4)
            Me.panSeparator2.TabIndex = 6
            '
            'tspHost
            '
            Me.tspHost.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            Me.tspHost.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbStop, Me.tsbPause, Me.tsbStart, Me.tsbReset, Me.tssFive, Me.tsbAktionen, Me.tssOne, Me.tsbSelectAll, Me.tsbSelectNone, Me.tssThree, Me.tsbRefresh, Me.tssCreate, Me.tsbCreateVMs, Me.tsbAssign, Me.tsbRemoveAssignment, Me.tssFour, Me.tddView})
            Me.tspHost.Location = New System.Drawing.Point(0, 0)
            Me.tspHost.Name = "tspHost"
            Me.tspHost.Size = New System.Drawing.Size(977, 25)
            Me.tspHost.TabIndex = 5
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
            'tssThree
            '
            Me.tssThree.Name = "tssThree"
            Me.tssThree.Size = New System.Drawing.Size(6, 25)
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
            'tssCreate
            '
            Me.tssCreate.Name = "tssCreate"
            Me.tssCreate.Size = New System.Drawing.Size(6, 25)
            '
            'tsbCreateVMs
            '
            Me.tsbCreateVMs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCreateDirectly, Me.tsbCreateNewConfig, Me.tsbCreateViaClone})
            Me.tsbCreateVMs.Image = CType(resources.GetObject("tsbCreateVMs.Image"), System.Drawing.Image)
            Me.tsbCreateVMs.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.tsbCreateVMs.Name = "tsbCreateVMs"
            Me.tsbCreateVMs.Size = New System.Drawing.Size(70, 22)
            Me.tsbCreateVMs.Tag = "X"
            Me.tsbCreateVMs.Text = "Create"
            '
            'tsbCreateDirectly
            '
            Me.tsbCreateDirectly.Name = "tsbCreateDirectly"
            Me.tsbCreateDirectly.Size = New System.Drawing.Size(160, 22)
            Me.tsbCreateDirectly.Text = "Directly"
            '
            'tsbCreateNewConfig
            '
            Me.tsbCreateNewConfig.Name = "tsbCreateNewConfig"
            Me.tsbCreateNewConfig.Size = New System.Drawing.Size(160, 22)
            Me.tsbCreateNewConfig.Text = "Configuration"
            '
            'tsbCreateViaClone
            '
            Me.tsbCreateViaClone.Name = "tsbCreateViaClone"
            Me.tsbCreateViaClone.Size = New System.Drawing.Size(160, 22)
            Me.tsbCreateViaClone.Text = "Create via Clone"
            '
            'tsbAssign
            '
            Me.tsbAssign.Image = CType(resources.GetObject("tsbAssign.Image"), System.Drawing.Image)
            Me.tsbAssign.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.tsbAssign.Name = "tsbAssign"
            Me.tsbAssign.Size = New System.Drawing.Size(62, 22)
            Me.tsbAssign.Text = "Assign"
            '
            'tsbRemoveAssignment
            '
            Me.tsbRemoveAssignment.Image = CType(resources.GetObject("tsbRemoveAssignment.Image"), System.Drawing.Image)
            Me.tsbRemoveAssignment.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.tsbRemoveAssignment.Name = "tsbRemoveAssignment"
            Me.tsbRemoveAssignment.Size = New System.Drawing.Size(134, 22)
            Me.tsbRemoveAssignment.Text = "Remove assignment"
            '
            'tssFour
            '
            Me.tssFour.Name = "tssFour"
            Me.tssFour.Size = New System.Drawing.Size(6, 25)
            '
            'tddView
            '
            Me.tddView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbLoadVMs, Me.tsbLoadTemplates, Me.tsbLoadVMsTemplates, Me.tsbLoadNoAssignments, Me.tsbLoadAll})
            Me.tddView.Image = CType(resources.GetObject("tddView.Image"), System.Drawing.Image)
            Me.tddView.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.tddView.Name = "tddView"
            Me.tddView.Size = New System.Drawing.Size(61, 22)
            Me.tddView.Text = "View"
            '
            'tsbLoadVMs
            '
            Me.tsbLoadVMs.Name = "tsbLoadVMs"
            Me.tsbLoadVMs.Size = New System.Drawing.Size(195, 22)
            Me.tsbLoadVMs.Text = "Load VMs"
            '
            'tsbLoadTemplates
            '
            Me.tsbLoadTemplates.Name = "tsbLoadTemplates"
            Me.tsbLoadTemplates.Size = New System.Drawing.Size(195, 22)
            Me.tsbLoadTemplates.Text = "Load Templates"
            '
            'tsbLoadVMsTemplates
            '
            Me.tsbLoadVMsTemplates.Name = "tsbLoadVMsTemplates"
            Me.tsbLoadVMsTemplates.Size = New System.Drawing.Size(195, 22)
            Me.tsbLoadVMsTemplates.Text = "Load VMs + Templates"
            '
            'tsbLoadNoAssignments
            '
            Me.tsbLoadNoAssignments.Name = "tsbLoadNoAssignments"
            Me.tsbLoadNoAssignments.Size = New System.Drawing.Size(195, 22)
            Me.tsbLoadNoAssignments.Text = "Load No Assigments"
            '
            'tsbLoadAll
            '
            Me.tsbLoadAll.Name = "tsbLoadAll"
            Me.tsbLoadAll.Size = New System.Drawing.Size(195, 22)
            Me.tsbLoadAll.Text = "Load All"
            '
            'flxVMs
            '
            Me.flxVMs.BackColor = System.Drawing.SystemColors.Window
            Me.flxVMs.ColumnInfo = "1,1,0,0,0,85,Columns:"
            Me.flxVMs.ContextMenuStrip = Me.cmsHost
            Me.flxVMs.Dock = System.Windows.Forms.DockStyle.Fill
            Me.flxVMs.Location = New System.Drawing.Point(0, 29)
            Me.flxVMs.Name = "flxVMs"
            Me.flxVMs.Rows.Count = 1
            Me.flxVMs.Size = New System.Drawing.Size(977, 648)
            Me.flxVMs.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flxVMs.Styles"))
            Me.flxVMs.TabIndex = 7
            '
            'cmsHost
            '
            Me.cmsHost.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmStop, Me.tsmPause, Me.tsmStart, Me.tsmReset, Me.tssCinque, Me.tsmSelectAll, Me.tsmSelectNone, Me.tssQuattro, Me.tsmAktionen, Me.tssDue, Me.tsmRefresh, Me.tssSei, Me.tsmCreateVMs, Me.tsmAssign, Me.tsmRemoveAssignment})
            Me.cmsHost.Name = "cmsHost"
            Me.cmsHost.Size = New System.Drawing.Size(182, 292)
            '
            'tsmStop
            '
            Me.tsmStop.Name = "tsmStop"
            Me.tsmStop.Size = New System.Drawing.Size(181, 22)
            Me.tsmStop.Text = "Stop"
            '
            'tsmPause
            '
            Me.tsmPause.Name = "tsmPause"
            Me.tsmPause.Size = New System.Drawing.Size(181, 22)
            Me.tsmPause.Text = "Pause"
            '
            'tsmStart
            '
            Me.tsmStart.Name = "tsmStart"
            Me.tsmStart.Size = New System.Drawing.Size(181, 22)
            Me.tsmStart.Text = "Start"
            '
            'tsmReset
            '
            Me.tsmReset.Name = "tsmReset"
            Me.tsmReset.Size = New System.Drawing.Size(181, 22)
            Me.tsmReset.Text = "Reset"
            '
            'tssCinque
            '
            Me.tssCinque.Name = "tssCinque"
            Me.tssCinque.Size = New System.Drawing.Size(178, 6)
            '
            'tsmSelectAll
            '
            Me.tsmSelectAll.Name = "tsmSelectAll"
            Me.tsmSelectAll.Size = New System.Drawing.Size(181, 22)
            Me.tsmSelectAll.Text = "Select All"
            '
            'tsmSelectNone
            '
            Me.tsmSelectNone.Name = "tsmSelectNone"
            Me.tsmSelectNone.Size = New System.Drawing.Size(181, 22)
            Me.tsmSelectNone.Text = "Select None"
            '
            'tssQuattro
            '
            Me.tssQuattro.Name = "tssQuattro"
            Me.tssQuattro.Size = New System.Drawing.Size(178, 6)
            '
            'tsmAktionen
            '
            Me.tsmAktionen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmGuestShutdown, Me.tsmGuestReboot, Me.tssTre, Me.tsmConvertInVM, Me.tsmConvertInTemplate, Me.tssOtto, Me.tsmMigrate, Me.tssNove, Me.tsmClone, Me.tsmCloneToTemplate, Me.tssDieci, Me.tsmDelete, Me.tsmRepairVM, Me.tssUno, Me.tsmLoadDetails})
            Me.tsmAktionen.Name = "tsmAktionen"
            Me.tsmAktionen.Size = New System.Drawing.Size(181, 22)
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
            Me.tssDue.Size = New System.Drawing.Size(178, 6)
            '
            'tsmRefresh
            '
            Me.tsmRefresh.Name = "tsmRefresh"
            Me.tsmRefresh.Size = New System.Drawing.Size(181, 22)
            Me.tsmRefresh.Text = "Refresh"
            '
            'tssSei
            '
            Me.tssSei.Name = "tssSei"
            Me.tssSei.Size = New System.Drawing.Size(178, 6)
            '
            'tsmCreateVMs
            '
            Me.tsmCreateVMs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCreateDirectly, Me.tsmCreateNewConfig, Me.cmCreateViaClone})
            Me.tsmCreateVMs.Name = "tsmCreateVMs"
            Me.tsmCreateVMs.Size = New System.Drawing.Size(181, 22)
            Me.tsmCreateVMs.Text = "Create"
            '
            'tsmCreateDirectly
            '
            Me.tsmCreateDirectly.Name = "tsmCreateDirectly"
            Me.tsmCreateDirectly.Size = New System.Drawing.Size(160, 22)
            Me.tsmCreateDirectly.Text = "Directly"
            '
            'tsmCreateNewConfig
            '
            Me.tsmCreateNewConfig.Name = "tsmCreateNewConfig"
            Me.tsmCreateNewConfig.Size = New System.Drawing.Size(160, 22)
            Me.tsmCreateNewConfig.Text = "Configuration"
            '
            'cmCreateViaClone
            '
            Me.cmCreateViaClone.Name = "cmCreateViaClone"
            Me.cmCreateViaClone.Size = New System.Drawing.Size(160, 22)
            Me.cmCreateViaClone.Text = "Create via Clone"
            '
            'tsmAssign
            '
            Me.tsmAssign.Name = "tsmAssign"
            Me.tsmAssign.Size = New System.Drawing.Size(181, 22)
            Me.tsmAssign.Text = "Assign"
            '
            'tsmRemoveAssignment
            '
            Me.tsmRemoveAssignment.Name = "tsmRemoveAssignment"
            Me.tsmRemoveAssignment.Size = New System.Drawing.Size(181, 22)
            Me.tsmRemoveAssignment.Text = "Remove assignment"
            '
            'tspBottom
            '
            Me.tspBottom.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.tspBottom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            Me.tspBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslMessage, Me.tpbLoader, Me.tsbCancelAsync})
            Me.tspBottom.Location = New System.Drawing.Point(0, 677)
            Me.tspBottom.Name = "tspBottom"
            Me.tspBottom.Size = New System.Drawing.Size(977, 25)
            Me.tspBottom.TabIndex = 8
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
            Me.tpbLoader.Size = New System.Drawing.Size(316, 22)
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
            'tsbRepairVM
            '
            Me.tsbRepairVM.Name = "tsbRepairVM"
            Me.tsbRepairVM.Size = New System.Drawing.Size(176, 22)
            Me.tsbRepairVM.Text = "Repair"
            '
            'tsmRepairVM
            '
            Me.tsmRepairVM.Name = "tsmRepairVM"
            Me.tsmRepairVM.Size = New System.Drawing.Size(176, 22)
            Me.tsmRepairVM.Text = "Repair"
            '
            'FarmFolderUI
            '
            Me.Controls.Add(Me.flxVMs)
            Me.Controls.Add(Me.tspBottom)
            Me.Controls.Add(Me.panSeparator2)
            Me.Controls.Add(Me.tspHost)
            Me.Name = "FarmFolderUI"
            Me.Size = New System.Drawing.Size(977, 702)
            Me.tspHost.ResumeLayout(False)
            Me.tspHost.PerformLayout()
            CType(Me.flxVMs, System.ComponentModel.ISupportInitialize).EndInit()
            Me.cmsHost.ResumeLayout(False)
            Me.tspBottom.ResumeLayout(False)
            Me.tspBottom.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents panSeparator2 As System.Windows.Forms.Panel
        Friend WithEvents tspHost As System.Windows.Forms.ToolStrip
        Friend WithEvents flxVMs As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents cmsHost As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents tssOne As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsbRefresh As System.Windows.Forms.ToolStripButton
        Friend WithEvents tssDue As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsmRefresh As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tssCreate As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsbSelectAll As System.Windows.Forms.ToolStripButton
        Friend WithEvents tsbSelectNone As System.Windows.Forms.ToolStripButton
        Friend WithEvents tssQuattro As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsmSelectAll As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmSelectNone As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbAktionen As System.Windows.Forms.ToolStripDropDownButton
        Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmAktionen As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmDelete As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tspBottom As System.Windows.Forms.ToolStrip
        Friend WithEvents tslMessage As System.Windows.Forms.ToolStripLabel
        Friend WithEvents tpbLoader As System.Windows.Forms.ToolStripProgressBar
        Friend WithEvents tsbCancelAsync As System.Windows.Forms.ToolStripButton
        Friend WithEvents tssFour As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsbGuestShutdown As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbGuestReboot As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tssVier As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsmGuestShutdown As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmGuestReboot As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tssTre As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsbConvertInVM As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbConvertInTemplate As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tssZwei As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tssDrei As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsbLoadDetails As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmConvertInVM As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmConvertInTemplate As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tssOtto As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tssUno As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsmLoadDetails As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tssThree As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsbStop As System.Windows.Forms.ToolStripButton
        Friend WithEvents tsbPause As System.Windows.Forms.ToolStripButton
        Friend WithEvents tsbStart As System.Windows.Forms.ToolStripButton
        Friend WithEvents tsbReset As System.Windows.Forms.ToolStripButton
        Friend WithEvents tssFive As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsmStop As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmPause As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmStart As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmReset As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tssCinque As System.Windows.Forms.ToolStripSeparator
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
        Friend WithEvents tddView As System.Windows.Forms.ToolStripDropDownButton
        Friend WithEvents tsbLoadVMs As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbLoadTemplates As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbLoadVMsTemplates As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbLoadAll As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbAssign As System.Windows.Forms.ToolStripButton
        Friend WithEvents tsbRemoveAssignment As System.Windows.Forms.ToolStripButton
        Friend WithEvents tssSei As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents tsmCreateVMs As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmAssign As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmRemoveAssignment As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbCreateVMs As System.Windows.Forms.ToolStripDropDownButton
        Friend WithEvents tsbCreateDirectly As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbCreateNewConfig As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmCreateDirectly As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmCreateNewConfig As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbLoadNoAssignments As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbCreateViaClone As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents cmCreateViaClone As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsbRepairVM As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents tsmRepairVM As System.Windows.Forms.ToolStripMenuItem

#End Region

	End Class
End Namespace
