namespace PlugInSSHTelnet.Controls
{
    partial class SSHConnectionPropertiesControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.textBoxPort = new System.Windows.Forms.MaskedTextBox();
            this.comboBoxExSession = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.labelXPutty = new DevComponents.DotNetBar.LabelX();
            this.labelXGeneral = new DevComponents.DotNetBar.LabelX();
            this.labelPort = new System.Windows.Forms.Label();
            this.labelSession = new System.Windows.Forms.Label();
            this.checkBoxCompression = new System.Windows.Forms.CheckBox();
            this.labelXLogSettings = new DevComponents.DotNetBar.LabelX();
            this.labelLogFile = new System.Windows.Forms.Label();
            this.checkBoxAppendLog = new System.Windows.Forms.CheckBox();
            this.textBoxLogFile = new System.Windows.Forms.TextBox();
            this.buttonXConfigure = new DevComponents.DotNetBar.ButtonX();
            this.buttonXPuttyStore = new DevComponents.DotNetBar.ButtonX();
            this.buttonXBrowseLogfile = new DevComponents.DotNetBar.ButtonX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 5;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.textBoxPort, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExSession, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelXPutty, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelXGeneral, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelPort, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.labelSession, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxCompression, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelXLogSettings, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelLogFile, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxAppendLog, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.textBoxLogFile, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.buttonXConfigure, 3, 4);
            this.tableLayoutPanel1.Controls.Add(this.buttonXPuttyStore, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.buttonXBrowseLogfile, 3, 7);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 10;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(642, 411);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // checkBoxX5
            // 
            this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX5.BackgroundStyle.Class = "";
            this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX5.Location = new System.Drawing.Point(3, 216);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.checkBoxX5.TabIndex = 15;
            this.checkBoxX5.Tag = "MultiEdit:SshAppendLog";
            this.checkBoxX5.Visible = false;
            // 
            // checkBoxX3
            // 
            this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX3.BackgroundStyle.Class = "";
            this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX3.Location = new System.Drawing.Point(3, 189);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.checkBoxX3.TabIndex = 12;
            this.checkBoxX3.Tag = "MultiEdit:SshLogfile";
            this.checkBoxX3.Visible = false;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.checkBoxX2.TabIndex = 1;
            this.checkBoxX2.Tag = "MultiEdit:SshPort";
            this.checkBoxX2.Visible = false;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 127);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.checkBoxX1.TabIndex = 7;
            this.checkBoxX1.Tag = "MultiEdit:SshSession";
            this.checkBoxX1.Visible = false;
            // 
            // checkBoxX4
            // 
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 100);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.checkBoxX4.TabIndex = 5;
            this.checkBoxX4.Tag = "MultiEdit:SshCompression";
            this.checkBoxX4.Visible = false;
            // 
            // textBoxPort
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxPort, 2);
            this.textBoxPort.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxPort.HidePromptOnLeave = true;
            this.textBoxPort.Location = new System.Drawing.Point(138, 38);
            this.textBoxPort.Mask = "09999";
            this.textBoxPort.Name = "textBoxPort";
            this.textBoxPort.ResetOnPrompt = false;
            this.textBoxPort.ResetOnSpace = false;
            this.textBoxPort.Size = new System.Drawing.Size(501, 20);
            this.textBoxPort.TabIndex = 2;
            this.textBoxPort.Text = "23";
            // 
            // comboBoxExSession
            // 
            this.comboBoxExSession.DisplayMember = "Text";
            this.comboBoxExSession.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExSession.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExSession.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExSession.DropDownWidth = 300;
            this.comboBoxExSession.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.comboBoxExSession.FormattingEnabled = true;
            this.comboBoxExSession.ItemHeight = 16;
            this.comboBoxExSession.Location = new System.Drawing.Point(138, 127);
            this.comboBoxExSession.Name = "comboBoxExSession";
            this.comboBoxExSession.Size = new System.Drawing.Size(401, 22);
            this.comboBoxExSession.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.comboBoxExSession.TabIndex = 6;
            // 
            // labelXPutty
            // 
            this.labelXPutty.BackgroundStyle.Class = "";
            this.labelXPutty.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXPutty, 4);
            this.labelXPutty.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXPutty.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXPutty.Location = new System.Drawing.Point(3, 65);
            this.labelXPutty.Name = "labelXPutty";
            this.labelXPutty.Size = new System.Drawing.Size(636, 29);
            this.labelXPutty.TabIndex = 3;
            this.labelXPutty.Text = "PuTTY Settings";
            // 
            // labelXGeneral
            // 
            this.labelXGeneral.BackgroundStyle.Class = "";
            this.labelXGeneral.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXGeneral, 4);
            this.labelXGeneral.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXGeneral.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXGeneral.Location = new System.Drawing.Point(3, 3);
            this.labelXGeneral.Name = "labelXGeneral";
            this.labelXGeneral.Size = new System.Drawing.Size(636, 29);
            this.labelXGeneral.TabIndex = 0;
            this.labelXGeneral.Text = "General";
            // 
            // labelPort
            // 
            this.labelPort.AutoSize = true;
            this.labelPort.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelPort.Location = new System.Drawing.Point(28, 35);
            this.labelPort.Name = "labelPort";
            this.labelPort.Size = new System.Drawing.Size(104, 27);
            this.labelPort.TabIndex = 1;
            this.labelPort.Text = "Port";
            this.labelPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelSession
            // 
            this.labelSession.AutoSize = true;
            this.labelSession.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSession.Location = new System.Drawing.Point(28, 124);
            this.labelSession.Name = "labelSession";
            this.labelSession.Size = new System.Drawing.Size(104, 27);
            this.labelSession.TabIndex = 5;
            this.labelSession.Text = "Session";
            this.labelSession.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxCompression
            // 
            this.checkBoxCompression.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxCompression, 3);
            this.checkBoxCompression.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxCompression.Location = new System.Drawing.Point(28, 100);
            this.checkBoxCompression.Name = "checkBoxCompression";
            this.checkBoxCompression.Size = new System.Drawing.Size(611, 21);
            this.checkBoxCompression.TabIndex = 4;
            this.checkBoxCompression.Text = "Enable Compression";
            this.checkBoxCompression.UseVisualStyleBackColor = true;
            // 
            // labelXLogSettings
            // 
            this.labelXLogSettings.BackgroundStyle.Class = "";
            this.labelXLogSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXLogSettings, 4);
            this.labelXLogSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXLogSettings.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXLogSettings.Location = new System.Drawing.Point(3, 181);
            this.labelXLogSettings.Name = "labelXLogSettings";
            this.labelXLogSettings.Size = new System.Drawing.Size(636, 29);
            this.labelXLogSettings.TabIndex = 9;
            this.labelXLogSettings.Text = "Log Settings";
            // 
            // labelLogFile
            // 
            this.labelLogFile.AutoSize = true;
            this.labelLogFile.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelLogFile.Location = new System.Drawing.Point(28, 213);
            this.labelLogFile.Name = "labelLogFile";
            this.labelLogFile.Size = new System.Drawing.Size(104, 27);
            this.labelLogFile.TabIndex = 10;
            this.labelLogFile.Text = "Logfile";
            this.labelLogFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxAppendLog
            // 
            this.checkBoxAppendLog.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxAppendLog, 3);
            this.checkBoxAppendLog.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxAppendLog.Location = new System.Drawing.Point(28, 243);
            this.checkBoxAppendLog.Name = "checkBoxAppendLog";
            this.checkBoxAppendLog.Size = new System.Drawing.Size(611, 21);
            this.checkBoxAppendLog.TabIndex = 13;
            this.checkBoxAppendLog.Text = "Append log file";
            this.checkBoxAppendLog.UseVisualStyleBackColor = true;
            // 
            // textBoxLogFile
            // 
            this.textBoxLogFile.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxLogFile.Location = new System.Drawing.Point(138, 216);
            this.textBoxLogFile.Name = "textBoxLogFile";
            this.textBoxLogFile.Size = new System.Drawing.Size(401, 20);
            this.textBoxLogFile.TabIndex = 11;
            // 
            // buttonXConfigure
            // 
            this.buttonXConfigure.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXConfigure.ColorTable = (DevComponents.DotNetBar.eButtonColor)3;
            this.buttonXConfigure.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonXConfigure.Location = new System.Drawing.Point(545, 127);
            this.buttonXConfigure.Name = "buttonXConfigure";
            this.buttonXConfigure.Size = new System.Drawing.Size(94, 21);
            this.buttonXConfigure.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.buttonXConfigure.TabIndex = 7;
            this.buttonXConfigure.Text = "Configure...";
            this.buttonXConfigure.Click += new System.EventHandler(this.buttonXConfigure_Click);
            // 
            // buttonXPuttyStore
            // 
            this.buttonXPuttyStore.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXPuttyStore.AutoSize = true;
            this.buttonXPuttyStore.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.buttonXPuttyStore.ColorTable = (DevComponents.DotNetBar.eButtonColor)3;
            this.tableLayoutPanel1.SetColumnSpan(this.buttonXPuttyStore, 2);
            this.buttonXPuttyStore.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonXPuttyStore.Location = new System.Drawing.Point(138, 154);
            this.buttonXPuttyStore.Name = "buttonXPuttyStore";
            this.buttonXPuttyStore.Size = new System.Drawing.Size(129, 22);
            this.buttonXPuttyStore.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.buttonXPuttyStore.TabIndex = 8;
            this.buttonXPuttyStore.Text = "Sessions in datasource...";
            this.buttonXPuttyStore.Click += new System.EventHandler(this.buttonXPuttyStore_Click);
            // 
            // buttonXBrowseLogfile
            // 
            this.buttonXBrowseLogfile.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXBrowseLogfile.ColorTable = (DevComponents.DotNetBar.eButtonColor)3;
            this.buttonXBrowseLogfile.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonXBrowseLogfile.Location = new System.Drawing.Point(545, 216);
            this.buttonXBrowseLogfile.Name = "buttonXBrowseLogfile";
            this.buttonXBrowseLogfile.Size = new System.Drawing.Size(94, 21);
            this.buttonXBrowseLogfile.Style = (DevComponents.DotNetBar.eDotNetBarStyle)7;
            this.buttonXBrowseLogfile.TabIndex = 12;
            this.buttonXBrowseLogfile.Text = "Browse...";
            this.buttonXBrowseLogfile.Click += new System.EventHandler(this.buttonXBrowseLogfile_Click);
            // 
            // SSHConnectionPropertiesControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "SSHConnectionPropertiesControl";
            this.Size = new System.Drawing.Size(642, 411);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExSession;
        private DevComponents.DotNetBar.LabelX labelXPutty;
        private DevComponents.DotNetBar.LabelX labelXGeneral;
        private System.Windows.Forms.Label labelPort;
        private System.Windows.Forms.Label labelSession;
        private System.Windows.Forms.CheckBox checkBoxCompression;
        private System.Windows.Forms.MaskedTextBox textBoxPort;
        private DevComponents.DotNetBar.LabelX labelXLogSettings;
        private System.Windows.Forms.Label labelLogFile;
        private System.Windows.Forms.CheckBox checkBoxAppendLog;
        private System.Windows.Forms.TextBox textBoxLogFile;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private DevComponents.DotNetBar.ButtonX buttonXConfigure;
        private DevComponents.DotNetBar.ButtonX buttonXBrowseLogfile;
        private DevComponents.DotNetBar.ButtonX buttonXPuttyStore;
    }
}
