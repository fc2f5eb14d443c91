Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectStorageAndDatastore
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
        Me.m_FormTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.m_SelectStorageLabel = New System.Windows.Forms.Label
        Me.m_SelectDatastoreLabel = New System.Windows.Forms.Label
        Me.m_SelectStorageListView = New System.Windows.Forms.ListView
        Me.m_ButtonFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel
        Me.m_CancelButton = New System.Windows.Forms.Button
        Me.m_OkButton = New System.Windows.Forms.Button
        Me.m_SelectDatastoreListView = New System.Windows.Forms.ListView
        Me.m_DisableStorageDRSFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel
        Me.m_DisableStorageDRSCheckBox = New System.Windows.Forms.CheckBox
        Me.m_DisableStorageDRSLabel = New System.Windows.Forms.Label
        Me.m_FormTableLayoutPanel.SuspendLayout()
        Me.m_ButtonFlowLayoutPanel.SuspendLayout()
        Me.m_DisableStorageDRSFlowLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_FormTableLayoutPanel
        '
        Me.m_FormTableLayoutPanel.ColumnCount = 1
        Me.m_FormTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_FormTableLayoutPanel.Controls.Add(Me.m_SelectStorageLabel, 0, 0)
        Me.m_FormTableLayoutPanel.Controls.Add(Me.m_SelectDatastoreLabel, 0, 3)
        Me.m_FormTableLayoutPanel.Controls.Add(Me.m_SelectStorageListView, 0, 1)
        Me.m_FormTableLayoutPanel.Controls.Add(Me.m_ButtonFlowLayoutPanel, 0, 5)
        Me.m_FormTableLayoutPanel.Controls.Add(Me.m_SelectDatastoreListView, 0, 4)
        Me.m_FormTableLayoutPanel.Controls.Add(Me.m_DisableStorageDRSFlowLayoutPanel, 0, 2)
        Me.m_FormTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_FormTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_FormTableLayoutPanel.Name = "m_FormTableLayoutPanel"
        Me.m_FormTableLayoutPanel.RowCount = 6
        Me.m_FormTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_FormTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.m_FormTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_FormTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_FormTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.m_FormTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.m_FormTableLayoutPanel.Size = New System.Drawing.Size(629, 273)
        Me.m_FormTableLayoutPanel.TabIndex = 0
        '
        'm_SelectStorageLabel
        '
        Me.m_SelectStorageLabel.AutoSize = True
        Me.m_SelectStorageLabel.Location = New System.Drawing.Point(3, 3)
        Me.m_SelectStorageLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.m_SelectStorageLabel.Name = "m_SelectStorageLabel"
        Me.m_SelectStorageLabel.Size = New System.Drawing.Size(215, 13)
        Me.m_SelectStorageLabel.TabIndex = 0
        Me.m_SelectStorageLabel.Text = "Select a storage for the virtual machine files:"
        '
        'm_SelectDatastoreLabel
        '
        Me.m_SelectDatastoreLabel.AutoSize = True
        Me.m_SelectDatastoreLabel.Location = New System.Drawing.Point(3, 134)
        Me.m_SelectDatastoreLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.m_SelectDatastoreLabel.Name = "m_SelectDatastoreLabel"
        Me.m_SelectDatastoreLabel.Size = New System.Drawing.Size(96, 13)
        Me.m_SelectDatastoreLabel.TabIndex = 1
        Me.m_SelectDatastoreLabel.Text = "Select a datastore:"
        '
        'm_SelectStorageListView
        '
        Me.m_SelectStorageListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_SelectStorageListView.FullRowSelect = True
        Me.m_SelectStorageListView.HideSelection = False
        Me.m_SelectStorageListView.Location = New System.Drawing.Point(3, 19)
        Me.m_SelectStorageListView.MultiSelect = False
        Me.m_SelectStorageListView.Name = "m_SelectStorageListView"
        Me.m_SelectStorageListView.Size = New System.Drawing.Size(623, 83)
        Me.m_SelectStorageListView.TabIndex = 3
        Me.m_SelectStorageListView.UseCompatibleStateImageBehavior = False
        '
        'm_ButtonFlowLayoutPanel
        '
        Me.m_ButtonFlowLayoutPanel.AutoSize = True
        Me.m_ButtonFlowLayoutPanel.Controls.Add(Me.m_CancelButton)
        Me.m_ButtonFlowLayoutPanel.Controls.Add(Me.m_OkButton)
        Me.m_ButtonFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_ButtonFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.m_ButtonFlowLayoutPanel.Location = New System.Drawing.Point(3, 239)
        Me.m_ButtonFlowLayoutPanel.Name = "m_ButtonFlowLayoutPanel"
        Me.m_ButtonFlowLayoutPanel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.m_ButtonFlowLayoutPanel.Size = New System.Drawing.Size(623, 31)
        Me.m_ButtonFlowLayoutPanel.TabIndex = 5
        Me.m_ButtonFlowLayoutPanel.WrapContents = False
        '
        'm_CancelButton
        '
        Me.m_CancelButton.Location = New System.Drawing.Point(545, 3)
        Me.m_CancelButton.Name = "m_CancelButton"
        Me.m_CancelButton.Size = New System.Drawing.Size(75, 25)
        Me.m_CancelButton.TabIndex = 1
        Me.m_CancelButton.Text = "Cancel"
        Me.m_CancelButton.UseVisualStyleBackColor = True
        '
        'm_OkButton
        '
        Me.m_OkButton.Location = New System.Drawing.Point(461, 3)
        Me.m_OkButton.Margin = New System.Windows.Forms.Padding(3, 3, 6, 3)
        Me.m_OkButton.Name = "m_OkButton"
        Me.m_OkButton.Size = New System.Drawing.Size(75, 25)
        Me.m_OkButton.TabIndex = 0
        Me.m_OkButton.Text = "OK"
        Me.m_OkButton.UseVisualStyleBackColor = True
        '
        'm_SelectDatastoreListView
        '
        Me.m_SelectDatastoreListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_SelectDatastoreListView.FullRowSelect = True
        Me.m_SelectDatastoreListView.HideSelection = False
        Me.m_SelectDatastoreListView.Location = New System.Drawing.Point(3, 150)
        Me.m_SelectDatastoreListView.MultiSelect = False
        Me.m_SelectDatastoreListView.Name = "m_SelectDatastoreListView"
        Me.m_SelectDatastoreListView.Size = New System.Drawing.Size(623, 83)
        Me.m_SelectDatastoreListView.TabIndex = 4
        Me.m_SelectDatastoreListView.UseCompatibleStateImageBehavior = False
        '
        'm_DisableStorageDRSFlowLayoutPanel
        '
        Me.m_DisableStorageDRSFlowLayoutPanel.AutoSize = True
        Me.m_DisableStorageDRSFlowLayoutPanel.Controls.Add(Me.m_DisableStorageDRSCheckBox)
        Me.m_DisableStorageDRSFlowLayoutPanel.Controls.Add(Me.m_DisableStorageDRSLabel)
        Me.m_DisableStorageDRSFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_DisableStorageDRSFlowLayoutPanel.Location = New System.Drawing.Point(3, 108)
        Me.m_DisableStorageDRSFlowLayoutPanel.Name = "m_DisableStorageDRSFlowLayoutPanel"
        Me.m_DisableStorageDRSFlowLayoutPanel.Size = New System.Drawing.Size(623, 20)
        Me.m_DisableStorageDRSFlowLayoutPanel.TabIndex = 6
        '
        'm_DisableStorageDRSCheckBox
        '
        Me.m_DisableStorageDRSCheckBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.m_DisableStorageDRSCheckBox.AutoSize = True
        Me.m_DisableStorageDRSCheckBox.Location = New System.Drawing.Point(3, 3)
        Me.m_DisableStorageDRSCheckBox.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.m_DisableStorageDRSCheckBox.Name = "m_DisableStorageDRSCheckBox"
        Me.m_DisableStorageDRSCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.m_DisableStorageDRSCheckBox.TabIndex = 2
        Me.m_DisableStorageDRSCheckBox.UseVisualStyleBackColor = True
        '
        'm_DisableStorageDRSLabel
        '
        Me.m_DisableStorageDRSLabel.AutoSize = True
        Me.m_DisableStorageDRSLabel.Location = New System.Drawing.Point(18, 3)
        Me.m_DisableStorageDRSLabel.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.m_DisableStorageDRSLabel.Name = "m_DisableStorageDRSLabel"
        Me.m_DisableStorageDRSLabel.Size = New System.Drawing.Size(216, 13)
        Me.m_DisableStorageDRSLabel.TabIndex = 3
        Me.m_DisableStorageDRSLabel.Text = "Disable Storage DRS for this virtual machine"
        Me.m_DisableStorageDRSLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SelectStorageAndDatastore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(629, 273)
        Me.Controls.Add(Me.m_FormTableLayoutPanel)
        Me.Name = "SelectStorageAndDatastore"
        Me.Text = "SelectClusterStorage"
        Me.m_FormTableLayoutPanel.ResumeLayout(False)
        Me.m_FormTableLayoutPanel.PerformLayout()
        Me.m_ButtonFlowLayoutPanel.ResumeLayout(False)
        Me.m_DisableStorageDRSFlowLayoutPanel.ResumeLayout(False)
        Me.m_DisableStorageDRSFlowLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_FormTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_SelectStorageLabel As System.Windows.Forms.Label
    Friend WithEvents m_SelectDatastoreLabel As System.Windows.Forms.Label
    Friend WithEvents m_DisableStorageDRSCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents m_SelectStorageListView As System.Windows.Forms.ListView
    Friend WithEvents m_SelectDatastoreListView As System.Windows.Forms.ListView
    Friend WithEvents m_ButtonFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents m_OkButton As System.Windows.Forms.Button
    Friend WithEvents m_CancelButton As System.Windows.Forms.Button
    Friend WithEvents m_DisableStorageDRSFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents m_DisableStorageDRSLabel As System.Windows.Forms.Label
End Class
End Namespace
