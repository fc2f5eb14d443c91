using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.VNC
{
    partial class Connection
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private DevComponents.DotNetBar.LabelX lblGeneral;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label lblPort;
        private System.Windows.Forms.MaskedTextBox txtPort;
        private System.Windows.Forms.Label lblAuthMode;
        private System.Windows.Forms.Label lblEncoding;
        private System.Windows.Forms.CheckBox chkCopyRect;
        private System.Windows.Forms.CheckBox chkSharedConnection;
        private DevComponents.DotNetBar.LabelX lblProxy;
        private System.Windows.Forms.Label lblProxyType;
        private System.Windows.Forms.ComboBox cbProxyType;
        private System.Windows.Forms.Label lblProxyIp;
        private System.Windows.Forms.Label lblProxyPort;
        private System.Windows.Forms.Label lblCreds;
        private System.Windows.Forms.TextBox txtProxyIp;
        private System.Windows.Forms.MaskedTextBox txtProxyPort;
        private System.Windows.Forms.ComboBox cbAuthMode;
        private System.Windows.Forms.ComboBox cbEncoding;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreeCredentials;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX6;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX7;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX8;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX9;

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
            this.lblGeneral = new DevComponents.DotNetBar.LabelX();
            this.txtPort = new System.Windows.Forms.MaskedTextBox();
            this.lblPort = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.lblAuthMode = new System.Windows.Forms.Label();
            this.lblEncoding = new System.Windows.Forms.Label();
            this.chkCopyRect = new System.Windows.Forms.CheckBox();
            this.chkSharedConnection = new System.Windows.Forms.CheckBox();
            this.lblProxy = new DevComponents.DotNetBar.LabelX();
            this.lblProxyType = new System.Windows.Forms.Label();
            this.cbProxyType = new System.Windows.Forms.ComboBox();
            this.lblProxyIp = new System.Windows.Forms.Label();
            this.lblProxyPort = new System.Windows.Forms.Label();
            this.lblCreds = new System.Windows.Forms.Label();
            this.txtProxyIp = new System.Windows.Forms.TextBox();
            this.txtProxyPort = new System.Windows.Forms.MaskedTextBox();
            this.cbAuthMode = new System.Windows.Forms.ComboBox();
            this.cbEncoding = new System.Windows.Forms.ComboBox();
            this.comboTreeCredentials = new DevComponents.DotNetBar.Controls.ComboTree();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX6 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX7 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX8 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX9 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblGeneral
            // 
            // 
            // 
            // 
            this.lblGeneral.BackgroundStyle.Class = "";
            this.lblGeneral.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblGeneral, 4);
            this.lblGeneral.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblGeneral.Font = new System.Drawing.Font("Tahoma", 9.75F);
            this.lblGeneral.Location = new System.Drawing.Point(3, 3);
            this.lblGeneral.Name = "lblGeneral";
            this.lblGeneral.Size = new System.Drawing.Size(425, 29);
            this.lblGeneral.TabIndex = 0;
            this.lblGeneral.Text = "General";
            // 
            // txtPort
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.txtPort, 2);
            this.txtPort.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtPort.HidePromptOnLeave = true;
            this.txtPort.Location = new System.Drawing.Point(198, 38);
            this.txtPort.Mask = "09999";
            this.txtPort.Name = "txtPort";
            this.txtPort.ResetOnPrompt = false;
            this.txtPort.ResetOnSpace = false;
            this.txtPort.Size = new System.Drawing.Size(230, 20);
            this.txtPort.TabIndex = 2;
            this.txtPort.Text = "5900";
            this.txtPort.TextChanged += new System.EventHandler(this.txtPort_TextChanged);
            this.txtPort.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtPort_KeyDown);
            // 
            // lblPort
            // 
            this.lblPort.AutoSize = true;
            this.lblPort.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblPort.Location = new System.Drawing.Point(28, 35);
            this.lblPort.Name = "lblPort";
            this.lblPort.Size = new System.Drawing.Size(164, 27);
            this.lblPort.TabIndex = 1;
            this.lblPort.Text = "Port:";
            this.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 170F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.lblGeneral, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblPort, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.txtPort, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblAuthMode, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.lblEncoding, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.chkCopyRect, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.chkSharedConnection, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.lblProxy, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.lblProxyType, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.cbProxyType, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.lblProxyIp, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.lblProxyPort, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.lblCreds, 1, 10);
            this.tableLayoutPanel1.Controls.Add(this.txtProxyIp, 2, 8);
            this.tableLayoutPanel1.Controls.Add(this.txtProxyPort, 2, 9);
            this.tableLayoutPanel1.Controls.Add(this.cbAuthMode, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.cbEncoding, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.comboTreeCredentials, 2, 10);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX6, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX7, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX8, 0, 9);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX9, 0, 10);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 12;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(431, 332);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // lblAuthMode
            // 
            this.lblAuthMode.AutoSize = true;
            this.lblAuthMode.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblAuthMode.Location = new System.Drawing.Point(28, 62);
            this.lblAuthMode.Name = "lblAuthMode";
            this.lblAuthMode.Size = new System.Drawing.Size(164, 27);
            this.lblAuthMode.TabIndex = 3;
            this.lblAuthMode.Text = "Authentication mode:";
            this.lblAuthMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblEncoding
            // 
            this.lblEncoding.AutoSize = true;
            this.lblEncoding.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblEncoding.Location = new System.Drawing.Point(28, 89);
            this.lblEncoding.Name = "lblEncoding";
            this.lblEncoding.Size = new System.Drawing.Size(164, 27);
            this.lblEncoding.TabIndex = 5;
            this.lblEncoding.Text = "Encoding:";
            this.lblEncoding.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // chkCopyRect
            // 
            this.chkCopyRect.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.chkCopyRect, 3);
            this.chkCopyRect.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkCopyRect.Location = new System.Drawing.Point(28, 119);
            this.chkCopyRect.Name = "chkCopyRect";
            this.chkCopyRect.Size = new System.Drawing.Size(400, 21);
            this.chkCopyRect.TabIndex = 7;
            this.chkCopyRect.Text = "Use CopyRect encoding";
            this.chkCopyRect.UseVisualStyleBackColor = true;
            // 
            // chkSharedConnection
            // 
            this.chkSharedConnection.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.chkSharedConnection, 3);
            this.chkSharedConnection.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkSharedConnection.Location = new System.Drawing.Point(28, 146);
            this.chkSharedConnection.Name = "chkSharedConnection";
            this.chkSharedConnection.Size = new System.Drawing.Size(400, 21);
            this.chkSharedConnection.TabIndex = 8;
            this.chkSharedConnection.Text = "Shared connection";
            this.chkSharedConnection.UseVisualStyleBackColor = true;
            // 
            // lblProxy
            // 
            // 
            // 
            // 
            this.lblProxy.BackgroundStyle.Class = "";
            this.lblProxy.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblProxy, 4);
            this.lblProxy.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblProxy.Font = new System.Drawing.Font("Tahoma", 9.75F);
            this.lblProxy.Location = new System.Drawing.Point(3, 173);
            this.lblProxy.Name = "lblProxy";
            this.lblProxy.Size = new System.Drawing.Size(425, 29);
            this.lblProxy.TabIndex = 9;
            this.lblProxy.Text = "Proxy";
            // 
            // lblProxyType
            // 
            this.lblProxyType.AutoSize = true;
            this.lblProxyType.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblProxyType.Location = new System.Drawing.Point(28, 205);
            this.lblProxyType.Name = "lblProxyType";
            this.lblProxyType.Size = new System.Drawing.Size(164, 27);
            this.lblProxyType.TabIndex = 10;
            this.lblProxyType.Text = "Type:";
            this.lblProxyType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cbProxyType
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.cbProxyType, 2);
            this.cbProxyType.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbProxyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbProxyType.FormattingEnabled = true;
            this.cbProxyType.Location = new System.Drawing.Point(198, 208);
            this.cbProxyType.Name = "cbProxyType";
            this.cbProxyType.Size = new System.Drawing.Size(230, 21);
            this.cbProxyType.TabIndex = 11;
            this.cbProxyType.SelectedIndexChanged += new System.EventHandler(this.cbProxyType_SelectedIndexChanged);
            // 
            // lblProxyIp
            // 
            this.lblProxyIp.AutoSize = true;
            this.lblProxyIp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblProxyIp.Location = new System.Drawing.Point(28, 232);
            this.lblProxyIp.Name = "lblProxyIp";
            this.lblProxyIp.Size = new System.Drawing.Size(164, 27);
            this.lblProxyIp.TabIndex = 12;
            this.lblProxyIp.Text = "IP Adress:";
            this.lblProxyIp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblProxyPort
            // 
            this.lblProxyPort.AutoSize = true;
            this.lblProxyPort.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblProxyPort.Location = new System.Drawing.Point(28, 259);
            this.lblProxyPort.Name = "lblProxyPort";
            this.lblProxyPort.Size = new System.Drawing.Size(164, 27);
            this.lblProxyPort.TabIndex = 14;
            this.lblProxyPort.Text = "Port:";
            this.lblProxyPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblCreds
            // 
            this.lblCreds.AutoSize = true;
            this.lblCreds.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblCreds.Location = new System.Drawing.Point(28, 286);
            this.lblCreds.Name = "lblCreds";
            this.lblCreds.Size = new System.Drawing.Size(164, 27);
            this.lblCreds.TabIndex = 16;
            this.lblCreds.Text = "Credentials:";
            this.lblCreds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtProxyIp
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.txtProxyIp, 2);
            this.txtProxyIp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtProxyIp.Location = new System.Drawing.Point(198, 235);
            this.txtProxyIp.Name = "txtProxyIp";
            this.txtProxyIp.Size = new System.Drawing.Size(230, 20);
            this.txtProxyIp.TabIndex = 13;
            // 
            // txtProxyPort
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.txtProxyPort, 2);
            this.txtProxyPort.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtProxyPort.HidePromptOnLeave = true;
            this.txtProxyPort.Location = new System.Drawing.Point(198, 262);
            this.txtProxyPort.Mask = "09999";
            this.txtProxyPort.Name = "txtProxyPort";
            this.txtProxyPort.ResetOnPrompt = false;
            this.txtProxyPort.ResetOnSpace = false;
            this.txtProxyPort.Size = new System.Drawing.Size(230, 20);
            this.txtProxyPort.TabIndex = 15;
            this.txtProxyPort.Text = "5900";
            this.txtProxyPort.TextChanged += new System.EventHandler(this.txtPort_TextChanged);
            this.txtProxyPort.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtPort_KeyDown);
            // 
            // cbAuthMode
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.cbAuthMode, 2);
            this.cbAuthMode.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbAuthMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbAuthMode.FormattingEnabled = true;
            this.cbAuthMode.Location = new System.Drawing.Point(198, 65);
            this.cbAuthMode.Name = "cbAuthMode";
            this.cbAuthMode.Size = new System.Drawing.Size(230, 21);
            this.cbAuthMode.TabIndex = 4;
            // 
            // cbEncoding
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.cbEncoding, 2);
            this.cbEncoding.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbEncoding.FormattingEnabled = true;
            this.cbEncoding.Location = new System.Drawing.Point(198, 92);
            this.cbEncoding.Name = "cbEncoding";
            this.cbEncoding.Size = new System.Drawing.Size(230, 21);
            this.cbEncoding.TabIndex = 6;
            // 
            // comboTreeCredentials
            // 
            this.comboTreeCredentials.BackColor = System.Drawing.SystemColors.Window;
            this.comboTreeCredentials.BackgroundStyle.Class = "TextBoxBorder";
            this.comboTreeCredentials.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.comboTreeCredentials.ButtonDropDown.Visible = true;
            this.tableLayoutPanel1.SetColumnSpan(this.comboTreeCredentials, 2);
            this.comboTreeCredentials.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboTreeCredentials.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.comboTreeCredentials.Location = new System.Drawing.Point(198, 289);
            this.comboTreeCredentials.Name = "comboTreeCredentials";
            this.comboTreeCredentials.Size = new System.Drawing.Size(230, 21);
            this.comboTreeCredentials.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboTreeCredentials.TabIndex = 17;
            // 
            // checkBoxX4
            // 
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX4.TabIndex = 23;
            this.checkBoxX4.Tag = "MultiEdit:VNCPort";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 65);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX1.TabIndex = 24;
            this.checkBoxX1.Tag = "MultiEdit:VNCAuthentication";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 92);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX2.TabIndex = 25;
            this.checkBoxX2.Tag = "MultiEdit:VNCEncoding";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // 
            // checkBoxX3
            // 
            this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX3.BackgroundStyle.Class = "";
            this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX3.Location = new System.Drawing.Point(3, 119);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX3.TabIndex = 26;
            this.checkBoxX3.Tag = "MultiEdit:VNCCopyRect";
            this.checkBoxX3.TextVisible = false;
            this.checkBoxX3.Visible = false;
            // 
            // checkBoxX5
            // 
            this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX5.BackgroundStyle.Class = "";
            this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX5.Location = new System.Drawing.Point(3, 146);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX5.TabIndex = 27;
            this.checkBoxX5.Tag = "MultiEdit:VNCSharedConnection";
            this.checkBoxX5.TextVisible = false;
            this.checkBoxX5.Visible = false;
            // 
            // checkBoxX6
            // 
            this.checkBoxX6.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX6.BackgroundStyle.Class = "";
            this.checkBoxX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX6.Location = new System.Drawing.Point(3, 208);
            this.checkBoxX6.Name = "checkBoxX6";
            this.checkBoxX6.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX6.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX6.TabIndex = 28;
            this.checkBoxX6.Tag = "MultiEdit:VNCProxyType";
            this.checkBoxX6.TextVisible = false;
            this.checkBoxX6.Visible = false;
            // 
            // checkBoxX7
            // 
            this.checkBoxX7.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX7.BackgroundStyle.Class = "";
            this.checkBoxX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX7.Location = new System.Drawing.Point(3, 235);
            this.checkBoxX7.Name = "checkBoxX7";
            this.checkBoxX7.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX7.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX7.TabIndex = 29;
            this.checkBoxX7.Tag = "MultiEdit:VNCProxyIP";
            this.checkBoxX7.TextVisible = false;
            this.checkBoxX7.Visible = false;
            // 
            // checkBoxX8
            // 
            this.checkBoxX8.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX8.BackgroundStyle.Class = "";
            this.checkBoxX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX8.Location = new System.Drawing.Point(3, 262);
            this.checkBoxX8.Name = "checkBoxX8";
            this.checkBoxX8.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX8.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX8.TabIndex = 30;
            this.checkBoxX8.Tag = "MultiEdit:VNCProxyPort";
            this.checkBoxX8.TextVisible = false;
            this.checkBoxX8.Visible = false;
            // 
            // checkBoxX9
            // 
            this.checkBoxX9.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX9.BackgroundStyle.Class = "";
            this.checkBoxX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX9.Location = new System.Drawing.Point(3, 289);
            this.checkBoxX9.Name = "checkBoxX9";
            this.checkBoxX9.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX9.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX9.TabIndex = 31;
            this.checkBoxX9.Tag = "MultiEdit:VNCProxyCredId";
            this.checkBoxX9.TextVisible = false;
            this.checkBoxX9.Visible = false;
            // 
            // Connection
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "Connection";
            this.Size = new System.Drawing.Size(431, 332);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
