Namespace Controls.WizardControls
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class LocationPage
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
            Me.panFill = New System.Windows.Forms.Panel()
            Me.SuspendLayout()
            '
            'panFill
            '
            Me.panFill.AutoSize = True
            Me.panFill.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.panFill.Dock = System.Windows.Forms.DockStyle.Top
            Me.panFill.Location = New System.Drawing.Point(0, 0)
            Me.panFill.Name = "panFill"
            Me.panFill.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
            Me.panFill.Size = New System.Drawing.Size(150, 5)
            Me.panFill.TabIndex = 0
            '
            'LocationPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.AutoSize = True
            Me.Controls.Add(Me.panFill)
            Me.Name = "LocationPage"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents panFill As System.Windows.Forms.Panel

    End Class
End Namespace
