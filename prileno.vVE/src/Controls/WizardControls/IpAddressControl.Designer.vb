Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IpAddressControl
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
		Me.m_AddressBytesTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
		Me.m_FirstAddressByteTextBox = New System.Windows.Forms.TextBox
		Me.m_SecondAddressByteTextBox = New System.Windows.Forms.TextBox
		Me.m_ThirdAddressByteTextBox = New System.Windows.Forms.TextBox
		Me.m_FourthAddressByteTextBox = New System.Windows.Forms.TextBox
		Me.m_FirstDotLabel = New System.Windows.Forms.Label
		Me.m_SecondDotLabel = New System.Windows.Forms.Label
		Me.m_ThirdDotLabel = New System.Windows.Forms.Label
		Me.m_AddressBytesTableLayoutPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'm_AddressBytesTableLayoutPanel
		'
		Me.m_AddressBytesTableLayoutPanel.AutoSize = True
		Me.m_AddressBytesTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.m_AddressBytesTableLayoutPanel.BackColor = System.Drawing.Color.Transparent
		Me.m_AddressBytesTableLayoutPanel.ColumnCount = 7
		Me.m_AddressBytesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.m_AddressBytesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.m_AddressBytesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.m_AddressBytesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.m_AddressBytesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.m_AddressBytesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.m_AddressBytesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.m_AddressBytesTableLayoutPanel.Controls.Add(Me.m_FirstAddressByteTextBox, 0, 0)
		Me.m_AddressBytesTableLayoutPanel.Controls.Add(Me.m_SecondAddressByteTextBox, 2, 0)
		Me.m_AddressBytesTableLayoutPanel.Controls.Add(Me.m_ThirdAddressByteTextBox, 4, 0)
		Me.m_AddressBytesTableLayoutPanel.Controls.Add(Me.m_FourthAddressByteTextBox, 6, 0)
		Me.m_AddressBytesTableLayoutPanel.Controls.Add(Me.m_FirstDotLabel, 1, 0)
		Me.m_AddressBytesTableLayoutPanel.Controls.Add(Me.m_SecondDotLabel, 3, 0)
		Me.m_AddressBytesTableLayoutPanel.Controls.Add(Me.m_ThirdDotLabel, 5, 0)
		Me.m_AddressBytesTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
		Me.m_AddressBytesTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
		Me.m_AddressBytesTableLayoutPanel.Name = "m_AddressBytesTableLayoutPanel"
		Me.m_AddressBytesTableLayoutPanel.RowCount = 1
		Me.m_AddressBytesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
		Me.m_AddressBytesTableLayoutPanel.Size = New System.Drawing.Size(179, 13)
		Me.m_AddressBytesTableLayoutPanel.TabIndex = 14
		'
		'm_FirstAddressByteTextBox
		'
		Me.m_FirstAddressByteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_FirstAddressByteTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.m_FirstAddressByteTextBox.Location = New System.Drawing.Point(0, 0)
		Me.m_FirstAddressByteTextBox.Margin = New System.Windows.Forms.Padding(0)
		Me.m_FirstAddressByteTextBox.MaxLength = 3
		Me.m_FirstAddressByteTextBox.Name = "m_FirstAddressByteTextBox"
		Me.m_FirstAddressByteTextBox.Size = New System.Drawing.Size(38, 13)
		Me.m_FirstAddressByteTextBox.TabIndex = 0
		Me.m_FirstAddressByteTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'm_SecondAddressByteTextBox
		'
		Me.m_SecondAddressByteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_SecondAddressByteTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.m_SecondAddressByteTextBox.Location = New System.Drawing.Point(48, 0)
		Me.m_SecondAddressByteTextBox.Margin = New System.Windows.Forms.Padding(0)
		Me.m_SecondAddressByteTextBox.MaxLength = 3
		Me.m_SecondAddressByteTextBox.Name = "m_SecondAddressByteTextBox"
		Me.m_SecondAddressByteTextBox.Size = New System.Drawing.Size(37, 13)
		Me.m_SecondAddressByteTextBox.TabIndex = 1
		Me.m_SecondAddressByteTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'm_ThirdAddressByteTextBox
		'
		Me.m_ThirdAddressByteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_ThirdAddressByteTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.m_ThirdAddressByteTextBox.Location = New System.Drawing.Point(95, 0)
		Me.m_ThirdAddressByteTextBox.Margin = New System.Windows.Forms.Padding(0)
		Me.m_ThirdAddressByteTextBox.MaxLength = 3
		Me.m_ThirdAddressByteTextBox.Name = "m_ThirdAddressByteTextBox"
		Me.m_ThirdAddressByteTextBox.Size = New System.Drawing.Size(37, 13)
		Me.m_ThirdAddressByteTextBox.TabIndex = 2
		Me.m_ThirdAddressByteTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'm_FourthAddressByteTextBox
		'
		Me.m_FourthAddressByteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_FourthAddressByteTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.m_FourthAddressByteTextBox.Location = New System.Drawing.Point(142, 0)
		Me.m_FourthAddressByteTextBox.Margin = New System.Windows.Forms.Padding(0)
		Me.m_FourthAddressByteTextBox.MaxLength = 3
		Me.m_FourthAddressByteTextBox.Name = "m_FourthAddressByteTextBox"
		Me.m_FourthAddressByteTextBox.Size = New System.Drawing.Size(37, 13)
		Me.m_FourthAddressByteTextBox.TabIndex = 3
		Me.m_FourthAddressByteTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'm_FirstDotLabel
		'
		Me.m_FirstDotLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_FirstDotLabel.AutoSize = True
		Me.m_FirstDotLabel.BackColor = System.Drawing.Color.Transparent
		Me.m_FirstDotLabel.Location = New System.Drawing.Point(38, 0)
		Me.m_FirstDotLabel.Margin = New System.Windows.Forms.Padding(0)
		Me.m_FirstDotLabel.Name = "m_FirstDotLabel"
		Me.m_FirstDotLabel.Size = New System.Drawing.Size(10, 13)
		Me.m_FirstDotLabel.TabIndex = 4
		Me.m_FirstDotLabel.Text = "."
		Me.m_FirstDotLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'm_SecondDotLabel
		'
		Me.m_SecondDotLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_SecondDotLabel.AutoSize = True
		Me.m_SecondDotLabel.BackColor = System.Drawing.Color.Transparent
		Me.m_SecondDotLabel.Location = New System.Drawing.Point(85, 0)
		Me.m_SecondDotLabel.Margin = New System.Windows.Forms.Padding(0)
		Me.m_SecondDotLabel.Name = "m_SecondDotLabel"
		Me.m_SecondDotLabel.Size = New System.Drawing.Size(10, 13)
		Me.m_SecondDotLabel.TabIndex = 5
		Me.m_SecondDotLabel.Text = "."
		Me.m_SecondDotLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'm_ThirdDotLabel
		'
		Me.m_ThirdDotLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_ThirdDotLabel.AutoSize = True
		Me.m_ThirdDotLabel.BackColor = System.Drawing.Color.Transparent
		Me.m_ThirdDotLabel.Location = New System.Drawing.Point(132, 0)
		Me.m_ThirdDotLabel.Margin = New System.Windows.Forms.Padding(0)
		Me.m_ThirdDotLabel.Name = "m_ThirdDotLabel"
		Me.m_ThirdDotLabel.Size = New System.Drawing.Size(10, 13)
		Me.m_ThirdDotLabel.TabIndex = 6
		Me.m_ThirdDotLabel.Text = "."
		Me.m_ThirdDotLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'IpAddressControl
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Controls.Add(Me.m_AddressBytesTableLayoutPanel)
		Me.Name = "IpAddressControl"
		Me.Size = New System.Drawing.Size(179, 13)
		Me.m_AddressBytesTableLayoutPanel.ResumeLayout(False)
		Me.m_AddressBytesTableLayoutPanel.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents m_AddressBytesTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents m_FirstAddressByteTextBox As System.Windows.Forms.TextBox
	Friend WithEvents m_SecondAddressByteTextBox As System.Windows.Forms.TextBox
	Friend WithEvents m_ThirdAddressByteTextBox As System.Windows.Forms.TextBox
	Friend WithEvents m_FourthAddressByteTextBox As System.Windows.Forms.TextBox
	Friend WithEvents m_FirstDotLabel As System.Windows.Forms.Label
	Friend WithEvents m_SecondDotLabel As System.Windows.Forms.Label
	Friend WithEvents m_ThirdDotLabel As System.Windows.Forms.Label

End Class
End Namespace
