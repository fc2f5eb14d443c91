Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectRunAsAccount
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.m_MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_FilterTextBox = New System.Windows.Forms.TextBox
        Me.m_FilterClearButton = New System.Windows.Forms.Button
        Me.m_SelectAccountListView = New System.Windows.Forms.ListView
        Me.m_OKButton = New System.Windows.Forms.Button
        Me.m_CancelButton = New System.Windows.Forms.Button
        Me.m_MainTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_MainTableLayoutPanel
        '
        Me.m_MainTableLayoutPanel.ColumnCount = 4
        Me.m_MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_FilterTextBox, 0, 0)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_FilterClearButton, 3, 0)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_SelectAccountListView, 0, 1)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_OKButton, 1, 2)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_CancelButton, 2, 2)
        Me.m_MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_MainTableLayoutPanel.Name = "m_MainTableLayoutPanel"
        Me.m_MainTableLayoutPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.m_MainTableLayoutPanel.RowCount = 3
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_MainTableLayoutPanel.Size = New System.Drawing.Size(451, 317)
        Me.m_MainTableLayoutPanel.TabIndex = 0
        '
        'm_FilterTextBox
        '
        Me.m_MainTableLayoutPanel.SetColumnSpan(Me.m_FilterTextBox, 3)
        Me.m_FilterTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_FilterTextBox.Location = New System.Drawing.Point(6, 6)
        Me.m_FilterTextBox.Name = "m_FilterTextBox"
        Me.m_FilterTextBox.Size = New System.Drawing.Size(412, 20)
        Me.m_FilterTextBox.TabIndex = 0
        '
        'm_FilterClearButton
        '
        Me.m_FilterClearButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_FilterClearButton.AutoSize = True
        Me.m_FilterClearButton.Location = New System.Drawing.Point(424, 6)
        Me.m_FilterClearButton.Name = "m_FilterClearButton"
        Me.m_FilterClearButton.Size = New System.Drawing.Size(21, 21)
        Me.m_FilterClearButton.TabIndex = 1
        Me.m_FilterClearButton.UseVisualStyleBackColor = True
        '
        'm_SelectAccountListView
        '
        Me.m_MainTableLayoutPanel.SetColumnSpan(Me.m_SelectAccountListView, 4)
        Me.m_SelectAccountListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_SelectAccountListView.FullRowSelect = True
        Me.m_SelectAccountListView.HideSelection = False
        Me.m_SelectAccountListView.Location = New System.Drawing.Point(6, 33)
        Me.m_SelectAccountListView.Name = "m_SelectAccountListView"
        Me.m_SelectAccountListView.Size = New System.Drawing.Size(439, 249)
        Me.m_SelectAccountListView.TabIndex = 2
        Me.m_SelectAccountListView.UseCompatibleStateImageBehavior = False
        '
        'm_OKButton
        '
        Me.m_OKButton.AutoSize = True
        Me.m_OKButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.m_OKButton.Location = New System.Drawing.Point(289, 288)
        Me.m_OKButton.Name = "m_OKButton"
        Me.m_OKButton.Size = New System.Drawing.Size(75, 23)
        Me.m_OKButton.TabIndex = 3
        Me.m_OKButton.Text = "OK"
        Me.m_OKButton.UseVisualStyleBackColor = True
        '
        'm_CancelButton
        '
        Me.m_CancelButton.AutoSize = True
        Me.m_MainTableLayoutPanel.SetColumnSpan(Me.m_CancelButton, 2)
        Me.m_CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.m_CancelButton.Location = New System.Drawing.Point(370, 288)
        Me.m_CancelButton.Name = "m_CancelButton"
        Me.m_CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.m_CancelButton.TabIndex = 4
        Me.m_CancelButton.Text = "Cancel"
        Me.m_CancelButton.UseVisualStyleBackColor = True
        '
        'SelectRunAsAccount
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 317)
        Me.Controls.Add(Me.m_MainTableLayoutPanel)
        Me.Name = "SelectRunAsAccount"
        Me.Text = "SelectRunAsAccount"
        Me.m_MainTableLayoutPanel.ResumeLayout(False)
        Me.m_MainTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_FilterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_FilterClearButton As System.Windows.Forms.Button
    Friend WithEvents m_SelectAccountListView As System.Windows.Forms.ListView
    Friend WithEvents m_OKButton As System.Windows.Forms.Button
    Friend WithEvents m_CancelButton As System.Windows.Forms.Button
End Class
End Namespace
