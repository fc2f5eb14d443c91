Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SCSIControllerOptionsPage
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
        Me.optOption1 = New System.Windows.Forms.RadioButton
        Me.optOption2 = New System.Windows.Forms.RadioButton
        Me.optOption4 = New System.Windows.Forms.RadioButton
        Me.optOption3 = New System.Windows.Forms.RadioButton
        Me.chkSCSIController = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'optOption1
        '
        Me.optOption1.AutoSize = True
        Me.optOption1.Location = New System.Drawing.Point(16, 33)
        Me.optOption1.Name = "optOption1"
        Me.optOption1.Size = New System.Drawing.Size(65, 17)
        Me.optOption1.TabIndex = 1
        Me.optOption1.Text = "Option 1"
        Me.optOption1.UseVisualStyleBackColor = True
        '
        'optOption2
        '
        Me.optOption2.AutoSize = True
        Me.optOption2.Location = New System.Drawing.Point(16, 58)
        Me.optOption2.Name = "optOption2"
        Me.optOption2.Size = New System.Drawing.Size(65, 17)
        Me.optOption2.TabIndex = 2
        Me.optOption2.Text = "Option 2"
        Me.optOption2.UseVisualStyleBackColor = True
        '
        'optOption4
        '
        Me.optOption4.AutoSize = True
        Me.optOption4.Location = New System.Drawing.Point(16, 106)
        Me.optOption4.Name = "optOption4"
        Me.optOption4.Size = New System.Drawing.Size(65, 17)
        Me.optOption4.TabIndex = 4
        Me.optOption4.Text = "Option 4"
        Me.optOption4.UseVisualStyleBackColor = True
        '
        'optOption3
        '
        Me.optOption3.AutoSize = True
        Me.optOption3.Checked = True
        Me.optOption3.Location = New System.Drawing.Point(16, 81)
        Me.optOption3.Name = "optOption3"
        Me.optOption3.Size = New System.Drawing.Size(65, 17)
        Me.optOption3.TabIndex = 3
        Me.optOption3.TabStop = True
        Me.optOption3.Text = "Option 3"
        Me.optOption3.UseVisualStyleBackColor = True
        '
        'chkSCSIController
        '
        Me.chkSCSIController.AutoSize = True
        Me.chkSCSIController.Checked = True
        Me.chkSCSIController.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSCSIController.Location = New System.Drawing.Point(8, 8)
        Me.chkSCSIController.Name = "chkSCSIController"
        Me.chkSCSIController.Size = New System.Drawing.Size(119, 17)
        Me.chkSCSIController.TabIndex = 0
        Me.chkSCSIController.Text = "Add SCSI Controller"
        Me.chkSCSIController.UseVisualStyleBackColor = True
        '
        'SCSIControllerOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkSCSIController)
        Me.Controls.Add(Me.optOption4)
        Me.Controls.Add(Me.optOption3)
        Me.Controls.Add(Me.optOption2)
        Me.Controls.Add(Me.optOption1)
        Me.Name = "SCSIControllerOptionsPage"
        Me.Size = New System.Drawing.Size(150, 129)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optOption1 As System.Windows.Forms.RadioButton
    Friend WithEvents optOption2 As System.Windows.Forms.RadioButton
    Friend WithEvents optOption4 As System.Windows.Forms.RadioButton
    Friend WithEvents optOption3 As System.Windows.Forms.RadioButton
    Friend WithEvents chkSCSIController As System.Windows.Forms.CheckBox

End Class
End Namespace
