Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Assignments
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Assignments))
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grbEnvironment = New System.Windows.Forms.GroupBox
        Me.panEnv = New System.Windows.Forms.Panel
        Me.cboEnvironments = New System.Windows.Forms.ComboBox
        Me.lblEnvironment = New System.Windows.Forms.Label
        Me.panSep = New System.Windows.Forms.Panel
        Me.grbAssignItems = New System.Windows.Forms.GroupBox
        Me.panItems = New System.Windows.Forms.Panel
        Me.flxItems = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.panButtons.SuspendLayout()
        Me.grbEnvironment.SuspendLayout()
        Me.panEnv.SuspendLayout()
        Me.grbAssignItems.SuspendLayout()
        Me.panItems.SuspendLayout()
        CType(Me.flxItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panButtons
        '
        Me.panButtons.Controls.Add(Me.btnOK)
        Me.panButtons.Controls.Add(Me.Panel1)
        Me.panButtons.Controls.Add(Me.btnCancel)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(8, 469)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Padding = New System.Windows.Forms.Padding(8, 8, 0, 8)
        Me.panButtons.Size = New System.Drawing.Size(470, 39)
        Me.panButtons.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOK.Location = New System.Drawing.Point(312, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "Button1"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(387, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(8, 23)
        Me.Panel1.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Location = New System.Drawing.Point(395, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Button1"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grbEnvironment
        '
        Me.grbEnvironment.Controls.Add(Me.panEnv)
        Me.grbEnvironment.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbEnvironment.Location = New System.Drawing.Point(8, 3)
        Me.grbEnvironment.Name = "grbEnvironment"
        Me.grbEnvironment.Size = New System.Drawing.Size(470, 49)
        Me.grbEnvironment.TabIndex = 0
        Me.grbEnvironment.TabStop = False
        Me.grbEnvironment.Text = "Environment"
        '
        'panEnv
        '
        Me.panEnv.Controls.Add(Me.cboEnvironments)
        Me.panEnv.Controls.Add(Me.lblEnvironment)
        Me.panEnv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panEnv.Location = New System.Drawing.Point(3, 16)
        Me.panEnv.Name = "panEnv"
        Me.panEnv.Padding = New System.Windows.Forms.Padding(8)
        Me.panEnv.Size = New System.Drawing.Size(464, 30)
        Me.panEnv.TabIndex = 0
        '
        'cboEnvironments
        '
        Me.cboEnvironments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEnvironments.FormattingEnabled = True
        Me.cboEnvironments.Location = New System.Drawing.Point(175, 1)
        Me.cboEnvironments.Name = "cboEnvironments"
        Me.cboEnvironments.Size = New System.Drawing.Size(286, 21)
        Me.cboEnvironments.TabIndex = 1
        '
        'lblEnvironment
        '
        Me.lblEnvironment.Location = New System.Drawing.Point(3, -1)
        Me.lblEnvironment.Name = "lblEnvironment"
        Me.lblEnvironment.Size = New System.Drawing.Size(168, 23)
        Me.lblEnvironment.TabIndex = 0
        Me.lblEnvironment.Text = "Environment:"
        Me.lblEnvironment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panSep
        '
        Me.panSep.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSep.Location = New System.Drawing.Point(8, 52)
        Me.panSep.Name = "panSep"
        Me.panSep.Size = New System.Drawing.Size(470, 8)
        Me.panSep.TabIndex = 1
        '
        'grbAssignItems
        '
        Me.grbAssignItems.Controls.Add(Me.panItems)
        Me.grbAssignItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grbAssignItems.Location = New System.Drawing.Point(8, 60)
        Me.grbAssignItems.Name = "grbAssignItems"
        Me.grbAssignItems.Size = New System.Drawing.Size(470, 409)
        Me.grbAssignItems.TabIndex = 2
        Me.grbAssignItems.TabStop = False
        Me.grbAssignItems.Text = "Items"
        '
        'panItems
        '
        Me.panItems.Controls.Add(Me.flxItems)
        Me.panItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panItems.Location = New System.Drawing.Point(3, 16)
        Me.panItems.Name = "panItems"
        Me.panItems.Size = New System.Drawing.Size(464, 390)
        Me.panItems.TabIndex = 0
        '
        'flxItems
        '
        Me.flxItems.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flxItems.BackColor = System.Drawing.SystemColors.Window
        Me.flxItems.ColumnInfo = "1,1,0,0,0,85,Columns:"
        Me.flxItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flxItems.ExtendLastCol = True
        Me.flxItems.Location = New System.Drawing.Point(0, 0)
        Me.flxItems.Name = "flxItems"
        Me.flxItems.Rows.Count = 1
        Me.flxItems.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
        Me.flxItems.Size = New System.Drawing.Size(464, 390)
        Me.flxItems.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flxItems.Styles"))
        Me.flxItems.TabIndex = 0
        '
        'Assignments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 508)
        Me.Controls.Add(Me.grbAssignItems)
        Me.Controls.Add(Me.panSep)
        Me.Controls.Add(Me.grbEnvironment)
        Me.Controls.Add(Me.panButtons)
        Me.Name = "Assignments"
        Me.Padding = New System.Windows.Forms.Padding(8, 3, 8, 0)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assignments"
        Me.panButtons.ResumeLayout(False)
        Me.grbEnvironment.ResumeLayout(False)
        Me.panEnv.ResumeLayout(False)
        Me.grbAssignItems.ResumeLayout(False)
        Me.panItems.ResumeLayout(False)
        CType(Me.flxItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grbEnvironment As System.Windows.Forms.GroupBox
    Friend WithEvents panEnv As System.Windows.Forms.Panel
    Friend WithEvents cboEnvironments As System.Windows.Forms.ComboBox
    Friend WithEvents lblEnvironment As System.Windows.Forms.Label
    Friend WithEvents panSep As System.Windows.Forms.Panel
    Friend WithEvents grbAssignItems As System.Windows.Forms.GroupBox
    Friend WithEvents panItems As System.Windows.Forms.Panel
    Friend WithEvents flxItems As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
