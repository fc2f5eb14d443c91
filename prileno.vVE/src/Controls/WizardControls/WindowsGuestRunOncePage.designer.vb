Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WindowsGuestRunOncePage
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
    Me.m_RunOnceTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
    Me.m_NewCommandTextBox = New System.Windows.Forms.TextBox
    Me.m_CommandListBox = New System.Windows.Forms.ListBox
    Me.m_AddCommandButton = New System.Windows.Forms.Button
    Me.m_DeleteCommandButton = New System.Windows.Forms.Button
    Me.m_MoveUpCommandButton = New System.Windows.Forms.Button
    Me.m_MoveDownCommandButton = New System.Windows.Forms.Button
    Me.m_RunOnceTableLayoutPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    'm_RunOnceTableLayoutPanel
    '
    Me.m_RunOnceTableLayoutPanel.ColumnCount = 2
    Me.m_RunOnceTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.m_RunOnceTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.m_RunOnceTableLayoutPanel.Controls.Add(Me.m_NewCommandTextBox, 0, 0)
    Me.m_RunOnceTableLayoutPanel.Controls.Add(Me.m_CommandListBox, 0, 1)
    Me.m_RunOnceTableLayoutPanel.Controls.Add(Me.m_AddCommandButton, 1, 0)
    Me.m_RunOnceTableLayoutPanel.Controls.Add(Me.m_DeleteCommandButton, 1, 1)
    Me.m_RunOnceTableLayoutPanel.Controls.Add(Me.m_MoveUpCommandButton, 1, 2)
    Me.m_RunOnceTableLayoutPanel.Controls.Add(Me.m_MoveDownCommandButton, 1, 3)
    Me.m_RunOnceTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_RunOnceTableLayoutPanel.Location = New System.Drawing.Point(5, 5)
    Me.m_RunOnceTableLayoutPanel.Name = "m_RunOnceTableLayoutPanel"
    Me.m_RunOnceTableLayoutPanel.RowCount = 5
    Me.m_RunOnceTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.m_RunOnceTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.m_RunOnceTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.m_RunOnceTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.m_RunOnceTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.m_RunOnceTableLayoutPanel.Size = New System.Drawing.Size(555, 245)
    Me.m_RunOnceTableLayoutPanel.TabIndex = 0
    '
    'm_NewCommandTextBox
    '
    Me.m_NewCommandTextBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.m_NewCommandTextBox.Location = New System.Drawing.Point(3, 3)
    Me.m_NewCommandTextBox.Name = "m_NewCommandTextBox"
    Me.m_NewCommandTextBox.Size = New System.Drawing.Size(468, 20)
    Me.m_NewCommandTextBox.TabIndex = 0
    Me.m_NewCommandTextBox.Text = "<enter a new command>"
    '
    'm_CommandListBox
    '
    Me.m_CommandListBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_CommandListBox.FormattingEnabled = True
    Me.m_CommandListBox.HorizontalScrollbar = True
    Me.m_CommandListBox.Location = New System.Drawing.Point(3, 32)
    Me.m_CommandListBox.Name = "m_CommandListBox"
    Me.m_RunOnceTableLayoutPanel.SetRowSpan(Me.m_CommandListBox, 4)
    Me.m_CommandListBox.Size = New System.Drawing.Size(468, 210)
    Me.m_CommandListBox.TabIndex = 1
    '
    'm_AddCommandButton
    '
    Me.m_AddCommandButton.AutoSize = True
    Me.m_AddCommandButton.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_AddCommandButton.Location = New System.Drawing.Point(477, 3)
    Me.m_AddCommandButton.Name = "m_AddCommandButton"
    Me.m_AddCommandButton.Size = New System.Drawing.Size(75, 23)
    Me.m_AddCommandButton.TabIndex = 2
    Me.m_AddCommandButton.Text = "Add"
    Me.m_AddCommandButton.UseVisualStyleBackColor = True
    '
    'm_DeleteCommandButton
    '
    Me.m_DeleteCommandButton.AutoSize = True
    Me.m_DeleteCommandButton.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_DeleteCommandButton.Location = New System.Drawing.Point(477, 32)
    Me.m_DeleteCommandButton.Name = "m_DeleteCommandButton"
    Me.m_DeleteCommandButton.Size = New System.Drawing.Size(75, 23)
    Me.m_DeleteCommandButton.TabIndex = 3
    Me.m_DeleteCommandButton.Text = "Delete"
    Me.m_DeleteCommandButton.UseVisualStyleBackColor = True
    '
    'm_MoveUpCommandButton
    '
    Me.m_MoveUpCommandButton.AutoSize = True
    Me.m_MoveUpCommandButton.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_MoveUpCommandButton.Location = New System.Drawing.Point(477, 61)
    Me.m_MoveUpCommandButton.Name = "m_MoveUpCommandButton"
    Me.m_MoveUpCommandButton.Size = New System.Drawing.Size(75, 23)
    Me.m_MoveUpCommandButton.TabIndex = 4
    Me.m_MoveUpCommandButton.Text = "Move Up"
    Me.m_MoveUpCommandButton.UseVisualStyleBackColor = True
    '
    'm_MoveDownCommandButton
    '
    Me.m_MoveDownCommandButton.AutoSize = True
    Me.m_MoveDownCommandButton.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_MoveDownCommandButton.Location = New System.Drawing.Point(477, 90)
    Me.m_MoveDownCommandButton.Name = "m_MoveDownCommandButton"
    Me.m_MoveDownCommandButton.Size = New System.Drawing.Size(75, 23)
    Me.m_MoveDownCommandButton.TabIndex = 5
    Me.m_MoveDownCommandButton.Text = "Move Down"
    Me.m_MoveDownCommandButton.UseVisualStyleBackColor = True
    '
    'WindowsGuestRunOncePage
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoSize = True
    Me.Controls.Add(Me.m_RunOnceTableLayoutPanel)
    Me.Name = "WindowsGuestRunOncePage"
    Me.Padding = New System.Windows.Forms.Padding(5)
    Me.Size = New System.Drawing.Size(565, 255)
    Me.m_RunOnceTableLayoutPanel.ResumeLayout(False)
    Me.m_RunOnceTableLayoutPanel.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents m_RunOnceTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents m_NewCommandTextBox As System.Windows.Forms.TextBox
  Friend WithEvents m_CommandListBox As System.Windows.Forms.ListBox
  Friend WithEvents m_AddCommandButton As System.Windows.Forms.Button
  Friend WithEvents m_DeleteCommandButton As System.Windows.Forms.Button
  Friend WithEvents m_MoveUpCommandButton As System.Windows.Forms.Button
  Friend WithEvents m_MoveDownCommandButton As System.Windows.Forms.Button

End Class
End Namespace
