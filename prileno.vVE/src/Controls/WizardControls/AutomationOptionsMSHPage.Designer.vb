Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutomationOptionsMSHPage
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
        Me.m_AutomaticActionsGroupBox = New System.Windows.Forms.GroupBox
        Me.m_AutomaticActionsTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_WhenServerStartsActionLabel = New System.Windows.Forms.Label
        Me.m_WhenServerStartsActionComboBox = New System.Windows.Forms.ComboBox
        Me.m_StartupDelayLabel = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.m_WhenServerStopsActionLabel = New System.Windows.Forms.Label
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.m_AutomaticActionsGroupBox.SuspendLayout()
        Me.m_AutomaticActionsTableLayoutPanel.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_AutomaticActionsGroupBox
        '
        Me.m_AutomaticActionsGroupBox.Controls.Add(Me.m_AutomaticActionsTableLayoutPanel)
        Me.m_AutomaticActionsGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_AutomaticActionsGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.m_AutomaticActionsGroupBox.Name = "m_AutomaticActionsGroupBox"
        Me.m_AutomaticActionsGroupBox.Size = New System.Drawing.Size(549, 151)
        Me.m_AutomaticActionsGroupBox.TabIndex = 0
        Me.m_AutomaticActionsGroupBox.TabStop = False
        Me.m_AutomaticActionsGroupBox.Text = "Automatic actions"
        '
        'm_AutomaticActionsTableLayoutPanel
        '
        Me.m_AutomaticActionsTableLayoutPanel.ColumnCount = 2
        Me.m_AutomaticActionsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.m_AutomaticActionsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.m_AutomaticActionsTableLayoutPanel.Controls.Add(Me.m_WhenServerStartsActionLabel, 0, 0)
        Me.m_AutomaticActionsTableLayoutPanel.Controls.Add(Me.m_WhenServerStartsActionComboBox, 0, 1)
        Me.m_AutomaticActionsTableLayoutPanel.Controls.Add(Me.m_StartupDelayLabel, 0, 2)
        Me.m_AutomaticActionsTableLayoutPanel.Controls.Add(Me.m_WhenServerStopsActionLabel, 0, 3)
        Me.m_AutomaticActionsTableLayoutPanel.Controls.Add(Me.ComboBox2, 0, 4)
        Me.m_AutomaticActionsTableLayoutPanel.Controls.Add(Me.NumericUpDown1, 1, 2)
        Me.m_AutomaticActionsTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_AutomaticActionsTableLayoutPanel.Location = New System.Drawing.Point(3, 16)
        Me.m_AutomaticActionsTableLayoutPanel.Name = "m_AutomaticActionsTableLayoutPanel"
        Me.m_AutomaticActionsTableLayoutPanel.RowCount = 5
        Me.m_AutomaticActionsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.m_AutomaticActionsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.m_AutomaticActionsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.m_AutomaticActionsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.m_AutomaticActionsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.m_AutomaticActionsTableLayoutPanel.Size = New System.Drawing.Size(543, 100)
        Me.m_AutomaticActionsTableLayoutPanel.TabIndex = 0
        '
        'm_WhenServerStartsActionLabel
        '
        Me.m_WhenServerStartsActionLabel.AutoSize = True
        Me.m_AutomaticActionsTableLayoutPanel.SetColumnSpan(Me.m_WhenServerStartsActionLabel, 2)
        Me.m_WhenServerStartsActionLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_WhenServerStartsActionLabel.Location = New System.Drawing.Point(3, 0)
        Me.m_WhenServerStartsActionLabel.Name = "m_WhenServerStartsActionLabel"
        Me.m_WhenServerStartsActionLabel.Size = New System.Drawing.Size(369, 20)
        Me.m_WhenServerStartsActionLabel.TabIndex = 0
        Me.m_WhenServerStartsActionLabel.Text = "Select an action to perform automatically when the virtualization server starts:"
        Me.m_WhenServerStartsActionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_WhenServerStartsActionComboBox
        '
        Me.m_WhenServerStartsActionComboBox.FormattingEnabled = True
        Me.m_WhenServerStartsActionComboBox.Location = New System.Drawing.Point(3, 23)
        Me.m_WhenServerStartsActionComboBox.Name = "m_WhenServerStartsActionComboBox"
        Me.m_WhenServerStartsActionComboBox.Size = New System.Drawing.Size(238, 21)
        Me.m_WhenServerStartsActionComboBox.TabIndex = 1
        '
        'm_StartupDelayLabel
        '
        Me.m_StartupDelayLabel.AutoSize = True
        Me.m_StartupDelayLabel.Location = New System.Drawing.Point(3, 40)
        Me.m_StartupDelayLabel.Name = "m_StartupDelayLabel"
        Me.m_StartupDelayLabel.Size = New System.Drawing.Size(161, 13)
        Me.m_StartupDelayLabel.TabIndex = 2
        Me.m_StartupDelayLabel.Text = "m_whenServerStopsActionLabel"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(274, 43)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(120, 20)
        Me.NumericUpDown1.TabIndex = 3
        '
        'm_WhenServerStopsActionLabel
        '
        Me.m_WhenServerStopsActionLabel.AutoSize = True
        Me.m_AutomaticActionsTableLayoutPanel.SetColumnSpan(Me.m_WhenServerStopsActionLabel, 2)
        Me.m_WhenServerStopsActionLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_WhenServerStopsActionLabel.Location = New System.Drawing.Point(3, 60)
        Me.m_WhenServerStopsActionLabel.Name = "m_WhenServerStopsActionLabel"
        Me.m_WhenServerStopsActionLabel.Size = New System.Drawing.Size(244, 20)
        Me.m_WhenServerStopsActionLabel.TabIndex = 4
        Me.m_WhenServerStopsActionLabel.Text = "Action to take when the virtualization server stops:"
        Me.m_WhenServerStopsActionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(3, 83)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox2.TabIndex = 5
        '
        'AutomationOptionsMSHPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_AutomaticActionsGroupBox)
        Me.Name = "AutomationOptionsMSHPage"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Size = New System.Drawing.Size(565, 255)
        Me.m_AutomaticActionsGroupBox.ResumeLayout(False)
        Me.m_AutomaticActionsTableLayoutPanel.ResumeLayout(False)
        Me.m_AutomaticActionsTableLayoutPanel.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_AutomaticActionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents m_AutomaticActionsTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_WhenServerStartsActionLabel As System.Windows.Forms.Label
    Friend WithEvents m_WhenServerStartsActionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents m_StartupDelayLabel As System.Windows.Forms.Label
    Friend WithEvents m_WhenServerStopsActionLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown

End Class
End Namespace
