Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchVMs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SearchVMs))
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.flxVMs = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.panTop = New System.Windows.Forms.Panel
        Me.panSearch = New System.Windows.Forms.Panel
        Me.txtSearchText = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.chkShowTemplates = New System.Windows.Forms.CheckBox
        Me.chkShowVMs = New System.Windows.Forms.CheckBox
        Me.chkNameSearch = New System.Windows.Forms.CheckBox
        Me.chkDescSearch = New System.Windows.Forms.CheckBox
        Me.panCheckboxes = New System.Windows.Forms.Panel
        Me.panButtons.SuspendLayout()
        CType(Me.flxVMs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panTop.SuspendLayout()
        Me.panSearch.SuspendLayout()
        Me.panCheckboxes.SuspendLayout()
        Me.SuspendLayout()
        '
        'panButtons
        '
        Me.panButtons.Controls.Add(Me.btnOK)
        Me.panButtons.Controls.Add(Me.Panel1)
        Me.panButtons.Controls.Add(Me.btnCancel)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 342)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Padding = New System.Windows.Forms.Padding(8)
        Me.panButtons.Size = New System.Drawing.Size(642, 39)
        Me.panButtons.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOK.Location = New System.Drawing.Point(476, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "Button1"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(551, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(8, 23)
        Me.Panel1.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Location = New System.Drawing.Point(559, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Button1"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'flxVMs
        '
        Me.flxVMs.BackColor = System.Drawing.SystemColors.Window
        Me.flxVMs.ColumnInfo = "1,1,0,0,0,85,Columns:"
        Me.flxVMs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flxVMs.Location = New System.Drawing.Point(0, 86)
        Me.flxVMs.Name = "flxVMs"
        Me.flxVMs.Rows.Count = 1
        Me.flxVMs.Size = New System.Drawing.Size(642, 256)
        Me.flxVMs.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flxVMs.Styles"))
        Me.flxVMs.TabIndex = 1
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.panSearch)
        Me.panTop.Controls.Add(Me.lblName)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(642, 36)
        Me.panTop.TabIndex = 0
        '
        'panSearch
        '
        Me.panSearch.Controls.Add(Me.txtSearchText)
        Me.panSearch.Location = New System.Drawing.Point(193, 0)
        Me.panSearch.Name = "panSearch"
        Me.panSearch.Padding = New System.Windows.Forms.Padding(0, 8, 8, 8)
        Me.panSearch.Size = New System.Drawing.Size(449, 36)
        Me.panSearch.TabIndex = 2
        '
        'txtSearchText
        '
        Me.txtSearchText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSearchText.Location = New System.Drawing.Point(0, 8)
        Me.txtSearchText.Name = "txtSearchText"
        Me.txtSearchText.Size = New System.Drawing.Size(441, 20)
        Me.txtSearchText.TabIndex = 1
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 11)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(39, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Label1"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkShowTemplates
        '
        Me.chkShowTemplates.AutoSize = True
        Me.chkShowTemplates.Checked = True
        Me.chkShowTemplates.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTemplates.Location = New System.Drawing.Point(193, 25)
        Me.chkShowTemplates.Name = "chkShowTemplates"
        Me.chkShowTemplates.Size = New System.Drawing.Size(105, 17)
        Me.chkShowTemplates.TabIndex = 6
        Me.chkShowTemplates.Text = "Show Templates"
        Me.chkShowTemplates.UseVisualStyleBackColor = True
        '
        'chkShowVMs
        '
        Me.chkShowVMs.AutoSize = True
        Me.chkShowVMs.Checked = True
        Me.chkShowVMs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowVMs.Location = New System.Drawing.Point(193, 0)
        Me.chkShowVMs.Name = "chkShowVMs"
        Me.chkShowVMs.Size = New System.Drawing.Size(77, 17)
        Me.chkShowVMs.TabIndex = 5
        Me.chkShowVMs.Text = "Show VMs"
        Me.chkShowVMs.UseVisualStyleBackColor = True
        '
        'chkNameSearch
        '
        Me.chkNameSearch.AutoSize = True
        Me.chkNameSearch.Checked = True
        Me.chkNameSearch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNameSearch.Location = New System.Drawing.Point(15, 0)
        Me.chkNameSearch.Name = "chkNameSearch"
        Me.chkNameSearch.Size = New System.Drawing.Size(81, 17)
        Me.chkNameSearch.TabIndex = 3
        Me.chkNameSearch.Text = "CheckBox2"
        Me.chkNameSearch.UseVisualStyleBackColor = True
        '
        'chkDescSearch
        '
        Me.chkDescSearch.AutoSize = True
        Me.chkDescSearch.Checked = True
        Me.chkDescSearch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDescSearch.Location = New System.Drawing.Point(15, 25)
        Me.chkDescSearch.Name = "chkDescSearch"
        Me.chkDescSearch.Size = New System.Drawing.Size(81, 17)
        Me.chkDescSearch.TabIndex = 4
        Me.chkDescSearch.Text = "CheckBox1"
        Me.chkDescSearch.UseVisualStyleBackColor = True
        '
        'panCheckboxes
        '
        Me.panCheckboxes.Controls.Add(Me.chkShowTemplates)
        Me.panCheckboxes.Controls.Add(Me.chkNameSearch)
        Me.panCheckboxes.Controls.Add(Me.chkShowVMs)
        Me.panCheckboxes.Controls.Add(Me.chkDescSearch)
        Me.panCheckboxes.Dock = System.Windows.Forms.DockStyle.Top
        Me.panCheckboxes.Location = New System.Drawing.Point(0, 36)
        Me.panCheckboxes.Name = "panCheckboxes"
        Me.panCheckboxes.Size = New System.Drawing.Size(642, 50)
        Me.panCheckboxes.TabIndex = 7
        '
        'SearchVMs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(642, 381)
        Me.Controls.Add(Me.flxVMs)
        Me.Controls.Add(Me.panCheckboxes)
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.panButtons)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SearchVMs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SearchVMs"
        Me.panButtons.ResumeLayout(False)
        CType(Me.flxVMs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.panSearch.ResumeLayout(False)
        Me.panSearch.PerformLayout()
        Me.panCheckboxes.ResumeLayout(False)
        Me.panCheckboxes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents flxVMs As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents chkNameSearch As System.Windows.Forms.CheckBox
    Friend WithEvents chkDescSearch As System.Windows.Forms.CheckBox
    Friend WithEvents txtSearchText As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents chkShowVMs As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTemplates As System.Windows.Forms.CheckBox
    Friend WithEvents panSearch As System.Windows.Forms.Panel
    Friend WithEvents panCheckboxes As System.Windows.Forms.Panel
End Class
End Namespace
