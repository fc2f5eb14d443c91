Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CDRomFloppyPage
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
        Me.lblCDRom = New System.Windows.Forms.Label
        Me.chkFloppy = New System.Windows.Forms.CheckBox
        Me.cboTypes = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'lblCDRom
        '
        Me.lblCDRom.AutoSize = True
        Me.lblCDRom.Location = New System.Drawing.Point(8, 11)
        Me.lblCDRom.Name = "lblCDRom"
        Me.lblCDRom.Size = New System.Drawing.Size(47, 13)
        Me.lblCDRom.TabIndex = 0
        Me.lblCDRom.Text = "CDRom:"
        Me.lblCDRom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkFloppy
        '
        Me.chkFloppy.AutoSize = True
        Me.chkFloppy.Location = New System.Drawing.Point(8, 37)
        Me.chkFloppy.Name = "chkFloppy"
        Me.chkFloppy.Size = New System.Drawing.Size(91, 17)
        Me.chkFloppy.TabIndex = 2
        Me.chkFloppy.Text = "Attach Floppy"
        Me.chkFloppy.UseVisualStyleBackColor = True
        '
        'cboTypes
        '
        Me.cboTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTypes.FormattingEnabled = True
        Me.cboTypes.Location = New System.Drawing.Point(120, 8)
        Me.cboTypes.Name = "cboTypes"
        Me.cboTypes.Size = New System.Drawing.Size(150, 21)
        Me.cboTypes.TabIndex = 1
        '
        'CDRomFloppyPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboTypes)
        Me.Controls.Add(Me.chkFloppy)
        Me.Controls.Add(Me.lblCDRom)
        Me.Name = "CDRomFloppyPage"
        Me.Size = New System.Drawing.Size(284, 64)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCDRom As System.Windows.Forms.Label
    Friend WithEvents chkFloppy As System.Windows.Forms.CheckBox
    Friend WithEvents cboTypes As System.Windows.Forms.ComboBox

End Class
End Namespace
