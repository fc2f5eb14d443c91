Namespace Controls.WizardControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateDiskPage
    Inherits System.Windows.Forms.UserControl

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
        Me.lblDatastore = New System.Windows.Forms.Label()
        Me.lblDSSize = New System.Windows.Forms.Label()
        Me.txtDatastore = New System.Windows.Forms.TextBox()
        Me.txtDSSize = New System.Windows.Forms.TextBox()
        Me.tctDisks = New System.Windows.Forms.TabControl()
        Me.tbDisk1 = New System.Windows.Forms.TabPage()
        Me.panUno = New System.Windows.Forms.Panel()
        Me.optSCSI1 = New System.Windows.Forms.RadioButton()
        Me.optIDE1 = New System.Windows.Forms.RadioButton()
        Me.lblHarddiskFormat1 = New System.Windows.Forms.Label()
        Me.cboHardDiskFormat1 = New System.Windows.Forms.ComboBox()
        Me.cboUnit1 = New System.Windows.Forms.ComboBox()
        Me.nudSize1 = New System.Windows.Forms.NumericUpDown()
        Me.chkTolerance1 = New System.Windows.Forms.CheckBox()
        Me.lblDiskSize1 = New System.Windows.Forms.Label()
        Me.tbDisk2 = New System.Windows.Forms.TabPage()
        Me.panDue = New System.Windows.Forms.Panel()
        Me.optSCSI2 = New System.Windows.Forms.RadioButton()
        Me.optIDE2 = New System.Windows.Forms.RadioButton()
        Me.lblHarddiskFormat2 = New System.Windows.Forms.Label()
        Me.cboHardDiskFormat2 = New System.Windows.Forms.ComboBox()
        Me.cboUnit2 = New System.Windows.Forms.ComboBox()
        Me.nudSize2 = New System.Windows.Forms.NumericUpDown()
        Me.chkTolerance2 = New System.Windows.Forms.CheckBox()
        Me.lblDiskSize2 = New System.Windows.Forms.Label()
        Me.tbDisk3 = New System.Windows.Forms.TabPage()
        Me.panTre = New System.Windows.Forms.Panel()
        Me.optSCSI3 = New System.Windows.Forms.RadioButton()
        Me.optIDE3 = New System.Windows.Forms.RadioButton()
        Me.lblHarddiskFormat3 = New System.Windows.Forms.Label()
        Me.cboHardDiskFormat3 = New System.Windows.Forms.ComboBox()
        Me.cboUnit3 = New System.Windows.Forms.ComboBox()
        Me.nudSize3 = New System.Windows.Forms.NumericUpDown()
        Me.chkTolerance3 = New System.Windows.Forms.CheckBox()
        Me.lblDiskSize3 = New System.Windows.Forms.Label()
        Me.tbDisk4 = New System.Windows.Forms.TabPage()
        Me.panQuattro = New System.Windows.Forms.Panel()
        Me.optSCSI4 = New System.Windows.Forms.RadioButton()
        Me.optIDE4 = New System.Windows.Forms.RadioButton()
        Me.lblHarddiskFormat4 = New System.Windows.Forms.Label()
        Me.cboHardDiskFormat4 = New System.Windows.Forms.ComboBox()
        Me.cboUnit4 = New System.Windows.Forms.ComboBox()
        Me.nudSize4 = New System.Windows.Forms.NumericUpDown()
        Me.chkTolerance4 = New System.Windows.Forms.CheckBox()
        Me.lblDiskSize4 = New System.Windows.Forms.Label()
        Me.lblMaxIDEDisks = New System.Windows.Forms.Label()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.cboDiskCount = New System.Windows.Forms.ComboBox()
        Me.lblDiskCount = New System.Windows.Forms.Label()
        Me.tctDisks.SuspendLayout()
        Me.tbDisk1.SuspendLayout()
        Me.panUno.SuspendLayout()
        CType(Me.nudSize1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbDisk2.SuspendLayout()
        Me.panDue.SuspendLayout()
        CType(Me.nudSize2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbDisk3.SuspendLayout()
        Me.panTre.SuspendLayout()
        CType(Me.nudSize3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbDisk4.SuspendLayout()
        Me.panQuattro.SuspendLayout()
        CType(Me.nudSize4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDatastore
        '
        Me.lblDatastore.AutoSize = True
        Me.lblDatastore.Location = New System.Drawing.Point(8, 11)
        Me.lblDatastore.Name = "lblDatastore"
        Me.lblDatastore.Size = New System.Drawing.Size(39, 13)
        Me.lblDatastore.TabIndex = 5
        Me.lblDatastore.Text = "Label1"
        Me.lblDatastore.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDSSize
        '
        Me.lblDSSize.AutoSize = True
        Me.lblDSSize.Location = New System.Drawing.Point(8, 39)
        Me.lblDSSize.Name = "lblDSSize"
        Me.lblDSSize.Size = New System.Drawing.Size(39, 13)
        Me.lblDSSize.TabIndex = 7
        Me.lblDSSize.Text = "Label2"
        Me.lblDSSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDatastore
        '
        Me.txtDatastore.Location = New System.Drawing.Point(238, 8)
        Me.txtDatastore.Name = "txtDatastore"
        Me.txtDatastore.ReadOnly = True
        Me.txtDatastore.Size = New System.Drawing.Size(205, 20)
        Me.txtDatastore.TabIndex = 6
        '
        'txtDSSize
        '
        Me.txtDSSize.Location = New System.Drawing.Point(238, 36)
        Me.txtDSSize.Name = "txtDSSize"
        Me.txtDSSize.ReadOnly = True
        Me.txtDSSize.Size = New System.Drawing.Size(70, 20)
        Me.txtDSSize.TabIndex = 8
        '
        'tctDisks
        '
        Me.tctDisks.Controls.Add(Me.tbDisk1)
        Me.tctDisks.Controls.Add(Me.tbDisk2)
        Me.tctDisks.Controls.Add(Me.tbDisk3)
        Me.tctDisks.Controls.Add(Me.tbDisk4)
        Me.tctDisks.Location = New System.Drawing.Point(8, 93)
        Me.tctDisks.Name = "tctDisks"
        Me.tctDisks.SelectedIndex = 0
        Me.tctDisks.Size = New System.Drawing.Size(505, 182)
        Me.tctDisks.TabIndex = 1
        '
        'tbDisk1
        '
        Me.tbDisk1.Controls.Add(Me.panUno)
        Me.tbDisk1.Location = New System.Drawing.Point(4, 22)
        Me.tbDisk1.Name = "tbDisk1"
        Me.tbDisk1.Padding = New System.Windows.Forms.Padding(8)
        Me.tbDisk1.Size = New System.Drawing.Size(497, 156)
        Me.tbDisk1.TabIndex = 0
        Me.tbDisk1.Text = "Disk 1"
        Me.tbDisk1.UseVisualStyleBackColor = True
        '
        'panUno
        '
        Me.panUno.Controls.Add(Me.optSCSI1)
        Me.panUno.Controls.Add(Me.optIDE1)
        Me.panUno.Controls.Add(Me.lblHarddiskFormat1)
        Me.panUno.Controls.Add(Me.cboHardDiskFormat1)
        Me.panUno.Controls.Add(Me.cboUnit1)
        Me.panUno.Controls.Add(Me.nudSize1)
        Me.panUno.Controls.Add(Me.chkTolerance1)
        Me.panUno.Controls.Add(Me.lblDiskSize1)
        Me.panUno.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panUno.Location = New System.Drawing.Point(8, 8)
        Me.panUno.Name = "panUno"
        Me.panUno.Size = New System.Drawing.Size(481, 140)
        Me.panUno.TabIndex = 3
        '
        'optSCSI1
        '
        Me.optSCSI1.AutoSize = True
        Me.optSCSI1.Checked = True
        Me.optSCSI1.Location = New System.Drawing.Point(3, 116)
        Me.optSCSI1.Name = "optSCSI1"
        Me.optSCSI1.Size = New System.Drawing.Size(90, 17)
        Me.optSCSI1.TabIndex = 7
        Me.optSCSI1.TabStop = True
        Me.optSCSI1.Text = "RadioButton2"
        Me.optSCSI1.UseVisualStyleBackColor = True
        '
        'optIDE1
        '
        Me.optIDE1.AutoSize = True
        Me.optIDE1.Location = New System.Drawing.Point(3, 91)
        Me.optIDE1.Name = "optIDE1"
        Me.optIDE1.Size = New System.Drawing.Size(90, 17)
        Me.optIDE1.TabIndex = 6
        Me.optIDE1.Text = "RadioButton1"
        Me.optIDE1.UseVisualStyleBackColor = True
        '
        'lblHarddiskFormat1
        '
        Me.lblHarddiskFormat1.AutoSize = True
        Me.lblHarddiskFormat1.Location = New System.Drawing.Point(0, 40)
        Me.lblHarddiskFormat1.Name = "lblHarddiskFormat1"
        Me.lblHarddiskFormat1.Size = New System.Drawing.Size(39, 13)
        Me.lblHarddiskFormat1.TabIndex = 3
        Me.lblHarddiskFormat1.Text = "Label3"
        Me.lblHarddiskFormat1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboHardDiskFormat1
        '
        Me.cboHardDiskFormat1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHardDiskFormat1.FormattingEnabled = True
        Me.cboHardDiskFormat1.Location = New System.Drawing.Point(185, 37)
        Me.cboHardDiskFormat1.Name = "cboHardDiskFormat1"
        Me.cboHardDiskFormat1.Size = New System.Drawing.Size(205, 21)
        Me.cboHardDiskFormat1.TabIndex = 4
        '
        'cboUnit1
        '
        Me.cboUnit1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit1.FormattingEnabled = True
        Me.cboUnit1.Location = New System.Drawing.Point(261, 8)
        Me.cboUnit1.Name = "cboUnit1"
        Me.cboUnit1.Size = New System.Drawing.Size(45, 21)
        Me.cboUnit1.TabIndex = 2
        '
        'nudSize1
        '
        Me.nudSize1.Location = New System.Drawing.Point(185, 8)
        Me.nudSize1.Maximum = New Decimal(New Integer() {4194304, 0, 0, 0})
        Me.nudSize1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSize1.Name = "nudSize1"
        Me.nudSize1.Size = New System.Drawing.Size(70, 20)
        Me.nudSize1.TabIndex = 1
        Me.nudSize1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSize1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkTolerance1
        '
        Me.chkTolerance1.AutoSize = True
        Me.chkTolerance1.Location = New System.Drawing.Point(3, 66)
        Me.chkTolerance1.Name = "chkTolerance1"
        Me.chkTolerance1.Size = New System.Drawing.Size(81, 17)
        Me.chkTolerance1.TabIndex = 5
        Me.chkTolerance1.Text = "CheckBox1"
        Me.chkTolerance1.UseVisualStyleBackColor = True
        '
        'lblDiskSize1
        '
        Me.lblDiskSize1.AutoSize = True
        Me.lblDiskSize1.Location = New System.Drawing.Point(0, 11)
        Me.lblDiskSize1.Name = "lblDiskSize1"
        Me.lblDiskSize1.Size = New System.Drawing.Size(39, 13)
        Me.lblDiskSize1.TabIndex = 0
        Me.lblDiskSize1.Text = "Label3"
        Me.lblDiskSize1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbDisk2
        '
        Me.tbDisk2.Controls.Add(Me.panDue)
        Me.tbDisk2.Location = New System.Drawing.Point(4, 22)
        Me.tbDisk2.Name = "tbDisk2"
        Me.tbDisk2.Padding = New System.Windows.Forms.Padding(8)
        Me.tbDisk2.Size = New System.Drawing.Size(497, 156)
        Me.tbDisk2.TabIndex = 1
        Me.tbDisk2.Text = "Disk 2"
        Me.tbDisk2.UseVisualStyleBackColor = True
        '
        'panDue
        '
        Me.panDue.Controls.Add(Me.optSCSI2)
        Me.panDue.Controls.Add(Me.optIDE2)
        Me.panDue.Controls.Add(Me.lblHarddiskFormat2)
        Me.panDue.Controls.Add(Me.cboHardDiskFormat2)
        Me.panDue.Controls.Add(Me.cboUnit2)
        Me.panDue.Controls.Add(Me.nudSize2)
        Me.panDue.Controls.Add(Me.chkTolerance2)
        Me.panDue.Controls.Add(Me.lblDiskSize2)
        Me.panDue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDue.Location = New System.Drawing.Point(8, 8)
        Me.panDue.Name = "panDue"
        Me.panDue.Size = New System.Drawing.Size(481, 140)
        Me.panDue.TabIndex = 4
        '
        'optSCSI2
        '
        Me.optSCSI2.AutoSize = True
        Me.optSCSI2.Checked = True
        Me.optSCSI2.Location = New System.Drawing.Point(3, 116)
        Me.optSCSI2.Name = "optSCSI2"
        Me.optSCSI2.Size = New System.Drawing.Size(90, 17)
        Me.optSCSI2.TabIndex = 7
        Me.optSCSI2.TabStop = True
        Me.optSCSI2.Text = "RadioButton2"
        Me.optSCSI2.UseVisualStyleBackColor = True
        '
        'optIDE2
        '
        Me.optIDE2.AutoSize = True
        Me.optIDE2.Location = New System.Drawing.Point(3, 91)
        Me.optIDE2.Name = "optIDE2"
        Me.optIDE2.Size = New System.Drawing.Size(90, 17)
        Me.optIDE2.TabIndex = 6
        Me.optIDE2.Text = "RadioButton1"
        Me.optIDE2.UseVisualStyleBackColor = True
        '
        'lblHarddiskFormat2
        '
        Me.lblHarddiskFormat2.AutoSize = True
        Me.lblHarddiskFormat2.Location = New System.Drawing.Point(0, 40)
        Me.lblHarddiskFormat2.Name = "lblHarddiskFormat2"
        Me.lblHarddiskFormat2.Size = New System.Drawing.Size(39, 13)
        Me.lblHarddiskFormat2.TabIndex = 3
        Me.lblHarddiskFormat2.Text = "Label3"
        Me.lblHarddiskFormat2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboHardDiskFormat2
        '
        Me.cboHardDiskFormat2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHardDiskFormat2.FormattingEnabled = True
        Me.cboHardDiskFormat2.Location = New System.Drawing.Point(185, 37)
        Me.cboHardDiskFormat2.Name = "cboHardDiskFormat2"
        Me.cboHardDiskFormat2.Size = New System.Drawing.Size(205, 21)
        Me.cboHardDiskFormat2.TabIndex = 4
        '
        'cboUnit2
        '
        Me.cboUnit2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit2.FormattingEnabled = True
        Me.cboUnit2.Location = New System.Drawing.Point(261, 8)
        Me.cboUnit2.Name = "cboUnit2"
        Me.cboUnit2.Size = New System.Drawing.Size(45, 21)
        Me.cboUnit2.TabIndex = 2
        '
        'nudSize2
        '
        Me.nudSize2.Location = New System.Drawing.Point(185, 8)
        Me.nudSize2.Maximum = New Decimal(New Integer() {4194304, 0, 0, 0})
        Me.nudSize2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSize2.Name = "nudSize2"
        Me.nudSize2.Size = New System.Drawing.Size(70, 20)
        Me.nudSize2.TabIndex = 1
        Me.nudSize2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSize2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkTolerance2
        '
        Me.chkTolerance2.AutoSize = True
        Me.chkTolerance2.Location = New System.Drawing.Point(3, 66)
        Me.chkTolerance2.Name = "chkTolerance2"
        Me.chkTolerance2.Size = New System.Drawing.Size(81, 17)
        Me.chkTolerance2.TabIndex = 5
        Me.chkTolerance2.Text = "CheckBox1"
        Me.chkTolerance2.UseVisualStyleBackColor = True
        '
        'lblDiskSize2
        '
        Me.lblDiskSize2.AutoSize = True
        Me.lblDiskSize2.Location = New System.Drawing.Point(0, 11)
        Me.lblDiskSize2.Name = "lblDiskSize2"
        Me.lblDiskSize2.Size = New System.Drawing.Size(39, 13)
        Me.lblDiskSize2.TabIndex = 0
        Me.lblDiskSize2.Text = "Label3"
        Me.lblDiskSize2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbDisk3
        '
        Me.tbDisk3.Controls.Add(Me.panTre)
        Me.tbDisk3.Location = New System.Drawing.Point(4, 22)
        Me.tbDisk3.Name = "tbDisk3"
        Me.tbDisk3.Padding = New System.Windows.Forms.Padding(8)
        Me.tbDisk3.Size = New System.Drawing.Size(497, 156)
        Me.tbDisk3.TabIndex = 2
        Me.tbDisk3.Text = "Disk 3"
        Me.tbDisk3.UseVisualStyleBackColor = True
        '
        'panTre
        '
        Me.panTre.Controls.Add(Me.optSCSI3)
        Me.panTre.Controls.Add(Me.optIDE3)
        Me.panTre.Controls.Add(Me.lblHarddiskFormat3)
        Me.panTre.Controls.Add(Me.cboHardDiskFormat3)
        Me.panTre.Controls.Add(Me.cboUnit3)
        Me.panTre.Controls.Add(Me.nudSize3)
        Me.panTre.Controls.Add(Me.chkTolerance3)
        Me.panTre.Controls.Add(Me.lblDiskSize3)
        Me.panTre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTre.Location = New System.Drawing.Point(8, 8)
        Me.panTre.Name = "panTre"
        Me.panTre.Size = New System.Drawing.Size(481, 140)
        Me.panTre.TabIndex = 4
        '
        'optSCSI3
        '
        Me.optSCSI3.AutoSize = True
        Me.optSCSI3.Checked = True
        Me.optSCSI3.Location = New System.Drawing.Point(3, 116)
        Me.optSCSI3.Name = "optSCSI3"
        Me.optSCSI3.Size = New System.Drawing.Size(90, 17)
        Me.optSCSI3.TabIndex = 7
        Me.optSCSI3.TabStop = True
        Me.optSCSI3.Text = "RadioButton2"
        Me.optSCSI3.UseVisualStyleBackColor = True
        '
        'optIDE3
        '
        Me.optIDE3.AutoSize = True
        Me.optIDE3.Location = New System.Drawing.Point(3, 91)
        Me.optIDE3.Name = "optIDE3"
        Me.optIDE3.Size = New System.Drawing.Size(90, 17)
        Me.optIDE3.TabIndex = 6
        Me.optIDE3.Text = "RadioButton1"
        Me.optIDE3.UseVisualStyleBackColor = True
        '
        'lblHarddiskFormat3
        '
        Me.lblHarddiskFormat3.AutoSize = True
        Me.lblHarddiskFormat3.Location = New System.Drawing.Point(0, 40)
        Me.lblHarddiskFormat3.Name = "lblHarddiskFormat3"
        Me.lblHarddiskFormat3.Size = New System.Drawing.Size(39, 13)
        Me.lblHarddiskFormat3.TabIndex = 3
        Me.lblHarddiskFormat3.Text = "Label3"
        Me.lblHarddiskFormat3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboHardDiskFormat3
        '
        Me.cboHardDiskFormat3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHardDiskFormat3.FormattingEnabled = True
        Me.cboHardDiskFormat3.Location = New System.Drawing.Point(185, 37)
        Me.cboHardDiskFormat3.Name = "cboHardDiskFormat3"
        Me.cboHardDiskFormat3.Size = New System.Drawing.Size(205, 21)
        Me.cboHardDiskFormat3.TabIndex = 4
        '
        'cboUnit3
        '
        Me.cboUnit3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit3.FormattingEnabled = True
        Me.cboUnit3.Location = New System.Drawing.Point(261, 8)
        Me.cboUnit3.Name = "cboUnit3"
        Me.cboUnit3.Size = New System.Drawing.Size(45, 21)
        Me.cboUnit3.TabIndex = 2
        '
        'nudSize3
        '
        Me.nudSize3.Location = New System.Drawing.Point(185, 8)
        Me.nudSize3.Maximum = New Decimal(New Integer() {4194304, 0, 0, 0})
        Me.nudSize3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSize3.Name = "nudSize3"
        Me.nudSize3.Size = New System.Drawing.Size(70, 20)
        Me.nudSize3.TabIndex = 1
        Me.nudSize3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSize3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkTolerance3
        '
        Me.chkTolerance3.AutoSize = True
        Me.chkTolerance3.Location = New System.Drawing.Point(3, 66)
        Me.chkTolerance3.Name = "chkTolerance3"
        Me.chkTolerance3.Size = New System.Drawing.Size(81, 17)
        Me.chkTolerance3.TabIndex = 5
        Me.chkTolerance3.Text = "CheckBox1"
        Me.chkTolerance3.UseVisualStyleBackColor = True
        '
        'lblDiskSize3
        '
        Me.lblDiskSize3.AutoSize = True
        Me.lblDiskSize3.Location = New System.Drawing.Point(0, 11)
        Me.lblDiskSize3.Name = "lblDiskSize3"
        Me.lblDiskSize3.Size = New System.Drawing.Size(39, 13)
        Me.lblDiskSize3.TabIndex = 0
        Me.lblDiskSize3.Text = "Label3"
        Me.lblDiskSize3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbDisk4
        '
        Me.tbDisk4.Controls.Add(Me.panQuattro)
        Me.tbDisk4.Location = New System.Drawing.Point(4, 22)
        Me.tbDisk4.Name = "tbDisk4"
        Me.tbDisk4.Padding = New System.Windows.Forms.Padding(8)
        Me.tbDisk4.Size = New System.Drawing.Size(497, 156)
        Me.tbDisk4.TabIndex = 3
        Me.tbDisk4.Text = "Disk 4"
        Me.tbDisk4.UseVisualStyleBackColor = True
        '
        'panQuattro
        '
        Me.panQuattro.Controls.Add(Me.optSCSI4)
        Me.panQuattro.Controls.Add(Me.optIDE4)
        Me.panQuattro.Controls.Add(Me.lblHarddiskFormat4)
        Me.panQuattro.Controls.Add(Me.cboHardDiskFormat4)
        Me.panQuattro.Controls.Add(Me.cboUnit4)
        Me.panQuattro.Controls.Add(Me.nudSize4)
        Me.panQuattro.Controls.Add(Me.chkTolerance4)
        Me.panQuattro.Controls.Add(Me.lblDiskSize4)
        Me.panQuattro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panQuattro.Location = New System.Drawing.Point(8, 8)
        Me.panQuattro.Name = "panQuattro"
        Me.panQuattro.Size = New System.Drawing.Size(481, 140)
        Me.panQuattro.TabIndex = 4
        '
        'optSCSI4
        '
        Me.optSCSI4.AutoSize = True
        Me.optSCSI4.Checked = True
        Me.optSCSI4.Location = New System.Drawing.Point(3, 116)
        Me.optSCSI4.Name = "optSCSI4"
        Me.optSCSI4.Size = New System.Drawing.Size(90, 17)
        Me.optSCSI4.TabIndex = 7
        Me.optSCSI4.TabStop = True
        Me.optSCSI4.Text = "RadioButton2"
        Me.optSCSI4.UseVisualStyleBackColor = True
        '
        'optIDE4
        '
        Me.optIDE4.AutoSize = True
        Me.optIDE4.Location = New System.Drawing.Point(3, 91)
        Me.optIDE4.Name = "optIDE4"
        Me.optIDE4.Size = New System.Drawing.Size(90, 17)
        Me.optIDE4.TabIndex = 6
        Me.optIDE4.Text = "RadioButton1"
        Me.optIDE4.UseVisualStyleBackColor = True
        '
        'lblHarddiskFormat4
        '
        Me.lblHarddiskFormat4.AutoSize = True
        Me.lblHarddiskFormat4.Location = New System.Drawing.Point(0, 40)
        Me.lblHarddiskFormat4.Name = "lblHarddiskFormat4"
        Me.lblHarddiskFormat4.Size = New System.Drawing.Size(39, 13)
        Me.lblHarddiskFormat4.TabIndex = 3
        Me.lblHarddiskFormat4.Text = "Label3"
        Me.lblHarddiskFormat4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboHardDiskFormat4
        '
        Me.cboHardDiskFormat4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHardDiskFormat4.FormattingEnabled = True
        Me.cboHardDiskFormat4.Location = New System.Drawing.Point(185, 37)
        Me.cboHardDiskFormat4.Name = "cboHardDiskFormat4"
        Me.cboHardDiskFormat4.Size = New System.Drawing.Size(205, 21)
        Me.cboHardDiskFormat4.TabIndex = 4
        '
        'cboUnit4
        '
        Me.cboUnit4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit4.FormattingEnabled = True
        Me.cboUnit4.Location = New System.Drawing.Point(261, 8)
        Me.cboUnit4.Name = "cboUnit4"
        Me.cboUnit4.Size = New System.Drawing.Size(45, 21)
        Me.cboUnit4.TabIndex = 2
        '
        'nudSize4
        '
        Me.nudSize4.Location = New System.Drawing.Point(185, 8)
        Me.nudSize4.Maximum = New Decimal(New Integer() {4194304, 0, 0, 0})
        Me.nudSize4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSize4.Name = "nudSize4"
        Me.nudSize4.Size = New System.Drawing.Size(70, 20)
        Me.nudSize4.TabIndex = 1
        Me.nudSize4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSize4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkTolerance4
        '
        Me.chkTolerance4.AutoSize = True
        Me.chkTolerance4.Location = New System.Drawing.Point(3, 66)
        Me.chkTolerance4.Name = "chkTolerance4"
        Me.chkTolerance4.Size = New System.Drawing.Size(81, 17)
        Me.chkTolerance4.TabIndex = 5
        Me.chkTolerance4.Text = "CheckBox1"
        Me.chkTolerance4.UseVisualStyleBackColor = True
        '
        'lblDiskSize4
        '
        Me.lblDiskSize4.AutoSize = True
        Me.lblDiskSize4.Location = New System.Drawing.Point(0, 11)
        Me.lblDiskSize4.Name = "lblDiskSize4"
        Me.lblDiskSize4.Size = New System.Drawing.Size(39, 13)
        Me.lblDiskSize4.TabIndex = 0
        Me.lblDiskSize4.Text = "Label3"
        Me.lblDiskSize4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMaxIDEDisks
        '
        Me.lblMaxIDEDisks.AutoSize = True
        Me.lblMaxIDEDisks.Location = New System.Drawing.Point(8, 283)
        Me.lblMaxIDEDisks.Name = "lblMaxIDEDisks"
        Me.lblMaxIDEDisks.Size = New System.Drawing.Size(79, 13)
        Me.lblMaxIDEDisks.TabIndex = 9
        Me.lblMaxIDEDisks.Text = "max. IDE Disks"
        Me.lblMaxIDEDisks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.cboDiskCount)
        Me.panTop.Controls.Add(Me.lblDiskCount)
        Me.panTop.Location = New System.Drawing.Point(8, 64)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(505, 29)
        Me.panTop.TabIndex = 0
        '
        'cboDiskCount
        '
        Me.cboDiskCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDiskCount.FormattingEnabled = True
        Me.cboDiskCount.Location = New System.Drawing.Point(230, 0)
        Me.cboDiskCount.Name = "cboDiskCount"
        Me.cboDiskCount.Size = New System.Drawing.Size(121, 21)
        Me.cboDiskCount.TabIndex = 1
        '
        'lblDiskCount
        '
        Me.lblDiskCount.AutoSize = True
        Me.lblDiskCount.Location = New System.Drawing.Point(0, 3)
        Me.lblDiskCount.Name = "lblDiskCount"
        Me.lblDiskCount.Size = New System.Drawing.Size(39, 13)
        Me.lblDiskCount.TabIndex = 0
        Me.lblDiskCount.Text = "Label1"
        Me.lblDiskCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CreateDiskPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.lblMaxIDEDisks)
        Me.Controls.Add(Me.tctDisks)
        Me.Controls.Add(Me.txtDSSize)
        Me.Controls.Add(Me.txtDatastore)
        Me.Controls.Add(Me.lblDSSize)
        Me.Controls.Add(Me.lblDatastore)
        Me.Name = "CreateDiskPage"
        Me.Size = New System.Drawing.Size(519, 304)
        Me.tctDisks.ResumeLayout(False)
        Me.tbDisk1.ResumeLayout(False)
        Me.panUno.ResumeLayout(False)
        Me.panUno.PerformLayout()
        CType(Me.nudSize1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbDisk2.ResumeLayout(False)
        Me.panDue.ResumeLayout(False)
        Me.panDue.PerformLayout()
        CType(Me.nudSize2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbDisk3.ResumeLayout(False)
        Me.panTre.ResumeLayout(False)
        Me.panTre.PerformLayout()
        CType(Me.nudSize3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbDisk4.ResumeLayout(False)
        Me.panQuattro.ResumeLayout(False)
        Me.panQuattro.PerformLayout()
        CType(Me.nudSize4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDatastore As System.Windows.Forms.Label
    Friend WithEvents lblDSSize As System.Windows.Forms.Label
    Friend WithEvents txtDatastore As System.Windows.Forms.TextBox
    Friend WithEvents txtDSSize As System.Windows.Forms.TextBox
    Friend WithEvents tctDisks As System.Windows.Forms.TabControl
    Friend WithEvents tbDisk1 As System.Windows.Forms.TabPage
    Friend WithEvents panUno As System.Windows.Forms.Panel
    Friend WithEvents lblHarddiskFormat1 As System.Windows.Forms.Label
    Friend WithEvents cboHardDiskFormat1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboUnit1 As System.Windows.Forms.ComboBox
    Friend WithEvents nudSize1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTolerance1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblDiskSize1 As System.Windows.Forms.Label
    Friend WithEvents tbDisk2 As System.Windows.Forms.TabPage
    Friend WithEvents panDue As System.Windows.Forms.Panel
    Friend WithEvents lblHarddiskFormat2 As System.Windows.Forms.Label
    Friend WithEvents cboHardDiskFormat2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboUnit2 As System.Windows.Forms.ComboBox
    Friend WithEvents nudSize2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTolerance2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblDiskSize2 As System.Windows.Forms.Label
    Friend WithEvents tbDisk3 As System.Windows.Forms.TabPage
    Friend WithEvents panTre As System.Windows.Forms.Panel
    Friend WithEvents lblHarddiskFormat3 As System.Windows.Forms.Label
    Friend WithEvents cboHardDiskFormat3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboUnit3 As System.Windows.Forms.ComboBox
    Friend WithEvents nudSize3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTolerance3 As System.Windows.Forms.CheckBox
    Friend WithEvents lblDiskSize3 As System.Windows.Forms.Label
    Friend WithEvents tbDisk4 As System.Windows.Forms.TabPage
    Friend WithEvents panQuattro As System.Windows.Forms.Panel
    Friend WithEvents lblHarddiskFormat4 As System.Windows.Forms.Label
    Friend WithEvents cboHardDiskFormat4 As System.Windows.Forms.ComboBox
    Friend WithEvents cboUnit4 As System.Windows.Forms.ComboBox
    Friend WithEvents nudSize4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTolerance4 As System.Windows.Forms.CheckBox
    Friend WithEvents lblDiskSize4 As System.Windows.Forms.Label
    Friend WithEvents optSCSI1 As System.Windows.Forms.RadioButton
    Friend WithEvents optIDE1 As System.Windows.Forms.RadioButton
    Friend WithEvents optSCSI2 As System.Windows.Forms.RadioButton
    Friend WithEvents optIDE2 As System.Windows.Forms.RadioButton
    Friend WithEvents optSCSI3 As System.Windows.Forms.RadioButton
    Friend WithEvents optIDE3 As System.Windows.Forms.RadioButton
    Friend WithEvents optSCSI4 As System.Windows.Forms.RadioButton
    Friend WithEvents optIDE4 As System.Windows.Forms.RadioButton
    Friend WithEvents lblMaxIDEDisks As System.Windows.Forms.Label
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents cboDiskCount As System.Windows.Forms.ComboBox
    Friend WithEvents lblDiskCount As System.Windows.Forms.Label
End Class
End Namespace
