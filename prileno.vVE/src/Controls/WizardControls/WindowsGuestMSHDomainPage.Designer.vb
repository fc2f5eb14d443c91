Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WindowsGuestMSHDomainPage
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
        Me.m_DomainAdminTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.m_DomainAdminOfTemplateRadioButton = New System.Windows.Forms.RadioButton()
        Me.m_DomainAdminOfTemplateLabel = New System.Windows.Forms.Label()
        Me.m_DomainAdminSpecifyHereRadioButton = New System.Windows.Forms.RadioButton()
        Me.m_DomainAdminNameLabel = New System.Windows.Forms.Label()
        Me.m_DomainAdminNameTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainAdminPasswordLabel = New System.Windows.Forms.Label()
        Me.m_DomainAdminPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainAdminConfirmPasswordLabel = New System.Windows.Forms.Label()
        Me.m_DomainAdminConfirmPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainAdminRunAsAccountRadioButton = New System.Windows.Forms.RadioButton()
        Me.m_DomainAdminRunAsAccountLabel = New System.Windows.Forms.Label()
        Me.m_DomainRunAsAccountTextBox = New System.Windows.Forms.TextBox()
        Me.m_DomainRunAsAccountButton = New System.Windows.Forms.Button()
        Me.m_DomainAdminSpecifyHereLabel = New System.Windows.Forms.Label()
        Me.m_LoadRunAsAccountsBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.m_DomainTableLayoutPanel.SuspendLayout
        Me.m_DomainAdminTableLayoutPanel.SuspendLayout
        Me.SuspendLayout
        '
        'm_DomainTableLayoutPanel
        '
        Me.m_DomainTableLayoutPanel.AutoSize = true
        Me.m_DomainTableLayoutPanel.ColumnCount = 3
        Me.m_DomainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_DomainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_DomainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_WorkgroupRadioButton, 0, 0)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainRadioButton, 0, 1)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_WorkgroupLabel, 1, 0)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_WorkgroupTextBox, 2, 0)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainLabel, 1, 1)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainTextBox, 2, 1)
        Me.m_DomainTableLayoutPanel.Controls.Add(Me.m_DomainAdminTableLayoutPanel, 1, 2)
        Me.m_DomainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_DomainTableLayoutPanel.Location = New System.Drawing.Point(5, 5)
        Me.m_DomainTableLayoutPanel.Name = "m_DomainTableLayoutPanel"
        Me.m_DomainTableLayoutPanel.RowCount = 7
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainTableLayoutPanel.Size = New System.Drawing.Size(555, 224)
        Me.m_DomainTableLayoutPanel.TabIndex = 0
        '
        'm_WorkgroupRadioButton
        '
        Me.m_WorkgroupRadioButton.AutoSize = true
        Me.m_WorkgroupRadioButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_WorkgroupRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.m_WorkgroupRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_WorkgroupRadioButton.Name = "m_WorkgroupRadioButton"
        Me.m_WorkgroupRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_WorkgroupRadioButton.Size = New System.Drawing.Size(17, 20)
        Me.m_WorkgroupRadioButton.TabIndex = 0
        Me.m_WorkgroupRadioButton.TabStop = true
        Me.m_WorkgroupRadioButton.UseVisualStyleBackColor = true
        '
        'm_DomainRadioButton
        '
        Me.m_DomainRadioButton.AutoSize = true
        Me.m_DomainRadioButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainRadioButton.Location = New System.Drawing.Point(3, 29)
        Me.m_DomainRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_DomainRadioButton.Name = "m_DomainRadioButton"
        Me.m_DomainRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainRadioButton.Size = New System.Drawing.Size(17, 20)
        Me.m_DomainRadioButton.TabIndex = 1
        Me.m_DomainRadioButton.TabStop = true
        Me.m_DomainRadioButton.UseVisualStyleBackColor = true
        '
        'm_WorkgroupLabel
        '
        Me.m_WorkgroupLabel.AutoSize = true
        Me.m_WorkgroupLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_WorkgroupLabel.Location = New System.Drawing.Point(20, 0)
        Me.m_WorkgroupLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_WorkgroupLabel.Name = "m_WorkgroupLabel"
        Me.m_WorkgroupLabel.Padding = New System.Windows.Forms.Padding(3, 0, 5, 0)
        Me.m_WorkgroupLabel.Size = New System.Drawing.Size(71, 26)
        Me.m_WorkgroupLabel.TabIndex = 3
        Me.m_WorkgroupLabel.Text = "Workgroup:"
        Me.m_WorkgroupLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_WorkgroupTextBox
        '
        Me.m_WorkgroupTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.m_WorkgroupTextBox.Location = New System.Drawing.Point(161, 3)
        Me.m_WorkgroupTextBox.Name = "m_WorkgroupTextBox"
        Me.m_WorkgroupTextBox.Size = New System.Drawing.Size(391, 20)
        Me.m_WorkgroupTextBox.TabIndex = 4
        '
        'm_DomainLabel
        '
        Me.m_DomainLabel.AutoSize = true
        Me.m_DomainLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainLabel.Location = New System.Drawing.Point(20, 26)
        Me.m_DomainLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainLabel.Name = "m_DomainLabel"
        Me.m_DomainLabel.Padding = New System.Windows.Forms.Padding(3, 0, 5, 0)
        Me.m_DomainLabel.Size = New System.Drawing.Size(135, 26)
        Me.m_DomainLabel.TabIndex = 5
        Me.m_DomainLabel.Text = "Windows Server Domain:"
        Me.m_DomainLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainTextBox
        '
        Me.m_DomainTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.m_DomainTextBox.Location = New System.Drawing.Point(161, 29)
        Me.m_DomainTextBox.Name = "m_DomainTextBox"
        Me.m_DomainTextBox.Size = New System.Drawing.Size(391, 20)
        Me.m_DomainTextBox.TabIndex = 6
        '
        'm_DomainAdminTableLayoutPanel
        '
        Me.m_DomainAdminTableLayoutPanel.AutoSize = true
        Me.m_DomainAdminTableLayoutPanel.ColumnCount = 4
        Me.m_DomainTableLayoutPanel.SetColumnSpan(Me.m_DomainAdminTableLayoutPanel, 2)
        Me.m_DomainAdminTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_DomainAdminTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_DomainAdminTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.m_DomainAdminTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminOfTemplateRadioButton, 0, 0)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminOfTemplateLabel, 1, 0)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminSpecifyHereRadioButton, 0, 1)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminNameLabel, 1, 2)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminNameTextBox, 2, 2)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminPasswordLabel, 1, 3)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminPasswordTextBox, 2, 3)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminConfirmPasswordLabel, 1, 4)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminConfirmPasswordTextBox, 2, 4)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminRunAsAccountRadioButton, 0, 5)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminRunAsAccountLabel, 1, 5)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainRunAsAccountTextBox, 1, 6)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainRunAsAccountButton, 3, 6)
        Me.m_DomainAdminTableLayoutPanel.Controls.Add(Me.m_DomainAdminSpecifyHereLabel, 1, 1)
        Me.m_DomainAdminTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_DomainAdminTableLayoutPanel.Location = New System.Drawing.Point(23, 55)
        Me.m_DomainAdminTableLayoutPanel.Name = "m_DomainAdminTableLayoutPanel"
        Me.m_DomainAdminTableLayoutPanel.RowCount = 7
        Me.m_DomainAdminTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainAdminTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainAdminTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainAdminTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainAdminTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainAdminTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainAdminTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_DomainAdminTableLayoutPanel.Size = New System.Drawing.Size(529, 166)
        Me.m_DomainAdminTableLayoutPanel.TabIndex = 14
        '
        'm_DomainAdminOfTemplateRadioButton
        '
        Me.m_DomainAdminOfTemplateRadioButton.AutoSize = true
        Me.m_DomainAdminOfTemplateRadioButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminOfTemplateRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.m_DomainAdminOfTemplateRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_DomainAdminOfTemplateRadioButton.Name = "m_DomainAdminOfTemplateRadioButton"
        Me.m_DomainAdminOfTemplateRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminOfTemplateRadioButton.Size = New System.Drawing.Size(17, 13)
        Me.m_DomainAdminOfTemplateRadioButton.TabIndex = 0
        Me.m_DomainAdminOfTemplateRadioButton.TabStop = true
        Me.m_DomainAdminOfTemplateRadioButton.UseVisualStyleBackColor = true
        '
        'm_DomainAdminOfTemplateLabel
        '
        Me.m_DomainAdminOfTemplateLabel.AutoSize = true
        Me.m_DomainAdminTableLayoutPanel.SetColumnSpan(Me.m_DomainAdminOfTemplateLabel, 2)
        Me.m_DomainAdminOfTemplateLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminOfTemplateLabel.Location = New System.Drawing.Point(20, 0)
        Me.m_DomainAdminOfTemplateLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminOfTemplateLabel.Name = "m_DomainAdminOfTemplateLabel"
        Me.m_DomainAdminOfTemplateLabel.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.m_DomainAdminOfTemplateLabel.Size = New System.Drawing.Size(329, 19)
        Me.m_DomainAdminOfTemplateLabel.TabIndex = 1
        Me.m_DomainAdminOfTemplateLabel.Text = "Use the credentials specified in the VM template for the domain join."
        Me.m_DomainAdminOfTemplateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainAdminSpecifyHereRadioButton
        '
        Me.m_DomainAdminSpecifyHereRadioButton.AutoSize = true
        Me.m_DomainAdminSpecifyHereRadioButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminSpecifyHereRadioButton.Location = New System.Drawing.Point(3, 22)
        Me.m_DomainAdminSpecifyHereRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_DomainAdminSpecifyHereRadioButton.Name = "m_DomainAdminSpecifyHereRadioButton"
        Me.m_DomainAdminSpecifyHereRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminSpecifyHereRadioButton.Size = New System.Drawing.Size(17, 15)
        Me.m_DomainAdminSpecifyHereRadioButton.TabIndex = 2
        Me.m_DomainAdminSpecifyHereRadioButton.TabStop = true
        Me.m_DomainAdminSpecifyHereRadioButton.UseVisualStyleBackColor = true
        '
        'm_DomainAdminNameLabel
        '
        Me.m_DomainAdminNameLabel.AutoSize = true
        Me.m_DomainAdminNameLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminNameLabel.Location = New System.Drawing.Point(20, 40)
        Me.m_DomainAdminNameLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminNameLabel.Name = "m_DomainAdminNameLabel"
        Me.m_DomainAdminNameLabel.Padding = New System.Windows.Forms.Padding(3, 0, 5, 0)
        Me.m_DomainAdminNameLabel.Size = New System.Drawing.Size(66, 26)
        Me.m_DomainAdminNameLabel.TabIndex = 8
        Me.m_DomainAdminNameLabel.Text = "Username:"
        Me.m_DomainAdminNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainAdminNameTextBox
        '
        Me.m_DomainAdminNameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminTableLayoutPanel.SetColumnSpan(Me.m_DomainAdminNameTextBox, 2)
        Me.m_DomainAdminNameTextBox.Location = New System.Drawing.Point(127, 43)
        Me.m_DomainAdminNameTextBox.Name = "m_DomainAdminNameTextBox"
        Me.m_DomainAdminNameTextBox.Size = New System.Drawing.Size(399, 20)
        Me.m_DomainAdminNameTextBox.TabIndex = 11
        '
        'm_DomainAdminPasswordLabel
        '
        Me.m_DomainAdminPasswordLabel.AutoSize = true
        Me.m_DomainAdminPasswordLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminPasswordLabel.Location = New System.Drawing.Point(20, 66)
        Me.m_DomainAdminPasswordLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminPasswordLabel.Name = "m_DomainAdminPasswordLabel"
        Me.m_DomainAdminPasswordLabel.Padding = New System.Windows.Forms.Padding(3, 0, 5, 0)
        Me.m_DomainAdminPasswordLabel.Size = New System.Drawing.Size(64, 26)
        Me.m_DomainAdminPasswordLabel.TabIndex = 9
        Me.m_DomainAdminPasswordLabel.Text = "Password:"
        Me.m_DomainAdminPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainAdminPasswordTextBox
        '
        Me.m_DomainAdminPasswordTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminTableLayoutPanel.SetColumnSpan(Me.m_DomainAdminPasswordTextBox, 2)
        Me.m_DomainAdminPasswordTextBox.Location = New System.Drawing.Point(127, 69)
        Me.m_DomainAdminPasswordTextBox.Name = "m_DomainAdminPasswordTextBox"
        Me.m_DomainAdminPasswordTextBox.Size = New System.Drawing.Size(399, 20)
        Me.m_DomainAdminPasswordTextBox.TabIndex = 12
        Me.m_DomainAdminPasswordTextBox.UseSystemPasswordChar = true
        '
        'm_DomainAdminConfirmPasswordLabel
        '
        Me.m_DomainAdminConfirmPasswordLabel.AutoSize = true
        Me.m_DomainAdminConfirmPasswordLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminConfirmPasswordLabel.Location = New System.Drawing.Point(20, 92)
        Me.m_DomainAdminConfirmPasswordLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminConfirmPasswordLabel.Name = "m_DomainAdminConfirmPasswordLabel"
        Me.m_DomainAdminConfirmPasswordLabel.Padding = New System.Windows.Forms.Padding(3, 0, 5, 0)
        Me.m_DomainAdminConfirmPasswordLabel.Size = New System.Drawing.Size(101, 26)
        Me.m_DomainAdminConfirmPasswordLabel.TabIndex = 10
        Me.m_DomainAdminConfirmPasswordLabel.Text = "Confirm password:"
        Me.m_DomainAdminConfirmPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainAdminConfirmPasswordTextBox
        '
        Me.m_DomainAdminConfirmPasswordTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.m_DomainAdminTableLayoutPanel.SetColumnSpan(Me.m_DomainAdminConfirmPasswordTextBox, 2)
        Me.m_DomainAdminConfirmPasswordTextBox.Location = New System.Drawing.Point(127, 95)
        Me.m_DomainAdminConfirmPasswordTextBox.Name = "m_DomainAdminConfirmPasswordTextBox"
        Me.m_DomainAdminConfirmPasswordTextBox.Size = New System.Drawing.Size(399, 20)
        Me.m_DomainAdminConfirmPasswordTextBox.TabIndex = 13
        Me.m_DomainAdminConfirmPasswordTextBox.UseSystemPasswordChar = true
        '
        'm_DomainAdminRunAsAccountRadioButton
        '
        Me.m_DomainAdminRunAsAccountRadioButton.AutoSize = true
        Me.m_DomainAdminRunAsAccountRadioButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminRunAsAccountRadioButton.Location = New System.Drawing.Point(3, 121)
        Me.m_DomainAdminRunAsAccountRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_DomainAdminRunAsAccountRadioButton.Name = "m_DomainAdminRunAsAccountRadioButton"
        Me.m_DomainAdminRunAsAccountRadioButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminRunAsAccountRadioButton.Size = New System.Drawing.Size(17, 13)
        Me.m_DomainAdminRunAsAccountRadioButton.TabIndex = 14
        Me.m_DomainAdminRunAsAccountRadioButton.TabStop = true
        Me.m_DomainAdminRunAsAccountRadioButton.UseVisualStyleBackColor = true
        '
        'm_DomainAdminRunAsAccountLabel
        '
        Me.m_DomainAdminRunAsAccountLabel.AutoSize = true
        Me.m_DomainAdminTableLayoutPanel.SetColumnSpan(Me.m_DomainAdminRunAsAccountLabel, 2)
        Me.m_DomainAdminRunAsAccountLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminRunAsAccountLabel.Location = New System.Drawing.Point(20, 118)
        Me.m_DomainAdminRunAsAccountLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.m_DomainAdminRunAsAccountLabel.Name = "m_DomainAdminRunAsAccountLabel"
        Me.m_DomainAdminRunAsAccountLabel.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.m_DomainAdminRunAsAccountLabel.Size = New System.Drawing.Size(221, 19)
        Me.m_DomainAdminRunAsAccountLabel.TabIndex = 15
        Me.m_DomainAdminRunAsAccountLabel.Text = "Select a Run As account for the domain join."
        Me.m_DomainAdminRunAsAccountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_DomainRunAsAccountTextBox
        '
        Me.m_DomainAdminTableLayoutPanel.SetColumnSpan(Me.m_DomainRunAsAccountTextBox, 2)
        Me.m_DomainRunAsAccountTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_DomainRunAsAccountTextBox.Location = New System.Drawing.Point(23, 140)
        Me.m_DomainRunAsAccountTextBox.Name = "m_DomainRunAsAccountTextBox"
        Me.m_DomainRunAsAccountTextBox.ReadOnly = true
        Me.m_DomainRunAsAccountTextBox.Size = New System.Drawing.Size(422, 20)
        Me.m_DomainRunAsAccountTextBox.TabIndex = 16
        '
        'm_DomainRunAsAccountButton
        '
        Me.m_DomainRunAsAccountButton.Location = New System.Drawing.Point(451, 140)
        Me.m_DomainRunAsAccountButton.Name = "m_DomainRunAsAccountButton"
        Me.m_DomainRunAsAccountButton.Size = New System.Drawing.Size(75, 23)
        Me.m_DomainRunAsAccountButton.TabIndex = 17
        Me.m_DomainRunAsAccountButton.Text = "Browse ..."
        Me.m_DomainRunAsAccountButton.UseVisualStyleBackColor = true
        '
        'm_DomainAdminSpecifyHereLabel
        '
        Me.m_DomainAdminSpecifyHereLabel.AutoSize = true
        Me.m_DomainAdminTableLayoutPanel.SetColumnSpan(Me.m_DomainAdminSpecifyHereLabel, 2)
        Me.m_DomainAdminSpecifyHereLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_DomainAdminSpecifyHereLabel.Location = New System.Drawing.Point(20, 19)
        Me.m_DomainAdminSpecifyHereLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.m_DomainAdminSpecifyHereLabel.Name = "m_DomainAdminSpecifyHereLabel"
        Me.m_DomainAdminSpecifyHereLabel.Padding = New System.Windows.Forms.Padding(3, 5, 0, 3)
        Me.m_DomainAdminSpecifyHereLabel.Size = New System.Drawing.Size(368, 21)
        Me.m_DomainAdminSpecifyHereLabel.TabIndex = 7
        Me.m_DomainAdminSpecifyHereLabel.Text = "Specify a user account that has permission to add a computer to the domain"
        Me.m_DomainAdminSpecifyHereLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_LoadRunAsAccountsBackgroundWorker
        '
        '
        'WindowsGuestMSHDomainPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = true
        Me.Controls.Add(Me.m_DomainTableLayoutPanel)
        Me.Name = "WindowsGuestMSHDomainPage"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(565, 286)
        Me.m_DomainTableLayoutPanel.ResumeLayout(false)
        Me.m_DomainTableLayoutPanel.PerformLayout
        Me.m_DomainAdminTableLayoutPanel.ResumeLayout(false)
        Me.m_DomainAdminTableLayoutPanel.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents m_DomainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_WorkgroupRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_DomainRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_WorkgroupLabel As System.Windows.Forms.Label
    Friend WithEvents m_WorkgroupTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainAdminSpecifyHereLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminNameLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminConfirmPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainAdminPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainAdminConfirmPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainAdminTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_DomainAdminOfTemplateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_DomainAdminSpecifyHereRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_DomainAdminOfTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainAdminRunAsAccountRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents m_DomainAdminRunAsAccountLabel As System.Windows.Forms.Label
    Friend WithEvents m_DomainRunAsAccountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_DomainRunAsAccountButton As System.Windows.Forms.Button
    Friend WithEvents m_LoadRunAsAccountsBackgroundWorker As System.ComponentModel.BackgroundWorker
End Class
End Namespace
