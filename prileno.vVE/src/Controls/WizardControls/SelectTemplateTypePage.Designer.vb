Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectTemplateTypePage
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
        Me.optCreate = New System.Windows.Forms.RadioButton()
        Me.optClone = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'optCreate
        '
        Me.optCreate.AutoSize = True
        Me.optCreate.Checked = True
        Me.optCreate.Location = New System.Drawing.Point(8, 8)
        Me.optCreate.Name = "optCreate"
        Me.optCreate.Size = New System.Drawing.Size(56, 17)
        Me.optCreate.TabIndex = 2
        Me.optCreate.TabStop = True
        Me.optCreate.Text = "Create"
        Me.optCreate.UseVisualStyleBackColor = True
        '
        'optClone
        '
        Me.optClone.AutoSize = True
        Me.optClone.Location = New System.Drawing.Point(8, 33)
        Me.optClone.Name = "optClone"
        Me.optClone.Size = New System.Drawing.Size(52, 17)
        Me.optClone.TabIndex = 3
        Me.optClone.Text = "Clone"
        Me.optClone.UseVisualStyleBackColor = True
        '
        'SelectTemplateTypePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.optClone)
        Me.Controls.Add(Me.optCreate)
        Me.Name = "SelectTemplateTypePage"
        Me.Size = New System.Drawing.Size(150, 62)
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents optCreate As System.Windows.Forms.RadioButton
    Friend WithEvents optClone As System.Windows.Forms.RadioButton

End Class
End Namespace
