namespace PlugInRDP.Controls
{
    partial class LocalResourcesPropertiesControl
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
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX9 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX8 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX7 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX6 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxPrinter = new System.Windows.Forms.CheckBox();
            this.checkBoxClipboard = new System.Windows.Forms.CheckBox();
            this.checkBoxDiskDrives = new System.Windows.Forms.CheckBox();
            this.checkBoxPnpDevices = new System.Windows.Forms.CheckBox();
            this.checkBoxSerialPorts = new System.Windows.Forms.CheckBox();
            this.checkBoxSmartCards = new System.Windows.Forms.CheckBox();
            this.labelXKeyboard = new DevComponents.DotNetBar.LabelX();
            this.labelXRemoteAudioSettings = new DevComponents.DotNetBar.LabelX();
            this.labelXRedirect = new DevComponents.DotNetBar.LabelX();
            this.labelKeyboardCombinations = new System.Windows.Forms.Label();
            this.labelRemoteAudioPlayback = new System.Windows.Forms.Label();
            this.labelRemoteAudioRecording = new System.Windows.Forms.Label();
            this.comboBoxExKeyboard = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.comboBoxExPlayback = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.comboBoxExRecording = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.buttonCustomizeLocalResources = new System.Windows.Forms.Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX9, 0, 12);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX8, 0, 11);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX7, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX6, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 10);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxPrinter, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxClipboard, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxDiskDrives, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxPnpDevices, 1, 10);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxSerialPorts, 1, 11);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxSmartCards, 1, 12);
            this.tableLayoutPanel1.Controls.Add(this.labelXKeyboard, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelXRemoteAudioSettings, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelXRedirect, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.labelKeyboardCombinations, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.labelRemoteAudioPlayback, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelRemoteAudioRecording, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExKeyboard, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExPlayback, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExRecording, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.buttonCustomizeLocalResources, 1, 9);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 14;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(643, 408);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // checkBoxX9
            // 
            this.checkBoxX9.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX9.BackgroundStyle.Class = "";
            this.checkBoxX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX9.Location = new System.Drawing.Point(3, 324);
            this.checkBoxX9.Name = "checkBoxX9";
            this.checkBoxX9.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX9.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX9.TabIndex = 22;
            this.checkBoxX9.Tag = "MultiEdit:RdpSmartCard";
            this.checkBoxX9.Visible = false;
            // 
            // checkBoxX8
            // 
            this.checkBoxX8.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX8.BackgroundStyle.Class = "";
            this.checkBoxX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX8.Location = new System.Drawing.Point(3, 297);
            this.checkBoxX8.Name = "checkBoxX8";
            this.checkBoxX8.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX8.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX8.TabIndex = 20;
            this.checkBoxX8.Tag = "MultiEdit:RdpSerialPorts";
            this.checkBoxX8.Visible = false;
            // 
            // checkBoxX7
            // 
            this.checkBoxX7.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX7.BackgroundStyle.Class = "";
            this.checkBoxX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX7.Location = new System.Drawing.Point(3, 216);
            this.checkBoxX7.Name = "checkBoxX7";
            this.checkBoxX7.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX7.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX7.TabIndex = 14;
            this.checkBoxX7.Tag = "MultiEdit:RdpClipboard";
            this.checkBoxX7.Visible = false;
            // 
            // checkBoxX6
            // 
            this.checkBoxX6.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX6.BackgroundStyle.Class = "";
            this.checkBoxX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX6.Location = new System.Drawing.Point(3, 243);
            this.checkBoxX6.Name = "checkBoxX6";
            this.checkBoxX6.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX6.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX6.TabIndex = 16;
            this.checkBoxX6.Tag = "MultiEdit:RdpDiskDrives";
            this.checkBoxX6.Visible = false;
            // 
            // checkBoxX5
            // 
            this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX5.BackgroundStyle.Class = "";
            this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX5.Location = new System.Drawing.Point(3, 270);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX5.TabIndex = 18;
            this.checkBoxX5.Tag = "MultiEdit:RdpPlugAndPlay";
            this.checkBoxX5.Visible = false;
            // 
            // checkBoxX3
            // 
            this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX3.BackgroundStyle.Class = "";
            this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX3.Location = new System.Drawing.Point(3, 189);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX3.TabIndex = 12;
            this.checkBoxX3.Tag = "MultiEdit:RdpPrinter";
            this.checkBoxX3.Visible = false;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX2.TabIndex = 1;
            this.checkBoxX2.Tag = "MultiEdit:RdpApplyWindowsKeys";
            this.checkBoxX2.Visible = false;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 127);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX1.TabIndex = 8;
            this.checkBoxX1.Tag = "MultiEdit:RdpRemoteAudioRecording";
            this.checkBoxX1.Visible = false;
            // 
            // checkBoxX4
            // 
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 100);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX4.TabIndex = 5;
            this.checkBoxX4.Tag = "MultiEdit:RdpRemoteAudio";
            this.checkBoxX4.Visible = false;
            // 
            // checkBoxPrinter
            // 
            this.checkBoxPrinter.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxPrinter, 3);
            this.checkBoxPrinter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxPrinter.Location = new System.Drawing.Point(28, 189);
            this.checkBoxPrinter.Name = "checkBoxPrinter";
            this.checkBoxPrinter.Size = new System.Drawing.Size(612, 21);
            this.checkBoxPrinter.TabIndex = 13;
            this.checkBoxPrinter.Text = "Printer";
            // 
            // checkBoxClipboard
            // 
            this.checkBoxClipboard.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxClipboard, 3);
            this.checkBoxClipboard.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxClipboard.Location = new System.Drawing.Point(28, 216);
            this.checkBoxClipboard.Name = "checkBoxClipboard";
            this.checkBoxClipboard.Size = new System.Drawing.Size(612, 21);
            this.checkBoxClipboard.TabIndex = 15;
            this.checkBoxClipboard.Text = "Clipboard";
            // 
            // checkBoxDiskDrives
            // 
            this.checkBoxDiskDrives.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxDiskDrives, 3);
            this.checkBoxDiskDrives.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxDiskDrives.Location = new System.Drawing.Point(28, 243);
            this.checkBoxDiskDrives.Name = "checkBoxDiskDrives";
            this.checkBoxDiskDrives.Size = new System.Drawing.Size(612, 21);
            this.checkBoxDiskDrives.TabIndex = 17;
            this.checkBoxDiskDrives.Text = "Disk drives (Clipboard must also be selected)";
            this.checkBoxDiskDrives.ThreeState = true;
            this.checkBoxDiskDrives.UseVisualStyleBackColor = true;
            // 
            // checkBoxPnpDevices
            // 
            this.checkBoxPnpDevices.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxPnpDevices, 3);
            this.checkBoxPnpDevices.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxPnpDevices.Location = new System.Drawing.Point(28, 297);
            this.checkBoxPnpDevices.Name = "checkBoxPnpDevices";
            this.checkBoxPnpDevices.Size = new System.Drawing.Size(612, 21);
            this.checkBoxPnpDevices.TabIndex = 19;
            this.checkBoxPnpDevices.Text = "Supported Plug and Play (PnP) devices";
            this.checkBoxPnpDevices.UseVisualStyleBackColor = true;
            // 
            // checkBoxSerialPorts
            // 
            this.checkBoxSerialPorts.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxSerialPorts, 3);
            this.checkBoxSerialPorts.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxSerialPorts.Location = new System.Drawing.Point(28, 324);
            this.checkBoxSerialPorts.Name = "checkBoxSerialPorts";
            this.checkBoxSerialPorts.Size = new System.Drawing.Size(612, 21);
            this.checkBoxSerialPorts.TabIndex = 21;
            this.checkBoxSerialPorts.Text = "Serial Ports";
            this.checkBoxSerialPorts.UseVisualStyleBackColor = true;
            // 
            // checkBoxSmartCards
            // 
            this.checkBoxSmartCards.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxSmartCards, 3);
            this.checkBoxSmartCards.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxSmartCards.Location = new System.Drawing.Point(28, 351);
            this.checkBoxSmartCards.Name = "checkBoxSmartCards";
            this.checkBoxSmartCards.Size = new System.Drawing.Size(612, 21);
            this.checkBoxSmartCards.TabIndex = 23;
            this.checkBoxSmartCards.Text = "Smart cards";
            this.checkBoxSmartCards.UseVisualStyleBackColor = true;
            // 
            // labelXKeyboard
            // 
            // 
            // 
            // 
            this.labelXKeyboard.BackgroundStyle.Class = "";
            this.labelXKeyboard.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXKeyboard, 4);
            this.labelXKeyboard.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXKeyboard.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXKeyboard.Location = new System.Drawing.Point(3, 3);
            this.labelXKeyboard.Name = "labelXKeyboard";
            this.labelXKeyboard.Size = new System.Drawing.Size(637, 29);
            this.labelXKeyboard.TabIndex = 0;
            this.labelXKeyboard.Text = "Keyboard";
            // 
            // labelXRemoteAudioSettings
            // 
            // 
            // 
            // 
            this.labelXRemoteAudioSettings.BackgroundStyle.Class = "";
            this.labelXRemoteAudioSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXRemoteAudioSettings, 4);
            this.labelXRemoteAudioSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXRemoteAudioSettings.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXRemoteAudioSettings.Location = new System.Drawing.Point(3, 65);
            this.labelXRemoteAudioSettings.Name = "labelXRemoteAudioSettings";
            this.labelXRemoteAudioSettings.Size = new System.Drawing.Size(637, 29);
            this.labelXRemoteAudioSettings.TabIndex = 4;
            this.labelXRemoteAudioSettings.Text = "Remote audio settings";
            // 
            // labelXRedirect
            // 
            // 
            // 
            // 
            this.labelXRedirect.BackgroundStyle.Class = "";
            this.labelXRedirect.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXRedirect, 4);
            this.labelXRedirect.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXRedirect.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXRedirect.Location = new System.Drawing.Point(3, 154);
            this.labelXRedirect.Name = "labelXRedirect";
            this.labelXRedirect.Size = new System.Drawing.Size(637, 29);
            this.labelXRedirect.TabIndex = 11;
            this.labelXRedirect.Text = "Redirect the following";
            // 
            // labelKeyboardCombinations
            // 
            this.labelKeyboardCombinations.AutoSize = true;
            this.labelKeyboardCombinations.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelKeyboardCombinations.Location = new System.Drawing.Point(28, 35);
            this.labelKeyboardCombinations.Name = "labelKeyboardCombinations";
            this.labelKeyboardCombinations.Size = new System.Drawing.Size(194, 27);
            this.labelKeyboardCombinations.TabIndex = 2;
            this.labelKeyboardCombinations.Text = "Apply Window key combinations (for example Alt+Tab):";
            this.labelKeyboardCombinations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelRemoteAudioPlayback
            // 
            this.labelRemoteAudioPlayback.AutoSize = true;
            this.labelRemoteAudioPlayback.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelRemoteAudioPlayback.Location = new System.Drawing.Point(28, 97);
            this.labelRemoteAudioPlayback.Name = "labelRemoteAudioPlayback";
            this.labelRemoteAudioPlayback.Size = new System.Drawing.Size(194, 27);
            this.labelRemoteAudioPlayback.TabIndex = 6;
            this.labelRemoteAudioPlayback.Text = "Remote audio playback:";
            this.labelRemoteAudioPlayback.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelRemoteAudioRecording
            // 
            this.labelRemoteAudioRecording.AutoSize = true;
            this.labelRemoteAudioRecording.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelRemoteAudioRecording.Location = new System.Drawing.Point(28, 124);
            this.labelRemoteAudioRecording.Name = "labelRemoteAudioRecording";
            this.labelRemoteAudioRecording.Size = new System.Drawing.Size(194, 27);
            this.labelRemoteAudioRecording.TabIndex = 9;
            this.labelRemoteAudioRecording.Text = "Remote audio recording:";
            this.labelRemoteAudioRecording.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboBoxExKeyboard
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExKeyboard, 2);
            this.comboBoxExKeyboard.DisplayMember = "Text";
            this.comboBoxExKeyboard.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExKeyboard.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExKeyboard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExKeyboard.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.comboBoxExKeyboard.FormattingEnabled = true;
            this.comboBoxExKeyboard.ItemHeight = 14;
            this.comboBoxExKeyboard.Location = new System.Drawing.Point(228, 38);
            this.comboBoxExKeyboard.Name = "comboBoxExKeyboard";
            this.comboBoxExKeyboard.Size = new System.Drawing.Size(412, 20);
            this.comboBoxExKeyboard.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboBoxExKeyboard.TabIndex = 3;
            // 
            // comboBoxExPlayback
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExPlayback, 2);
            this.comboBoxExPlayback.DisplayMember = "Text";
            this.comboBoxExPlayback.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExPlayback.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExPlayback.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExPlayback.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.comboBoxExPlayback.FormattingEnabled = true;
            this.comboBoxExPlayback.ItemHeight = 14;
            this.comboBoxExPlayback.Location = new System.Drawing.Point(228, 100);
            this.comboBoxExPlayback.Name = "comboBoxExPlayback";
            this.comboBoxExPlayback.Size = new System.Drawing.Size(412, 20);
            this.comboBoxExPlayback.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboBoxExPlayback.TabIndex = 7;
            // 
            // comboBoxExRecording
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExRecording, 2);
            this.comboBoxExRecording.DisplayMember = "Text";
            this.comboBoxExRecording.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExRecording.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExRecording.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExRecording.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.comboBoxExRecording.FormattingEnabled = true;
            this.comboBoxExRecording.ItemHeight = 14;
            this.comboBoxExRecording.Location = new System.Drawing.Point(228, 127);
            this.comboBoxExRecording.Name = "comboBoxExRecording";
            this.comboBoxExRecording.Size = new System.Drawing.Size(412, 20);
            this.comboBoxExRecording.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboBoxExRecording.TabIndex = 10;
            // 
            // buttonCustomizeLocalResources
            // 
            this.buttonCustomizeLocalResources.AutoSize = true;
            this.buttonCustomizeLocalResources.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.SetColumnSpan(this.buttonCustomizeLocalResources, 3);
            this.buttonCustomizeLocalResources.Location = new System.Drawing.Point(28, 270);
            this.buttonCustomizeLocalResources.Name = "buttonCustomizeLocalResources";
            this.buttonCustomizeLocalResources.Size = new System.Drawing.Size(96, 21);
            this.buttonCustomizeLocalResources.TabIndex = 25;
            this.buttonCustomizeLocalResources.Text = "Customize drives";
            this.buttonCustomizeLocalResources.UseVisualStyleBackColor = true;
            this.buttonCustomizeLocalResources.Click += new System.EventHandler(this.buttonCustomizeLocalResources_Click);
            // 
            // LocalResourcesPropertiesControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "LocalResourcesPropertiesControl";
            this.Size = new System.Drawing.Size(643, 408);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.CheckBox checkBoxPrinter;
        private System.Windows.Forms.CheckBox checkBoxClipboard;
        private System.Windows.Forms.CheckBox checkBoxDiskDrives;
        private System.Windows.Forms.CheckBox checkBoxPnpDevices;
        private System.Windows.Forms.CheckBox checkBoxSerialPorts;
        private System.Windows.Forms.CheckBox checkBoxSmartCards;
        private DevComponents.DotNetBar.LabelX labelXKeyboard;
        private DevComponents.DotNetBar.LabelX labelXRemoteAudioSettings;
        private DevComponents.DotNetBar.LabelX labelXRedirect;
        private System.Windows.Forms.Label labelKeyboardCombinations;
        private System.Windows.Forms.Label labelRemoteAudioPlayback;
        private System.Windows.Forms.Label labelRemoteAudioRecording;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExKeyboard;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExPlayback;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExRecording;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX9;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX8;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX7;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX6;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private System.Windows.Forms.Button buttonCustomizeLocalResources;
    }
}
