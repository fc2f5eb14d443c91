Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectTemplatePage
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
        Me.m_CreateTemplateRadioButton = New System.Windows.Forms.RadioButton
        Me.m_CloneTemplateRadioButton = New System.Windows.Forms.RadioButton
        Me.m_CreateTemplatesComboBox = New System.Windows.Forms.ComboBox
        Me.m_CloneTemplatesComboBox = New System.Windows.Forms.ComboBox
        Me.m_MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_CreateTemplateLabel = New System.Windows.Forms.Label
        Me.m_CloneTemplateLabel = New System.Windows.Forms.Label
        Me.m_MainTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_CreateTemplateRadioButton
        '
        Me.m_CreateTemplateRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CreateTemplateRadioButton.AutoSize = True
        Me.m_CreateTemplateRadioButton.Checked = True
        Me.m_CreateTemplateRadioButton.Location = New System.Drawing.Point(6, 6)
        Me.m_CreateTemplateRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_CreateTemplateRadioButton.Name = "m_CreateTemplateRadioButton"
        Me.m_CreateTemplateRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_CreateTemplateRadioButton.TabIndex = 2
        Me.m_CreateTemplateRadioButton.TabStop = True
        Me.m_CreateTemplateRadioButton.UseVisualStyleBackColor = True
        '
        'm_CloneTemplateRadioButton
        '
        Me.m_CloneTemplateRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CloneTemplateRadioButton.AutoSize = True
        Me.m_CloneTemplateRadioButton.Location = New System.Drawing.Point(6, 52)
        Me.m_CloneTemplateRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_CloneTemplateRadioButton.Name = "m_CloneTemplateRadioButton"
        Me.m_CloneTemplateRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_CloneTemplateRadioButton.TabIndex = 3
        Me.m_CloneTemplateRadioButton.UseVisualStyleBackColor = True
        '
        'm_CreateTemplatesComboBox
        '
        Me.m_CreateTemplatesComboBox.AllowDrop = True
        Me.m_CreateTemplatesComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_CreateTemplatesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CreateTemplatesComboBox.FormattingEnabled = True
        Me.m_CreateTemplatesComboBox.Location = New System.Drawing.Point(23, 25)
        Me.m_CreateTemplatesComboBox.Name = "m_CreateTemplatesComboBox"
        Me.m_CreateTemplatesComboBox.Size = New System.Drawing.Size(317, 21)
        Me.m_CreateTemplatesComboBox.TabIndex = 4
        '
        'm_CloneTemplatesComboBox
        '
        Me.m_CloneTemplatesComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_CloneTemplatesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CloneTemplatesComboBox.FormattingEnabled = True
        Me.m_CloneTemplatesComboBox.Location = New System.Drawing.Point(23, 71)
        Me.m_CloneTemplatesComboBox.Name = "m_CloneTemplatesComboBox"
        Me.m_CloneTemplatesComboBox.Size = New System.Drawing.Size(317, 21)
        Me.m_CloneTemplatesComboBox.TabIndex = 5
        '
        'm_MainTableLayoutPanel
        '
        Me.m_MainTableLayoutPanel.ColumnCount = 2
        Me.m_MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_CreateTemplateRadioButton, 0, 0)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_CloneTemplatesComboBox, 1, 3)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_CreateTemplatesComboBox, 1, 1)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_CloneTemplateRadioButton, 0, 2)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_CreateTemplateLabel, 1, 0)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_CloneTemplateLabel, 1, 2)
        Me.m_MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_MainTableLayoutPanel.Name = "m_MainTableLayoutPanel"
        Me.m_MainTableLayoutPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.m_MainTableLayoutPanel.RowCount = 4
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_MainTableLayoutPanel.Size = New System.Drawing.Size(346, 100)
        Me.m_MainTableLayoutPanel.TabIndex = 6
        '
        'm_CreateTemplateLabel
        '
        Me.m_CreateTemplateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CreateTemplateLabel.AutoSize = True
        Me.m_CreateTemplateLabel.Location = New System.Drawing.Point(20, 6)
        Me.m_CreateTemplateLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_CreateTemplateLabel.Name = "m_CreateTemplateLabel"
        Me.m_CreateTemplateLabel.Size = New System.Drawing.Size(320, 13)
        Me.m_CreateTemplateLabel.TabIndex = 6
        Me.m_CreateTemplateLabel.Text = "Copy Create Template"
        Me.m_CreateTemplateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_CloneTemplateLabel
        '
        Me.m_CloneTemplateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CloneTemplateLabel.AutoSize = True
        Me.m_CloneTemplateLabel.Location = New System.Drawing.Point(20, 52)
        Me.m_CloneTemplateLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_CloneTemplateLabel.Name = "m_CloneTemplateLabel"
        Me.m_CloneTemplateLabel.Size = New System.Drawing.Size(320, 13)
        Me.m_CloneTemplateLabel.TabIndex = 7
        Me.m_CloneTemplateLabel.Text = "Copy Clone Template"
        Me.m_CloneTemplateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SelectTemplatePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_MainTableLayoutPanel)
        Me.Name = "SelectTemplatePage"
        Me.Size = New System.Drawing.Size(346, 161)
        Me.m_MainTableLayoutPanel.ResumeLayout(False)
        Me.m_MainTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_CreateTemplateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_CloneTemplateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_CreateTemplatesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents m_CloneTemplatesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents m_MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_CreateTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents m_CloneTemplateLabel As System.Windows.Forms.Label

End Class
End Namespace
