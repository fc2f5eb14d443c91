Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectCloneProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.panBottom = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grbName = New System.Windows.Forms.GroupBox
        Me.panTop = New System.Windows.Forms.Panel
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.grbSettings = New System.Windows.Forms.GroupBox
        Me.panFill = New System.Windows.Forms.Panel
        Me.panSep = New System.Windows.Forms.Panel
        Me.panExtra = New System.Windows.Forms.Panel
        Me.grbOptions = New System.Windows.Forms.GroupBox
        Me.panOptions = New System.Windows.Forms.Panel
        Me.panBottom.SuspendLayout()
        Me.grbName.SuspendLayout()
        Me.panTop.SuspendLayout()
        Me.grbSettings.SuspendLayout()
        Me.panExtra.SuspendLayout()
        Me.grbOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'panBottom
        '
        Me.panBottom.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panBottom.Controls.Add(Me.btnOK)
        Me.panBottom.Controls.Add(Me.Panel1)
        Me.panBottom.Controls.Add(Me.btnCancel)
        Me.panBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panBottom.Location = New System.Drawing.Point(8, 198)
        Me.panBottom.MinimumSize = New System.Drawing.Size(300, 16)
        Me.panBottom.Name = "panBottom"
        Me.panBottom.Padding = New System.Windows.Forms.Padding(8, 8, 0, 8)
        Me.panBottom.Size = New System.Drawing.Size(475, 41)
        Me.panBottom.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOK.Location = New System.Drawing.Point(317, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(392, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(8, 25)
        Me.Panel1.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Location = New System.Drawing.Point(400, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grbName
        '
        Me.grbName.AutoSize = True
        Me.grbName.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grbName.Controls.Add(Me.panTop)
        Me.grbName.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbName.Location = New System.Drawing.Point(8, 3)
        Me.grbName.Name = "grbName"
        Me.grbName.Size = New System.Drawing.Size(475, 50)
        Me.grbName.TabIndex = 0
        Me.grbName.TabStop = False
        Me.grbName.Text = "GroupBox1"
        '
        'panTop
        '
        Me.panTop.AutoSize = True
        Me.panTop.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panTop.Controls.Add(Me.txtName)
        Me.panTop.Controls.Add(Me.lblName)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTop.Location = New System.Drawing.Point(3, 16)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(469, 31)
        Me.panTop.TabIndex = 0
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(180, 8)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(290, 20)
        Me.txtName.TabIndex = 1
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(8, 6)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(100, 23)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Label1"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grbSettings
        '
        Me.grbSettings.AutoSize = True
        Me.grbSettings.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grbSettings.Controls.Add(Me.panFill)
        Me.grbSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grbSettings.Location = New System.Drawing.Point(8, 61)
        Me.grbSettings.Name = "grbSettings"
        Me.grbSettings.Size = New System.Drawing.Size(475, 87)
        Me.grbSettings.TabIndex = 2
        Me.grbSettings.TabStop = False
        Me.grbSettings.Text = "GroupBox1"
        '
        'panFill
        '
        Me.panFill.AutoSize = True
        Me.panFill.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panFill.Location = New System.Drawing.Point(3, 16)
        Me.panFill.Name = "panFill"
        Me.panFill.Size = New System.Drawing.Size(469, 68)
        Me.panFill.TabIndex = 0
        '
        'panSep
        '
        Me.panSep.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSep.Location = New System.Drawing.Point(8, 53)
        Me.panSep.Name = "panSep"
        Me.panSep.Size = New System.Drawing.Size(475, 8)
        Me.panSep.TabIndex = 1
        '
        'panExtra
        '
        Me.panExtra.AutoSize = True
        Me.panExtra.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panExtra.Controls.Add(Me.grbOptions)
        Me.panExtra.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panExtra.Location = New System.Drawing.Point(8, 148)
        Me.panExtra.MinimumSize = New System.Drawing.Size(0, 50)
        Me.panExtra.Name = "panExtra"
        Me.panExtra.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.panExtra.Size = New System.Drawing.Size(475, 50)
        Me.panExtra.TabIndex = 3
        '
        'grbOptions
        '
        Me.grbOptions.AutoSize = True
        Me.grbOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grbOptions.Controls.Add(Me.panOptions)
        Me.grbOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grbOptions.Location = New System.Drawing.Point(0, 3)
        Me.grbOptions.Name = "grbOptions"
        Me.grbOptions.Size = New System.Drawing.Size(475, 44)
        Me.grbOptions.TabIndex = 0
        Me.grbOptions.TabStop = False
        Me.grbOptions.Text = "GroupBox1"
        '
        'panOptions
        '
        Me.panOptions.AutoSize = True
        Me.panOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panOptions.Location = New System.Drawing.Point(3, 16)
        Me.panOptions.Name = "panOptions"
        Me.panOptions.Padding = New System.Windows.Forms.Padding(8)
        Me.panOptions.Size = New System.Drawing.Size(469, 25)
        Me.panOptions.TabIndex = 0
        '
        'SelectCloneProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(491, 239)
        Me.Controls.Add(Me.grbSettings)
        Me.Controls.Add(Me.panExtra)
        Me.Controls.Add(Me.panSep)
        Me.Controls.Add(Me.grbName)
        Me.Controls.Add(Me.panBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectCloneProperties"
        Me.Padding = New System.Windows.Forms.Padding(8, 3, 8, 0)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SelectProperties"
        Me.panBottom.ResumeLayout(False)
        Me.grbName.ResumeLayout(False)
        Me.grbName.PerformLayout()
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.grbSettings.ResumeLayout(False)
        Me.grbSettings.PerformLayout()
        Me.panExtra.ResumeLayout(False)
        Me.panExtra.PerformLayout()
        Me.grbOptions.ResumeLayout(False)
        Me.grbOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grbName As System.Windows.Forms.GroupBox
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents grbSettings As System.Windows.Forms.GroupBox
    Friend WithEvents panFill As System.Windows.Forms.Panel
    Friend WithEvents panSep As System.Windows.Forms.Panel
    Friend WithEvents panExtra As System.Windows.Forms.Panel
    Friend WithEvents grbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents panOptions As System.Windows.Forms.Panel
End Class
End Namespace
