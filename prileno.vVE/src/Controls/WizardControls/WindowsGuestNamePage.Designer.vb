Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WindowsGuestNamePage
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
        Me.m_AdminPasswordGroupBox = New System.Windows.Forms.GroupBox
        Me.m_AdminPasswordTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_AdminPasswordDescriptionLabel = New System.Windows.Forms.Label
        Me.m_PasswordLabel = New System.Windows.Forms.Label
        Me.m_ConfirmPasswordLabel = New System.Windows.Forms.Label
        Me.m_PasswordTextBox = New System.Windows.Forms.TextBox
        Me.m_ConfirmPasswordTextBox = New System.Windows.Forms.TextBox
        Me.m_AutoLogOnCheckBox = New System.Windows.Forms.CheckBox
        Me.m_NumberOfLogonsTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_NumberOfLogonsNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.m_NumberOfLogonsLabel = New System.Windows.Forms.Label
        Me.m_ComputerNameGroupBox.SuspendLayout()
        Me.m_ComputerNameTableLayoutPanel.SuspendLayout()
        Me.m_AdminPasswordGroupBox.SuspendLayout()
        Me.m_AdminPasswordTableLayoutPanel.SuspendLayout()
        Me.m_NumberOfLogonsTableLayoutPanel.SuspendLayout()
        CType(Me.m_NumberOfLogonsNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_ComputerNameGroupBox
        '
        Me.m_ComputerNameGroupBox.AutoSize = True
        Me.m_ComputerNameGroupBox.Controls.Add(Me.m_ComputerNameTableLayoutPanel)
        Me.m_ComputerNameGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_ComputerNameGroupBox.Location = New System.Drawing.Point(5, 5)
        Me.m_ComputerNameGroupBox.Name = "m_ComputerNameGroupBox"
        Me.m_ComputerNameGroupBox.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.m_ComputerNameGroupBox.Size = New System.Drawing.Size(490, 125)
        Me.m_ComputerNameGroupBox.TabIndex = 0
        Me.m_ComputerNameGroupBox.TabStop = False
        Me.m_ComputerNameGroupBox.Text = "NetBIOS Name"
        '
        'm_ComputerNameTableLayoutPanel
        '
        Me.m_ComputerNameTableLayoutPanel.ColumnCount = 2
        Me.m_ComputerNameTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_ComputerNameTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_EnterNameRadioButton, 0, 0)
        Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_SameAsVMRadioButton, 0, 3)
        Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_EnterNameLabel, 1, 0)
        Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_EnterNameTextBox, 1, 1)
        Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_NameLengthWarningLabel, 1, 2)
        Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_UseVMNameLabel, 1, 3)
        Me.m_ComputerNameTableLayoutPanel.Controls.Add(Me.m_NameTruncationWarningLabel, 1, 4)
        Me.m_ComputerNameTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_ComputerNameTableLayoutPanel.Location = New System.Drawing.Point(12, 19)
        Me.m_ComputerNameTableLayoutPanel.Name = "m_ComputerNameTableLayoutPanel"
        Me.m_ComputerNameTableLayoutPanel.RowCount = 5
        Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_ComputerNameTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_ComputerNameTableLayoutPanel.Size = New System.Drawing.Size(466, 100)
        Me.m_ComputerNameTableLayoutPanel.TabIndex = 0
        '
        'm_EnterNameRadioButton
        '
        Me.m_EnterNameRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_EnterNameRadioButton.AutoSize = True
        Me.m_EnterNameRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.m_EnterNameRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_EnterNameRadioButton.Name = "m_EnterNameRadioButton"
        Me.m_EnterNameRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_EnterNameRadioButton.TabIndex = 0
        Me.m_EnterNameRadioButton.TabStop = True
        Me.m_EnterNameRadioButton.UseVisualStyleBackColor = True
        '
        'm_SameAsVMRadioButton
        '
        Me.m_SameAsVMRadioButton.AutoSize = True
        Me.m_SameAsVMRadioButton.Location = New System.Drawing.Point(3, 64)
        Me.m_SameAsVMRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_SameAsVMRadioButton.Name = "m_SameAsVMRadioButton"
        Me.m_SameAsVMRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_SameAsVMRadioButton.TabIndex = 1
        Me.m_SameAsVMRadioButton.TabStop = True
        Me.m_SameAsVMRadioButton.UseVisualStyleBackColor = True
        '
        'm_EnterNameLabel
        '
        Me.m_EnterNameLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_EnterNameLabel.AutoSize = True
        Me.m_EnterNameLabel.Location = New System.Drawing.Point(17, 3)
        Me.m_EnterNameLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_EnterNameLabel.Name = "m_EnterNameLabel"
        Me.m_EnterNameLabel.Size = New System.Drawing.Size(446, 13)
        Me.m_EnterNameLabel.TabIndex = 2
        Me.m_EnterNameLabel.Text = "Enter a name:"
        Me.m_EnterNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_EnterNameTextBox
        '
        Me.m_EnterNameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_EnterNameTextBox.Location = New System.Drawing.Point(20, 22)
        Me.m_EnterNameTextBox.MaxLength = 15
        Me.m_EnterNameTextBox.Name = "m_EnterNameTextBox"
        Me.m_EnterNameTextBox.Size = New System.Drawing.Size(443, 20)
        Me.m_EnterNameTextBox.TabIndex = 3
        '
        'm_NameLengthWarningLabel
        '
        Me.m_NameLengthWarningLabel.AutoSize = True
        Me.m_NameLengthWarningLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_NameLengthWarningLabel.Location = New System.Drawing.Point(17, 45)
        Me.m_NameLengthWarningLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_NameLengthWarningLabel.Name = "m_NameLengthWarningLabel"
        Me.m_NameLengthWarningLabel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.m_NameLengthWarningLabel.Size = New System.Drawing.Size(203, 16)
        Me.m_NameLengthWarningLabel.TabIndex = 4
        Me.m_NameLengthWarningLabel.Text = "The name can not exceed 15 characters."
        Me.m_NameLengthWarningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_UseVMNameLabel
        '
        Me.m_UseVMNameLabel.AutoSize = True
        Me.m_UseVMNameLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_UseVMNameLabel.Location = New System.Drawing.Point(17, 61)
        Me.m_UseVMNameLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_UseVMNameLabel.Name = "m_UseVMNameLabel"
        Me.m_UseVMNameLabel.Size = New System.Drawing.Size(150, 19)
        Me.m_UseVMNameLabel.TabIndex = 5
        Me.m_UseVMNameLabel.Text = "Use the virtual machine name."
        Me.m_UseVMNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_NameTruncationWarningLabel
        '
        Me.m_NameTruncationWarningLabel.AutoSize = True
        Me.m_NameTruncationWarningLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_NameTruncationWarningLabel.Location = New System.Drawing.Point(17, 80)
        Me.m_NameTruncationWarningLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_NameTruncationWarningLabel.Name = "m_NameTruncationWarningLabel"
        Me.m_NameTruncationWarningLabel.Size = New System.Drawing.Size(265, 20)
        Me.m_NameTruncationWarningLabel.TabIndex = 6
        Me.m_NameTruncationWarningLabel.Text = "If the name exceeds 15 characters, it will be truncated."
        Me.m_NameTruncationWarningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_AdminPasswordGroupBox
        '
        Me.m_AdminPasswordGroupBox.AutoSize = True
        Me.m_AdminPasswordGroupBox.Controls.Add(Me.m_AdminPasswordTableLayoutPanel)
        Me.m_AdminPasswordGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_AdminPasswordGroupBox.Location = New System.Drawing.Point(5, 130)
        Me.m_AdminPasswordGroupBox.Name = "m_AdminPasswordGroupBox"
        Me.m_AdminPasswordGroupBox.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.m_AdminPasswordGroupBox.Size = New System.Drawing.Size(490, 125)
        Me.m_AdminPasswordGroupBox.TabIndex = 1
        Me.m_AdminPasswordGroupBox.TabStop = False
        Me.m_AdminPasswordGroupBox.Text = "Administrator password"
        '
        'm_AdminPasswordTableLayoutPanel
        '
        Me.m_AdminPasswordTableLayoutPanel.ColumnCount = 3
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminPasswordDescriptionLabel, 0, 0)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_PasswordLabel, 0, 1)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_ConfirmPasswordLabel, 0, 2)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_PasswordTextBox, 1, 1)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_ConfirmPasswordTextBox, 1, 2)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AutoLogOnCheckBox, 0, 3)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_NumberOfLogonsTableLayoutPanel, 2, 3)
        Me.m_AdminPasswordTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_AdminPasswordTableLayoutPanel.Location = New System.Drawing.Point(12, 19)
        Me.m_AdminPasswordTableLayoutPanel.Name = "m_AdminPasswordTableLayoutPanel"
        Me.m_AdminPasswordTableLayoutPanel.RowCount = 4
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_AdminPasswordTableLayoutPanel.Size = New System.Drawing.Size(466, 100)
        Me.m_AdminPasswordTableLayoutPanel.TabIndex = 0
        '
        'm_AdminPasswordDescriptionLabel
        '
        Me.m_AdminPasswordDescriptionLabel.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AdminPasswordDescriptionLabel, 3)
        Me.m_AdminPasswordDescriptionLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_AdminPasswordDescriptionLabel.Location = New System.Drawing.Point(3, 0)
        Me.m_AdminPasswordDescriptionLabel.Name = "m_AdminPasswordDescriptionLabel"
        Me.m_AdminPasswordDescriptionLabel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.m_AdminPasswordDescriptionLabel.Size = New System.Drawing.Size(276, 15)
        Me.m_AdminPasswordDescriptionLabel.TabIndex = 0
        Me.m_AdminPasswordDescriptionLabel.Text = "Please specify the password of the Administrator account"
        Me.m_AdminPasswordDescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_PasswordLabel
        '
        Me.m_PasswordLabel.AutoSize = True
        Me.m_PasswordLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_PasswordLabel.Location = New System.Drawing.Point(3, 15)
        Me.m_PasswordLabel.Name = "m_PasswordLabel"
        Me.m_PasswordLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_PasswordLabel.Size = New System.Drawing.Size(61, 26)
        Me.m_PasswordLabel.TabIndex = 1
        Me.m_PasswordLabel.Text = "Password:"
        Me.m_PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_ConfirmPasswordLabel
        '
        Me.m_ConfirmPasswordLabel.AutoSize = True
        Me.m_ConfirmPasswordLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_ConfirmPasswordLabel.Location = New System.Drawing.Point(3, 41)
        Me.m_ConfirmPasswordLabel.Name = "m_ConfirmPasswordLabel"
        Me.m_ConfirmPasswordLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_ConfirmPasswordLabel.Size = New System.Drawing.Size(99, 26)
        Me.m_ConfirmPasswordLabel.TabIndex = 2
        Me.m_ConfirmPasswordLabel.Text = "Confirm Password:"
        Me.m_ConfirmPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_PasswordTextBox
        '
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_PasswordTextBox, 2)
        Me.m_PasswordTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_PasswordTextBox.Location = New System.Drawing.Point(108, 18)
        Me.m_PasswordTextBox.Name = "m_PasswordTextBox"
        Me.m_PasswordTextBox.Size = New System.Drawing.Size(355, 20)
        Me.m_PasswordTextBox.TabIndex = 3
        Me.m_PasswordTextBox.UseSystemPasswordChar = True
        '
        'm_ConfirmPasswordTextBox
        '
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_ConfirmPasswordTextBox, 2)
        Me.m_ConfirmPasswordTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_ConfirmPasswordTextBox.Location = New System.Drawing.Point(108, 44)
        Me.m_ConfirmPasswordTextBox.Name = "m_ConfirmPasswordTextBox"
        Me.m_ConfirmPasswordTextBox.Size = New System.Drawing.Size(355, 20)
        Me.m_ConfirmPasswordTextBox.TabIndex = 4
        Me.m_ConfirmPasswordTextBox.UseSystemPasswordChar = True
        '
        'm_AutoLogOnCheckBox
        '
        Me.m_AutoLogOnCheckBox.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AutoLogOnCheckBox, 2)
        Me.m_AutoLogOnCheckBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_AutoLogOnCheckBox.Location = New System.Drawing.Point(3, 70)
        Me.m_AutoLogOnCheckBox.Name = "m_AutoLogOnCheckBox"
        Me.m_AutoLogOnCheckBox.Size = New System.Drawing.Size(208, 27)
        Me.m_AutoLogOnCheckBox.TabIndex = 5
        Me.m_AutoLogOnCheckBox.Text = "Automatically log on as administrator.   "
        Me.m_AutoLogOnCheckBox.UseVisualStyleBackColor = True
        '
        'm_NumberOfLogonsTableLayoutPanel
        '
        Me.m_NumberOfLogonsTableLayoutPanel.AutoSize = True
        Me.m_NumberOfLogonsTableLayoutPanel.ColumnCount = 2
        Me.m_NumberOfLogonsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_NumberOfLogonsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_NumberOfLogonsTableLayoutPanel.Controls.Add(Me.m_NumberOfLogonsNumericUpDown, 0, 0)
        Me.m_NumberOfLogonsTableLayoutPanel.Controls.Add(Me.m_NumberOfLogonsLabel, 0, 0)
        Me.m_NumberOfLogonsTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_NumberOfLogonsTableLayoutPanel.Location = New System.Drawing.Point(277, 70)
        Me.m_NumberOfLogonsTableLayoutPanel.Name = "m_NumberOfLogonsTableLayoutPanel"
        Me.m_NumberOfLogonsTableLayoutPanel.RowCount = 1
        Me.m_NumberOfLogonsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_NumberOfLogonsTableLayoutPanel.Size = New System.Drawing.Size(186, 26)
        Me.m_NumberOfLogonsTableLayoutPanel.TabIndex = 6
        '
        'm_NumberOfLogonsNumericUpDown
        '
        Me.m_NumberOfLogonsNumericUpDown.AutoSize = True
        Me.m_NumberOfLogonsNumericUpDown.Dock = System.Windows.Forms.DockStyle.Right
        Me.m_NumberOfLogonsNumericUpDown.Location = New System.Drawing.Point(138, 3)
        Me.m_NumberOfLogonsNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.m_NumberOfLogonsNumericUpDown.Name = "m_NumberOfLogonsNumericUpDown"
        Me.m_NumberOfLogonsNumericUpDown.Size = New System.Drawing.Size(45, 20)
        Me.m_NumberOfLogonsNumericUpDown.TabIndex = 4
        Me.m_NumberOfLogonsNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.m_NumberOfLogonsNumericUpDown.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'm_NumberOfLogonsLabel
        '
        Me.m_NumberOfLogonsLabel.AutoSize = True
        Me.m_NumberOfLogonsLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_NumberOfLogonsLabel.Location = New System.Drawing.Point(0, 0)
        Me.m_NumberOfLogonsLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.m_NumberOfLogonsLabel.Name = "m_NumberOfLogonsLabel"
        Me.m_NumberOfLogonsLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_NumberOfLogonsLabel.Size = New System.Drawing.Size(135, 26)
        Me.m_NumberOfLogonsLabel.TabIndex = 3
        Me.m_NumberOfLogonsLabel.Text = "Number of times to log on:"
        Me.m_NumberOfLogonsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WindowsGuestNamePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.m_AdminPasswordGroupBox)
        Me.Controls.Add(Me.m_ComputerNameGroupBox)
        Me.Name = "WindowsGuestNamePage"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(500, 260)
        Me.m_ComputerNameGroupBox.ResumeLayout(False)
        Me.m_ComputerNameTableLayoutPanel.ResumeLayout(False)
        Me.m_ComputerNameTableLayoutPanel.PerformLayout()
        Me.m_AdminPasswordGroupBox.ResumeLayout(False)
        Me.m_AdminPasswordTableLayoutPanel.ResumeLayout(False)
        Me.m_AdminPasswordTableLayoutPanel.PerformLayout()
        Me.m_NumberOfLogonsTableLayoutPanel.ResumeLayout(False)
        Me.m_NumberOfLogonsTableLayoutPanel.PerformLayout()
        CType(Me.m_NumberOfLogonsNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents m_AdminPasswordGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents m_AdminPasswordTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_AdminPasswordDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents m_PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents m_ConfirmPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents m_PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_ConfirmPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_AutoLogOnCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents m_NumberOfLogonsTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_NumberOfLogonsNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents m_NumberOfLogonsLabel As System.Windows.Forms.Label

End Class
End Namespace
