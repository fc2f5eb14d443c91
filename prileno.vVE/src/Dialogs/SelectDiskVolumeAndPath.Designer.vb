Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectDiskVolumeAndPath
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.m_MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_FolderPathTreeView = New System.Windows.Forms.TreeView
        Me.m_HeaderLabel = New System.Windows.Forms.Label
        Me.m_ButtonTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_CancelButton = New System.Windows.Forms.Button
        Me.m_OkButton = New System.Windows.Forms.Button
        Me.m_MainTableLayoutPanel.SuspendLayout()
        Me.m_ButtonTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_MainTableLayoutPanel
        '
        Me.m_MainTableLayoutPanel.ColumnCount = 1
        Me.m_MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_FolderPathTreeView, 0, 1)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_HeaderLabel, 0, 0)
        Me.m_MainTableLayoutPanel.Controls.Add(Me.m_ButtonTableLayoutPanel, 0, 2)
        Me.m_MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_MainTableLayoutPanel.Name = "m_MainTableLayoutPanel"
        Me.m_MainTableLayoutPanel.RowCount = 3
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_MainTableLayoutPanel.Size = New System.Drawing.Size(516, 444)
        Me.m_MainTableLayoutPanel.TabIndex = 0
        '
        'm_FolderPathTreeView
        '
        Me.m_FolderPathTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_FolderPathTreeView.Location = New System.Drawing.Point(3, 22)
        Me.m_FolderPathTreeView.Name = "m_FolderPathTreeView"
        Me.m_FolderPathTreeView.Size = New System.Drawing.Size(510, 384)
        Me.m_FolderPathTreeView.TabIndex = 0
        '
        'm_HeaderLabel
        '
        Me.m_HeaderLabel.AutoSize = True
        Me.m_HeaderLabel.Location = New System.Drawing.Point(3, 0)
        Me.m_HeaderLabel.Name = "m_HeaderLabel"
        Me.m_HeaderLabel.Padding = New System.Windows.Forms.Padding(3)
        Me.m_HeaderLabel.Size = New System.Drawing.Size(90, 19)
        Me.m_HeaderLabel.TabIndex = 1
        Me.m_HeaderLabel.Text = "Browsing Server"
        '
        'm_ButtonTableLayoutPanel
        '
        Me.m_ButtonTableLayoutPanel.AutoSize = True
        Me.m_ButtonTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_ButtonTableLayoutPanel.ColumnCount = 3
        Me.m_ButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_ButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_ButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.m_ButtonTableLayoutPanel.Controls.Add(Me.m_CancelButton, 2, 0)
        Me.m_ButtonTableLayoutPanel.Controls.Add(Me.m_OkButton, 1, 0)
        Me.m_ButtonTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.m_ButtonTableLayoutPanel.Location = New System.Drawing.Point(3, 412)
        Me.m_ButtonTableLayoutPanel.Name = "m_ButtonTableLayoutPanel"
        Me.m_ButtonTableLayoutPanel.RowCount = 1
        Me.m_ButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_ButtonTableLayoutPanel.Size = New System.Drawing.Size(510, 29)
        Me.m_ButtonTableLayoutPanel.TabIndex = 2
        '
        'm_CancelButton
        '
        Me.m_CancelButton.AutoSize = True
        Me.m_CancelButton.Location = New System.Drawing.Point(432, 3)
        Me.m_CancelButton.Name = "m_CancelButton"
        Me.m_CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.m_CancelButton.TabIndex = 0
        Me.m_CancelButton.Text = "Cancel"
        Me.m_CancelButton.UseVisualStyleBackColor = True
        '
        'm_OkButton
        '
        Me.m_OkButton.AutoSize = True
        Me.m_OkButton.Location = New System.Drawing.Point(351, 3)
        Me.m_OkButton.Name = "m_OkButton"
        Me.m_OkButton.Size = New System.Drawing.Size(75, 23)
        Me.m_OkButton.TabIndex = 1
        Me.m_OkButton.Text = "OK"
        Me.m_OkButton.UseVisualStyleBackColor = True
        '
        'SelectDiskVolumeAndPath
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(516, 444)
        Me.Controls.Add(Me.m_MainTableLayoutPanel)
        Me.Name = "SelectDiskVolumeAndPath"
        Me.Text = "SelectDiskVolumeAndPath"
        Me.m_MainTableLayoutPanel.ResumeLayout(False)
        Me.m_MainTableLayoutPanel.PerformLayout()
        Me.m_ButtonTableLayoutPanel.ResumeLayout(False)
        Me.m_ButtonTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_FolderPathTreeView As System.Windows.Forms.TreeView
    Friend WithEvents m_HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents m_ButtonTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_CancelButton As System.Windows.Forms.Button
    Friend WithEvents m_OkButton As System.Windows.Forms.Button
End Class
End Namespace
