Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VideoCardPage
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
        Me.optAuto = New System.Windows.Forms.RadioButton()
        Me.optCustom = New System.Windows.Forms.RadioButton()
        Me.nudRAM = New System.Windows.Forms.NumericUpDown()
        Me.lblVideoUnit = New System.Windows.Forms.Label()
        Me.chkUseDefaultSettings = New System.Windows.Forms.CheckBox()
        CType(Me.nudRAM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'optAuto
        '
        Me.optAuto.AutoSize = True
        Me.optAuto.Checked = True
        Me.optAuto.Enabled = False
        Me.optAuto.Location = New System.Drawing.Point(16, 33)
        Me.optAuto.Name = "optAuto"
        Me.optAuto.Size = New System.Drawing.Size(80, 17)
        Me.optAuto.TabIndex = 1
        Me.optAuto.TabStop = True
        Me.optAuto.Text = "Auto-detect"
        Me.optAuto.UseVisualStyleBackColor = True
        '
        'optCustom
        '
        Me.optCustom.AutoSize = True
        Me.optCustom.Enabled = False
        Me.optCustom.Location = New System.Drawing.Point(16, 58)
        Me.optCustom.Name = "optCustom"
        Me.optCustom.Size = New System.Drawing.Size(129, 17)
        Me.optCustom.TabIndex = 2
        Me.optCustom.Text = "Enter total video RAM"
        Me.optCustom.UseVisualStyleBackColor = True
        '
        'nudRAM
        '
        Me.nudRAM.DecimalPlaces = 2
        Me.nudRAM.Enabled = False
        Me.nudRAM.Location = New System.Drawing.Point(200, 58)
        Me.nudRAM.Maximum = New Decimal(New Integer() {128, 0, 0, 0})
        Me.nudRAM.Minimum = New Decimal(New Integer() {117, 0, 0, 131072})
        Me.nudRAM.Name = "nudRAM"
        Me.nudRAM.Size = New System.Drawing.Size(60, 20)
        Me.nudRAM.TabIndex = 3
        Me.nudRAM.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lblVideoUnit
        '
        Me.lblVideoUnit.AutoSize = True
        Me.lblVideoUnit.Location = New System.Drawing.Point(268, 60)
        Me.lblVideoUnit.Name = "lblVideoUnit"
        Me.lblVideoUnit.Size = New System.Drawing.Size(23, 13)
        Me.lblVideoUnit.TabIndex = 4
        Me.lblVideoUnit.Text = "MB"
        Me.lblVideoUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUseDefaultSettings
        '
        Me.chkUseDefaultSettings.AutoSize = True
        Me.chkUseDefaultSettings.Checked = True
        Me.chkUseDefaultSettings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseDefaultSettings.Location = New System.Drawing.Point(8, 8)
        Me.chkUseDefaultSettings.Name = "chkUseDefaultSettings"
        Me.chkUseDefaultSettings.Size = New System.Drawing.Size(119, 17)
        Me.chkUseDefaultSettings.TabIndex = 0
        Me.chkUseDefaultSettings.Text = "Use default settings"
        Me.chkUseDefaultSettings.UseVisualStyleBackColor = True
        '
        'VideoCardPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkUseDefaultSettings)
        Me.Controls.Add(Me.lblVideoUnit)
        Me.Controls.Add(Me.nudRAM)
        Me.Controls.Add(Me.optCustom)
        Me.Controls.Add(Me.optAuto)
        Me.Name = "VideoCardPage"
        Me.Size = New System.Drawing.Size(312, 90)
        CType(Me.nudRAM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optAuto As System.Windows.Forms.RadioButton
    Friend WithEvents optCustom As System.Windows.Forms.RadioButton
    Friend WithEvents nudRAM As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblVideoUnit As System.Windows.Forms.Label
    Friend WithEvents chkUseDefaultSettings As System.Windows.Forms.CheckBox

End Class
End Namespace
