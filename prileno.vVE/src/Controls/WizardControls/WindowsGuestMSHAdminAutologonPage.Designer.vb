Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WindowsGuestMSHAdminAutologonPage
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.m_AdminPasswordTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.m_PasswordLabel = New System.Windows.Forms.Label()
        Me.m_ConfirmPasswordLabel = New System.Windows.Forms.Label()
        Me.m_PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.m_ConfirmPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.m_AdminCredentialOfTemplateRadioButton = New System.Windows.Forms.RadioButton()
        Me.m_AdminCredentialSpecifyHereRadioButton = New System.Windows.Forms.RadioButton()
        Me.m_UserNameLabel = New System.Windows.Forms.Label()
        Me.m_UserNameTextBox = New System.Windows.Forms.TextBox()
        Me.m_AdminCredentialOfTemplateLabel = New System.Windows.Forms.Label()
        Me.m_AdminCredentialSpecifyHereLabel = New System.Windows.Forms.Label()
        Me.m_AdminCredentialRunAsAccountRadioButton = New System.Windows.Forms.RadioButton()
        Me.m_AdminRunAsAccountLabel = New System.Windows.Forms.Label()
        Me.m_AdminRunAsAccountTextBox = New System.Windows.Forms.TextBox()
        Me.m_AutologonCheckBox = New System.Windows.Forms.CheckBox()
        Me.m_AutologonLabel = New System.Windows.Forms.Label()
        Me.m_NumberOfLogonsNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.m_AdminRunAsAccountButton = New System.Windows.Forms.Button()
        Me.m_AutologonRunAsAccountLabel = New System.Windows.Forms.Label()
        Me.m_AutologonRunAsAccountTextBox = New System.Windows.Forms.TextBox()
        Me.m_AutologonRunAsAccountButton = New System.Windows.Forms.Button()
        Me.m_NumberOfLogonsLabel = New System.Windows.Forms.Label()
        Me.m_LoadRunAsAccountsBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.m_AdminPasswordTableLayoutPanel.SuspendLayout()
        CType(Me.m_NumberOfLogonsNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_AdminPasswordTableLayoutPanel
        '
        Me.m_AdminPasswordTableLayoutPanel.AllowDrop = True
        Me.m_AdminPasswordTableLayoutPanel.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_AdminPasswordTableLayoutPanel.ColumnCount = 6
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_AdminPasswordTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_PasswordLabel, 1, 3)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_ConfirmPasswordLabel, 1, 4)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_PasswordTextBox, 2, 3)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_ConfirmPasswordTextBox, 2, 4)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminCredentialOfTemplateRadioButton, 0, 0)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminCredentialSpecifyHereRadioButton, 0, 1)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_UserNameLabel, 1, 2)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_UserNameTextBox, 2, 2)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminCredentialOfTemplateLabel, 1, 0)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminCredentialSpecifyHereLabel, 1, 1)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminCredentialRunAsAccountRadioButton, 0, 5)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminRunAsAccountLabel, 1, 5)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminRunAsAccountTextBox, 1, 6)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AutologonCheckBox, 0, 8)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AutologonLabel, 1, 8)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_NumberOfLogonsNumericUpDown, 5, 8)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AdminRunAsAccountButton, 4, 6)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AutologonRunAsAccountLabel, 1, 9)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AutologonRunAsAccountTextBox, 1, 10)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_AutologonRunAsAccountButton, 4, 10)
        Me.m_AdminPasswordTableLayoutPanel.Controls.Add(Me.m_NumberOfLogonsLabel, 3, 8)
        Me.m_AdminPasswordTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_AdminPasswordTableLayoutPanel.Location = New System.Drawing.Point(5, 5)
        Me.m_AdminPasswordTableLayoutPanel.Name = "m_AdminPasswordTableLayoutPanel"
        Me.m_AdminPasswordTableLayoutPanel.RowCount = 11
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 6.0!))
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AdminPasswordTableLayoutPanel.Size = New System.Drawing.Size(480, 238)
        Me.m_AdminPasswordTableLayoutPanel.TabIndex = 2
        '
        'm_PasswordLabel
        '
        Me.m_PasswordLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.m_PasswordLabel.AutoSize = True
        Me.m_PasswordLabel.Location = New System.Drawing.Point(24, 70)
        Me.m_PasswordLabel.Name = "m_PasswordLabel"
        Me.m_PasswordLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_PasswordLabel.Size = New System.Drawing.Size(61, 13)
        Me.m_PasswordLabel.TabIndex = 14
        Me.m_PasswordLabel.Text = "Password:"
        Me.m_PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_ConfirmPasswordLabel
        '
        Me.m_ConfirmPasswordLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.m_ConfirmPasswordLabel.AutoSize = True
        Me.m_ConfirmPasswordLabel.Location = New System.Drawing.Point(24, 96)
        Me.m_ConfirmPasswordLabel.Name = "m_ConfirmPasswordLabel"
        Me.m_ConfirmPasswordLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_ConfirmPasswordLabel.Size = New System.Drawing.Size(99, 13)
        Me.m_ConfirmPasswordLabel.TabIndex = 16
        Me.m_ConfirmPasswordLabel.Text = "Confirm Password:"
        Me.m_ConfirmPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_PasswordTextBox
        '
        Me.m_PasswordTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_PasswordTextBox, 4)
        Me.m_PasswordTextBox.Location = New System.Drawing.Point(129, 67)
        Me.m_PasswordTextBox.Name = "m_PasswordTextBox"
        Me.m_PasswordTextBox.Size = New System.Drawing.Size(348, 20)
        Me.m_PasswordTextBox.TabIndex = 14
        Me.m_PasswordTextBox.UseSystemPasswordChar = True
        '
        'm_ConfirmPasswordTextBox
        '
        Me.m_ConfirmPasswordTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_ConfirmPasswordTextBox, 4)
        Me.m_ConfirmPasswordTextBox.Location = New System.Drawing.Point(129, 93)
        Me.m_ConfirmPasswordTextBox.Name = "m_ConfirmPasswordTextBox"
        Me.m_ConfirmPasswordTextBox.Size = New System.Drawing.Size(348, 20)
        Me.m_ConfirmPasswordTextBox.TabIndex = 16
        Me.m_ConfirmPasswordTextBox.UseSystemPasswordChar = True
        '
        'm_AdminCredentialOfTemplateRadioButton
        '
        Me.m_AdminCredentialOfTemplateRadioButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_AdminCredentialOfTemplateRadioButton.AutoSize = True
        Me.m_AdminCredentialOfTemplateRadioButton.Location = New System.Drawing.Point(4, 3)
        Me.m_AdminCredentialOfTemplateRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_AdminCredentialOfTemplateRadioButton.Name = "m_AdminCredentialOfTemplateRadioButton"
        Me.m_AdminCredentialOfTemplateRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_AdminCredentialOfTemplateRadioButton.Size = New System.Drawing.Size(17, 13)
        Me.m_AdminCredentialOfTemplateRadioButton.TabIndex = 5
        Me.m_AdminCredentialOfTemplateRadioButton.TabStop = True
        Me.m_AdminCredentialOfTemplateRadioButton.UseVisualStyleBackColor = True
        '
        'm_AdminCredentialSpecifyHereRadioButton
        '
        Me.m_AdminCredentialSpecifyHereRadioButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_AdminCredentialSpecifyHereRadioButton.AutoSize = True
        Me.m_AdminCredentialSpecifyHereRadioButton.Location = New System.Drawing.Point(4, 22)
        Me.m_AdminCredentialSpecifyHereRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_AdminCredentialSpecifyHereRadioButton.Name = "m_AdminCredentialSpecifyHereRadioButton"
        Me.m_AdminCredentialSpecifyHereRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_AdminCredentialSpecifyHereRadioButton.Size = New System.Drawing.Size(17, 13)
        Me.m_AdminCredentialSpecifyHereRadioButton.TabIndex = 7
        Me.m_AdminCredentialSpecifyHereRadioButton.TabStop = True
        Me.m_AdminCredentialSpecifyHereRadioButton.UseVisualStyleBackColor = True
        '
        'm_UserNameLabel
        '
        Me.m_UserNameLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.m_UserNameLabel.AutoSize = True
        Me.m_UserNameLabel.Location = New System.Drawing.Point(24, 44)
        Me.m_UserNameLabel.Name = "m_UserNameLabel"
        Me.m_UserNameLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_UserNameLabel.Size = New System.Drawing.Size(66, 13)
        Me.m_UserNameLabel.TabIndex = 12
        Me.m_UserNameLabel.Text = "User name:"
        Me.m_UserNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_UserNameTextBox
        '
        Me.m_UserNameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_UserNameTextBox, 4)
        Me.m_UserNameTextBox.Location = New System.Drawing.Point(129, 41)
        Me.m_UserNameTextBox.Name = "m_UserNameTextBox"
        Me.m_UserNameTextBox.Size = New System.Drawing.Size(348, 20)
        Me.m_UserNameTextBox.TabIndex = 12
        '
        'm_AdminCredentialOfTemplateLabel
        '
        Me.m_AdminCredentialOfTemplateLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.m_AdminCredentialOfTemplateLabel.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AdminCredentialOfTemplateLabel, 5)
        Me.m_AdminCredentialOfTemplateLabel.Location = New System.Drawing.Point(21, 3)
        Me.m_AdminCredentialOfTemplateLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_AdminCredentialOfTemplateLabel.Name = "m_AdminCredentialOfTemplateLabel"
        Me.m_AdminCredentialOfTemplateLabel.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.m_AdminCredentialOfTemplateLabel.Size = New System.Drawing.Size(402, 13)
        Me.m_AdminCredentialOfTemplateLabel.TabIndex = 5
        Me.m_AdminCredentialOfTemplateLabel.Text = "Use the credentials specified in the VM template for the local administrator acco" & _
            "unt."
        Me.m_AdminCredentialOfTemplateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_AdminCredentialSpecifyHereLabel
        '
        Me.m_AdminCredentialSpecifyHereLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.m_AdminCredentialSpecifyHereLabel.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AdminCredentialSpecifyHereLabel, 4)
        Me.m_AdminCredentialSpecifyHereLabel.Location = New System.Drawing.Point(21, 22)
        Me.m_AdminCredentialSpecifyHereLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_AdminCredentialSpecifyHereLabel.Name = "m_AdminCredentialSpecifyHereLabel"
        Me.m_AdminCredentialSpecifyHereLabel.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.m_AdminCredentialSpecifyHereLabel.Size = New System.Drawing.Size(273, 13)
        Me.m_AdminCredentialSpecifyHereLabel.TabIndex = 7
        Me.m_AdminCredentialSpecifyHereLabel.Text = "Specify the password of the local administrator account."
        Me.m_AdminCredentialSpecifyHereLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_AdminCredentialRunAsAccountRadioButton
        '
        Me.m_AdminCredentialRunAsAccountRadioButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_AdminCredentialRunAsAccountRadioButton.AutoSize = True
        Me.m_AdminCredentialRunAsAccountRadioButton.Location = New System.Drawing.Point(4, 119)
        Me.m_AdminCredentialRunAsAccountRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_AdminCredentialRunAsAccountRadioButton.Name = "m_AdminCredentialRunAsAccountRadioButton"
        Me.m_AdminCredentialRunAsAccountRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_AdminCredentialRunAsAccountRadioButton.Size = New System.Drawing.Size(17, 13)
        Me.m_AdminCredentialRunAsAccountRadioButton.TabIndex = 24
        Me.m_AdminCredentialRunAsAccountRadioButton.TabStop = True
        Me.m_AdminCredentialRunAsAccountRadioButton.UseVisualStyleBackColor = True
        '
        'm_AdminRunAsAccountLabel
        '
        Me.m_AdminRunAsAccountLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.m_AdminRunAsAccountLabel.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AdminRunAsAccountLabel, 4)
        Me.m_AdminRunAsAccountLabel.Location = New System.Drawing.Point(21, 119)
        Me.m_AdminRunAsAccountLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_AdminRunAsAccountLabel.Name = "m_AdminRunAsAccountLabel"
        Me.m_AdminRunAsAccountLabel.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.m_AdminRunAsAccountLabel.Size = New System.Drawing.Size(294, 13)
        Me.m_AdminRunAsAccountLabel.TabIndex = 9
        Me.m_AdminRunAsAccountLabel.Text = "Select a Run As account for the local administrator account."
        Me.m_AdminRunAsAccountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_AdminRunAsAccountTextBox
        '
        Me.m_AdminRunAsAccountTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AdminRunAsAccountTextBox, 3)
        Me.m_AdminRunAsAccountTextBox.Location = New System.Drawing.Point(24, 139)
        Me.m_AdminRunAsAccountTextBox.Name = "m_AdminRunAsAccountTextBox"
        Me.m_AdminRunAsAccountTextBox.ReadOnly = True
        Me.m_AdminRunAsAccountTextBox.Size = New System.Drawing.Size(372, 20)
        Me.m_AdminRunAsAccountTextBox.TabIndex = 18
        '
        'm_AutologonCheckBox
        '
        Me.m_AutologonCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_AutologonCheckBox.AutoSize = True
        Me.m_AutologonCheckBox.Location = New System.Drawing.Point(3, 176)
        Me.m_AutologonCheckBox.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_AutologonCheckBox.Name = "m_AutologonCheckBox"
        Me.m_AutologonCheckBox.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_AutologonCheckBox.Size = New System.Drawing.Size(18, 14)
        Me.m_AutologonCheckBox.TabIndex = 30
        Me.m_AutologonCheckBox.UseVisualStyleBackColor = True
        '
        'm_AutologonLabel
        '
        Me.m_AutologonLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.m_AutologonLabel.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AutologonLabel, 2)
        Me.m_AutologonLabel.Location = New System.Drawing.Point(21, 176)
        Me.m_AutologonLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.m_AutologonLabel.Name = "m_AutologonLabel"
        Me.m_AutologonLabel.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.m_AutologonLabel.Size = New System.Drawing.Size(104, 13)
        Me.m_AutologonLabel.TabIndex = 30
        Me.m_AutologonLabel.Text = "Automatically log on"
        Me.m_AutologonLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_NumberOfLogonsNumericUpDown
        '
        Me.m_NumberOfLogonsNumericUpDown.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_NumberOfLogonsNumericUpDown.AutoSize = True
        Me.m_NumberOfLogonsNumericUpDown.Location = New System.Drawing.Point(432, 173)
        Me.m_NumberOfLogonsNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.m_NumberOfLogonsNumericUpDown.Name = "m_NumberOfLogonsNumericUpDown"
        Me.m_NumberOfLogonsNumericUpDown.Size = New System.Drawing.Size(45, 20)
        Me.m_NumberOfLogonsNumericUpDown.TabIndex = 32
        Me.m_NumberOfLogonsNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.m_NumberOfLogonsNumericUpDown.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'm_AdminRunAsAccountButton
        '
        Me.m_AdminRunAsAccountButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_AdminRunAsAccountButton.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AdminRunAsAccountButton, 2)
        Me.m_AdminRunAsAccountButton.Location = New System.Drawing.Point(402, 138)
        Me.m_AdminRunAsAccountButton.Name = "m_AdminRunAsAccountButton"
        Me.m_AdminRunAsAccountButton.Size = New System.Drawing.Size(75, 23)
        Me.m_AdminRunAsAccountButton.TabIndex = 20
        Me.m_AdminRunAsAccountButton.Text = "Browse ..."
        Me.m_AdminRunAsAccountButton.UseVisualStyleBackColor = True
        '
        'm_AutologonRunAsAccountLabel
        '
        Me.m_AutologonRunAsAccountLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.m_AutologonRunAsAccountLabel.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AutologonRunAsAccountLabel, 4)
        Me.m_AutologonRunAsAccountLabel.Location = New System.Drawing.Point(24, 196)
        Me.m_AutologonRunAsAccountLabel.Name = "m_AutologonRunAsAccountLabel"
        Me.m_AutologonRunAsAccountLabel.Size = New System.Drawing.Size(243, 13)
        Me.m_AutologonRunAsAccountLabel.TabIndex = 34
        Me.m_AutologonRunAsAccountLabel.Text = "Select a Run As account for the automatic log on:"
        Me.m_AutologonRunAsAccountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_AutologonRunAsAccountTextBox
        '
        Me.m_AutologonRunAsAccountTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AutologonRunAsAccountTextBox, 3)
        Me.m_AutologonRunAsAccountTextBox.Location = New System.Drawing.Point(24, 213)
        Me.m_AutologonRunAsAccountTextBox.Name = "m_AutologonRunAsAccountTextBox"
        Me.m_AutologonRunAsAccountTextBox.ReadOnly = True
        Me.m_AutologonRunAsAccountTextBox.Size = New System.Drawing.Size(372, 20)
        Me.m_AutologonRunAsAccountTextBox.TabIndex = 34
        '
        'm_AutologonRunAsAccountButton
        '
        Me.m_AutologonRunAsAccountButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_AutologonRunAsAccountButton.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_AutologonRunAsAccountButton, 2)
        Me.m_AutologonRunAsAccountButton.Location = New System.Drawing.Point(402, 212)
        Me.m_AutologonRunAsAccountButton.Name = "m_AutologonRunAsAccountButton"
        Me.m_AutologonRunAsAccountButton.Size = New System.Drawing.Size(75, 23)
        Me.m_AutologonRunAsAccountButton.TabIndex = 36
        Me.m_AutologonRunAsAccountButton.Text = "Browse ..."
        Me.m_AutologonRunAsAccountButton.UseVisualStyleBackColor = True
        '
        'm_NumberOfLogonsLabel
        '
        Me.m_NumberOfLogonsLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_NumberOfLogonsLabel.AutoSize = True
        Me.m_AdminPasswordTableLayoutPanel.SetColumnSpan(Me.m_NumberOfLogonsLabel, 2)
        Me.m_NumberOfLogonsLabel.Location = New System.Drawing.Point(296, 176)
        Me.m_NumberOfLogonsLabel.Name = "m_NumberOfLogonsLabel"
        Me.m_NumberOfLogonsLabel.Size = New System.Drawing.Size(130, 13)
        Me.m_NumberOfLogonsLabel.TabIndex = 32
        Me.m_NumberOfLogonsLabel.Text = "Number of times to log on:"
        Me.m_NumberOfLogonsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_LoadRunAsAccountsBackgroundWorker
        '
        '
        'WindowsGuestMSHAdminAutologonPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.m_AdminPasswordTableLayoutPanel)
        Me.Name = "WindowsGuestMSHAdminAutologonPage"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(490, 251)
        Me.m_AdminPasswordTableLayoutPanel.ResumeLayout(False)
        Me.m_AdminPasswordTableLayoutPanel.PerformLayout()
        CType(Me.m_NumberOfLogonsNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_AdminPasswordTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents m_ConfirmPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents m_PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_AdminCredentialOfTemplateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_AdminCredentialSpecifyHereRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents m_UserNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_AdminCredentialOfTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents m_AdminCredentialSpecifyHereLabel As System.Windows.Forms.Label
    Friend WithEvents m_ConfirmPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_AdminCredentialRunAsAccountRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_AdminRunAsAccountLabel As System.Windows.Forms.Label
    Friend WithEvents m_AdminRunAsAccountButton As System.Windows.Forms.Button
    Friend WithEvents m_AdminRunAsAccountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_AutologonCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents m_AutologonLabel As System.Windows.Forms.Label
    Friend WithEvents m_NumberOfLogonsNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents m_AutologonRunAsAccountLabel As System.Windows.Forms.Label
    Friend WithEvents m_AutologonRunAsAccountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_AutologonRunAsAccountButton As System.Windows.Forms.Button
    Friend WithEvents m_NumberOfLogonsLabel As System.Windows.Forms.Label
    Friend WithEvents m_LoadRunAsAccountsBackgroundWorker As System.ComponentModel.BackgroundWorker

End Class
End Namespace
