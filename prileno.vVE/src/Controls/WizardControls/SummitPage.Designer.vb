Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SummitPage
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
        Me.lblSummitInfo = New System.Windows.Forms.Label()
        Me.panFill = New System.Windows.Forms.Panel()
        Me.panBottom = New System.Windows.Forms.Panel()
        Me.lblGuestInfo = New System.Windows.Forms.Label()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.panBottom.SuspendLayout()
        Me.panTop.SuspendLayout()
        Me.SuspendLayout
        '
        'lblSummitInfo
        '
        Me.lblSummitInfo.AutoSize = true
        Me.lblSummitInfo.Location = New System.Drawing.Point(8, 8)
        Me.lblSummitInfo.Name = "lblSummitInfo"
        Me.lblSummitInfo.Size = New System.Drawing.Size(39, 13)
        Me.lblSummitInfo.TabIndex = 0
        Me.lblSummitInfo.Text = "Label1"
        Me.lblSummitInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panFill
        '
        Me.panFill.AutoSize = true
        Me.panFill.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panFill.Location = New System.Drawing.Point(0, 31)
        Me.panFill.Name = "panFill"
        Me.panFill.Padding = New System.Windows.Forms.Padding(8, 0, 8, 8)
        Me.panFill.Size = New System.Drawing.Size(406, 275)
        Me.panFill.TabIndex = 1
        '
        'panBottom
        '
        Me.panBottom.Controls.Add(Me.lblGuestInfo)
        Me.panBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panBottom.Location = New System.Drawing.Point(0, 306)
        Me.panBottom.Name = "panBottom"
        Me.panBottom.Padding = New System.Windows.Forms.Padding(8, 0, 8, 8)
        Me.panBottom.Size = New System.Drawing.Size(406, 40)
        Me.panBottom.TabIndex = 2
        '
        'lblGuestInfo
        '
        Me.lblGuestInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblGuestInfo.Location = New System.Drawing.Point(8, 0)
        Me.lblGuestInfo.Name = "lblGuestInfo"
        Me.lblGuestInfo.Size = New System.Drawing.Size(390, 32)
        Me.lblGuestInfo.TabIndex = 0
        Me.lblGuestInfo.Text = "Label1"
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.lblSummitInfo)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(406, 31)
        Me.panTop.TabIndex = 0
        '
        'SummitPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panFill)
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.panBottom)
        Me.Name = "SummitPage"
        Me.Size = New System.Drawing.Size(406, 346)
        Me.panBottom.ResumeLayout(false)
        Me.panTop.ResumeLayout(false)
        Me.panTop.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents lblSummitInfo As System.Windows.Forms.Label
    Friend WithEvents panFill As System.Windows.Forms.Panel
    Friend WithEvents panBottom As System.Windows.Forms.Panel
    Friend WithEvents lblGuestInfo As System.Windows.Forms.Label
    Friend WithEvents panTop As System.Windows.Forms.Panel

End Class
End Namespace
