Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectVMs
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
        Me.m_HorizontalSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.m_BrowserAddButtonPanel = New System.Windows.Forms.Panel()
        Me.m_NavigationTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.m_VerticalSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.m_VeBrowser = New prileno.vVE.Controls.VEBrowser()
        Me.m_AvailableVMsListView = New System.Windows.Forms.ListView()
        Me.m_BreadcrumbSearchSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.m_BreadcrumbPathPanel = New System.Windows.Forms.Panel()
        Me.m_BreadcrumbToolStrip = New System.Windows.Forms.MenuStrip()
        Me.m_SearchTextBox = New System.Windows.Forms.TextBox()
        Me.m_SearchButton = New System.Windows.Forms.Button()
        Me.m_AddButtonTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.m_AddButton = New System.Windows.Forms.Button()
        Me.m_RemoveButton = New System.Windows.Forms.Button()
        Me.m_EnvironmentTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.m_EnvironmentLabel = New System.Windows.Forms.Label()
        Me.m_EnvironmentComboBox = New System.Windows.Forms.ComboBox()
        Me.m_SelectedVMsListView = New System.Windows.Forms.ListView()
        Me.m_OkCancelButtonTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.m_CancelButton = New System.Windows.Forms.Button()
        Me.m_OkButton = New System.Windows.Forms.Button()
        Me.m_HorizontalSplitContainer.Panel1.SuspendLayout()
        Me.m_HorizontalSplitContainer.Panel2.SuspendLayout()
        Me.m_HorizontalSplitContainer.SuspendLayout()
        Me.m_BrowserAddButtonPanel.SuspendLayout()
        Me.m_NavigationTableLayoutPanel.SuspendLayout()
        Me.m_VerticalSplitContainer.Panel1.SuspendLayout()
        Me.m_VerticalSplitContainer.Panel2.SuspendLayout()
        Me.m_VerticalSplitContainer.SuspendLayout()
        Me.m_BreadcrumbSearchSplitContainer.Panel1.SuspendLayout()
        Me.m_BreadcrumbSearchSplitContainer.Panel2.SuspendLayout()
        Me.m_BreadcrumbSearchSplitContainer.SuspendLayout()
        Me.m_BreadcrumbPathPanel.SuspendLayout()
        Me.m_AddButtonTableLayoutPanel.SuspendLayout()
        Me.m_EnvironmentTableLayoutPanel.SuspendLayout()
        Me.m_OkCancelButtonTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_HorizontalSplitContainer
        '
        Me.m_HorizontalSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_HorizontalSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.m_HorizontalSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.m_HorizontalSplitContainer.Name = "m_HorizontalSplitContainer"
        Me.m_HorizontalSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'm_HorizontalSplitContainer.Panel1
        '
        Me.m_HorizontalSplitContainer.Panel1.Controls.Add(Me.m_BrowserAddButtonPanel)
        Me.m_HorizontalSplitContainer.Panel1.Controls.Add(Me.m_EnvironmentTableLayoutPanel)
        Me.m_HorizontalSplitContainer.Panel1.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        '
        'm_HorizontalSplitContainer.Panel2
        '
        Me.m_HorizontalSplitContainer.Panel2.Controls.Add(Me.m_SelectedVMsListView)
        Me.m_HorizontalSplitContainer.Panel2.Controls.Add(Me.m_OkCancelButtonTableLayoutPanel)
        Me.m_HorizontalSplitContainer.Panel2.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.m_HorizontalSplitContainer.Size = New System.Drawing.Size(638, 455)
        Me.m_HorizontalSplitContainer.SplitterDistance = 304
        Me.m_HorizontalSplitContainer.TabIndex = 1
        Me.m_HorizontalSplitContainer.TabStop = False
        '
        'm_BrowserAddButtonPanel
        '
        Me.m_BrowserAddButtonPanel.Controls.Add(Me.m_NavigationTableLayoutPanel)
        Me.m_BrowserAddButtonPanel.Controls.Add(Me.m_AddButtonTableLayoutPanel)
        Me.m_BrowserAddButtonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_BrowserAddButtonPanel.Location = New System.Drawing.Point(3, 33)
        Me.m_BrowserAddButtonPanel.Name = "m_BrowserAddButtonPanel"
        Me.m_BrowserAddButtonPanel.Size = New System.Drawing.Size(632, 271)
        Me.m_BrowserAddButtonPanel.TabIndex = 10
        '
        'm_NavigationTableLayoutPanel
        '
        Me.m_NavigationTableLayoutPanel.ColumnCount = 1
        Me.m_NavigationTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_NavigationTableLayoutPanel.Controls.Add(Me.m_VerticalSplitContainer, 0, 1)
        Me.m_NavigationTableLayoutPanel.Controls.Add(Me.m_BreadcrumbSearchSplitContainer, 0, 0)
        Me.m_NavigationTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_NavigationTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_NavigationTableLayoutPanel.Name = "m_NavigationTableLayoutPanel"
        Me.m_NavigationTableLayoutPanel.RowCount = 2
        Me.m_NavigationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_NavigationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_NavigationTableLayoutPanel.Size = New System.Drawing.Size(632, 239)
        Me.m_NavigationTableLayoutPanel.TabIndex = 15
        '
        'm_VerticalSplitContainer
        '
        Me.m_VerticalSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_VerticalSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.m_VerticalSplitContainer.Location = New System.Drawing.Point(3, 30)
        Me.m_VerticalSplitContainer.Name = "m_VerticalSplitContainer"
        '
        'm_VerticalSplitContainer.Panel1
        '
        Me.m_VerticalSplitContainer.Panel1.Controls.Add(Me.m_VeBrowser)
        '
        'm_VerticalSplitContainer.Panel2
        '
        Me.m_VerticalSplitContainer.Panel2.Controls.Add(Me.m_AvailableVMsListView)
        Me.m_VerticalSplitContainer.Size = New System.Drawing.Size(626, 206)
        Me.m_VerticalSplitContainer.SplitterDistance = 237
        Me.m_VerticalSplitContainer.TabIndex = 25
        Me.m_VerticalSplitContainer.TabStop = False
        '
        'm_VeBrowser
        '
        Me.m_VeBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_VeBrowser.ImageList = Nothing
        Me.m_VeBrowser.Location = New System.Drawing.Point(0, 0)
        Me.m_VeBrowser.Name = "m_VeBrowser"
        Me.m_VeBrowser.SelectedNode = Nothing
        Me.m_VeBrowser.Size = New System.Drawing.Size(237, 206)
        Me.m_VeBrowser.TabIndex = 26
        '
        'm_AvailableVMsListView
        '
        Me.m_AvailableVMsListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_AvailableVMsListView.HideSelection = False
        Me.m_AvailableVMsListView.Location = New System.Drawing.Point(0, 0)
        Me.m_AvailableVMsListView.Name = "m_AvailableVMsListView"
        Me.m_AvailableVMsListView.Size = New System.Drawing.Size(385, 206)
        Me.m_AvailableVMsListView.TabIndex = 27
        Me.m_AvailableVMsListView.UseCompatibleStateImageBehavior = False
        '
        'm_BreadcrumbSearchSplitContainer
        '
        Me.m_BreadcrumbSearchSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_BreadcrumbSearchSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.m_BreadcrumbSearchSplitContainer.Location = New System.Drawing.Point(3, 3)
        Me.m_BreadcrumbSearchSplitContainer.Name = "m_BreadcrumbSearchSplitContainer"
        '
        'm_BreadcrumbSearchSplitContainer.Panel1
        '
        Me.m_BreadcrumbSearchSplitContainer.Panel1.Controls.Add(Me.m_BreadcrumbPathPanel)
        '
        'm_BreadcrumbSearchSplitContainer.Panel2
        '
        Me.m_BreadcrumbSearchSplitContainer.Panel2.Controls.Add(Me.m_SearchTextBox)
        Me.m_BreadcrumbSearchSplitContainer.Panel2.Controls.Add(Me.m_SearchButton)
        Me.m_BreadcrumbSearchSplitContainer.Size = New System.Drawing.Size(626, 21)
        Me.m_BreadcrumbSearchSplitContainer.SplitterDistance = 457
        Me.m_BreadcrumbSearchSplitContainer.TabIndex = 16
        Me.m_BreadcrumbSearchSplitContainer.TabStop = False
        '
        'm_BreadcrumbPathPanel
        '
        Me.m_BreadcrumbPathPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.m_BreadcrumbPathPanel.Controls.Add(Me.m_BreadcrumbToolStrip)
        Me.m_BreadcrumbPathPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_BreadcrumbPathPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_BreadcrumbPathPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.m_BreadcrumbPathPanel.Name = "m_BreadcrumbPathPanel"
        Me.m_BreadcrumbPathPanel.Size = New System.Drawing.Size(457, 21)
        Me.m_BreadcrumbPathPanel.TabIndex = 17
        '
        'm_BreadcrumbToolStrip
        '
        Me.m_BreadcrumbToolStrip.AutoSize = False
        Me.m_BreadcrumbToolStrip.BackColor = System.Drawing.Color.Transparent
        Me.m_BreadcrumbToolStrip.GripMargin = New System.Windows.Forms.Padding(0)
        Me.m_BreadcrumbToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.m_BreadcrumbToolStrip.Name = "m_BreadcrumbToolStrip"
        Me.m_BreadcrumbToolStrip.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.m_BreadcrumbToolStrip.Size = New System.Drawing.Size(453, 21)
        Me.m_BreadcrumbToolStrip.TabIndex = 18
        '
        'm_SearchTextBox
        '
        Me.m_SearchTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_SearchTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_SearchTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.m_SearchTextBox.Location = New System.Drawing.Point(0, 0)
        Me.m_SearchTextBox.Name = "m_SearchTextBox"
        Me.m_SearchTextBox.Size = New System.Drawing.Size(144, 20)
        Me.m_SearchTextBox.TabIndex = 19
        '
        'm_SearchButton
        '
        Me.m_SearchButton.AutoSize = True
        Me.m_SearchButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.m_SearchButton.Location = New System.Drawing.Point(144, 0)
        Me.m_SearchButton.Name = "m_SearchButton"
        Me.m_SearchButton.Size = New System.Drawing.Size(21, 21)
        Me.m_SearchButton.TabIndex = 20
        Me.m_SearchButton.UseVisualStyleBackColor = True
        '
        'm_AddButtonTableLayoutPanel
        '
        Me.m_AddButtonTableLayoutPanel.AutoSize = True
        Me.m_AddButtonTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_AddButtonTableLayoutPanel.ColumnCount = 3
        Me.m_AddButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_AddButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_AddButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_AddButtonTableLayoutPanel.Controls.Add(Me.m_AddButton, 0, 0)
        Me.m_AddButtonTableLayoutPanel.Controls.Add(Me.m_RemoveButton, 1, 0)
        Me.m_AddButtonTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.m_AddButtonTableLayoutPanel.Location = New System.Drawing.Point(0, 239)
        Me.m_AddButtonTableLayoutPanel.Name = "m_AddButtonTableLayoutPanel"
        Me.m_AddButtonTableLayoutPanel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.m_AddButtonTableLayoutPanel.RowCount = 1
        Me.m_AddButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_AddButtonTableLayoutPanel.Size = New System.Drawing.Size(632, 32)
        Me.m_AddButtonTableLayoutPanel.TabIndex = 30
        '
        'm_AddButton
        '
        Me.m_AddButton.AutoSize = True
        Me.m_AddButton.Location = New System.Drawing.Point(3, 6)
        Me.m_AddButton.Name = "m_AddButton"
        Me.m_AddButton.Size = New System.Drawing.Size(75, 23)
        Me.m_AddButton.TabIndex = 31
        Me.m_AddButton.Text = "Add"
        Me.m_AddButton.UseVisualStyleBackColor = True
        '
        'm_RemoveButton
        '
        Me.m_RemoveButton.Location = New System.Drawing.Point(84, 6)
        Me.m_RemoveButton.Name = "m_RemoveButton"
        Me.m_RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.m_RemoveButton.TabIndex = 32
        Me.m_RemoveButton.Text = "Remove"
        Me.m_RemoveButton.UseVisualStyleBackColor = True
        '
        'm_EnvironmentTableLayoutPanel
        '
        Me.m_EnvironmentTableLayoutPanel.AutoSize = True
        Me.m_EnvironmentTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_EnvironmentTableLayoutPanel.ColumnCount = 2
        Me.m_EnvironmentTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_EnvironmentTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_EnvironmentTableLayoutPanel.Controls.Add(Me.m_EnvironmentLabel, 0, 0)
        Me.m_EnvironmentTableLayoutPanel.Controls.Add(Me.m_EnvironmentComboBox, 1, 0)
        Me.m_EnvironmentTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_EnvironmentTableLayoutPanel.Location = New System.Drawing.Point(3, 3)
        Me.m_EnvironmentTableLayoutPanel.Name = "m_EnvironmentTableLayoutPanel"
        Me.m_EnvironmentTableLayoutPanel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.m_EnvironmentTableLayoutPanel.RowCount = 1
        Me.m_EnvironmentTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_EnvironmentTableLayoutPanel.Size = New System.Drawing.Size(632, 30)
        Me.m_EnvironmentTableLayoutPanel.TabIndex = 5
        '
        'm_EnvironmentLabel
        '
        Me.m_EnvironmentLabel.AutoSize = True
        Me.m_EnvironmentLabel.Location = New System.Drawing.Point(3, 0)
        Me.m_EnvironmentLabel.Name = "m_EnvironmentLabel"
        Me.m_EnvironmentLabel.Padding = New System.Windows.Forms.Padding(6)
        Me.m_EnvironmentLabel.Size = New System.Drawing.Size(113, 25)
        Me.m_EnvironmentLabel.TabIndex = 6
        Me.m_EnvironmentLabel.Text = "Virtual Environment:"
        '
        'm_EnvironmentComboBox
        '
        Me.m_EnvironmentComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_EnvironmentComboBox.FormattingEnabled = True
        Me.m_EnvironmentComboBox.Location = New System.Drawing.Point(122, 3)
        Me.m_EnvironmentComboBox.Name = "m_EnvironmentComboBox"
        Me.m_EnvironmentComboBox.Size = New System.Drawing.Size(507, 21)
        Me.m_EnvironmentComboBox.TabIndex = 7
        '
        'm_SelectedVMsListView
        '
        Me.m_SelectedVMsListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_SelectedVMsListView.HideSelection = False
        Me.m_SelectedVMsListView.Location = New System.Drawing.Point(3, 0)
        Me.m_SelectedVMsListView.Name = "m_SelectedVMsListView"
        Me.m_SelectedVMsListView.Size = New System.Drawing.Size(632, 112)
        Me.m_SelectedVMsListView.TabIndex = 35
        Me.m_SelectedVMsListView.UseCompatibleStateImageBehavior = False
        '
        'm_OkCancelButtonTableLayoutPanel
        '
        Me.m_OkCancelButtonTableLayoutPanel.AutoSize = True
        Me.m_OkCancelButtonTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_OkCancelButtonTableLayoutPanel.ColumnCount = 3
        Me.m_OkCancelButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.m_OkCancelButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_OkCancelButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.m_OkCancelButtonTableLayoutPanel.Controls.Add(Me.m_CancelButton, 2, 0)
        Me.m_OkCancelButtonTableLayoutPanel.Controls.Add(Me.m_OkButton, 1, 0)
        Me.m_OkCancelButtonTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.m_OkCancelButtonTableLayoutPanel.Location = New System.Drawing.Point(3, 112)
        Me.m_OkCancelButtonTableLayoutPanel.Name = "m_OkCancelButtonTableLayoutPanel"
        Me.m_OkCancelButtonTableLayoutPanel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.m_OkCancelButtonTableLayoutPanel.RowCount = 1
        Me.m_OkCancelButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.m_OkCancelButtonTableLayoutPanel.Size = New System.Drawing.Size(632, 32)
        Me.m_OkCancelButtonTableLayoutPanel.TabIndex = 40
        '
        'm_CancelButton
        '
        Me.m_CancelButton.AutoSize = True
        Me.m_CancelButton.Location = New System.Drawing.Point(554, 6)
        Me.m_CancelButton.Name = "m_CancelButton"
        Me.m_CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.m_CancelButton.TabIndex = 42
        Me.m_CancelButton.Text = "Cancel"
        Me.m_CancelButton.UseVisualStyleBackColor = True
        '
        'm_OkButton
        '
        Me.m_OkButton.AutoSize = True
        Me.m_OkButton.Location = New System.Drawing.Point(473, 6)
        Me.m_OkButton.Name = "m_OkButton"
        Me.m_OkButton.Size = New System.Drawing.Size(75, 23)
        Me.m_OkButton.TabIndex = 41
        Me.m_OkButton.Text = "OK"
        Me.m_OkButton.UseVisualStyleBackColor = True
        '
        'SelectVMs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.m_HorizontalSplitContainer)
        Me.Name = "SelectVMs"
        Me.Text = "Select VMs"
        Me.m_HorizontalSplitContainer.Panel1.ResumeLayout(False)
        Me.m_HorizontalSplitContainer.Panel1.PerformLayout()
        Me.m_HorizontalSplitContainer.Panel2.ResumeLayout(False)
        Me.m_HorizontalSplitContainer.Panel2.PerformLayout()
        Me.m_HorizontalSplitContainer.ResumeLayout(False)
        Me.m_BrowserAddButtonPanel.ResumeLayout(False)
        Me.m_BrowserAddButtonPanel.PerformLayout()
        Me.m_NavigationTableLayoutPanel.ResumeLayout(False)
        Me.m_VerticalSplitContainer.Panel1.ResumeLayout(False)
        Me.m_VerticalSplitContainer.Panel2.ResumeLayout(False)
        Me.m_VerticalSplitContainer.ResumeLayout(False)
        Me.m_BreadcrumbSearchSplitContainer.Panel1.ResumeLayout(False)
        Me.m_BreadcrumbSearchSplitContainer.Panel2.ResumeLayout(False)
        Me.m_BreadcrumbSearchSplitContainer.Panel2.PerformLayout()
        Me.m_BreadcrumbSearchSplitContainer.ResumeLayout(False)
        Me.m_BreadcrumbPathPanel.ResumeLayout(False)
        Me.m_AddButtonTableLayoutPanel.ResumeLayout(False)
        Me.m_AddButtonTableLayoutPanel.PerformLayout()
        Me.m_EnvironmentTableLayoutPanel.ResumeLayout(False)
        Me.m_EnvironmentTableLayoutPanel.PerformLayout()
        Me.m_OkCancelButtonTableLayoutPanel.ResumeLayout(False)
        Me.m_OkCancelButtonTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_HorizontalSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents m_EnvironmentTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_EnvironmentLabel As System.Windows.Forms.Label
    Friend WithEvents m_EnvironmentComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents m_VerticalSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents m_AvailableVMsListView As System.Windows.Forms.ListView
    Friend WithEvents m_OkCancelButtonTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_CancelButton As System.Windows.Forms.Button
    Friend WithEvents m_OkButton As System.Windows.Forms.Button
    Friend WithEvents m_AddButtonTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_AddButton As System.Windows.Forms.Button
    Friend WithEvents m_SelectedVMsListView As System.Windows.Forms.ListView
    Friend WithEvents m_BrowserAddButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents m_VeBrowser As prileno.vVE.Controls.VEBrowser
    Friend WithEvents m_RemoveButton As System.Windows.Forms.Button
    Friend WithEvents m_BreadcrumbSearchSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents m_SearchButton As System.Windows.Forms.Button
    Friend WithEvents m_NavigationTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_BreadcrumbPathPanel As System.Windows.Forms.Panel
    Friend WithEvents m_BreadcrumbToolStrip As System.Windows.Forms.MenuStrip
End Class
End Namespace
