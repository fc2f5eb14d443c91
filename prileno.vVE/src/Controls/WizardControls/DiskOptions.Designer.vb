Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DiskOptions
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
        Me.optCreate = New System.Windows.Forms.RadioButton
        Me.optCreateNot = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'optCreate
        '
        Me.optCreate.AutoSize = True
        Me.optCreate.Location = New System.Drawing.Point(8, 8)
        Me.optCreate.Name = "optCreate"
        Me.optCreate.Size = New System.Drawing.Size(56, 17)
        Me.optCreate.TabIndex = 2
        Me.optCreate.TabStop = True
        Me.optCreate.Text = "Create"
        Me.optCreate.UseVisualStyleBackColor = True
        '
        'optCreateNot
        '
        Me.optCreateNot.AutoSize = True
        Me.optCreateNot.Location = New System.Drawing.Point(8, 33)
        Me.optCreateNot.Name = "optCreateNot"
        Me.optCreateNot.Size = New System.Drawing.Size(91, 17)
        Me.optCreateNot.TabIndex = 3
        Me.optCreateNot.TabStop = True
        Me.optCreateNot.Text = "Do not Create"
        Me.optCreateNot.UseVisualStyleBackColor = True
        '
        'DiskOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.optCreateNot)
        Me.Controls.Add(Me.optCreate)
        Me.Name = "DiskOptions"
        Me.Size = New System.Drawing.Size(150, 62)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optCreate As System.Windows.Forms.RadioButton
    Friend WithEvents optCreateNot As System.Windows.Forms.RadioButton

End Class
End Namespace
