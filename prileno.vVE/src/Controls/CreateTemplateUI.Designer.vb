Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateTemplateUI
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateTemplateUI))
        Me.panSeparator = New System.Windows.Forms.Panel()
        Me.tspMain = New System.Windows.Forms.ToolStrip()
        Me.tsmEdit = New System.Windows.Forms.ToolStripButton()
        Me.grbOptions = New System.Windows.Forms.GroupBox()
        Me.panOptions = New System.Windows.Forms.Panel()
        Me.chkCreateVMonCreate = New System.Windows.Forms.CheckBox()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.lblSummitInfo = New System.Windows.Forms.Label()
        Me.panFill = New System.Windows.Forms.Panel()
        Me.ctmMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tspMain.SuspendLayout()
        Me.grbOptions.SuspendLayout()
        Me.panOptions.SuspendLayout()
        Me.panTop.SuspendLayout()
        Me.ctmMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'panSeparator
        '
        Me.panSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSeparator.Location = New System.Drawing.Point(0, 25)
        Me.panSeparator.Name = "panSeparator"
        Me.panSeparator.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.panSeparator.Size = New System.Drawing.Size(520, 4)
        Me.panSeparator.TabIndex = 0
        '
        'tspMain
        '
        Me.tspMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tspMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmEdit})
        Me.tspMain.Location = New System.Drawing.Point(0, 0)
        Me.tspMain.Name = "tspMain"
        Me.tspMain.Size = New System.Drawing.Size(520, 25)
        Me.tspMain.TabIndex = 0
        Me.tspMain.TabStop = True
        Me.tspMain.Text = "ToolStrip1"
        '
        'tsmEdit
        '
        Me.tsmEdit.Image = CType(resources.GetObject("tsmEdit.Image"), System.Drawing.Image)
        Me.tsmEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsmEdit.Name = "tsmEdit"
        Me.tsmEdit.Size = New System.Drawing.Size(45, 22)
        Me.tsmEdit.Text = "Edit"
        '
        'grbOptions
        '
        Me.grbOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grbOptions.Controls.Add(Me.panOptions)
        Me.grbOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grbOptions.Location = New System.Drawing.Point(0, 230)
        Me.grbOptions.Name = "grbOptions"
        Me.grbOptions.Size = New System.Drawing.Size(520, 52)
        Me.grbOptions.TabIndex = 3
        Me.grbOptions.TabStop = False
        Me.grbOptions.Text = "GroupBox1"
        '
        'panOptions
        '
        Me.panOptions.AutoSize = True
        Me.panOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panOptions.Controls.Add(Me.chkCreateVMonCreate)
        Me.panOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panOptions.Location = New System.Drawing.Point(3, 16)
        Me.panOptions.Name = "panOptions"
        Me.panOptions.Padding = New System.Windows.Forms.Padding(8)
        Me.panOptions.Size = New System.Drawing.Size(514, 33)
        Me.panOptions.TabIndex = 0
        '
        'chkCreateVMonCreate
        '
        Me.chkCreateVMonCreate.AutoSize = True
        Me.chkCreateVMonCreate.Location = New System.Drawing.Point(8, 8)
        Me.chkCreateVMonCreate.Name = "chkCreateVMonCreate"
        Me.chkCreateVMonCreate.Size = New System.Drawing.Size(95, 17)
        Me.chkCreateVMonCreate.TabIndex = 0
        Me.chkCreateVMonCreate.Text = "Create Directly"
        Me.chkCreateVMonCreate.UseVisualStyleBackColor = True
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.lblSummitInfo)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 29)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(520, 31)
        Me.panTop.TabIndex = 1
        '
        'lblSummitInfo
        '
        Me.lblSummitInfo.AutoSize = True
        Me.lblSummitInfo.Location = New System.Drawing.Point(8, 8)
        Me.lblSummitInfo.Name = "lblSummitInfo"
        Me.lblSummitInfo.Size = New System.Drawing.Size(39, 13)
        Me.lblSummitInfo.TabIndex = 0
        Me.lblSummitInfo.Text = "Label1"
        Me.lblSummitInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panFill
        '
        Me.panFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panFill.Location = New System.Drawing.Point(0, 60)
        Me.panFill.Name = "panFill"
        Me.panFill.Padding = New System.Windows.Forms.Padding(8)
        Me.panFill.Size = New System.Drawing.Size(520, 170)
        Me.panFill.TabIndex = 2
        '
        'ctmMain
        '
        Me.ctmMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmEdit})
        Me.ctmMain.Name = "ctmMain"
        Me.ctmMain.Size = New System.Drawing.Size(153, 48)
        '
        'cmEdit
        '
        Me.cmEdit.Name = "cmEdit"
        Me.cmEdit.Size = New System.Drawing.Size(152, 22)
        Me.cmEdit.Text = "Edit"
        '
        'CreateTemplateUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.ctmMain
        Me.Controls.Add(Me.panFill)
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.grbOptions)
        Me.Controls.Add(Me.panSeparator)
        Me.Controls.Add(Me.tspMain)
        Me.Name = "CreateTemplateUI"
        Me.Size = New System.Drawing.Size(520, 282)
        Me.tspMain.ResumeLayout(False)
        Me.tspMain.PerformLayout()
        Me.grbOptions.ResumeLayout(False)
        Me.grbOptions.PerformLayout()
        Me.panOptions.ResumeLayout(False)
        Me.panOptions.PerformLayout()
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.ctmMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panSeparator As System.Windows.Forms.Panel
    Friend WithEvents tspMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsmEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents grbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents panOptions As System.Windows.Forms.Panel
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents lblSummitInfo As System.Windows.Forms.Label
    Friend WithEvents panFill As System.Windows.Forms.Panel
    Friend WithEvents chkCreateVMonCreate As System.Windows.Forms.CheckBox
    Friend WithEvents ctmMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmEdit As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
