Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectCloneTemplatePage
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
        Me.optNew = New System.Windows.Forms.RadioButton
        Me.optTemplate = New System.Windows.Forms.RadioButton
        Me.cboTemplates = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'optNew
        '
        Me.optNew.AutoSize = True
        Me.optNew.Checked = True
        Me.optNew.Location = New System.Drawing.Point(8, 8)
        Me.optNew.Name = "optNew"
        Me.optNew.Size = New System.Drawing.Size(112, 17)
        Me.optNew.TabIndex = 2
        Me.optNew.TabStop = True
        Me.optNew.Text = "New Configuration"
        Me.optNew.UseVisualStyleBackColor = True
        '
        'optTemplate
        '
        Me.optTemplate.AutoSize = True
        Me.optTemplate.Enabled = False
        Me.optTemplate.Location = New System.Drawing.Point(8, 33)
        Me.optTemplate.Name = "optTemplate"
        Me.optTemplate.Size = New System.Drawing.Size(87, 17)
        Me.optTemplate.TabIndex = 3
        Me.optTemplate.Text = "Use template"
        Me.optTemplate.UseVisualStyleBackColor = True
        '
        'cboTemplates
        '
        Me.cboTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplates.Enabled = False
        Me.cboTemplates.FormattingEnabled = True
        Me.cboTemplates.Location = New System.Drawing.Point(25, 58)
        Me.cboTemplates.Name = "cboTemplates"
        Me.cboTemplates.Size = New System.Drawing.Size(233, 21)
        Me.cboTemplates.Sorted = True
        Me.cboTemplates.TabIndex = 4
        '
        'SelectCloneTemplatePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboTemplates)
        Me.Controls.Add(Me.optTemplate)
        Me.Controls.Add(Me.optNew)
        Me.Name = "SelectCloneTemplatePage"
        Me.Size = New System.Drawing.Size(277, 110)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optNew As System.Windows.Forms.RadioButton
    Friend WithEvents optTemplate As System.Windows.Forms.RadioButton
    Friend WithEvents cboTemplates As System.Windows.Forms.ComboBox
End Class
End Namespace
