Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsPage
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
        Me.grbVQA = New System.Windows.Forms.GroupBox
        Me.panFill = New System.Windows.Forms.Panel
        Me.cboServiceRouters = New System.Windows.Forms.ComboBox
        Me.lblRouter = New System.Windows.Forms.Label
        Me.chkConvertToTemplate = New System.Windows.Forms.CheckBox
        Me.chkPowerOn = New System.Windows.Forms.CheckBox
        Me.panInfo = New System.Windows.Forms.Panel
        Me.lblInfoMessage = New System.Windows.Forms.Label
        Me.panTop = New System.Windows.Forms.Panel
        Me.lblTemplateName = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.chkSaveAsTemplate = New System.Windows.Forms.CheckBox
        Me.grbVQA.SuspendLayout()
        Me.panFill.SuspendLayout()
        Me.panInfo.SuspendLayout()
        Me.panTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbVQA
        '
        Me.grbVQA.Controls.Add(Me.panFill)
        Me.grbVQA.Controls.Add(Me.panInfo)
        Me.grbVQA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grbVQA.Location = New System.Drawing.Point(8, 61)
        Me.grbVQA.Name = "grbVQA"
        Me.grbVQA.Size = New System.Drawing.Size(473, 154)
        Me.grbVQA.TabIndex = 1
        Me.grbVQA.TabStop = False
        Me.grbVQA.Text = "GroupBox1"
        '
        'panFill
        '
        Me.panFill.Controls.Add(Me.cboServiceRouters)
        Me.panFill.Controls.Add(Me.lblRouter)
        Me.panFill.Controls.Add(Me.chkConvertToTemplate)
        Me.panFill.Controls.Add(Me.chkPowerOn)
        Me.panFill.Dock = System.Windows.Forms.DockStyle.Top
        Me.panFill.Location = New System.Drawing.Point(3, 37)
        Me.panFill.Name = "panFill"
        Me.panFill.Padding = New System.Windows.Forms.Padding(8)
        Me.panFill.Size = New System.Drawing.Size(467, 106)
        Me.panFill.TabIndex = 0
        '
        'cboServiceRouters
        '
        Me.cboServiceRouters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServiceRouters.Enabled = False
        Me.cboServiceRouters.ItemHeight = 13
        Me.cboServiceRouters.Location = New System.Drawing.Point(145, 8)
        Me.cboServiceRouters.Name = "cboServiceRouters"
        Me.cboServiceRouters.Size = New System.Drawing.Size(243, 21)
        Me.cboServiceRouters.TabIndex = 1
        '
        'lblRouter
        '
        Me.lblRouter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRouter.Location = New System.Drawing.Point(8, 6)
        Me.lblRouter.Name = "lblRouter"
        Me.lblRouter.Size = New System.Drawing.Size(131, 23)
        Me.lblRouter.TabIndex = 0
        Me.lblRouter.Text = "&Queue Manager Server:"
        Me.lblRouter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkConvertToTemplate
        '
        Me.chkConvertToTemplate.AutoSize = True
        Me.chkConvertToTemplate.Enabled = False
        Me.chkConvertToTemplate.Location = New System.Drawing.Point(8, 37)
        Me.chkConvertToTemplate.Name = "chkConvertToTemplate"
        Me.chkConvertToTemplate.Size = New System.Drawing.Size(120, 17)
        Me.chkConvertToTemplate.TabIndex = 2
        Me.chkConvertToTemplate.Text = "ConvertToTemplate"
        Me.chkConvertToTemplate.UseVisualStyleBackColor = True
        '
        'chkPowerOn
        '
        Me.chkPowerOn.AutoSize = True
        Me.chkPowerOn.Enabled = False
        Me.chkPowerOn.Location = New System.Drawing.Point(8, 62)
        Me.chkPowerOn.Name = "chkPowerOn"
        Me.chkPowerOn.Size = New System.Drawing.Size(70, 17)
        Me.chkPowerOn.TabIndex = 3
        Me.chkPowerOn.Text = "PowerOn"
        Me.chkPowerOn.UseVisualStyleBackColor = True
        '
        'panInfo
        '
        Me.panInfo.AutoSize = True
        Me.panInfo.Controls.Add(Me.lblInfoMessage)
        Me.panInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.panInfo.Location = New System.Drawing.Point(3, 16)
        Me.panInfo.Name = "panInfo"
        Me.panInfo.Padding = New System.Windows.Forms.Padding(8, 8, 8, 0)
        Me.panInfo.Size = New System.Drawing.Size(467, 21)
        Me.panInfo.TabIndex = 1
        '
        'lblInfoMessage
        '
        Me.lblInfoMessage.AutoSize = True
        Me.lblInfoMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInfoMessage.Location = New System.Drawing.Point(8, 8)
        Me.lblInfoMessage.Name = "lblInfoMessage"
        Me.lblInfoMessage.Size = New System.Drawing.Size(39, 13)
        Me.lblInfoMessage.TabIndex = 0
        Me.lblInfoMessage.Text = "Label1"
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.lblTemplateName)
        Me.panTop.Controls.Add(Me.txtName)
        Me.panTop.Controls.Add(Me.chkSaveAsTemplate)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(8, 8)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(473, 53)
        Me.panTop.TabIndex = 0
        '
        'lblTemplateName
        '
        Me.lblTemplateName.AutoSize = True
        Me.lblTemplateName.Location = New System.Drawing.Point(0, 28)
        Me.lblTemplateName.Name = "lblTemplateName"
        Me.lblTemplateName.Size = New System.Drawing.Size(78, 13)
        Me.lblTemplateName.TabIndex = 2
        Me.lblTemplateName.Text = "Vorlagenname:"
        Me.lblTemplateName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(148, 25)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(243, 20)
        Me.txtName.TabIndex = 0
        '
        'chkSaveAsTemplate
        '
        Me.chkSaveAsTemplate.AutoSize = True
        Me.chkSaveAsTemplate.Location = New System.Drawing.Point(0, 0)
        Me.chkSaveAsTemplate.Name = "chkSaveAsTemplate"
        Me.chkSaveAsTemplate.Size = New System.Drawing.Size(81, 17)
        Me.chkSaveAsTemplate.TabIndex = 1
        Me.chkSaveAsTemplate.Text = "CheckBox1"
        Me.chkSaveAsTemplate.UseVisualStyleBackColor = True
        '
        'OptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grbVQA)
        Me.Controls.Add(Me.panTop)
        Me.Name = "OptionsPage"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Size = New System.Drawing.Size(489, 223)
        Me.grbVQA.ResumeLayout(False)
        Me.grbVQA.PerformLayout()
        Me.panFill.ResumeLayout(False)
        Me.panFill.PerformLayout()
        Me.panInfo.ResumeLayout(False)
        Me.panInfo.PerformLayout()
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbVQA As System.Windows.Forms.GroupBox
    Friend WithEvents panFill As System.Windows.Forms.Panel
    Friend WithEvents chkConvertToTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents chkPowerOn As System.Windows.Forms.CheckBox
    Friend WithEvents panInfo As System.Windows.Forms.Panel
    Friend WithEvents lblInfoMessage As System.Windows.Forms.Label
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents lblTemplateName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents chkSaveAsTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents cboServiceRouters As System.Windows.Forms.ComboBox
    Friend WithEvents lblRouter As System.Windows.Forms.Label
End Class
End Namespace
