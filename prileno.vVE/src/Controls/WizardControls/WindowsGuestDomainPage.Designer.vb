Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WindowsGuestDomainPage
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
        Me.m_DomainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.m_WorkgroupRadioButton = New System.Windows.Forms.RadioButton()
        Me.m_DomainRadioButton = New System.Windows.Forms.RadioButton()
        Me.m_WorkgroupLabel = New System.Windows.Forms.Label()
        Me.m_WorkgroupTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainLabel = New System.Windows.Forms.Label()
        Me.m_DomainTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainJoinDescriptionLabel = New System.Windows.Forms.Label()
        Me.m_DomainAdminAccountLabel = New System.Windows.Forms.Label()
        Me.m_DomainAdminPasswordLabel = New System.Windows.Forms.Label()
        Me.m_DomainAdminConfirmPasswordLabel = New System.Windows.Forms.Label()
        Me.m_DomainAdminNameTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainAdminPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainAdminConfirmPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainGroupBox = New System.Windows.Forms.GroupBox()
        Me.m_SIDGroupBox = New System.Windows.Forms.GroupBox()
        Me.m_SIDTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.m_GenerateNewSIDCheckBox = New System.Windows.Forms.CheckBox()
        Me.m_GenerateNewSIDLabel = New System.Windows.Forms.Label()
        Me.m_GenerateNewSIDDescriptionLabel = New System.Windows.Forms.Label()
        Me.m_DomainTableLayoutPanel.SuspendLayout()
        Me.m_DomainGroupBox.SuspendLayout()
        Me.m_SIDGroupBox.SuspendLayout()
        Me.m_SIDTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_DomainTableLayoutPanel
        '
        Me.m_DomainTableLayoutPanel.AutoSize = True
        Me.m_DomainTableLayoutPanel.ColumnCount = 3
        Me.m_DomainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_DomainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_DomainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_WorkgroupRadioButton, 0, 0)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainRadioButton, 0, 1)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_WorkgroupLabel, 1, 0)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_WorkgroupTextBox, 2, 0)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainLabel, 1, 1)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainTextBox, 2, 1)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainJoinDescriptionLabel, 1, 2)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainAdminAccountLabel, 1, 3)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainAdminPasswordLabel, 1, 4)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainAdminConfirmPasswordLabel, 1, 5)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainAdminNameTextBox, 2, 3)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainAdminPasswordTextBox, 2, 4)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainAdminConfirmPasswordTextBox, 2, 5)
        Me.m_DomainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_DomainTableLayoutPanel.Location = New System.Drawing.Point(12, 19)
        Me.m_DomainTableLayoutPanel.Name = "m_DomainTableLayoutPanel"
        Me.m_DomainTableLayoutPanel.RowCount = 6
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.m_DomainTableLayoutPanel.Size = New System.Drawing.Size(531, 151)
        Me.m_DomainTableLayoutPanel.TabIndex = 0
        '
        'm_WorkgroupRadioButton
        '
        Me.m_WorkgroupRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_WorkgroupRadioButton.AutoSize = True
        Me.m_WorkgroupRadioButton.Location = New System.Drawing.Point(3, 6)
        Me.m_WorkgroupRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_WorkgroupRadioButton.Name = "m_WorkgroupRadioButton"
        Me.m_WorkgroupRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_WorkgroupRadioButton.TabIndex = 0
        Me.m_WorkgroupRadioButton.TabStop = True
        Me.m_WorkgroupRadioButton.UseVisualStyleBackColor = True
        '
        'm_DomainRadioButton
        '
        Me.m_DomainRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainRadioButton.AutoSize = True
        Me.m_DomainRadioButton.Location = New System.Drawing.Point(3, 32)
        Me.m_DomainRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_DomainRadioButton.Name = "m_DomainRadioButton"
        Me.m_DomainRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.m_DomainRadioButton.TabIndex = 1
        Me.m_DomainRadioButton.TabStop = True
        Me.m_DomainRadioButton.UseVisualStyleBackColor = True
        '
        'm_WorkgroupLabel
        '
        Me.m_WorkgroupLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_WorkgroupLabel.AutoSize = True
        Me.m_WorkgroupLabel.Location = New System.Drawing.Point(17, 6)
        Me.m_WorkgroupLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_WorkgroupLabel.Name = "m_WorkgroupLabel"
        Me.m_WorkgroupLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_WorkgroupLabel.Size = New System.Drawing.Size(132, 13)
        Me.m_WorkgroupLabel.TabIndex = 3
        Me.m_WorkgroupLabel.Text = "Workgroup:"
        Me.m_WorkgroupLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_WorkgroupTextBox
        '
        Me.m_WorkgroupTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_WorkgroupTextBox.Location = New System.Drawing.Point(155, 3)
        Me.m_WorkgroupTextBox.Name = "m_WorkgroupTextBox"
        Me.m_WorkgroupTextBox.Size = New System.Drawing.Size(373, 20)
        Me.m_WorkgroupTextBox.TabIndex = 4
        '
        'm_DomainLabel
        '
        Me.m_DomainLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainLabel.AutoSize = True
        Me.m_DomainLabel.Location = New System.Drawing.Point(17, 32)
        Me.m_DomainLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainLabel.Name = "m_DomainLabel"
        Me.m_DomainLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_DomainLabel.Size = New System.Drawing.Size(132, 13)
        Me.m_DomainLabel.TabIndex = 5
        Me.m_DomainLabel.Text = "Windows Server Domain:"
        Me.m_DomainLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainTextBox
        '
        Me.m_DomainTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainTextBox.Location = New System.Drawing.Point(155, 29)
        Me.m_DomainTextBox.Name = "m_DomainTextBox"
        Me.m_DomainTextBox.Size = New System.Drawing.Size(373, 20)
        Me.m_DomainTextBox.TabIndex = 6
        '
        'm_DomainJoinDescriptionLabel
        '
        Me.m_DomainJoinDescriptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainJoinDescriptionLabel.AutoSize = True
        Me.m_DomainTableLayoutPanel.SetColumnSpan(Me.m_DomainJoinDescriptionLabel, 2)
        Me.m_DomainJoinDescriptionLabel.Location = New System.Drawing.Point(17, 52)
        Me.m_DomainJoinDescriptionLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainJoinDescriptionLabel.Name = "m_DomainJoinDescriptionLabel"
        Me.m_DomainJoinDescriptionLabel.Padding = New System.Windows.Forms.Padding(0, 5, 0, 3)
        Me.m_DomainJoinDescriptionLabel.Size = New System.Drawing.Size(511, 21)
        Me.m_DomainJoinDescriptionLabel.TabIndex = 7
        Me.m_DomainJoinDescriptionLabel.Text = "Specify a user account that has permission to add a computer to the domain"
        Me.m_DomainJoinDescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainAdminAccountLabel
        '
        Me.m_DomainAdminAccountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminAccountLabel.AutoSize = True
        Me.m_DomainAdminAccountLabel.Location = New System.Drawing.Point(17, 79)
        Me.m_DomainAdminAccountLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminAccountLabel.Name = "m_DomainAdminAccountLabel"
        Me.m_DomainAdminAccountLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_DomainAdminAccountLabel.Size = New System.Drawing.Size(132, 13)
        Me.m_DomainAdminAccountLabel.TabIndex = 8
        Me.m_DomainAdminAccountLabel.Text = "Username:"
        Me.m_DomainAdminAccountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainAdminPasswordLabel
        '
        Me.m_DomainAdminPasswordLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminPasswordLabel.AutoSize = True
        Me.m_DomainAdminPasswordLabel.Location = New System.Drawing.Point(17, 105)
        Me.m_DomainAdminPasswordLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminPasswordLabel.Name = "m_DomainAdminPasswordLabel"
        Me.m_DomainAdminPasswordLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_DomainAdminPasswordLabel.Size = New System.Drawing.Size(132, 13)
        Me.m_DomainAdminPasswordLabel.TabIndex = 9
        Me.m_DomainAdminPasswordLabel.Text = "Password:"
        Me.m_DomainAdminPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainAdminConfirmPasswordLabel
        '
        Me.m_DomainAdminConfirmPasswordLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminConfirmPasswordLabel.AutoSize = True
        Me.m_DomainAdminConfirmPasswordLabel.Location = New System.Drawing.Point(17, 131)
        Me.m_DomainAdminConfirmPasswordLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminConfirmPasswordLabel.Name = "m_DomainAdminConfirmPasswordLabel"
        Me.m_DomainAdminConfirmPasswordLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.m_DomainAdminConfirmPasswordLabel.Size = New System.Drawing.Size(132, 13)
        Me.m_DomainAdminConfirmPasswordLabel.TabIndex = 10
        Me.m_DomainAdminConfirmPasswordLabel.Text = "Confirm password:"
        Me.m_DomainAdminConfirmPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainAdminNameTextBox
        '
        Me.m_DomainAdminNameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminNameTextBox.Location = New System.Drawing.Point(155, 76)
        Me.m_DomainAdminNameTextBox.Name = "m_DomainAdminNameTextBox"
        Me.m_DomainAdminNameTextBox.Size = New System.Drawing.Size(373, 20)
        Me.m_DomainAdminNameTextBox.TabIndex = 11
        '
        'm_DomainAdminPasswordTextBox
        '
        Me.m_DomainAdminPasswordTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminPasswordTextBox.Location = New System.Drawing.Point(155, 102)
        Me.m_DomainAdminPasswordTextBox.Name = "m_DomainAdminPasswordTextBox"
        Me.m_DomainAdminPasswordTextBox.Size = New System.Drawing.Size(373, 20)
        Me.m_DomainAdminPasswordTextBox.TabIndex = 12
        Me.m_DomainAdminPasswordTextBox.UseSystemPasswordChar = True
        '
        'm_DomainAdminConfirmPasswordTextBox
        '
        Me.m_DomainAdminConfirmPasswordTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminConfirmPasswordTextBox.Location = New System.Drawing.Point(155, 128)
        Me.m_DomainAdminConfirmPasswordTextBox.Name = "m_DomainAdminConfirmPasswordTextBox"
        Me.m_DomainAdminConfirmPasswordTextBox.Size = New System.Drawing.Size(373, 20)
        Me.m_DomainAdminConfirmPasswordTextBox.TabIndex = 13
        Me.m_DomainAdminConfirmPasswordTextBox.UseSystemPasswordChar = True
        '
        'm_DomainGroupBox
        '
        Me.m_DomainGroupBox.AutoSize = True
        Me.m_DomainGroupBox.Controls.Add(Me.m_DomainTableLayoutPanel)
        Me.m_DomainGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_DomainGroupBox.Location = New System.Drawing.Point(5, 5)
        Me.m_DomainGroupBox.Name = "m_DomainGroupBox"
        Me.m_DomainGroupBox.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.m_DomainGroupBox.Size = New System.Drawing.Size(555, 176)
        Me.m_DomainGroupBox.TabIndex = 1
        Me.m_DomainGroupBox.TabStop = False
        Me.m_DomainGroupBox.Text = "Join a workgroup or a domain"
        '
        'm_SIDGroupBox
        '
        Me.m_SIDGroupBox.AutoSize = True
        Me.m_SIDGroupBox.Controls.Add(Me.m_SIDTableLayoutPanel)
        Me.m_SIDGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_SIDGroupBox.Location = New System.Drawing.Point(5, 181)
        Me.m_SIDGroupBox.Name = "m_SIDGroupBox"
        Me.m_SIDGroupBox.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.m_SIDGroupBox.Size = New System.Drawing.Size(555, 62)
        Me.m_SIDGroupBox.TabIndex = 2
        Me.m_SIDGroupBox.TabStop = False
        Me.m_SIDGroupBox.Text = "Computer Security Identifier"
        '
        'm_SIDTableLayoutPanel
        '
        Me.m_SIDTableLayoutPanel.AutoSize = True
        Me.m_SIDTableLayoutPanel.ColumnCount = 2
        Me.m_SIDTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_SIDTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_SIDTableLayoutPanel.Controls.Add(Me.m_GenerateNewSIDCheckBox, 0, 0)
        Me.m_SIDTableLayoutPanel.Controls.Add(Me.m_GenerateNewSIDLabel, 1, 0)
        Me.m_SIDTableLayoutPanel.Controls.Add(Me.m_GenerateNewSIDDescriptionLabel, 1, 1)
        Me.m_SIDTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_SIDTableLayoutPanel.Location = New System.Drawing.Point(12, 19)
        Me.m_SIDTableLayoutPanel.Name = "m_SIDTableLayoutPanel"
        Me.m_SIDTableLayoutPanel.RowCount = 2
        Me.m_SIDTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_SIDTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_SIDTableLayoutPanel.Size = New System.Drawing.Size(531, 37)
        Me.m_SIDTableLayoutPanel.TabIndex = 0
        '
        'm_GenerateNewSIDCheckBox
        '
        Me.m_GenerateNewSIDCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GenerateNewSIDCheckBox.AutoSize = True
        Me.m_GenerateNewSIDCheckBox.Location = New System.Drawing.Point(3, 3)
        Me.m_GenerateNewSIDCheckBox.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_GenerateNewSIDCheckBox.Name = "m_GenerateNewSIDCheckBox"
        Me.m_GenerateNewSIDCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.m_GenerateNewSIDCheckBox.TabIndex = 0
        Me.m_GenerateNewSIDCheckBox.UseVisualStyleBackColor = True
        '
        'm_GenerateNewSIDLabel
        '
        Me.m_GenerateNewSIDLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GenerateNewSIDLabel.AutoSize = True
        Me.m_GenerateNewSIDLabel.Location = New System.Drawing.Point(18, 0)
        Me.m_GenerateNewSIDLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_GenerateNewSIDLabel.Name = "m_GenerateNewSIDLabel"
        Me.m_GenerateNewSIDLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.m_GenerateNewSIDLabel.Size = New System.Drawing.Size(510, 19)
        Me.m_GenerateNewSIDLabel.TabIndex = 1
        Me.m_GenerateNewSIDLabel.Text = "Generate a new Security ID (SID)"
        Me.m_GenerateNewSIDLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_GenerateNewSIDDescriptionLabel
        '
        Me.m_GenerateNewSIDDescriptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GenerateNewSIDDescriptionLabel.AutoSize = True
        Me.m_GenerateNewSIDDescriptionLabel.Location = New System.Drawing.Point(18, 20)
        Me.m_GenerateNewSIDDescriptionLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_GenerateNewSIDDescriptionLabel.Name = "m_GenerateNewSIDDescriptionLabel"
        Me.m_GenerateNewSIDDescriptionLabel.Padding = New System.Windows.Forms.Padding(0, 1, 0, 3)
        Me.m_GenerateNewSIDDescriptionLabel.Size = New System.Drawing.Size(510, 17)
        Me.m_GenerateNewSIDDescriptionLabel.TabIndex = 2
        Me.m_GenerateNewSIDDescriptionLabel.Text = "Select this item to generate a new security identity"
        Me.m_GenerateNewSIDDescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WindowsGuestDomainPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.m_SIDGroupBox)
        Me.Controls.Add(Me.m_DomainGroupBox)
        Me.Name = "WindowsGuestDomainPage"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(565, 255)
        Me.m_DomainTableLayoutPanel.ResumeLayout(False)
        Me.m_DomainTableLayoutPanel.PerformLayout()
        Me.m_DomainGroupBox.ResumeLayout(False)
        Me.m_DomainGroupBox.PerformLayout()
        Me.m_SIDGroupBox.ResumeLayout(False)
        Me.m_SIDGroupBox.PerformLayout()
        Me.m_SIDTableLayoutPanel.ResumeLayout(False)
        Me.m_SIDTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_DomainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_WorkgroupRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_DomainRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_DomainGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents m_WorkgroupLabel As System.Windows.Forms.Label
    Friend WithEvents m_WorkgroupTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainJoinDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminAccountLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminConfirmPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainAdminPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainAdminConfirmPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_SIDGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents m_SIDTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_GenerateNewSIDCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents m_GenerateNewSIDLabel As System.Windows.Forms.Label
    Friend WithEvents m_GenerateNewSIDDescriptionLabel As System.Windows.Forms.Label


End Class
End Namespace
