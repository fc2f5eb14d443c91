namespace prileno.vRDCommonLib.Controls.ConnectionProperties.VNC
{
	partial class Experience
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.checkBoxX7 = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.lblAppearance = new DevComponents.DotNetBar.LabelX();
			this.lblCompressionAndQuality = new DevComponents.DotNetBar.LabelX();
			this.chkCustomCompression = new System.Windows.Forms.CheckBox();
			this.lblCustomCompressionMin = new System.Windows.Forms.Label();
			this.lblAutoSizeMode = new System.Windows.Forms.Label();
			this.chkViewOnly = new System.Windows.Forms.CheckBox();
			this.chk8BitColorMode = new System.Windows.Forms.CheckBox();
			this.cbAutoSizeMode = new System.Windows.Forms.ComboBox();
			this.tbCustomCompression = new System.Windows.Forms.TrackBar();
			this.lblCustomCompressionMax = new System.Windows.Forms.Label();
			this.chkJpegQuality = new System.Windows.Forms.CheckBox();
			this.tbJpegCompression = new System.Windows.Forms.TrackBar();
			this.lblJpegCompressionMin = new System.Windows.Forms.Label();
			this.lblJpegCompressionMax = new System.Windows.Forms.Label();
			this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.checkBoxX6 = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.lblEncryption = new DevComponents.DotNetBar.LabelX();
			this.chkDsmEncryption = new System.Windows.Forms.CheckBox();
			this.lblEncryptionKeyPath = new System.Windows.Forms.Label();
			this.txtEncryptionKeyPath = new System.Windows.Forms.TextBox();
			this.btnBrowseEncryptionKey = new DevComponents.DotNetBar.ButtonX();
			this.checkBoxX10 = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.toolTip2 = new System.Windows.Forms.ToolTip(this.components);
			this.tableLayoutPanel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.tbCustomCompression)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tbJpegCompression)).BeginInit();
			this.SuspendLayout();
			// 
			// tableLayoutPanel1
			// 
			this.tableLayoutPanel1.AutoScroll = true;
			this.tableLayoutPanel1.AutoSize = true;
			this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.tableLayoutPanel1.ColumnCount = 7;
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 153F));
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40F));
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel1.Controls.Add(this.checkBoxX7, 0, 11);
			this.tableLayoutPanel1.Controls.Add(this.lblAppearance, 0, 3);
			this.tableLayoutPanel1.Controls.Add(this.lblCompressionAndQuality, 0, 7);
			this.tableLayoutPanel1.Controls.Add(this.chkCustomCompression, 1, 8);
			this.tableLayoutPanel1.Controls.Add(this.lblCustomCompressionMin, 2, 9);
			this.tableLayoutPanel1.Controls.Add(this.lblAutoSizeMode, 1, 4);
			this.tableLayoutPanel1.Controls.Add(this.chkViewOnly, 1, 5);
			this.tableLayoutPanel1.Controls.Add(this.chk8BitColorMode, 1, 6);
			this.tableLayoutPanel1.Controls.Add(this.cbAutoSizeMode, 4, 4);
			this.tableLayoutPanel1.Controls.Add(this.tbCustomCompression, 3, 9);
			this.tableLayoutPanel1.Controls.Add(this.lblCustomCompressionMax, 5, 9);
			this.tableLayoutPanel1.Controls.Add(this.chkJpegQuality, 1, 10);
			this.tableLayoutPanel1.Controls.Add(this.tbJpegCompression, 3, 11);
			this.tableLayoutPanel1.Controls.Add(this.lblJpegCompressionMin, 2, 11);
			this.tableLayoutPanel1.Controls.Add(this.lblJpegCompressionMax, 5, 11);
			this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 4);
			this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 5);
			this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 6);
			this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 8);
			this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 9);
			this.tableLayoutPanel1.Controls.Add(this.checkBoxX6, 0, 10);
			this.tableLayoutPanel1.Controls.Add(this.lblEncryption, 0, 0);
			this.tableLayoutPanel1.Controls.Add(this.chkDsmEncryption, 1, 1);
			this.tableLayoutPanel1.Controls.Add(this.lblEncryptionKeyPath, 1, 2);
			this.tableLayoutPanel1.Controls.Add(this.txtEncryptionKeyPath, 4, 2);
			this.tableLayoutPanel1.Controls.Add(this.btnBrowseEncryptionKey, 5, 2);
			this.tableLayoutPanel1.Controls.Add(this.checkBoxX10, 0, 2);
			this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(4);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			this.tableLayoutPanel1.RowCount = 13;
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanel1.Size = new System.Drawing.Size(575, 442);
			this.tableLayoutPanel1.TabIndex = 0;
			// 
			// checkBoxX7
			// 
			this.checkBoxX7.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
			this.checkBoxX7.BackgroundStyle.Class = "";
			this.checkBoxX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxX7.Dock = System.Windows.Forms.DockStyle.Fill;
			this.checkBoxX7.Location = new System.Drawing.Point(3, 327);
			this.checkBoxX7.Name = "checkBoxX7";
			this.checkBoxX7.Size = new System.Drawing.Size(19, 26);
			this.checkBoxX7.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxX7.TabIndex = 25;
			this.checkBoxX7.Tag = "MultiEdit:VNCJPEGCompressionValue";
			this.checkBoxX7.TextVisible = false;
			this.checkBoxX7.Visible = false;
			// 
			// lblAppearance
			// 
			this.lblAppearance.BackgroundStyle.Class = "";
			this.lblAppearance.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.tableLayoutPanel1.SetColumnSpan(this.lblAppearance, 6);
			this.lblAppearance.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblAppearance.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblAppearance.Location = new System.Drawing.Point(3, 92);
			this.lblAppearance.Name = "lblAppearance";
			this.lblAppearance.Size = new System.Drawing.Size(569, 29);
			this.lblAppearance.TabIndex = 7;
			this.lblAppearance.Text = "Appearance";
			// 
			// lblCompressionAndQuality
			// 
			this.lblCompressionAndQuality.BackgroundStyle.Class = "";
			this.lblCompressionAndQuality.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.tableLayoutPanel1.SetColumnSpan(this.lblCompressionAndQuality, 6);
			this.lblCompressionAndQuality.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblCompressionAndQuality.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblCompressionAndQuality.Location = new System.Drawing.Point(3, 208);
			this.lblCompressionAndQuality.Name = "lblCompressionAndQuality";
			this.lblCompressionAndQuality.Size = new System.Drawing.Size(569, 29);
			this.lblCompressionAndQuality.TabIndex = 15;
			this.lblCompressionAndQuality.Text = "Compression && Quality";
			// 
			// chkCustomCompression
			// 
			this.chkCustomCompression.AutoSize = true;
			this.tableLayoutPanel1.SetColumnSpan(this.chkCustomCompression, 5);
			this.chkCustomCompression.Dock = System.Windows.Forms.DockStyle.Fill;
			this.chkCustomCompression.Location = new System.Drawing.Point(28, 243);
			this.chkCustomCompression.Name = "chkCustomCompression";
			this.chkCustomCompression.Size = new System.Drawing.Size(544, 21);
			this.chkCustomCompression.TabIndex = 17;
			this.chkCustomCompression.Text = "Custom compression:";
			this.chkCustomCompression.UseVisualStyleBackColor = true;
			this.chkCustomCompression.CheckedChanged += new System.EventHandler(this.chkCustomCompression_CheckedChanged);
			// 
			// lblCustomCompressionMin
			// 
			this.lblCustomCompressionMin.AutoSize = true;
			this.lblCustomCompressionMin.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblCustomCompressionMin.Location = new System.Drawing.Point(48, 267);
			this.lblCustomCompressionMin.Name = "lblCustomCompressionMin";
			this.lblCustomCompressionMin.Size = new System.Drawing.Size(16, 32);
			this.lblCustomCompressionMin.TabIndex = 20;
			this.lblCustomCompressionMin.Text = "1";
			this.lblCustomCompressionMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// lblAutoSizeMode
			// 
			this.lblAutoSizeMode.AutoSize = true;
			this.tableLayoutPanel1.SetColumnSpan(this.lblAutoSizeMode, 3);
			this.lblAutoSizeMode.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblAutoSizeMode.Location = new System.Drawing.Point(28, 124);
			this.lblAutoSizeMode.Name = "lblAutoSizeMode";
			this.lblAutoSizeMode.Size = new System.Drawing.Size(189, 27);
			this.lblAutoSizeMode.TabIndex = 9;
			this.lblAutoSizeMode.Text = "Auto Si&ze Mode:";
			this.lblAutoSizeMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// chkViewOnly
			// 
			this.chkViewOnly.AutoSize = true;
			this.tableLayoutPanel1.SetColumnSpan(this.chkViewOnly, 5);
			this.chkViewOnly.Dock = System.Windows.Forms.DockStyle.Fill;
			this.chkViewOnly.Location = new System.Drawing.Point(28, 154);
			this.chkViewOnly.Name = "chkViewOnly";
			this.chkViewOnly.Size = new System.Drawing.Size(544, 21);
			this.chkViewOnly.TabIndex = 12;
			this.chkViewOnly.Text = "View only";
			this.chkViewOnly.UseVisualStyleBackColor = true;
			// 
			// chk8BitColorMode
			// 
			this.chk8BitColorMode.AutoSize = true;
			this.tableLayoutPanel1.SetColumnSpan(this.chk8BitColorMode, 5);
			this.chk8BitColorMode.Dock = System.Windows.Forms.DockStyle.Fill;
			this.chk8BitColorMode.Location = new System.Drawing.Point(28, 181);
			this.chk8BitColorMode.Name = "chk8BitColorMode";
			this.chk8BitColorMode.Size = new System.Drawing.Size(544, 21);
			this.chk8BitColorMode.TabIndex = 14;
			this.chk8BitColorMode.Text = "8-bit color mode";
			this.chk8BitColorMode.UseVisualStyleBackColor = true;
			// 
			// cbAutoSizeMode
			// 
			this.tableLayoutPanel1.SetColumnSpan(this.cbAutoSizeMode, 2);
			this.cbAutoSizeMode.Dock = System.Windows.Forms.DockStyle.Fill;
			this.cbAutoSizeMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbAutoSizeMode.FormattingEnabled = true;
			this.cbAutoSizeMode.Location = new System.Drawing.Point(223, 127);
			this.cbAutoSizeMode.Name = "cbAutoSizeMode";
			this.cbAutoSizeMode.Size = new System.Drawing.Size(349, 21);
			this.cbAutoSizeMode.TabIndex = 10;
			// 
			// tbCustomCompression
			// 
			this.tableLayoutPanel1.SetColumnSpan(this.tbCustomCompression, 2);
			this.tbCustomCompression.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tbCustomCompression.Location = new System.Drawing.Point(70, 270);
			this.tbCustomCompression.Maximum = 9;
			this.tbCustomCompression.Minimum = 1;
			this.tbCustomCompression.Name = "tbCustomCompression";
			this.tbCustomCompression.Size = new System.Drawing.Size(462, 26);
			this.tbCustomCompression.TabIndex = 21;
			this.tbCustomCompression.Value = 1;
			this.tbCustomCompression.ValueChanged += new System.EventHandler(this.tbCustomCompression_ValueChanged);
			// 
			// lblCustomCompressionMax
			// 
			this.lblCustomCompressionMax.AutoSize = true;
			this.lblCustomCompressionMax.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblCustomCompressionMax.Location = new System.Drawing.Point(539, 267);
			this.lblCustomCompressionMax.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblCustomCompressionMax.Name = "lblCustomCompressionMax";
			this.lblCustomCompressionMax.Size = new System.Drawing.Size(32, 32);
			this.lblCustomCompressionMax.TabIndex = 22;
			this.lblCustomCompressionMax.Text = "9";
			this.lblCustomCompressionMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// chkJpegQuality
			// 
			this.chkJpegQuality.AutoSize = true;
			this.tableLayoutPanel1.SetColumnSpan(this.chkJpegQuality, 5);
			this.chkJpegQuality.Dock = System.Windows.Forms.DockStyle.Fill;
			this.chkJpegQuality.Location = new System.Drawing.Point(28, 302);
			this.chkJpegQuality.Name = "chkJpegQuality";
			this.chkJpegQuality.Size = new System.Drawing.Size(544, 19);
			this.chkJpegQuality.TabIndex = 24;
			this.chkJpegQuality.Text = "JPEG quality:";
			this.chkJpegQuality.UseVisualStyleBackColor = true;
			this.chkJpegQuality.CheckedChanged += new System.EventHandler(this.chkJpegCompression_CheckedChanged);
			// 
			// tbJpegCompression
			// 
			this.tableLayoutPanel1.SetColumnSpan(this.tbJpegCompression, 2);
			this.tbJpegCompression.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tbJpegCompression.Location = new System.Drawing.Point(70, 327);
			this.tbJpegCompression.Maximum = 9;
			this.tbJpegCompression.Name = "tbJpegCompression";
			this.tbJpegCompression.Size = new System.Drawing.Size(462, 26);
			this.tbJpegCompression.TabIndex = 27;
			this.tbJpegCompression.ValueChanged += new System.EventHandler(this.tbJpegCompression_ValueChanged);
			// 
			// lblJpegCompressionMin
			// 
			this.lblJpegCompressionMin.AutoSize = true;
			this.lblJpegCompressionMin.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblJpegCompressionMin.Location = new System.Drawing.Point(48, 324);
			this.lblJpegCompressionMin.Name = "lblJpegCompressionMin";
			this.lblJpegCompressionMin.Size = new System.Drawing.Size(16, 32);
			this.lblJpegCompressionMin.TabIndex = 26;
			this.lblJpegCompressionMin.Text = "0";
			this.lblJpegCompressionMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// lblJpegCompressionMax
			// 
			this.lblJpegCompressionMax.AutoSize = true;
			this.lblJpegCompressionMax.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblJpegCompressionMax.Location = new System.Drawing.Point(539, 324);
			this.lblJpegCompressionMax.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblJpegCompressionMax.Name = "lblJpegCompressionMax";
			this.lblJpegCompressionMax.Size = new System.Drawing.Size(32, 32);
			this.lblJpegCompressionMax.TabIndex = 0;
			this.lblJpegCompressionMax.Text = "9";
			this.lblJpegCompressionMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// checkBoxX4
			// 
			this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
			this.checkBoxX4.BackgroundStyle.Class = "";
			this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
			this.checkBoxX4.Location = new System.Drawing.Point(3, 127);
			this.checkBoxX4.Name = "checkBoxX4";
			this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
			this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxX4.TabIndex = 8;
			this.checkBoxX4.Tag = "MultiEdit:VNCAutoSizeMode";
			this.checkBoxX4.TextVisible = false;
			this.checkBoxX4.Visible = false;
			// 
			// checkBoxX1
			// 
			this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
			this.checkBoxX1.BackgroundStyle.Class = "";
			this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.checkBoxX1.Location = new System.Drawing.Point(3, 154);
			this.checkBoxX1.Name = "checkBoxX1";
			this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
			this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxX1.TabIndex = 11;
			this.checkBoxX1.Tag = "MultiEdit:VNCViewOnly";
			this.checkBoxX1.TextVisible = false;
			this.checkBoxX1.Visible = false;
			// 
			// checkBoxX2
			// 
			this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
			this.checkBoxX2.BackgroundStyle.Class = "";
			this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.checkBoxX2.Location = new System.Drawing.Point(3, 181);
			this.checkBoxX2.Name = "checkBoxX2";
			this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
			this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxX2.TabIndex = 13;
			this.checkBoxX2.Tag = "MultiEdit:VNCEnable8BitColor";
			this.checkBoxX2.TextVisible = false;
			this.checkBoxX2.Visible = false;
			// 
			// checkBoxX3
			// 
			this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
			this.checkBoxX3.BackgroundStyle.Class = "";
			this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
			this.checkBoxX3.Location = new System.Drawing.Point(3, 243);
			this.checkBoxX3.Name = "checkBoxX3";
			this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
			this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxX3.TabIndex = 16;
			this.checkBoxX3.Tag = "MultiEdit:VNCCustomCompression";
			this.checkBoxX3.TextVisible = false;
			this.checkBoxX3.Visible = false;
			// 
			// checkBoxX5
			// 
			this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
			this.checkBoxX5.BackgroundStyle.Class = "";
			this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Top;
			this.checkBoxX5.Location = new System.Drawing.Point(3, 270);
			this.checkBoxX5.Name = "checkBoxX5";
			this.checkBoxX5.Size = new System.Drawing.Size(19, 24);
			this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxX5.TabIndex = 18;
			this.checkBoxX5.Tag = "MultiEdit:VNCCustomCompressionValue";
			this.checkBoxX5.TextVisible = false;
			this.checkBoxX5.Visible = false;
			// 
			// checkBoxX6
			// 
			this.checkBoxX6.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
			this.checkBoxX6.BackgroundStyle.Class = "";
			this.checkBoxX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxX6.Dock = System.Windows.Forms.DockStyle.Fill;
			this.checkBoxX6.Location = new System.Drawing.Point(3, 302);
			this.checkBoxX6.Name = "checkBoxX6";
			this.checkBoxX6.Size = new System.Drawing.Size(19, 19);
			this.checkBoxX6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxX6.TabIndex = 23;
			this.checkBoxX6.Tag = "MultiEdit:VNCJPEGCompression";
			this.checkBoxX6.TextVisible = false;
			this.checkBoxX6.Visible = false;
			// 
			// lblEncryption
			// 
			this.lblEncryption.BackgroundStyle.Class = "";
			this.lblEncryption.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.tableLayoutPanel1.SetColumnSpan(this.lblEncryption, 5);
			this.lblEncryption.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblEncryption.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblEncryption.Location = new System.Drawing.Point(3, 3);
			this.lblEncryption.Name = "lblEncryption";
			this.lblEncryption.Size = new System.Drawing.Size(529, 29);
			this.lblEncryption.TabIndex = 0;
			this.lblEncryption.Text = "UltraVNC DSM Encryption";
			// 
			// chkDsmEncryption
			// 
			this.chkDsmEncryption.AutoSize = true;
			this.tableLayoutPanel1.SetColumnSpan(this.chkDsmEncryption, 4);
			this.chkDsmEncryption.Dock = System.Windows.Forms.DockStyle.Fill;
			this.chkDsmEncryption.Location = new System.Drawing.Point(28, 38);
			this.chkDsmEncryption.Name = "chkDsmEncryption";
			this.chkDsmEncryption.Size = new System.Drawing.Size(504, 21);
			this.chkDsmEncryption.TabIndex = 2;
			this.chkDsmEncryption.Text = "Enabled";
			this.chkDsmEncryption.UseVisualStyleBackColor = true;
			this.chkDsmEncryption.CheckedChanged += new System.EventHandler(this.chkDsmEncryption_CheckedChanged);
			// 
			// lblEncryptionKeyPath
			// 
			this.lblEncryptionKeyPath.AutoSize = true;
			this.tableLayoutPanel1.SetColumnSpan(this.lblEncryptionKeyPath, 3);
			this.lblEncryptionKeyPath.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblEncryptionKeyPath.Location = new System.Drawing.Point(28, 62);
			this.lblEncryptionKeyPath.Name = "lblEncryptionKeyPath";
			this.lblEncryptionKeyPath.Size = new System.Drawing.Size(189, 27);
			this.lblEncryptionKeyPath.TabIndex = 4;
			this.lblEncryptionKeyPath.Text = "Key Path:";
			this.lblEncryptionKeyPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// txtEncryptionKeyPath
			// 
			this.txtEncryptionKeyPath.Dock = System.Windows.Forms.DockStyle.Fill;
			this.txtEncryptionKeyPath.Location = new System.Drawing.Point(223, 65);
			this.txtEncryptionKeyPath.Name = "txtEncryptionKeyPath";
			this.txtEncryptionKeyPath.Size = new System.Drawing.Size(309, 20);
			this.txtEncryptionKeyPath.TabIndex = 5;
			// 
			// btnBrowseEncryptionKey
			// 
			this.btnBrowseEncryptionKey.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.btnBrowseEncryptionKey.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.btnBrowseEncryptionKey.Dock = System.Windows.Forms.DockStyle.Fill;
			this.btnBrowseEncryptionKey.Location = new System.Drawing.Point(538, 65);
			this.btnBrowseEncryptionKey.Name = "btnBrowseEncryptionKey";
			this.btnBrowseEncryptionKey.Size = new System.Drawing.Size(34, 21);
			this.btnBrowseEncryptionKey.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.btnBrowseEncryptionKey.TabIndex = 6;
			this.btnBrowseEncryptionKey.Text = "...";
			this.btnBrowseEncryptionKey.Click += new System.EventHandler(this.btnBrowseEncryptionKey_Click);
			// 
			// checkBoxX10
			// 
			this.checkBoxX10.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
			this.checkBoxX10.BackgroundStyle.Class = "";
			this.checkBoxX10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxX10.Dock = System.Windows.Forms.DockStyle.Fill;
			this.checkBoxX10.Location = new System.Drawing.Point(3, 65);
			this.checkBoxX10.Name = "checkBoxX10";
			this.checkBoxX10.Size = new System.Drawing.Size(19, 21);
			this.checkBoxX10.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxX10.TabIndex = 3;
			this.checkBoxX10.Tag = "MultiEdit:VNCDSMKeyPath";
			this.checkBoxX10.TextVisible = false;
			this.checkBoxX10.Visible = false;
			// 
			// Experience
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.AutoScroll = true;
			this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.Controls.Add(this.tableLayoutPanel1);
			this.Margin = new System.Windows.Forms.Padding(4);
			this.Name = "Experience";
			this.Size = new System.Drawing.Size(575, 442);
			this.tableLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.tbCustomCompression)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tbJpegCompression)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
		private DevComponents.DotNetBar.LabelX lblAppearance;
		private DevComponents.DotNetBar.LabelX lblCompressionAndQuality;
		private System.Windows.Forms.Label lblAutoSizeMode;
		private System.Windows.Forms.ComboBox cbAutoSizeMode;
		private System.Windows.Forms.CheckBox chkViewOnly;
		private System.Windows.Forms.CheckBox chk8BitColorMode;
		private System.Windows.Forms.CheckBox chkCustomCompression;
		private System.Windows.Forms.Label lblCustomCompressionMin;
		private System.Windows.Forms.TrackBar tbCustomCompression;
		private System.Windows.Forms.Label lblCustomCompressionMax;
		private System.Windows.Forms.CheckBox chkJpegQuality;
		private System.Windows.Forms.TrackBar tbJpegCompression;
		private System.Windows.Forms.Label lblJpegCompressionMin;
		private System.Windows.Forms.Label lblJpegCompressionMax;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.ToolTip toolTip2;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX7;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX6;
		private DevComponents.DotNetBar.LabelX lblEncryption;
		private System.Windows.Forms.CheckBox chkDsmEncryption;
		private System.Windows.Forms.Label lblEncryptionKeyPath;
		private System.Windows.Forms.TextBox txtEncryptionKeyPath;
		private DevComponents.DotNetBar.ButtonX btnBrowseEncryptionKey;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX10;
	}
}
