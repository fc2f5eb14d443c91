Namespace Dialogs
Partial Class CreateEnvironmentAccount
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblPasswordShare As System.Windows.Forms.Label
    Friend WithEvents lblUserNameShare As System.Windows.Forms.Label
    Friend WithEvents tbxPasswordShare As System.Windows.Forms.TextBox
    Friend WithEvents tbxUserNameShare As System.Windows.Forms.TextBox
    Friend WithEvents panPort As System.Windows.Forms.Panel
    Friend WithEvents panBottom As System.Windows.Forms.Panel
    Friend WithEvents lblOptions As System.Windows.Forms.Label
    Friend WithEvents cboAccountOptions As System.Windows.Forms.ComboBox
    Friend WithEvents btnAccountBrowsing As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPasswordShare = New System.Windows.Forms.Label()
        Me.lblUserNameShare = New System.Windows.Forms.Label()
        Me.tbxPasswordShare = New System.Windows.Forms.TextBox()
        Me.tbxUserNameShare = New System.Windows.Forms.TextBox()
        Me.btnAccountBrowsing = New System.Windows.Forms.Button()
        Me.panPort = New System.Windows.Forms.Panel()
        Me.panBottom = New System.Windows.Forms.Panel()
        Me.lblOptions = New System.Windows.Forms.Label()
        Me.cboAccountOptions = New System.Windows.Forms.ComboBox()
        Me.panBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPasswordShare
        '
        Me.lblPasswordShare.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPasswordShare.Location = New System.Drawing.Point(21, 34)
        Me.lblPasswordShare.Name = "lblPasswordShare"
        Me.lblPasswordShare.Size = New System.Drawing.Size(96, 23)
        Me.lblPasswordShare.TabIndex = 3
        Me.lblPasswordShare.Text = "Password"
        Me.lblPasswordShare.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUserNameShare
        '
        Me.lblUserNameShare.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUserNameShare.Location = New System.Drawing.Point(21, 6)
        Me.lblUserNameShare.Name = "lblUserNameShare"
        Me.lblUserNameShare.Size = New System.Drawing.Size(96, 23)
        Me.lblUserNameShare.TabIndex = 0
        Me.lblUserNameShare.Text = "Username"
        Me.lblUserNameShare.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbxPasswordShare
        '
        Me.tbxPasswordShare.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbxPasswordShare.Location = New System.Drawing.Point(221, 36)
        Me.tbxPasswordShare.MaxLength = 100
        Me.tbxPasswordShare.Name = "tbxPasswordShare"
        Me.tbxPasswordShare.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxPasswordShare.Size = New System.Drawing.Size(200, 20)
        Me.tbxPasswordShare.TabIndex = 4
        '
        'tbxUserNameShare
        '
        Me.tbxUserNameShare.Location = New System.Drawing.Point(221, 8)
        Me.tbxUserNameShare.MaxLength = 100
        Me.tbxUserNameShare.Name = "tbxUserNameShare"
        Me.tbxUserNameShare.Size = New System.Drawing.Size(200, 20)
        Me.tbxUserNameShare.TabIndex = 1
        '
        'btnAccountBrowsing
        '
        Me.btnAccountBrowsing.Location = New System.Drawing.Point(427, 6)
        Me.btnAccountBrowsing.Name = "btnAccountBrowsing"
        Me.btnAccountBrowsing.Size = New System.Drawing.Size(90, 23)
        Me.btnAccountBrowsing.TabIndex = 2
        Me.btnAccountBrowsing.Text = "..."
        '
        'panPort
        '
        Me.panPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPort.Location = New System.Drawing.Point(0, 0)
        Me.panPort.Name = "panPort"
        Me.panPort.Size = New System.Drawing.Size(576, 16)
        Me.panPort.TabIndex = 1
        '
        'panBottom
        '
        Me.panBottom.Controls.Add(Me.lblOptions)
        Me.panBottom.Controls.Add(Me.cboAccountOptions)
        Me.panBottom.Controls.Add(Me.tbxUserNameShare)
        Me.panBottom.Controls.Add(Me.tbxPasswordShare)
        Me.panBottom.Controls.Add(Me.lblUserNameShare)
        Me.panBottom.Controls.Add(Me.btnAccountBrowsing)
        Me.panBottom.Controls.Add(Me.lblPasswordShare)
        Me.panBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.panBottom.Location = New System.Drawing.Point(0, 16)
        Me.panBottom.Name = "panBottom"
        Me.panBottom.Size = New System.Drawing.Size(576, 141)
        Me.panBottom.TabIndex = 2
        '
        'lblOptions
        '
        Me.lblOptions.AutoSize = True
        Me.lblOptions.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOptions.Location = New System.Drawing.Point(21, 67)
        Me.lblOptions.Name = "lblOptions"
        Me.lblOptions.Size = New System.Drawing.Size(83, 13)
        Me.lblOptions.TabIndex = 5
        Me.lblOptions.Text = "AccountOptions"
        Me.lblOptions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboAccountOptions
        '
        Me.cboAccountOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAccountOptions.DropDownWidth = 350
        Me.cboAccountOptions.FormattingEnabled = True
        Me.cboAccountOptions.Location = New System.Drawing.Point(221, 64)
        Me.cboAccountOptions.Name = "cboAccountOptions"
        Me.cboAccountOptions.Size = New System.Drawing.Size(200, 21)
        Me.cboAccountOptions.TabIndex = 6
        '
        'CreateEnvironmentAccount
        '
        Me.Controls.Add(Me.panBottom)
        Me.Controls.Add(Me.panPort)
        Me.Name = "CreateEnvironmentAccount"
        Me.Size = New System.Drawing.Size(576, 269)
        Me.panBottom.ResumeLayout(False)
        Me.panBottom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
