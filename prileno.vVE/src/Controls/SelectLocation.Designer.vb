Namespace Controls
Partial Class SelectLocation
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.grbSource = New System.Windows.Forms.GroupBox
        Me.panSource = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.grbTarget = New System.Windows.Forms.GroupBox
        Me.panTarget = New System.Windows.Forms.Panel
        Me.grbOptions = New System.Windows.Forms.GroupBox
        Me.panOptions = New System.Windows.Forms.Panel
        Me.panSeparator = New System.Windows.Forms.Panel
        Me.grbSource.SuspendLayout()
        Me.grbTarget.SuspendLayout()
        Me.grbOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbSource
        '
        Me.grbSource.AutoSize = True
        Me.grbSource.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grbSource.Controls.Add(Me.panSource)
        Me.grbSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbSource.Location = New System.Drawing.Point(0, 0)
        Me.grbSource.Name = "grbSource"
        Me.grbSource.Size = New System.Drawing.Size(600, 19)
        Me.grbSource.TabIndex = 1
        Me.grbSource.TabStop = False
        Me.grbSource.Text = "Source"
        '
        'panSource
        '
        Me.panSource.AutoSize = True
        Me.panSource.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panSource.Location = New System.Drawing.Point(3, 16)
        Me.panSource.Name = "panSource"
        Me.panSource.Size = New System.Drawing.Size(594, 0)
        Me.panSource.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(600, 8)
        Me.Panel1.TabIndex = 2
        '
        'grbTarget
        '
        Me.grbTarget.AutoSize = True
        Me.grbTarget.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grbTarget.Controls.Add(Me.panTarget)
        Me.grbTarget.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbTarget.Location = New System.Drawing.Point(0, 27)
        Me.grbTarget.Name = "grbTarget"
        Me.grbTarget.Size = New System.Drawing.Size(600, 19)
        Me.grbTarget.TabIndex = 3
        Me.grbTarget.TabStop = False
        Me.grbTarget.Text = "Target"
        '
        'panTarget
        '
        Me.panTarget.AutoSize = True
        Me.panTarget.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panTarget.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTarget.Location = New System.Drawing.Point(3, 16)
        Me.panTarget.Name = "panTarget"
        Me.panTarget.Size = New System.Drawing.Size(594, 0)
        Me.panTarget.TabIndex = 0
        '
        'grbOptions
        '
        Me.grbOptions.AutoSize = True
        Me.grbOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grbOptions.Controls.Add(Me.panOptions)
        Me.grbOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbOptions.Location = New System.Drawing.Point(0, 54)
        Me.grbOptions.Name = "grbOptions"
        Me.grbOptions.Size = New System.Drawing.Size(600, 35)
        Me.grbOptions.TabIndex = 40
        Me.grbOptions.TabStop = False
        Me.grbOptions.Text = "GroupBox1"
        '
        'panOptions
        '
        Me.panOptions.AutoSize = True
        Me.panOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panOptions.Location = New System.Drawing.Point(3, 16)
        Me.panOptions.Name = "panOptions"
        Me.panOptions.Padding = New System.Windows.Forms.Padding(8)
        Me.panOptions.Size = New System.Drawing.Size(594, 16)
        Me.panOptions.TabIndex = 0
        '
        'panSeparator
        '
        Me.panSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSeparator.Location = New System.Drawing.Point(0, 46)
        Me.panSeparator.Name = "panSeparator"
        Me.panSeparator.Size = New System.Drawing.Size(600, 8)
        Me.panSeparator.TabIndex = 39
        '
        'TemplateUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.grbOptions)
        Me.Controls.Add(Me.panSeparator)
        Me.Controls.Add(Me.grbTarget)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.grbSource)
        Me.MinimumSize = New System.Drawing.Size(600, 150)
        Me.Name = "TemplateUI"
        Me.Size = New System.Drawing.Size(600, 150)
        Me.grbSource.ResumeLayout(False)
        Me.grbSource.PerformLayout()
        Me.grbTarget.ResumeLayout(False)
        Me.grbTarget.PerformLayout()
        Me.grbOptions.ResumeLayout(False)
        Me.grbOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grbSource As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grbTarget As System.Windows.Forms.GroupBox
    Friend WithEvents panTarget As System.Windows.Forms.Panel
    Friend WithEvents panSource As System.Windows.Forms.Panel
    Friend WithEvents grbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents panOptions As System.Windows.Forms.Panel
    Friend WithEvents panSeparator As System.Windows.Forms.Panel

End Class
End Namespace
