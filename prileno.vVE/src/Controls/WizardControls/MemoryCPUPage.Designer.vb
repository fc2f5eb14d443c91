Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MemoryCPUPage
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
        Me.lblCPUs = New System.Windows.Forms.Label
        Me.lblMemory = New System.Windows.Forms.Label
        Me.nudMemorySize = New System.Windows.Forms.NumericUpDown
        Me.cboUnit = New System.Windows.Forms.ComboBox
        Me.nudCPUs = New System.Windows.Forms.NumericUpDown
        Me.nudSockets = New System.Windows.Forms.NumericUpDown
        Me.lblSockets = New System.Windows.Forms.Label
        Me.lblMemoryMaximum = New System.Windows.Forms.Label
        Me.lblMemoryMinimum = New System.Windows.Forms.Label
        CType(Me.nudMemorySize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCPUs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSockets, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCPUs
        '
        Me.lblCPUs.AutoSize = True
        Me.lblCPUs.Location = New System.Drawing.Point(8, 40)
        Me.lblCPUs.Name = "lblCPUs"
        Me.lblCPUs.Size = New System.Drawing.Size(39, 13)
        Me.lblCPUs.TabIndex = 0
        Me.lblCPUs.Text = "Label1"
        '
        'lblMemory
        '
        Me.lblMemory.AutoSize = True
        Me.lblMemory.Location = New System.Drawing.Point(8, 68)
        Me.lblMemory.Name = "lblMemory"
        Me.lblMemory.Size = New System.Drawing.Size(39, 13)
        Me.lblMemory.TabIndex = 2
        Me.lblMemory.Text = "Label2"
        '
        'nudMemorySize
        '
        Me.nudMemorySize.Location = New System.Drawing.Point(315, 66)
        Me.nudMemorySize.Maximum = New Decimal(New Integer() {261120, 0, 0, 0})
        Me.nudMemorySize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMemorySize.Name = "nudMemorySize"
        Me.nudMemorySize.Size = New System.Drawing.Size(67, 20)
        Me.nudMemorySize.TabIndex = 3
        Me.nudMemorySize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudMemorySize.Value = New Decimal(New Integer() {1024, 0, 0, 0})
        '
        'cboUnit
        '
        Me.cboUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit.FormattingEnabled = True
        Me.cboUnit.Location = New System.Drawing.Point(390, 65)
        Me.cboUnit.Name = "cboUnit"
        Me.cboUnit.Size = New System.Drawing.Size(45, 21)
        Me.cboUnit.TabIndex = 4
        '
        'nudCPUs
        '
        Me.nudCPUs.Location = New System.Drawing.Point(315, 38)
        Me.nudCPUs.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudCPUs.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCPUs.Name = "nudCPUs"
        Me.nudCPUs.Size = New System.Drawing.Size(67, 20)
        Me.nudCPUs.TabIndex = 2
        Me.nudCPUs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudCPUs.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudSockets
        '
        Me.nudSockets.Location = New System.Drawing.Point(315, 10)
        Me.nudSockets.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudSockets.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSockets.Name = "nudSockets"
        Me.nudSockets.Size = New System.Drawing.Size(67, 20)
        Me.nudSockets.TabIndex = 1
        Me.nudSockets.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSockets.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblSockets
        '
        Me.lblSockets.AutoSize = True
        Me.lblSockets.Location = New System.Drawing.Point(8, 12)
        Me.lblSockets.Name = "lblSockets"
        Me.lblSockets.Size = New System.Drawing.Size(39, 13)
        Me.lblSockets.TabIndex = 5
        Me.lblSockets.Text = "Label3"
        '
        'lblMemoryMaximum
        '
        Me.lblMemoryMaximum.AutoSize = True
        Me.lblMemoryMaximum.Location = New System.Drawing.Point(8, 105)
        Me.lblMemoryMaximum.Name = "lblMemoryMaximum"
        Me.lblMemoryMaximum.Size = New System.Drawing.Size(39, 13)
        Me.lblMemoryMaximum.TabIndex = 6
        Me.lblMemoryMaximum.Text = "Label4"
        '
        'lblMemoryMinimum
        '
        Me.lblMemoryMinimum.AutoSize = True
        Me.lblMemoryMinimum.Location = New System.Drawing.Point(8, 124)
        Me.lblMemoryMinimum.Name = "lblMemoryMinimum"
        Me.lblMemoryMinimum.Size = New System.Drawing.Size(39, 13)
        Me.lblMemoryMinimum.TabIndex = 7
        Me.lblMemoryMinimum.Text = "Label5"
        '
        'MemoryCPUPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblMemoryMinimum)
        Me.Controls.Add(Me.lblMemoryMaximum)
        Me.Controls.Add(Me.nudSockets)
        Me.Controls.Add(Me.lblSockets)
        Me.Controls.Add(Me.nudCPUs)
        Me.Controls.Add(Me.cboUnit)
        Me.Controls.Add(Me.nudMemorySize)
        Me.Controls.Add(Me.lblMemory)
        Me.Controls.Add(Me.lblCPUs)
        Me.Name = "MemoryCPUPage"
        Me.Size = New System.Drawing.Size(449, 156)
        CType(Me.nudMemorySize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCPUs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSockets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCPUs As System.Windows.Forms.Label
    Friend WithEvents lblMemory As System.Windows.Forms.Label
    Friend WithEvents nudMemorySize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboUnit As System.Windows.Forms.ComboBox
    Friend WithEvents nudCPUs As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudSockets As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSockets As System.Windows.Forms.Label
    Friend WithEvents lblMemoryMaximum As System.Windows.Forms.Label
    Friend WithEvents lblMemoryMinimum As System.Windows.Forms.Label

End Class
End Namespace
