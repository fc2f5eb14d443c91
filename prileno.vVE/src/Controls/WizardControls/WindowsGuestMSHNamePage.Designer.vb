Namespace Controls.WizardControls
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class WindowsGuestMSHNamePage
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
            Me.m_ComputerNameGroupBox = New System.Windows.Forms.GroupBox
            Me.m_ComputerNameTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
            Me.m_EnterNameRadioButton = New System.Windows.Forms.RadioButton
            Me.m_SameAsVMRadioButton = New System.Windows.Forms.RadioButton
            Me.m_EnterNameLabel = New System.Windows.Forms.Label
            Me.m_EnterNameTextBox = New System.Windows.Forms.TextBox
            Me.m_NameLengthWarningLabel = New System.Windows.Forms.Label
            Me.m_UseVMNameLabel = New System.Windows.Forms.Label
            Me.m_NameTruncationWarningLabel = New System.Windows.Forms.Label
            Me.m_RandomComputerNameLabel = New System.Windows.Forms.Label
            Me.m_OperatingSystemGroupBox = New System.Windows.Forms.GroupBox
            Me.m_AdminPasswordTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
            Me.m_OperatingSystemLabel = New System.Windows.Forms.Label
            Me.m_OperatingSystemComboBox = New System.Windows.Forms.ComboBox
            Me.m_ComputerNameGroupBox.SuspendLayout()
            Me.m_ComputerNameTableLayoutPanel.SuspendLayout()
            Me.m_OperatingSystemGroupBox.SuspendLayout()
            Me.m_AdminPasswordTableLayoutPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'm_ComputerNameGroupBox
            '
            Me.m_ComputerNameGroupBox.AutoSize = True
            Me.m_ComputerNameGroupBox.Controls.Add(Me.m_ComputerNameTableLayoutPanel)
            Me.m_ComputerNameGroupBox.Dock = System.Windows.Forms.DockStyle.Top
            Me.m_ComputerNameGroupBox.Location = New System.Drawing.Point(5, 57)
            Me.m_ComputerNameGroupBox.Name = "m_ComputerNameGroupBox"
            Me.m_ComputerNameGroupBox.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
            Me.m_ComputerNameGroupBox.Size = New System.Drawing.Size(493, 138)
            Me.m_ComputerNameGroupBox.TabIndex = 20
            Me.m_ComputerNameGroupBox.TabStop = False
            Me.m_ComputerNameGroupBox.Text = "NetBIOS Name"
            '
            'm_ComputerNameTableLayoutPanel
            '
            Me.m_ComputerNameTableLayoutPanel.AutoSize = True
            Me.m_ComputerNameTableLayoutPanel.ColumnCount = 2
            Me.m_ComputerNameTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
            Me.m_ComputerNameTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
            Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_EnterNameRadioButton, 0, 0)
            Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_SameAsVMRadioButton, 0, 4)
            Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_EnterNameLabel, 1, 0)
            Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_EnterNameTextBox, 1, 1)
            Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_NameLengthWarningLabel, 1, 3)
            Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_UseVMNameLabel, 1, 4)
            Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_NameTruncationWarningLabel, 1, 5)
            Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_RandomComputerNameLabel, 1, 2)
            Me.m_ComputerNameTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.m_ComputerNameTableLayoutPanel.Location = New System.Drawing.Point(12, 19)
            Me.m_ComputerNameTableLayoutPanel.Name = "m_ComputerNameTableLayoutPanel"
            Me.m_ComputerNameTableLayoutPanel.RowCount = 6
            Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
            Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.m_ComputerNameTableLayoutPanel.Size = New System.Drawing.Size(469, 113)
            Me.m_ComputerNameTableLayoutPanel.TabIndex = 0
            '
            'm_EnterNameRadioButton
            '
            Me.m_EnterNameRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.m_EnterNameRadioButton.AutoSize = True
            Me.m_EnterNameRadioButton.Location = New System.Drawing.Point(3, 3)
            Me.m_EnterNameRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
            Me.m_EnterNameRadioButton.Name = "m_EnterNameRadioButton"
            Me.m_EnterNameRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
            Me.m_EnterNameRadioButton.Size = New System.Drawing.Size(17, 13)
            Me.m_EnterNameRadioButton.TabIndex = 24
            Me.m_EnterNameRadioButton.TabStop = True
            Me.m_EnterNameRadioButton.UseVisualStyleBackColor = True
            '
            'm_SameAsVMRadioButton
            '
            Me.m_SameAsVMRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.m_SameAsVMRadioButton.AutoSize = True
            Me.m_SameAsVMRadioButton.Location = New System.Drawing.Point(3, 84)
            Me.m_SameAsVMRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
            Me.m_SameAsVMRadioButton.Name = "m_SameAsVMRadioButton"
            Me.m_SameAsVMRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
            Me.m_SameAsVMRadioButton.Size = New System.Drawing.Size(17, 13)
            Me.m_SameAsVMRadioButton.TabIndex = 36
            Me.m_SameAsVMRadioButton.TabStop = True
            Me.m_SameAsVMRadioButton.UseVisualStyleBackColor = True
            '
            'm_EnterNameLabel
            '
            Me.m_EnterNameLabel.AutoSize = True
            Me.m_EnterNameLabel.Dock = System.Windows.Forms.DockStyle.Left
            Me.m_EnterNameLabel.Location = New System.Drawing.Point(20, 0)
            Me.m_EnterNameLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
            Me.m_EnterNameLabel.Name = "m_EnterNameLabel"
            Me.m_EnterNameLabel.Size = New System.Drawing.Size(73, 19)
            Me.m_EnterNameLabel.TabIndex = 26
            Me.m_EnterNameLabel.Text = "Enter a name:"
            Me.m_EnterNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'm_EnterNameTextBox
            '
            Me.m_EnterNameTextBox.Dock = System.Windows.Forms.DockStyle.Left
            Me.m_EnterNameTextBox.Location = New System.Drawing.Point(23, 22)
            Me.m_EnterNameTextBox.MaxLength = 15
            Me.m_EnterNameTextBox.Name = "m_EnterNameTextBox"
            Me.m_EnterNameTextBox.Size = New System.Drawing.Size(443, 20)
            Me.m_EnterNameTextBox.TabIndex = 30
            '
            'm_NameLengthWarningLabel
            '
            Me.m_NameLengthWarningLabel.AutoSize = True
            Me.m_NameLengthWarningLabel.Dock = System.Windows.Forms.DockStyle.Left
            Me.m_NameLengthWarningLabel.Location = New System.Drawing.Point(20, 65)
            Me.m_NameLengthWarningLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
            Me.m_NameLengthWarningLabel.Name = "m_NameLengthWarningLabel"
            Me.m_NameLengthWarningLabel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
            Me.m_NameLengthWarningLabel.Size = New System.Drawing.Size(203, 16)
            Me.m_NameLengthWarningLabel.TabIndex = 32
            Me.m_NameLengthWarningLabel.Text = "The name can not exceed 15 characters."
            Me.m_NameLengthWarningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'm_UseVMNameLabel
            '
            Me.m_UseVMNameLabel.AutoSize = True
            Me.m_UseVMNameLabel.Dock = System.Windows.Forms.DockStyle.Left
            Me.m_UseVMNameLabel.Location = New System.Drawing.Point(20, 81)
            Me.m_UseVMNameLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
            Me.m_UseVMNameLabel.Name = "m_UseVMNameLabel"
            Me.m_UseVMNameLabel.Size = New System.Drawing.Size(150, 19)
            Me.m_UseVMNameLabel.TabIndex = 37
            Me.m_UseVMNameLabel.Text = "Use the virtual machine name."
            Me.m_UseVMNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'm_NameTruncationWarningLabel
            '
            Me.m_NameTruncationWarningLabel.AutoSize = True
            Me.m_NameTruncationWarningLabel.Dock = System.Windows.Forms.DockStyle.Left
            Me.m_NameTruncationWarningLabel.Location = New System.Drawing.Point(20, 100)
            Me.m_NameTruncationWarningLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
            Me.m_NameTruncationWarningLabel.Name = "m_NameTruncationWarningLabel"
            Me.m_NameTruncationWarningLabel.Size = New System.Drawing.Size(265, 13)
            Me.m_NameTruncationWarningLabel.TabIndex = 40
            Me.m_NameTruncationWarningLabel.Text = "If the name exceeds 15 characters, it will be truncated."
            Me.m_NameTruncationWarningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'm_RandomComputerNameLabel
            '
            Me.m_RandomComputerNameLabel.AutoSize = True
            Me.m_RandomComputerNameLabel.Dock = System.Windows.Forms.DockStyle.Left
            Me.m_RandomComputerNameLabel.Location = New System.Drawing.Point(20, 45)
            Me.m_RandomComputerNameLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
            Me.m_RandomComputerNameLabel.Name = "m_RandomComputerNameLabel"
            Me.m_RandomComputerNameLabel.Size = New System.Drawing.Size(276, 20)
            Me.m_RandomComputerNameLabel.TabIndex = 31
            Me.m_RandomComputerNameLabel.Text = "To randomly generate a computer name, enter an asterix."
            Me.m_RandomComputerNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'm_OperatingSystemGroupBox
            '
            Me.m_OperatingSystemGroupBox.AutoSize = True
            Me.m_OperatingSystemGroupBox.Controls.Add(Me.m_AdminPasswordTableLayoutPanel)
            Me.m_OperatingSystemGroupBox.Dock = System.Windows.Forms.DockStyle.Top
            Me.m_OperatingSystemGroupBox.Location = New System.Drawing.Point(5, 5)
            Me.m_OperatingSystemGroupBox.Name = "m_OperatingSystemGroupBox"
            Me.m_OperatingSystemGroupBox.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
            Me.m_OperatingSystemGroupBox.Size = New System.Drawing.Size(493, 52)
            Me.m_OperatingSystemGroupBox.TabIndex = 1
            Me.m_OperatingSystemGroupBox.TabStop = False
            Me.m_OperatingSystemGroupBox.Text = "Specify the operating system of the virtual machine."
            '
            'm_AdminPasswordTableLayoutPanel
            '
            Me.m_AdminPasswordTableLayoutPanel.AutoSize = True
            Me.m_AdminPasswordTableLayoutPanel.ColumnCount = 2
            Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
            Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
            Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_OperatingSystemLabel, 0, 0)
            Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_OperatingSystemComboBox, 1, 0)
            Me.m_AdminPasswordTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.m_AdminPasswordTableLayoutPanel.Location = New System.Drawing.Point(12, 19)
            Me.m_AdminPasswordTableLayoutPanel.Name = "m_AdminPasswordTableLayoutPanel"
            Me.m_AdminPasswordTableLayoutPanel.RowCount = 1
            Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.m_AdminPasswordTableLayoutPanel.Size = New System.Drawing.Size(469, 27)
            Me.m_AdminPasswordTableLayoutPanel.TabIndex = 0
            '
            'm_OperatingSystemLabel
            '
            Me.m_OperatingSystemLabel.AutoSize = True
            Me.m_OperatingSystemLabel.Dock = System.Windows.Forms.DockStyle.Left
            Me.m_OperatingSystemLabel.Location = New System.Drawing.Point(3, 0)
            Me.m_OperatingSystemLabel.Name = "m_OperatingSystemLabel"
            Me.m_OperatingSystemLabel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
            Me.m_OperatingSystemLabel.Size = New System.Drawing.Size(91, 27)
            Me.m_OperatingSystemLabel.TabIndex = 4
            Me.m_OperatingSystemLabel.Text = "Operating system:"
            Me.m_OperatingSystemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'm_OperatingSystemComboBox
            '
            Me.m_OperatingSystemComboBox.Dock = System.Windows.Forms.DockStyle.Fill
            Me.m_OperatingSystemComboBox.FormattingEnabled = True
            Me.m_OperatingSystemComboBox.Location = New System.Drawing.Point(100, 3)
            Me.m_OperatingSystemComboBox.Name = "m_OperatingSystemComboBox"
            Me.m_OperatingSystemComboBox.Size = New System.Drawing.Size(366, 21)
            Me.m_OperatingSystemComboBox.TabIndex = 5
            '
            'WindowsGuestMSHNamePage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.AutoSize = True
            Me.Controls.Add(Me.m_ComputerNameGroupBox)
            Me.Controls.Add(Me.m_OperatingSystemGroupBox)
            Me.Name = "WindowsGuestMSHNamePage"
            Me.Padding = New System.Windows.Forms.Padding(5)
            Me.Size = New System.Drawing.Size(503, 260)
            Me.m_ComputerNameGroupBox.ResumeLayout(False)
            Me.m_ComputerNameGroupBox.PerformLayout()
            Me.m_ComputerNameTableLayoutPanel.ResumeLayout(False)
            Me.m_ComputerNameTableLayoutPanel.PerformLayout()
            Me.m_OperatingSystemGroupBox.ResumeLayout(False)
            Me.m_OperatingSystemGroupBox.PerformLayout()
            Me.m_AdminPasswordTableLayoutPanel.ResumeLayout(False)
            Me.m_AdminPasswordTableLayoutPanel.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents m_ComputerNameGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents m_ComputerNameTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents m_EnterNameRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents m_SameAsVMRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents m_EnterNameLabel As System.Windows.Forms.Label
        Friend WithEvents m_EnterNameTextBox As System.Windows.Forms.TextBox
        Friend WithEvents m_NameLengthWarningLabel As System.Windows.Forms.Label
        Friend WithEvents m_UseVMNameLabel As System.Windows.Forms.Label
        Friend WithEvents m_NameTruncationWarningLabel As System.Windows.Forms.Label
        Friend WithEvents m_OperatingSystemGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents m_AdminPasswordTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents m_OperatingSystemLabel As System.Windows.Forms.Label
        Friend WithEvents m_OperatingSystemComboBox As System.Windows.Forms.ComboBox
        Friend WithEvents m_RandomComputerNameLabel As System.Windows.Forms.Label
    End Class
End Namespace
