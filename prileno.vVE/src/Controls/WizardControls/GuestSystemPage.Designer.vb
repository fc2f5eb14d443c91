Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GuestSystemPage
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
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblGuestSystem = New System.Windows.Forms.Label
        Me.cboOSSystems = New System.Windows.Forms.ComboBox
        Me.cboVersions = New System.Windows.Forms.ComboBox
        Me.txtAlternateGuest = New System.Windows.Forms.TextBox
        Me.lblInfo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(8, 39)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(45, 13)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "Version:"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGuestSystem
        '
        Me.lblGuestSystem.AutoSize = True
        Me.lblGuestSystem.Location = New System.Drawing.Point(8, 11)
        Me.lblGuestSystem.Name = "lblGuestSystem"
        Me.lblGuestSystem.Size = New System.Drawing.Size(101, 13)
        Me.lblGuestSystem.TabIndex = 0
        Me.lblGuestSystem.Text = "&Gastbetriebssystem:"
        Me.lblGuestSystem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboOSSystems
        '
        Me.cboOSSystems.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOSSystems.FormattingEnabled = True
        Me.cboOSSystems.Location = New System.Drawing.Point(137, 8)
        Me.cboOSSystems.Name = "cboOSSystems"
        Me.cboOSSystems.Size = New System.Drawing.Size(300, 21)
        Me.cboOSSystems.TabIndex = 1
        '
        'cboVersions
        '
        Me.cboVersions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVersions.FormattingEnabled = True
        Me.cboVersions.Location = New System.Drawing.Point(137, 36)
        Me.cboVersions.Name = "cboVersions"
        Me.cboVersions.Size = New System.Drawing.Size(300, 21)
        Me.cboVersions.TabIndex = 3
        '
        'txtAlternateGuest
        '
        Me.txtAlternateGuest.Location = New System.Drawing.Point(137, 65)
        Me.txtAlternateGuest.Name = "txtAlternateGuest"
        Me.txtAlternateGuest.ReadOnly = True
        Me.txtAlternateGuest.Size = New System.Drawing.Size(300, 20)
        Me.txtAlternateGuest.TabIndex = 4
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(8, 93)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(22, 13)
        Me.lblInfo.TabIndex = 5
        Me.lblInfo.Text = "xxx"
        '
        'GuestSystemPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.txtAlternateGuest)
        Me.Controls.Add(Me.cboVersions)
        Me.Controls.Add(Me.cboOSSystems)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblGuestSystem)
        Me.Name = "GuestSystemPage"
        Me.Size = New System.Drawing.Size(445, 117)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblGuestSystem As System.Windows.Forms.Label
    Friend WithEvents cboOSSystems As System.Windows.Forms.ComboBox
    Friend WithEvents cboVersions As System.Windows.Forms.ComboBox
    Friend WithEvents txtAlternateGuest As System.Windows.Forms.TextBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label

End Class
End Namespace
