Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EnvironmentVMs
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
        Me.cboEnvironments = New System.Windows.Forms.ComboBox
        Me.lblEnvironment = New System.Windows.Forms.Label
        Me.lblVMsTemplates = New System.Windows.Forms.Label
        Me.btnSelectVM = New System.Windows.Forms.Button
        Me.txtVMTemplate = New System.Windows.Forms.TextBox
        Me.picEnvironment = New System.Windows.Forms.PictureBox
        Me.picVMTemplate = New System.Windows.Forms.PictureBox
        CType(Me.picEnvironment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picVMTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboEnvironments
        '
        Me.cboEnvironments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEnvironments.ItemHeight = 13
        Me.cboEnvironments.Location = New System.Drawing.Point(181, 0)
        Me.cboEnvironments.Name = "cboEnvironments"
        Me.cboEnvironments.Size = New System.Drawing.Size(289, 21)
        Me.cboEnvironments.TabIndex = 1
        '
        'lblEnvironment
        '
        Me.lblEnvironment.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEnvironment.Location = New System.Drawing.Point(8, -2)
        Me.lblEnvironment.Name = "lblEnvironment"
        Me.lblEnvironment.Size = New System.Drawing.Size(172, 23)
        Me.lblEnvironment.TabIndex = 0
        Me.lblEnvironment.Text = "Environment"
        Me.lblEnvironment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVMsTemplates
        '
        Me.lblVMsTemplates.BackColor = System.Drawing.Color.Transparent
        Me.lblVMsTemplates.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVMsTemplates.Location = New System.Drawing.Point(8, 27)
        Me.lblVMsTemplates.Name = "lblVMsTemplates"
        Me.lblVMsTemplates.Size = New System.Drawing.Size(172, 23)
        Me.lblVMsTemplates.TabIndex = 2
        Me.lblVMsTemplates.Text = "VMs/Templates"
        Me.lblVMsTemplates.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectVM
        '
        Me.btnSelectVM.Location = New System.Drawing.Point(445, 27)
        Me.btnSelectVM.Name = "btnSelectVM"
        Me.btnSelectVM.Size = New System.Drawing.Size(25, 23)
        Me.btnSelectVM.TabIndex = 4
        Me.btnSelectVM.Text = "..."
        Me.btnSelectVM.UseVisualStyleBackColor = True
        '
        'txtVMTemplate
        '
        Me.txtVMTemplate.Location = New System.Drawing.Point(181, 29)
        Me.txtVMTemplate.Name = "txtVMTemplate"
        Me.txtVMTemplate.ReadOnly = True
        Me.txtVMTemplate.Size = New System.Drawing.Size(257, 20)
        Me.txtVMTemplate.TabIndex = 3
        '
        'picEnvironment
        '
        Me.picEnvironment.Location = New System.Drawing.Point(157, -1)
        Me.picEnvironment.Name = "picEnvironment"
        Me.picEnvironment.Size = New System.Drawing.Size(24, 24)
        Me.picEnvironment.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picEnvironment.TabIndex = 5
        Me.picEnvironment.TabStop = False
        Me.picEnvironment.Visible = False
        '
        'picVMTemplate
        '
        Me.picVMTemplate.Location = New System.Drawing.Point(157, 26)
        Me.picVMTemplate.Name = "picVMTemplate"
        Me.picVMTemplate.Size = New System.Drawing.Size(24, 24)
        Me.picVMTemplate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picVMTemplate.TabIndex = 6
        Me.picVMTemplate.TabStop = False
        Me.picVMTemplate.Visible = False
        '
        'EnvironmentVMs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.picVMTemplate)
        Me.Controls.Add(Me.picEnvironment)
        Me.Controls.Add(Me.txtVMTemplate)
        Me.Controls.Add(Me.btnSelectVM)
        Me.Controls.Add(Me.cboEnvironments)
        Me.Controls.Add(Me.lblEnvironment)
        Me.Controls.Add(Me.lblVMsTemplates)
        Me.Name = "EnvironmentVMs"
        Me.Size = New System.Drawing.Size(471, 49)
        CType(Me.picEnvironment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picVMTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cboEnvironments As System.Windows.Forms.ComboBox
    Friend WithEvents lblEnvironment As System.Windows.Forms.Label
    Friend WithEvents lblVMsTemplates As System.Windows.Forms.Label
    Friend WithEvents btnSelectVM As System.Windows.Forms.Button
    Friend WithEvents txtVMTemplate As System.Windows.Forms.TextBox
    Friend WithEvents picEnvironment As System.Windows.Forms.PictureBox
    Friend WithEvents picVMTemplate As System.Windows.Forms.PictureBox

End Class
End Namespace
