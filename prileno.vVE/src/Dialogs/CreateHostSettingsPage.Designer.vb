Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateHostSettingsPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbxDisplayName As System.Windows.Forms.TextBox
    Private WithEvents lblDisplayName As System.Windows.Forms.Label
    Private WithEvents lblServerName As System.Windows.Forms.Label
    Friend WithEvents tbxServerAddress As System.Windows.Forms.TextBox
    Friend WithEvents panPort As System.Windows.Forms.Panel
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents panCreateStructure As System.Windows.Forms.Panel
    Friend WithEvents chkCreateStructure As System.Windows.Forms.CheckBox
    Friend WithEvents lblCreateStructure As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDisplayName = New System.Windows.Forms.Label()
        Me.tbxDisplayName = New System.Windows.Forms.TextBox()
        Me.lblServerName = New System.Windows.Forms.Label()
        Me.tbxServerAddress = New System.Windows.Forms.TextBox()
        Me.panPort = New System.Windows.Forms.Panel()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.panCreateStructure = New System.Windows.Forms.Panel()
        Me.chkCreateStructure = New System.Windows.Forms.CheckBox()
        Me.lblCreateStructure = New System.Windows.Forms.Label()
        Me.panPort.SuspendLayout()
        Me.panTop.SuspendLayout()
        Me.panCreateStructure.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDisplayName
        '
        Me.lblDisplayName.Location = New System.Drawing.Point(21, 22)
        Me.lblDisplayName.Name = "lblDisplayName"
        Me.lblDisplayName.Size = New System.Drawing.Size(198, 23)
        Me.lblDisplayName.TabIndex = 0
        Me.lblDisplayName.Text = "Display name"
        Me.lblDisplayName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbxDisplayName
        '
        Me.tbxDisplayName.Location = New System.Drawing.Point(221, 24)
        Me.tbxDisplayName.MaxLength = 50
        Me.tbxDisplayName.Name = "tbxDisplayName"
        Me.tbxDisplayName.Size = New System.Drawing.Size(200, 20)
        Me.tbxDisplayName.TabIndex = 1
        '
        'lblServerName
        '
        Me.lblServerName.Location = New System.Drawing.Point(21, 50)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(198, 23)
        Me.lblServerName.TabIndex = 2
        Me.lblServerName.Text = "Server address"
        Me.lblServerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbxServerAddress
        '
        Me.tbxServerAddress.Location = New System.Drawing.Point(221, 52)
        Me.tbxServerAddress.Name = "tbxServerAddress"
        Me.tbxServerAddress.Size = New System.Drawing.Size(200, 20)
        Me.tbxServerAddress.TabIndex = 3
        '
        'panPort
        '
        Me.panPort.Controls.Add(Me.lblPort)
        Me.panPort.Controls.Add(Me.txtPort)
        Me.panPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPort.Location = New System.Drawing.Point(0, 72)
        Me.panPort.Name = "panPort"
        Me.panPort.Size = New System.Drawing.Size(576, 28)
        Me.panPort.TabIndex = 1
        '
        'lblPort
        '
        Me.lblPort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPort.Location = New System.Drawing.Point(21, 6)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(96, 23)
        Me.lblPort.TabIndex = 0
        Me.lblPort.Text = "Port"
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(221, 8)
        Me.txtPort.MaxLength = 5
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(41, 20)
        Me.txtPort.TabIndex = 1
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.tbxServerAddress)
        Me.panTop.Controls.Add(Me.tbxDisplayName)
        Me.panTop.Controls.Add(Me.lblServerName)
        Me.panTop.Controls.Add(Me.lblDisplayName)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(576, 72)
        Me.panTop.TabIndex = 0
        '
        'panCreateStructure
        '
        Me.panCreateStructure.Controls.Add(Me.chkCreateStructure)
        Me.panCreateStructure.Controls.Add(Me.lblCreateStructure)
        Me.panCreateStructure.Dock = System.Windows.Forms.DockStyle.Top
        Me.panCreateStructure.Location = New System.Drawing.Point(0, 100)
        Me.panCreateStructure.Name = "panCreateStructure"
        Me.panCreateStructure.Size = New System.Drawing.Size(576, 22)
        Me.panCreateStructure.TabIndex = 2
        '
        'chkCreateStructure
        '
        Me.chkCreateStructure.AutoSize = True
        Me.chkCreateStructure.Checked = True
        Me.chkCreateStructure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateStructure.Location = New System.Drawing.Point(221, 8)
        Me.chkCreateStructure.Name = "chkCreateStructure"
        Me.chkCreateStructure.Size = New System.Drawing.Size(15, 14)
        Me.chkCreateStructure.TabIndex = 1
        Me.chkCreateStructure.UseVisualStyleBackColor = True
        '
        'lblCreateStructure
        '
        Me.lblCreateStructure.Location = New System.Drawing.Point(21, 3)
        Me.lblCreateStructure.Name = "lblCreateStructure"
        Me.lblCreateStructure.Size = New System.Drawing.Size(190, 23)
        Me.lblCreateStructure.TabIndex = 0
        Me.lblCreateStructure.Text = "Create Structure"
        Me.lblCreateStructure.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CreateHostSettingsPage
        '
        Me.Controls.Add(Me.panCreateStructure)
        Me.Controls.Add(Me.panPort)
        Me.Controls.Add(Me.panTop)
        Me.Name = "CreateHostSettingsPage"
        Me.Size = New System.Drawing.Size(576, 139)
        Me.panPort.ResumeLayout(False)
        Me.panPort.PerformLayout()
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.panCreateStructure.ResumeLayout(False)
        Me.panCreateStructure.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
