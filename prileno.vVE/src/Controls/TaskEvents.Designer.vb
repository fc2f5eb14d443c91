Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskEvents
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskEvents))
        Me.tlsSelection = New System.Windows.Forms.ToolStrip
        Me.lblTaskEvents = New System.Windows.Forms.ToolStripLabel
        Me.cboTasksEventsAlarms = New System.Windows.Forms.ToolStripComboBox
        Me.lblObject = New System.Windows.Forms.ToolStripLabel
        Me.cboObject = New System.Windows.Forms.ToolStripComboBox
        Me.lblTimeRange = New System.Windows.Forms.ToolStripLabel
        Me.cboTimeRange = New System.Windows.Forms.ToolStripComboBox
        Me.lblNumber = New System.Windows.Forms.ToolStripLabel
        Me.cboNumber = New System.Windows.Forms.ToolStripComboBox
        Me.tsbRun = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbAutoRefresh = New System.Windows.Forms.ToolStripButton
        Me.tssCancelTask = New System.Windows.Forms.ToolStripSeparator
        Me.tsbCancelTask = New System.Windows.Forms.ToolStripButton
        Me.flxEntries = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.panAdmin = New System.Windows.Forms.Panel
        Me.tspBottom = New System.Windows.Forms.ToolStrip
        Me.tslMessage = New System.Windows.Forms.ToolStripLabel
        Me.tpbLoader = New System.Windows.Forms.ToolStripProgressBar
        Me.panBottom = New System.Windows.Forms.Panel
        Me.tlsSelection.SuspendLayout()
        CType(Me.flxEntries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tspBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlsSelection
        '
        Me.tlsSelection.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tlsSelection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblTaskEvents, Me.cboTasksEventsAlarms, Me.lblObject, Me.cboObject, Me.lblTimeRange, Me.cboTimeRange, Me.lblNumber, Me.cboNumber, Me.tsbRun, Me.ToolStripSeparator1, Me.tsbAutoRefresh, Me.tssCancelTask, Me.tsbCancelTask})
        Me.tlsSelection.Location = New System.Drawing.Point(0, 0)
        Me.tlsSelection.Name = "tlsSelection"
        Me.tlsSelection.Size = New System.Drawing.Size(976, 25)
        Me.tlsSelection.TabIndex = 0
        Me.tlsSelection.Text = "Objects"
        '
        'lblTaskEvents
        '
        Me.lblTaskEvents.Name = "lblTaskEvents"
        Me.lblTaskEvents.Size = New System.Drawing.Size(62, 22)
        Me.lblTaskEvents.Text = "TaskEvents"
        Me.lblTaskEvents.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboTasksEventsAlarms
        '
        Me.cboTasksEventsAlarms.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTasksEventsAlarms.Name = "cboTasksEventsAlarms"
        Me.cboTasksEventsAlarms.Size = New System.Drawing.Size(121, 25)
        '
        'lblObject
        '
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(48, 22)
        Me.lblObject.Text = "Objects:"
        Me.lblObject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboObject
        '
        Me.cboObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboObject.DropDownWidth = 200
        Me.cboObject.Name = "cboObject"
        Me.cboObject.Size = New System.Drawing.Size(121, 25)
        '
        'lblTimeRange
        '
        Me.lblTimeRange.Name = "lblTimeRange"
        Me.lblTimeRange.Size = New System.Drawing.Size(60, 22)
        Me.lblTimeRange.Text = "TimeRange"
        Me.lblTimeRange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboTimeRange
        '
        Me.cboTimeRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeRange.Name = "cboTimeRange"
        Me.cboTimeRange.Size = New System.Drawing.Size(121, 25)
        '
        'lblNumber
        '
        Me.lblNumber.Name = "lblNumber"
        Me.lblNumber.Size = New System.Drawing.Size(44, 22)
        Me.lblNumber.Text = "Number"
        Me.lblNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboNumber
        '
        Me.cboNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNumber.Name = "cboNumber"
        Me.cboNumber.Size = New System.Drawing.Size(121, 25)
        '
        'tsbRun
        '
        Me.tsbRun.Image = CType(resources.GetObject("tsbRun.Image"), System.Drawing.Image)
        Me.tsbRun.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRun.Name = "tsbRun"
        Me.tsbRun.Size = New System.Drawing.Size(46, 22)
        Me.tsbRun.Text = "Run"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbAutoRefresh
        '
        Me.tsbAutoRefresh.CheckOnClick = True
        Me.tsbAutoRefresh.Image = CType(resources.GetObject("tsbAutoRefresh.Image"), System.Drawing.Image)
        Me.tsbAutoRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAutoRefresh.Name = "tsbAutoRefresh"
        Me.tsbAutoRefresh.Size = New System.Drawing.Size(88, 22)
        Me.tsbAutoRefresh.Text = "AutoRefresh"
        '
        'tssCancelTask
        '
        Me.tssCancelTask.Name = "tssCancelTask"
        Me.tssCancelTask.Size = New System.Drawing.Size(6, 25)
        '
        'tsbCancelTask
        '
        Me.tsbCancelTask.Image = CType(resources.GetObject("tsbCancelTask.Image"), System.Drawing.Image)
        Me.tsbCancelTask.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCancelTask.Name = "tsbCancelTask"
        Me.tsbCancelTask.Size = New System.Drawing.Size(84, 22)
        Me.tsbCancelTask.Text = "Cancel Task"
        '
        'flxEntries
        '
        Me.flxEntries.AllowEditing = False
        Me.flxEntries.BackColor = System.Drawing.SystemColors.Window
        Me.flxEntries.ColumnInfo = "1,1,0,0,0,85,Columns:"
        Me.flxEntries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flxEntries.ExtendLastCol = True
        Me.flxEntries.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Inset
        Me.flxEntries.Location = New System.Drawing.Point(0, 29)
        Me.flxEntries.Name = "flxEntries"
        Me.flxEntries.Rows.Count = 1
        Me.flxEntries.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.flxEntries.Size = New System.Drawing.Size(976, 385)
        Me.flxEntries.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flxEntries.Styles"))
        Me.flxEntries.TabIndex = 4
        '
        'panAdmin
        '
        Me.panAdmin.Dock = System.Windows.Forms.DockStyle.Top
        Me.panAdmin.Location = New System.Drawing.Point(0, 25)
        Me.panAdmin.Name = "panAdmin"
        Me.panAdmin.Padding = New System.Windows.Forms.Padding(8)
        Me.panAdmin.Size = New System.Drawing.Size(976, 4)
        Me.panAdmin.TabIndex = 3
        '
        'tspBottom
        '
        Me.tspBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tspBottom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tspBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslMessage, Me.tpbLoader})
        Me.tspBottom.Location = New System.Drawing.Point(0, 392)
        Me.tspBottom.Name = "tspBottom"
        Me.tspBottom.Size = New System.Drawing.Size(853, 25)
        Me.tspBottom.TabIndex = 9
        Me.tspBottom.Text = "ToolStrip1"
        Me.tspBottom.Visible = False
        '
        'tslMessage
        '
        Me.tslMessage.Name = "tslMessage"
        Me.tslMessage.Size = New System.Drawing.Size(49, 22)
        Me.tslMessage.Text = "Message"
        '
        'tpbLoader
        '
        Me.tpbLoader.Name = "tpbLoader"
        Me.tpbLoader.Padding = New System.Windows.Forms.Padding(8, 0, 8, 0)
        Me.tpbLoader.Size = New System.Drawing.Size(300, 22)
        Me.tpbLoader.Step = 1
        '
        'panBottom
        '
        Me.panBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panBottom.Location = New System.Drawing.Point(0, 414)
        Me.panBottom.Name = "panBottom"
        Me.panBottom.Padding = New System.Windows.Forms.Padding(8)
        Me.panBottom.Size = New System.Drawing.Size(976, 4)
        Me.panBottom.TabIndex = 10
        Me.panBottom.Visible = False
        '
        'TaskEvents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.flxEntries)
        Me.Controls.Add(Me.panBottom)
        Me.Controls.Add(Me.panAdmin)
        Me.Controls.Add(Me.tlsSelection)
        Me.Controls.Add(Me.tspBottom)
        Me.Name = "TaskEvents"
        Me.Size = New System.Drawing.Size(976, 418)
        Me.tlsSelection.ResumeLayout(False)
        Me.tlsSelection.PerformLayout()
        CType(Me.flxEntries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tspBottom.ResumeLayout(False)
        Me.tspBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlsSelection As System.Windows.Forms.ToolStrip
    Friend WithEvents cboObject As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents lblTaskEvents As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboTasksEventsAlarms As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents lblObject As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblTimeRange As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboTimeRange As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents lblNumber As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboNumber As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsbAutoRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRun As System.Windows.Forms.ToolStripButton
    Friend WithEvents flxEntries As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents panAdmin As System.Windows.Forms.Panel
    Friend WithEvents tspBottom As System.Windows.Forms.ToolStrip
    Friend WithEvents tslMessage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tpbLoader As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents panBottom As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tssCancelTask As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCancelTask As System.Windows.Forms.ToolStripButton

End Class
End Namespace
