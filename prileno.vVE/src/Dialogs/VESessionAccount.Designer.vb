Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VESessionAccount
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.tbxUserNameShare = New System.Windows.Forms.TextBox
        Me.tbxPasswordShare = New System.Windows.Forms.TextBox
        Me.lblUserNameShare = New System.Windows.Forms.Label
        Me.btnAccountBrowsing = New System.Windows.Forms.Button
        Me.lblPasswordShare = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkSave = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'tbxUserNameShare
        '
        Me.tbxUserNameShare.Location = New System.Drawing.Point(87, 8)
        Me.tbxUserNameShare.MaxLength = 100
        Me.tbxUserNameShare.Name = "tbxUserNameShare"
        Me.tbxUserNameShare.Size = New System.Drawing.Size(219, 20)
        Me.tbxUserNameShare.TabIndex = 1
        '
        'tbxPasswordShare
        '
        Me.tbxPasswordShare.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbxPasswordShare.Location = New System.Drawing.Point(87, 36)
        Me.tbxPasswordShare.MaxLength = 100
        Me.tbxPasswordShare.Name = "tbxPasswordShare"
        Me.tbxPasswordShare.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxPasswordShare.Size = New System.Drawing.Size(219, 20)
        Me.tbxPasswordShare.TabIndex = 4
        '
        'lblUserNameShare
        '
        Me.lblUserNameShare.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUserNameShare.Location = New System.Drawing.Point(8, 8)
        Me.lblUserNameShare.Name = "lblUserNameShare"
        Me.lblUserNameShare.Size = New System.Drawing.Size(96, 23)
        Me.lblUserNameShare.TabIndex = 0
        Me.lblUserNameShare.Text = "Username"
        Me.lblUserNameShare.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAccountBrowsing
        '
        Me.btnAccountBrowsing.Location = New System.Drawing.Point(312, 8)
        Me.btnAccountBrowsing.Name = "btnAccountBrowsing"
        Me.btnAccountBrowsing.Size = New System.Drawing.Size(25, 23)
        Me.btnAccountBrowsing.TabIndex = 2
        Me.btnAccountBrowsing.Text = "..."
        '
        'lblPasswordShare
        '
        Me.lblPasswordShare.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPasswordShare.Location = New System.Drawing.Point(8, 34)
        Me.lblPasswordShare.Name = "lblPasswordShare"
        Me.lblPasswordShare.Size = New System.Drawing.Size(96, 23)
        Me.lblPasswordShare.TabIndex = 3
        Me.lblPasswordShare.Text = "Password"
        Me.lblPasswordShare.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(261, 64)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(178, 64)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkSave
        '
        Me.chkSave.AutoSize = True
        Me.chkSave.Location = New System.Drawing.Point(11, 68)
        Me.chkSave.Name = "chkSave"
        Me.chkSave.Size = New System.Drawing.Size(144, 17)
        Me.chkSave.TabIndex = 5
        Me.chkSave.Text = "Benutzerkonto speichern"
        Me.chkSave.UseVisualStyleBackColor = True
        '
        'VESessionAccount
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(344, 94)
        Me.Controls.Add(Me.chkSave)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.tbxUserNameShare)
        Me.Controls.Add(Me.tbxPasswordShare)
        Me.Controls.Add(Me.lblUserNameShare)
        Me.Controls.Add(Me.btnAccountBrowsing)
        Me.Controls.Add(Me.lblPasswordShare)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VESessionAccount"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VESessionAccount"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbxUserNameShare As System.Windows.Forms.TextBox
    Friend WithEvents tbxPasswordShare As System.Windows.Forms.TextBox
    Friend WithEvents lblUserNameShare As System.Windows.Forms.Label
    Friend WithEvents btnAccountBrowsing As System.Windows.Forms.Button
    Friend WithEvents lblPasswordShare As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkSave As System.Windows.Forms.CheckBox
End Class
End Namespace
