Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VEBrowser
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.m_VirtualEnvironmentTreeView = New System.Windows.Forms.TreeView
		Me.SuspendLayout()
		'
		'm_VirtualEnvironmentTreeView
		'
		Me.m_VirtualEnvironmentTreeView.Dock = System.Windows.Forms.DockStyle.Fill
		Me.m_VirtualEnvironmentTreeView.HideSelection = False
		Me.m_VirtualEnvironmentTreeView.Location = New System.Drawing.Point(0, 0)
		Me.m_VirtualEnvironmentTreeView.Name = "m_VirtualEnvironmentTreeView"
		Me.m_VirtualEnvironmentTreeView.Size = New System.Drawing.Size(266, 297)
		Me.m_VirtualEnvironmentTreeView.TabIndex = 1
		'
		'VEBrowser
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.m_VirtualEnvironmentTreeView)
		Me.Name = "VEBrowser"
		Me.Size = New System.Drawing.Size(266, 297)
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents m_VirtualEnvironmentTreeView As System.Windows.Forms.TreeView

End Class
End Namespace
