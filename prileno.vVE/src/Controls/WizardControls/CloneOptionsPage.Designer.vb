Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CloneOptionsPage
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
        Me.m_CloneOptionsPanel = New System.Windows.Forms.Panel()
        Me.m_CustomizationInfoTextBox = New System.Windows.Forms.TextBox()
        Me.m_CustomizeGuestOSCheckBox = New System.Windows.Forms.CheckBox()
        Me.m_SelectGuestCustomizationLabel = New System.Windows.Forms.Label()
        Me.m_CreateOptions = New CreateOptions()
        Me.m_CloneOptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_CloneOptionsPanel
        '
        Me.m_CloneOptionsPanel.Controls.Add(Me.m_CustomizationInfoTextBox)
        Me.m_CloneOptionsPanel.Controls.Add(Me.m_CustomizeGuestOSCheckBox)
        Me.m_CloneOptionsPanel.Controls.Add(Me.m_SelectGuestCustomizationLabel)
        Me.m_CloneOptionsPanel.Controls.Add(Me.m_CreateOptions)
        Me.m_CloneOptionsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_CloneOptionsPanel.Location = New System.Drawing.Point(8, 8)
        Me.m_CloneOptionsPanel.Name = "m_CloneOptionsPanel"
        Me.m_CloneOptionsPanel.Size = New System.Drawing.Size(549, 239)
        Me.m_CloneOptionsPanel.TabIndex = 0
        '
        'm_CustomizationInfoTextBox
        '
        Me.m_CustomizationInfoTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.m_CustomizationInfoTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.m_CustomizationInfoTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_CustomizationInfoTextBox.Location = New System.Drawing.Point(0, 63)
        Me.m_CustomizationInfoTextBox.Multiline = True
        Me.m_CustomizationInfoTextBox.Name = "m_CustomizationInfoTextBox"
        Me.m_CustomizationInfoTextBox.ReadOnly = True
        Me.m_CustomizationInfoTextBox.Size = New System.Drawing.Size(549, 115)
        Me.m_CustomizationInfoTextBox.TabIndex = 4
        Me.m_CustomizationInfoTextBox.TabStop = False
        Me.m_CustomizationInfoTextBox.Text = "SCVMM does not support the customization of the Guest Operating System, when clon" & _
            "ing directly from a Virtual Machine."
        '
        'm_CustomizeGuestOSCheckBox
        '
        Me.m_CustomizeGuestOSCheckBox.AutoSize = True
        Me.m_CustomizeGuestOSCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_CustomizeGuestOSCheckBox.Location = New System.Drawing.Point(0, 46)
        Me.m_CustomizeGuestOSCheckBox.Name = "m_CustomizeGuestOSCheckBox"
        Me.m_CustomizeGuestOSCheckBox.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.m_CustomizeGuestOSCheckBox.Size = New System.Drawing.Size(549, 17)
        Me.m_CustomizeGuestOSCheckBox.TabIndex = 2
        Me.m_CustomizeGuestOSCheckBox.Text = "Customize the guest operating system"
        Me.m_CustomizeGuestOSCheckBox.UseVisualStyleBackColor = True
        '
        'm_SelectGuestCustomizationLabel
        '
        Me.m_SelectGuestCustomizationLabel.AutoSize = True
        Me.m_SelectGuestCustomizationLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_SelectGuestCustomizationLabel.Location = New System.Drawing.Point(0, 27)
        Me.m_SelectGuestCustomizationLabel.Name = "m_SelectGuestCustomizationLabel"
        Me.m_SelectGuestCustomizationLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.m_SelectGuestCustomizationLabel.Size = New System.Drawing.Size(406, 19)
        Me.m_SelectGuestCustomizationLabel.TabIndex = 1
        Me.m_SelectGuestCustomizationLabel.Text = "Select this option to customize the guest operating system of the new virtual mach" & _
            "ine"
        Me.m_SelectGuestCustomizationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_CreateOptions
        '
        Me.m_CreateOptions.AutoSize = True
        Me.m_CreateOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_CreateOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_CreateOptions.Location = New System.Drawing.Point(0, 0)
        Me.m_CreateOptions.MinimumSize = New System.Drawing.Size(391, 0)
        Me.m_CreateOptions.Name = "m_CreateOptions"
        Me.m_CreateOptions.Padding = New System.Windows.Forms.Padding(3, 0, 0, 10)
        Me.m_CreateOptions.Size = New System.Drawing.Size(549, 27)
        Me.m_CreateOptions.TabIndex = 0
        '
        'CloneOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_CloneOptionsPanel)
        Me.Name = "CloneOptionsPage"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Size = New System.Drawing.Size(565, 255)
        Me.m_CloneOptionsPanel.ResumeLayout(False)
        Me.m_CloneOptionsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_CloneOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents m_CustomizeGuestOSCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents m_SelectGuestCustomizationLabel As System.Windows.Forms.Label
    Friend WithEvents m_CreateOptions As CreateOptions
    Friend WithEvents m_CustomizationInfoTextBox As System.Windows.Forms.TextBox

End Class
End Namespace
