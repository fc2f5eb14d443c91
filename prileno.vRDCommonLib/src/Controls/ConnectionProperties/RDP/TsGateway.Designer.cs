using prileno.vRDCommonLib;
using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.RDP
{
    partial class TsGateway
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblTsGateway = new DevComponents.DotNetBar.LabelX();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.m_rbAutoDetectTSG = new System.Windows.Forms.RadioButton();
            this.m_rbUseTheseTSG = new System.Windows.Forms.RadioButton();
            this.labelServerName = new System.Windows.Forms.Label();
            this.labelLogonMethod = new System.Windows.Forms.Label();
            this.m_cbBypassTSG = new System.Windows.Forms.CheckBox();
            this.labelCredsForTSGateway = new System.Windows.Forms.Label();
            this.m_tbServerName = new System.Windows.Forms.TextBox();
            this.m_cbLogonMethod = new System.Windows.Forms.ComboBox();
            this.comboTreeCredentials = new DevComponents.DotNetBar.Controls.ComboTree();
            this.m_rbDoNotUseTSG = new System.Windows.Forms.RadioButton();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblTsGateway
            // 
            // 
            // 
            // 
            this.lblTsGateway.BackgroundStyle.Class = "";
            this.lblTsGateway.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblTsGateway, 5);
            this.lblTsGateway.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblTsGateway.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTsGateway.Location = new System.Drawing.Point(3, 3);
            this.lblTsGateway.Name = "lblTsGateway";
            this.lblTsGateway.Size = new System.Drawing.Size(569, 29);
            this.lblTsGateway.TabIndex = 0;
            this.lblTsGateway.Text = "TS Gateway";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 6;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 173F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 160F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.lblTsGateway, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.m_rbAutoDetectTSG, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.m_rbUseTheseTSG, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelServerName, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelLogonMethod, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.m_cbBypassTSG, 2, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelCredsForTSGateway, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.m_tbServerName, 3, 4);
            this.tableLayoutPanel1.Controls.Add(this.m_cbLogonMethod, 3, 5);
            this.tableLayoutPanel1.Controls.Add(this.comboTreeCredentials, 3, 7);
            this.tableLayoutPanel1.Controls.Add(this.m_rbDoNotUseTSG, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 6);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(4);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 9;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(575, 278);
            this.tableLayoutPanel1.TabIndex = 0;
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
            this.checkBoxX5.Location = new System.Drawing.Point(3, 200);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(27, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX5.TabIndex = 28;
            this.checkBoxX5.Tag = "MultiEdit:TSGCredId";
            this.checkBoxX5.TextVisible = false;
            this.checkBoxX5.Visible = false;
            // 
            // m_rbAutoDetectTSG
            // 
            this.m_rbAutoDetectTSG.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_rbAutoDetectTSG, 4);
            this.m_rbAutoDetectTSG.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_rbAutoDetectTSG.Location = new System.Drawing.Point(36, 65);
            this.m_rbAutoDetectTSG.Name = "m_rbAutoDetectTSG";
            this.m_rbAutoDetectTSG.Size = new System.Drawing.Size(536, 21);
            this.m_rbAutoDetectTSG.TabIndex = 2;
            this.m_rbAutoDetectTSG.TabStop = true;
            this.m_rbAutoDetectTSG.Text = "Automatically detect TS Gateway server settings";
            this.m_rbAutoDetectTSG.UseVisualStyleBackColor = true;
            this.m_rbAutoDetectTSG.Click += new System.EventHandler(this.rbCommon_Click);
            // 
            // m_rbUseTheseTSG
            // 
            this.m_rbUseTheseTSG.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_rbUseTheseTSG, 4);
            this.m_rbUseTheseTSG.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_rbUseTheseTSG.Location = new System.Drawing.Point(36, 92);
            this.m_rbUseTheseTSG.Name = "m_rbUseTheseTSG";
            this.m_rbUseTheseTSG.Size = new System.Drawing.Size(536, 21);
            this.m_rbUseTheseTSG.TabIndex = 3;
            this.m_rbUseTheseTSG.TabStop = true;
            this.m_rbUseTheseTSG.Text = "Use these TS Gateway server settings:";
            this.m_rbUseTheseTSG.UseVisualStyleBackColor = true;
            this.m_rbUseTheseTSG.Click += new System.EventHandler(this.rbCommon_Click);
            // 
            // labelServerName
            // 
            this.labelServerName.AutoSize = true;
            this.labelServerName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelServerName.Location = new System.Drawing.Point(56, 116);
            this.labelServerName.Name = "labelServerName";
            this.labelServerName.Size = new System.Drawing.Size(167, 27);
            this.labelServerName.TabIndex = 4;
            this.labelServerName.Text = "Server name:";
            this.labelServerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelLogonMethod
            // 
            this.labelLogonMethod.AutoSize = true;
            this.labelLogonMethod.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelLogonMethod.Location = new System.Drawing.Point(56, 143);
            this.labelLogonMethod.Name = "labelLogonMethod";
            this.labelLogonMethod.Size = new System.Drawing.Size(167, 27);
            this.labelLogonMethod.TabIndex = 6;
            this.labelLogonMethod.Text = "Logon method:";
            this.labelLogonMethod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_cbBypassTSG
            // 
            this.m_cbBypassTSG.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_cbBypassTSG, 3);
            this.m_cbBypassTSG.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbBypassTSG.Location = new System.Drawing.Point(56, 173);
            this.m_cbBypassTSG.Name = "m_cbBypassTSG";
            this.m_cbBypassTSG.Size = new System.Drawing.Size(516, 21);
            this.m_cbBypassTSG.TabIndex = 8;
            this.m_cbBypassTSG.Text = "Bypass TS Gateway server for local addresses";
            this.m_cbBypassTSG.UseVisualStyleBackColor = true;
            // 
            // labelCredsForTSGateway
            // 
            this.labelCredsForTSGateway.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelCredsForTSGateway, 2);
            this.labelCredsForTSGateway.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelCredsForTSGateway.Location = new System.Drawing.Point(36, 197);
            this.labelCredsForTSGateway.Name = "labelCredsForTSGateway";
            this.labelCredsForTSGateway.Size = new System.Drawing.Size(187, 27);
            this.labelCredsForTSGateway.TabIndex = 9;
            this.labelCredsForTSGateway.Text = "Credentials:";
            this.labelCredsForTSGateway.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_tbServerName
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.m_tbServerName, 2);
            this.m_tbServerName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbServerName.Location = new System.Drawing.Point(229, 119);
            this.m_tbServerName.Name = "m_tbServerName";
            this.m_tbServerName.Size = new System.Drawing.Size(343, 20);
            this.m_tbServerName.TabIndex = 5;
            // 
            // m_cbLogonMethod
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.m_cbLogonMethod, 2);
            this.m_cbLogonMethod.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbLogonMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_cbLogonMethod.FormattingEnabled = true;
            this.m_cbLogonMethod.Location = new System.Drawing.Point(229, 146);
            this.m_cbLogonMethod.Name = "m_cbLogonMethod";
            this.m_cbLogonMethod.Size = new System.Drawing.Size(343, 21);
            this.m_cbLogonMethod.TabIndex = 7;
            // 
            // comboTreeCredentials
            // 
            this.comboTreeCredentials.BackColor = System.Drawing.SystemColors.Window;
            // 
            // 
            // 
            this.comboTreeCredentials.BackgroundStyle.Class = "TextBoxBorder";
            this.comboTreeCredentials.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.comboTreeCredentials.ButtonDropDown.Visible = true;
            this.tableLayoutPanel1.SetColumnSpan(this.comboTreeCredentials, 2);
            this.comboTreeCredentials.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboTreeCredentials.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.comboTreeCredentials.Location = new System.Drawing.Point(229, 200);
            this.comboTreeCredentials.Name = "comboTreeCredentials";
            this.comboTreeCredentials.Size = new System.Drawing.Size(343, 21);
            this.comboTreeCredentials.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboTreeCredentials.TabIndex = 10;
            // 
            // m_rbDoNotUseTSG
            // 
            this.m_rbDoNotUseTSG.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_rbDoNotUseTSG, 4);
            this.m_rbDoNotUseTSG.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_rbDoNotUseTSG.Location = new System.Drawing.Point(36, 38);
            this.m_rbDoNotUseTSG.Name = "m_rbDoNotUseTSG";
            this.m_rbDoNotUseTSG.Size = new System.Drawing.Size(536, 21);
            this.m_rbDoNotUseTSG.TabIndex = 1;
            this.m_rbDoNotUseTSG.TabStop = true;
            this.m_rbDoNotUseTSG.Text = "Do not use a TS Gateway server";
            this.m_rbDoNotUseTSG.UseVisualStyleBackColor = true;
            this.m_rbDoNotUseTSG.Click += new System.EventHandler(this.rbCommon_Click);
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
            this.checkBoxX2.Size = new System.Drawing.Size(27, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX2.TabIndex = 24;
            this.checkBoxX2.Tag = "MultiEdit:TSGUsageMethod";
            this.checkBoxX2.TextVisible = false;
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
            this.checkBoxX1.Location = new System.Drawing.Point(3, 119);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(27, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX1.TabIndex = 25;
            this.checkBoxX1.Tag = "MultiEdit:TSGServerName";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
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
            this.checkBoxX3.Location = new System.Drawing.Point(3, 146);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(27, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX3.TabIndex = 26;
            this.checkBoxX3.Tag = "MultiEdit:TSGCredMode";
            this.checkBoxX3.TextVisible = false;
            this.checkBoxX3.Visible = false;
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
            this.checkBoxX4.Location = new System.Drawing.Point(3, 173);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(27, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX4.TabIndex = 27;
            this.checkBoxX4.Tag = "MultiEdit:TSGBypass";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // 
            // TsGateway
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "TsGateway";
            this.Size = new System.Drawing.Size(575, 278);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private LabelX lblTsGateway;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.RadioButton m_rbAutoDetectTSG;
        private System.Windows.Forms.RadioButton m_rbUseTheseTSG;
        private System.Windows.Forms.RadioButton m_rbDoNotUseTSG;
        private System.Windows.Forms.Label labelServerName;
        private System.Windows.Forms.Label labelLogonMethod;
        private System.Windows.Forms.CheckBox m_cbBypassTSG;
        private System.Windows.Forms.Label labelCredsForTSGateway;
        private System.Windows.Forms.TextBox m_tbServerName;
        private  System.Windows.Forms.ComboBox m_cbLogonMethod;
        private ComboTree comboTreeCredentials;
        private CheckBoxX checkBoxX5;
        private CheckBoxX checkBoxX2;
        private CheckBoxX checkBoxX1;
        private CheckBoxX checkBoxX3;
        private CheckBoxX checkBoxX4;
    }
}
