Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreatedServerClientUI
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
        Me.grbVM = New System.Windows.Forms.GroupBox
        Me.panExpert = New System.Windows.Forms.Panel
        Me.txtUsedStorage = New System.Windows.Forms.TextBox
        Me.txtNotSharedStorage = New System.Windows.Forms.TextBox
        Me.txtProvisionedStorage = New System.Windows.Forms.TextBox
        Me.lblUsedStorage = New System.Windows.Forms.Label
        Me.lblNotSharedStorage = New System.Windows.Forms.Label
        Me.lblProvStorage = New System.Windows.Forms.Label
        Me.txtGuest = New System.Windows.Forms.TextBox
        Me.txtMemory = New System.Windows.Forms.TextBox
        Me.txtUsedCPU = New System.Windows.Forms.TextBox
        Me.txtvCPU = New System.Windows.Forms.TextBox
        Me.lblGuest = New System.Windows.Forms.Label
        Me.lblMemory = New System.Windows.Forms.Label
        Me.lblCPUUsed = New System.Windows.Forms.Label
        Me.lblCPU = New System.Windows.Forms.Label
        Me.panVM = New System.Windows.Forms.Panel
        Me.txtHost = New System.Windows.Forms.TextBox
        Me.lblHost = New System.Windows.Forms.Label
        Me.txtObjectName = New System.Windows.Forms.TextBox
        Me.lblObjectName = New System.Windows.Forms.Label
        Me.txtToolsStatus = New System.Windows.Forms.TextBox
        Me.txtOS = New System.Windows.Forms.TextBox
        Me.txtPowerStatus = New System.Windows.Forms.TextBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.chkTemplate = New System.Windows.Forms.CheckBox
        Me.lblTools = New System.Windows.Forms.Label
        Me.lblOSSystem = New System.Windows.Forms.Label
        Me.lblPowerStatus = New System.Windows.Forms.Label
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblIsTemplate = New System.Windows.Forms.Label
        Me.panSep = New System.Windows.Forms.Panel
        Me.grbHost = New System.Windows.Forms.GroupBox
        Me.panHost = New System.Windows.Forms.Panel
        Me.txtHAddress = New System.Windows.Forms.TextBox
        Me.txtEnvironment = New System.Windows.Forms.TextBox
        Me.lblEnvironmentname = New System.Windows.Forms.Label
        Me.lblEnvironmentAddress = New System.Windows.Forms.Label
        Me.grbVM.SuspendLayout()
        Me.panExpert.SuspendLayout()
        Me.panVM.SuspendLayout()
        Me.grbHost.SuspendLayout()
        Me.panHost.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbVM
        '
        Me.grbVM.AutoSize = True
        Me.grbVM.Controls.Add(Me.panExpert)
        Me.grbVM.Controls.Add(Me.panVM)
        Me.grbVM.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbVM.Location = New System.Drawing.Point(0, 91)
        Me.grbVM.Name = "grbVM"
        Me.grbVM.Size = New System.Drawing.Size(520, 409)
        Me.grbVM.TabIndex = 2
        Me.grbVM.TabStop = False
        Me.grbVM.Text = "GroupBox1"
        '
        'panExpert
        '
        Me.panExpert.Controls.Add(Me.txtUsedStorage)
        Me.panExpert.Controls.Add(Me.txtNotSharedStorage)
        Me.panExpert.Controls.Add(Me.txtProvisionedStorage)
        Me.panExpert.Controls.Add(Me.lblUsedStorage)
        Me.panExpert.Controls.Add(Me.lblNotSharedStorage)
        Me.panExpert.Controls.Add(Me.lblProvStorage)
        Me.panExpert.Controls.Add(Me.txtGuest)
        Me.panExpert.Controls.Add(Me.txtMemory)
        Me.panExpert.Controls.Add(Me.txtUsedCPU)
        Me.panExpert.Controls.Add(Me.txtvCPU)
        Me.panExpert.Controls.Add(Me.lblGuest)
        Me.panExpert.Controls.Add(Me.lblMemory)
        Me.panExpert.Controls.Add(Me.lblCPUUsed)
        Me.panExpert.Controls.Add(Me.lblCPU)
        Me.panExpert.Dock = System.Windows.Forms.DockStyle.Top
        Me.panExpert.Location = New System.Drawing.Point(3, 214)
        Me.panExpert.Name = "panExpert"
        Me.panExpert.Size = New System.Drawing.Size(514, 192)
        Me.panExpert.TabIndex = 1
        '
        'txtUsedStorage
        '
        Me.txtUsedStorage.Enabled = False
        Me.txtUsedStorage.Location = New System.Drawing.Point(180, 168)
        Me.txtUsedStorage.Name = "txtUsedStorage"
        Me.txtUsedStorage.Size = New System.Drawing.Size(83, 20)
        Me.txtUsedStorage.TabIndex = 13
        '
        'txtNotSharedStorage
        '
        Me.txtNotSharedStorage.Enabled = False
        Me.txtNotSharedStorage.Location = New System.Drawing.Point(180, 140)
        Me.txtNotSharedStorage.Name = "txtNotSharedStorage"
        Me.txtNotSharedStorage.Size = New System.Drawing.Size(83, 20)
        Me.txtNotSharedStorage.TabIndex = 11
        '
        'txtProvisionedStorage
        '
        Me.txtProvisionedStorage.Enabled = False
        Me.txtProvisionedStorage.Location = New System.Drawing.Point(180, 112)
        Me.txtProvisionedStorage.Name = "txtProvisionedStorage"
        Me.txtProvisionedStorage.Size = New System.Drawing.Size(83, 20)
        Me.txtProvisionedStorage.TabIndex = 9
        '
        'lblUsedStorage
        '
        Me.lblUsedStorage.Location = New System.Drawing.Point(8, 167)
        Me.lblUsedStorage.Name = "lblUsedStorage"
        Me.lblUsedStorage.Size = New System.Drawing.Size(209, 21)
        Me.lblUsedStorage.TabIndex = 12
        Me.lblUsedStorage.Text = "Used Storgae"
        Me.lblUsedStorage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNotSharedStorage
        '
        Me.lblNotSharedStorage.Location = New System.Drawing.Point(8, 139)
        Me.lblNotSharedStorage.Name = "lblNotSharedStorage"
        Me.lblNotSharedStorage.Size = New System.Drawing.Size(209, 21)
        Me.lblNotSharedStorage.TabIndex = 10
        Me.lblNotSharedStorage.Text = "Not-shared Storage"
        Me.lblNotSharedStorage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProvStorage
        '
        Me.lblProvStorage.Location = New System.Drawing.Point(8, 111)
        Me.lblProvStorage.Name = "lblProvStorage"
        Me.lblProvStorage.Size = New System.Drawing.Size(209, 21)
        Me.lblProvStorage.TabIndex = 8
        Me.lblProvStorage.Text = "Provisioned Storage"
        Me.lblProvStorage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtGuest
        '
        Me.txtGuest.Enabled = False
        Me.txtGuest.Location = New System.Drawing.Point(180, 84)
        Me.txtGuest.Name = "txtGuest"
        Me.txtGuest.Size = New System.Drawing.Size(83, 20)
        Me.txtGuest.TabIndex = 7
        '
        'txtMemory
        '
        Me.txtMemory.Enabled = False
        Me.txtMemory.Location = New System.Drawing.Point(180, 56)
        Me.txtMemory.Name = "txtMemory"
        Me.txtMemory.Size = New System.Drawing.Size(83, 20)
        Me.txtMemory.TabIndex = 5
        '
        'txtUsedCPU
        '
        Me.txtUsedCPU.Enabled = False
        Me.txtUsedCPU.Location = New System.Drawing.Point(180, 28)
        Me.txtUsedCPU.Name = "txtUsedCPU"
        Me.txtUsedCPU.Size = New System.Drawing.Size(83, 20)
        Me.txtUsedCPU.TabIndex = 3
        '
        'txtvCPU
        '
        Me.txtvCPU.Enabled = False
        Me.txtvCPU.Location = New System.Drawing.Point(180, 0)
        Me.txtvCPU.Name = "txtvCPU"
        Me.txtvCPU.Size = New System.Drawing.Size(83, 20)
        Me.txtvCPU.TabIndex = 1
        '
        'lblGuest
        '
        Me.lblGuest.Location = New System.Drawing.Point(8, 83)
        Me.lblGuest.Name = "lblGuest"
        Me.lblGuest.Size = New System.Drawing.Size(209, 21)
        Me.lblGuest.TabIndex = 6
        Me.lblGuest.Text = "Guest Memory"
        Me.lblGuest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMemory
        '
        Me.lblMemory.Location = New System.Drawing.Point(8, 55)
        Me.lblMemory.Name = "lblMemory"
        Me.lblMemory.Size = New System.Drawing.Size(209, 21)
        Me.lblMemory.TabIndex = 4
        Me.lblMemory.Text = "Memory"
        Me.lblMemory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCPUUsed
        '
        Me.lblCPUUsed.Location = New System.Drawing.Point(8, 27)
        Me.lblCPUUsed.Name = "lblCPUUsed"
        Me.lblCPUUsed.Size = New System.Drawing.Size(209, 21)
        Me.lblCPUUsed.TabIndex = 2
        Me.lblCPUUsed.Text = "Used CPU"
        Me.lblCPUUsed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCPU
        '
        Me.lblCPU.Location = New System.Drawing.Point(8, -1)
        Me.lblCPU.Name = "lblCPU"
        Me.lblCPU.Size = New System.Drawing.Size(209, 21)
        Me.lblCPU.TabIndex = 0
        Me.lblCPU.Text = "Host CPU"
        Me.lblCPU.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panVM
        '
        Me.panVM.Controls.Add(Me.txtHost)
        Me.panVM.Controls.Add(Me.lblHost)
        Me.panVM.Controls.Add(Me.txtObjectName)
        Me.panVM.Controls.Add(Me.lblObjectName)
        Me.panVM.Controls.Add(Me.txtToolsStatus)
        Me.panVM.Controls.Add(Me.txtOS)
        Me.panVM.Controls.Add(Me.txtPowerStatus)
        Me.panVM.Controls.Add(Me.txtDescription)
        Me.panVM.Controls.Add(Me.chkTemplate)
        Me.panVM.Controls.Add(Me.lblTools)
        Me.panVM.Controls.Add(Me.lblOSSystem)
        Me.panVM.Controls.Add(Me.lblPowerStatus)
        Me.panVM.Controls.Add(Me.lblDesc)
        Me.panVM.Controls.Add(Me.lblIsTemplate)
        Me.panVM.Dock = System.Windows.Forms.DockStyle.Top
        Me.panVM.Location = New System.Drawing.Point(3, 16)
        Me.panVM.Name = "panVM"
        Me.panVM.Padding = New System.Windows.Forms.Padding(8)
        Me.panVM.Size = New System.Drawing.Size(514, 198)
        Me.panVM.TabIndex = 0
        '
        'txtHost
        '
        Me.txtHost.Enabled = False
        Me.txtHost.Location = New System.Drawing.Point(180, 36)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(282, 20)
        Me.txtHost.TabIndex = 3
        '
        'lblHost
        '
        Me.lblHost.Location = New System.Drawing.Point(8, 35)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(209, 21)
        Me.lblHost.TabIndex = 2
        Me.lblHost.Text = "Host name"
        Me.lblHost.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtObjectName
        '
        Me.txtObjectName.Enabled = False
        Me.txtObjectName.Location = New System.Drawing.Point(180, 8)
        Me.txtObjectName.Name = "txtObjectName"
        Me.txtObjectName.Size = New System.Drawing.Size(282, 20)
        Me.txtObjectName.TabIndex = 1
        '
        'lblObjectName
        '
        Me.lblObjectName.Location = New System.Drawing.Point(8, 7)
        Me.lblObjectName.Name = "lblObjectName"
        Me.lblObjectName.Size = New System.Drawing.Size(209, 21)
        Me.lblObjectName.TabIndex = 0
        Me.lblObjectName.Text = "Object name"
        Me.lblObjectName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtToolsStatus
        '
        Me.txtToolsStatus.Enabled = False
        Me.txtToolsStatus.Location = New System.Drawing.Point(180, 86)
        Me.txtToolsStatus.Name = "txtToolsStatus"
        Me.txtToolsStatus.Size = New System.Drawing.Size(282, 20)
        Me.txtToolsStatus.TabIndex = 7
        '
        'txtOS
        '
        Me.txtOS.Enabled = False
        Me.txtOS.Location = New System.Drawing.Point(180, 170)
        Me.txtOS.Name = "txtOS"
        Me.txtOS.Size = New System.Drawing.Size(282, 20)
        Me.txtOS.TabIndex = 13
        '
        'txtPowerStatus
        '
        Me.txtPowerStatus.Enabled = False
        Me.txtPowerStatus.Location = New System.Drawing.Point(180, 142)
        Me.txtPowerStatus.Name = "txtPowerStatus"
        Me.txtPowerStatus.Size = New System.Drawing.Size(282, 20)
        Me.txtPowerStatus.TabIndex = 11
        '
        'txtDescription
        '
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(180, 114)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(282, 20)
        Me.txtDescription.TabIndex = 9
        '
        'chkTemplate
        '
        Me.chkTemplate.AutoSize = True
        Me.chkTemplate.Enabled = False
        Me.chkTemplate.Location = New System.Drawing.Point(180, 64)
        Me.chkTemplate.Name = "chkTemplate"
        Me.chkTemplate.Size = New System.Drawing.Size(15, 14)
        Me.chkTemplate.TabIndex = 5
        Me.chkTemplate.UseVisualStyleBackColor = True
        '
        'lblTools
        '
        Me.lblTools.Location = New System.Drawing.Point(8, 85)
        Me.lblTools.Name = "lblTools"
        Me.lblTools.Size = New System.Drawing.Size(171, 21)
        Me.lblTools.TabIndex = 6
        Me.lblTools.Text = "ToolsStatus"
        Me.lblTools.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOSSystem
        '
        Me.lblOSSystem.Location = New System.Drawing.Point(8, 169)
        Me.lblOSSystem.Name = "lblOSSystem"
        Me.lblOSSystem.Size = New System.Drawing.Size(209, 21)
        Me.lblOSSystem.TabIndex = 12
        Me.lblOSSystem.Text = "OS System"
        Me.lblOSSystem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPowerStatus
        '
        Me.lblPowerStatus.Location = New System.Drawing.Point(8, 141)
        Me.lblPowerStatus.Name = "lblPowerStatus"
        Me.lblPowerStatus.Size = New System.Drawing.Size(209, 21)
        Me.lblPowerStatus.TabIndex = 10
        Me.lblPowerStatus.Text = "PowerStatus"
        Me.lblPowerStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(8, 113)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(209, 21)
        Me.lblDesc.TabIndex = 8
        Me.lblDesc.Text = "Description"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIsTemplate
        '
        Me.lblIsTemplate.Location = New System.Drawing.Point(8, 59)
        Me.lblIsTemplate.Name = "lblIsTemplate"
        Me.lblIsTemplate.Size = New System.Drawing.Size(209, 23)
        Me.lblIsTemplate.TabIndex = 4
        Me.lblIsTemplate.Text = "IsTemplate"
        Me.lblIsTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panSep
        '
        Me.panSep.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSep.Location = New System.Drawing.Point(0, 83)
        Me.panSep.Name = "panSep"
        Me.panSep.Size = New System.Drawing.Size(520, 8)
        Me.panSep.TabIndex = 1
        '
        'grbHost
        '
        Me.grbHost.Controls.Add(Me.panHost)
        Me.grbHost.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbHost.Location = New System.Drawing.Point(0, 0)
        Me.grbHost.Name = "grbHost"
        Me.grbHost.Size = New System.Drawing.Size(520, 83)
        Me.grbHost.TabIndex = 0
        Me.grbHost.TabStop = False
        Me.grbHost.Text = "GroupBox1"
        '
        'panHost
        '
        Me.panHost.Controls.Add(Me.txtHAddress)
        Me.panHost.Controls.Add(Me.txtEnvironment)
        Me.panHost.Controls.Add(Me.lblEnvironmentname)
        Me.panHost.Controls.Add(Me.lblEnvironmentAddress)
        Me.panHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panHost.Location = New System.Drawing.Point(3, 16)
        Me.panHost.Name = "panHost"
        Me.panHost.Padding = New System.Windows.Forms.Padding(8)
        Me.panHost.Size = New System.Drawing.Size(514, 64)
        Me.panHost.TabIndex = 0
        '
        'txtHAddress
        '
        Me.txtHAddress.Enabled = False
        Me.txtHAddress.Location = New System.Drawing.Point(180, 36)
        Me.txtHAddress.Name = "txtHAddress"
        Me.txtHAddress.Size = New System.Drawing.Size(282, 20)
        Me.txtHAddress.TabIndex = 3
        '
        'txtEnvironment
        '
        Me.txtEnvironment.Enabled = False
        Me.txtEnvironment.Location = New System.Drawing.Point(180, 8)
        Me.txtEnvironment.Name = "txtEnvironment"
        Me.txtEnvironment.Size = New System.Drawing.Size(282, 20)
        Me.txtEnvironment.TabIndex = 1
        '
        'lblEnvironmentname
        '
        Me.lblEnvironmentname.Location = New System.Drawing.Point(8, 6)
        Me.lblEnvironmentname.Name = "lblEnvironmentname"
        Me.lblEnvironmentname.Size = New System.Drawing.Size(209, 23)
        Me.lblEnvironmentname.TabIndex = 0
        Me.lblEnvironmentname.Text = "EnvironmentName"
        Me.lblEnvironmentname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEnvironmentAddress
        '
        Me.lblEnvironmentAddress.Location = New System.Drawing.Point(8, 34)
        Me.lblEnvironmentAddress.Name = "lblEnvironmentAddress"
        Me.lblEnvironmentAddress.Size = New System.Drawing.Size(209, 23)
        Me.lblEnvironmentAddress.TabIndex = 2
        Me.lblEnvironmentAddress.Text = "EnvironmentAddress"
        Me.lblEnvironmentAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CreatedServerClientUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.grbVM)
        Me.Controls.Add(Me.panSep)
        Me.Controls.Add(Me.grbHost)
        Me.MinimumSize = New System.Drawing.Size(520, 0)
        Me.Name = "CreatedServerClientUI"
        Me.Size = New System.Drawing.Size(520, 500)
        Me.grbVM.ResumeLayout(False)
        Me.panExpert.ResumeLayout(False)
        Me.panExpert.PerformLayout()
        Me.panVM.ResumeLayout(False)
        Me.panVM.PerformLayout()
        Me.grbHost.ResumeLayout(False)
        Me.panHost.ResumeLayout(False)
        Me.panHost.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grbVM As System.Windows.Forms.GroupBox
    Friend WithEvents panExpert As System.Windows.Forms.Panel
    Friend WithEvents lblGuest As System.Windows.Forms.Label
    Friend WithEvents txtGuest As System.Windows.Forms.TextBox
    Friend WithEvents lblMemory As System.Windows.Forms.Label
    Friend WithEvents txtMemory As System.Windows.Forms.TextBox
    Friend WithEvents lblCPUUsed As System.Windows.Forms.Label
    Friend WithEvents txtUsedCPU As System.Windows.Forms.TextBox
    Friend WithEvents lblCPU As System.Windows.Forms.Label
    Friend WithEvents txtvCPU As System.Windows.Forms.TextBox
    Friend WithEvents panVM As System.Windows.Forms.Panel
    Friend WithEvents txtToolsStatus As System.Windows.Forms.TextBox
    Friend WithEvents lblTools As System.Windows.Forms.Label
    Friend WithEvents lblOSSystem As System.Windows.Forms.Label
    Friend WithEvents txtOS As System.Windows.Forms.TextBox
    Friend WithEvents lblPowerStatus As System.Windows.Forms.Label
    Friend WithEvents txtPowerStatus As System.Windows.Forms.TextBox
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents chkTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents lblIsTemplate As System.Windows.Forms.Label
    Friend WithEvents panSep As System.Windows.Forms.Panel
    Friend WithEvents grbHost As System.Windows.Forms.GroupBox
    Friend WithEvents panHost As System.Windows.Forms.Panel
    Friend WithEvents lblEnvironmentname As System.Windows.Forms.Label
    Friend WithEvents txtHAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblEnvironmentAddress As System.Windows.Forms.Label
    Friend WithEvents txtEnvironment As System.Windows.Forms.TextBox
    Friend WithEvents txtObjectName As System.Windows.Forms.TextBox
    Friend WithEvents lblObjectName As System.Windows.Forms.Label
    Friend WithEvents txtUsedStorage As System.Windows.Forms.TextBox
    Friend WithEvents txtNotSharedStorage As System.Windows.Forms.TextBox
    Friend WithEvents txtProvisionedStorage As System.Windows.Forms.TextBox
    Friend WithEvents lblUsedStorage As System.Windows.Forms.Label
    Friend WithEvents lblNotSharedStorage As System.Windows.Forms.Label
    Friend WithEvents lblProvStorage As System.Windows.Forms.Label
    Friend WithEvents txtHost As System.Windows.Forms.TextBox
    Friend WithEvents lblHost As System.Windows.Forms.Label

End Class
End Namespace
