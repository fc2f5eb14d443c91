Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateOptions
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
        Me.chkPowerOn = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkPowerOn
        '
        Me.chkPowerOn.AutoSize = True
        Me.chkPowerOn.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkPowerOn.Location = New System.Drawing.Point(0, 0)
        Me.chkPowerOn.Name = "chkPowerOn"
        Me.chkPowerOn.Size = New System.Drawing.Size(391, 17)
        Me.chkPowerOn.TabIndex = 0
        Me.chkPowerOn.Text = "Power On"
        Me.chkPowerOn.UseVisualStyleBackColor = True
        '
        'CreateOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.chkPowerOn)
        Me.MinimumSize = New System.Drawing.Size(391, 0)
        Me.Name = "CreateOptions"
        Me.Size = New System.Drawing.Size(391, 17)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkPowerOn As System.Windows.Forms.CheckBox

End Class
End Namespace
