namespace prileno.vRDCommonLib.Controls.FolderProperties
{
    partial class Synch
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
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.comboBoxExDeleteOptions = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.labelXSource = new DevComponents.DotNetBar.LabelX();
            this.labelXOptions = new DevComponents.DotNetBar.LabelX();
            this.labelGeneral = new DevComponents.DotNetBar.LabelX();
            this.labelSource = new System.Windows.Forms.Label();
            this.textBoxSource = new System.Windows.Forms.TextBox();
            this.buttonXBrowse = new DevComponents.DotNetBar.ButtonX();
            this.labelSynchField = new System.Windows.Forms.Label();
            this.comboBoxExSynchField = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.labelType = new System.Windows.Forms.Label();
            this.comboBoxExType = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.labelCredentials = new System.Windows.Forms.Label();
            this.comboTreeCreds = new DevComponents.DotNetBar.Controls.ComboTree();
            this.labelDeleteOptions = new System.Windows.Forms.Label();
            this.checkBoxSynchSubFolders = new System.Windows.Forms.CheckBox();
            this.buttonXSynchNow = new DevComponents.DotNetBar.ButtonX();
            this.labelSourceExcludes = new System.Windows.Forms.Label();
            this.textBoxExcludes = new System.Windows.Forms.TextBox();
            this.buttonXSourceExcludes = new DevComponents.DotNetBar.ButtonX();
            this.labelSyncMapping = new System.Windows.Forms.Label();
            this.comboBoxExSyncMapping = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 5;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExDeleteOptions, 3, 9);
            this.tableLayoutPanel1.Controls.Add(this.labelXSource, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelXOptions, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelGeneral, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelSource, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.textBoxSource, 3, 3);
            this.tableLayoutPanel1.Controls.Add(this.buttonXBrowse, 4, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelSynchField, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExSynchField, 3, 7);
            this.tableLayoutPanel1.Controls.Add(this.labelType, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExType, 3, 1);
            this.tableLayoutPanel1.Controls.Add(this.labelCredentials, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.comboTreeCreds, 3, 5);
            this.tableLayoutPanel1.Controls.Add(this.labelDeleteOptions, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxSynchSubFolders, 3, 10);
            this.tableLayoutPanel1.Controls.Add(this.buttonXSynchNow, 3, 11);
            this.tableLayoutPanel1.Controls.Add(this.labelSourceExcludes, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.textBoxExcludes, 3, 4);
            this.tableLayoutPanel1.Controls.Add(this.buttonXSourceExcludes, 4, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelSyncMapping, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExSyncMapping, 3, 8);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 13;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(640, 391);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // comboBoxExDeleteOptions
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExDeleteOptions, 2);
            this.comboBoxExDeleteOptions.DisplayMember = "Text";
            this.comboBoxExDeleteOptions.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExDeleteOptions.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExDeleteOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExDeleteOptions.FormattingEnabled = true;
            this.comboBoxExDeleteOptions.ItemHeight = 14;
            this.comboBoxExDeleteOptions.Location = new System.Drawing.Point(138, 270);
            this.comboBoxExDeleteOptions.Name = "comboBoxExDeleteOptions";
            this.comboBoxExDeleteOptions.Size = new System.Drawing.Size(499, 20);
            this.comboBoxExDeleteOptions.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboBoxExDeleteOptions.TabIndex = 16;
            // 
            // labelXSource
            // 
            // 
            // 
            // 
            this.labelXSource.BackgroundStyle.Class = "";
            this.labelXSource.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXSource, 6);
            this.labelXSource.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXSource.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXSource.Location = new System.Drawing.Point(3, 65);
            this.labelXSource.Name = "labelXSource";
            this.labelXSource.Size = new System.Drawing.Size(634, 29);
            this.labelXSource.TabIndex = 3;
            this.labelXSource.Text = "Source";
            // 
            // labelXOptions
            // 
            // 
            // 
            // 
            this.labelXOptions.BackgroundStyle.Class = "";
            this.labelXOptions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXOptions, 6);
            this.labelXOptions.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXOptions.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXOptions.Location = new System.Drawing.Point(3, 181);
            this.labelXOptions.Name = "labelXOptions";
            this.labelXOptions.Size = new System.Drawing.Size(634, 29);
            this.labelXOptions.TabIndex = 12;
            this.labelXOptions.Text = "Options";
            // 
            // labelGeneral
            // 
            // 
            // 
            // 
            this.labelGeneral.BackgroundStyle.Class = "";
            this.labelGeneral.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelGeneral, 6);
            this.labelGeneral.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelGeneral.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelGeneral.Location = new System.Drawing.Point(3, 3);
            this.labelGeneral.Name = "labelGeneral";
            this.labelGeneral.Size = new System.Drawing.Size(634, 29);
            this.labelGeneral.TabIndex = 0;
            this.labelGeneral.Text = "General";
            // 
            // labelSource
            // 
            this.labelSource.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelSource, 2);
            this.labelSource.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSource.Location = new System.Drawing.Point(18, 97);
            this.labelSource.Name = "labelSource";
            this.labelSource.Size = new System.Drawing.Size(114, 27);
            this.labelSource.TabIndex = 4;
            this.labelSource.Text = "Source";
            this.labelSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxSource
            // 
            this.textBoxSource.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxSource.Location = new System.Drawing.Point(138, 100);
            this.textBoxSource.Name = "textBoxSource";
            this.textBoxSource.Size = new System.Drawing.Size(474, 20);
            this.textBoxSource.TabIndex = 5;
            // 
            // buttonXBrowse
            // 
            this.buttonXBrowse.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXBrowse.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXBrowse.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonXBrowse.Location = new System.Drawing.Point(618, 100);
            this.buttonXBrowse.Name = "buttonXBrowse";
            this.buttonXBrowse.Size = new System.Drawing.Size(19, 21);
            this.buttonXBrowse.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXBrowse.TabIndex = 6;
            this.buttonXBrowse.Text = "...";
            this.buttonXBrowse.Click += new System.EventHandler(this.buttonXBrowse_Click);
            // 
            // labelSynchField
            // 
            this.labelSynchField.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelSynchField, 2);
            this.labelSynchField.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSynchField.Location = new System.Drawing.Point(18, 213);
            this.labelSynchField.Name = "labelSynchField";
            this.labelSynchField.Size = new System.Drawing.Size(114, 27);
            this.labelSynchField.TabIndex = 13;
            this.labelSynchField.Text = "Synch Field";
            this.labelSynchField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboBoxExSynchField
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExSynchField, 2);
            this.comboBoxExSynchField.DisplayMember = "Text";
            this.comboBoxExSynchField.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExSynchField.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExSynchField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExSynchField.FormattingEnabled = true;
            this.comboBoxExSynchField.ItemHeight = 14;
            this.comboBoxExSynchField.Location = new System.Drawing.Point(138, 216);
            this.comboBoxExSynchField.Name = "comboBoxExSynchField";
            this.comboBoxExSynchField.Size = new System.Drawing.Size(499, 20);
            this.comboBoxExSynchField.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboBoxExSynchField.TabIndex = 14;
            // 
            // labelType
            // 
            this.labelType.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelType, 2);
            this.labelType.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelType.Location = new System.Drawing.Point(18, 35);
            this.labelType.Name = "labelType";
            this.labelType.Size = new System.Drawing.Size(114, 27);
            this.labelType.TabIndex = 1;
            this.labelType.Text = "Type";
            this.labelType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboBoxExType
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExType, 2);
            this.comboBoxExType.DisplayMember = "Text";
            this.comboBoxExType.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExType.FormattingEnabled = true;
            this.comboBoxExType.ItemHeight = 14;
            this.comboBoxExType.Location = new System.Drawing.Point(138, 38);
            this.comboBoxExType.Name = "comboBoxExType";
            this.comboBoxExType.Size = new System.Drawing.Size(499, 20);
            this.comboBoxExType.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboBoxExType.TabIndex = 2;
            // 
            // labelCredentials
            // 
            this.labelCredentials.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelCredentials, 2);
            this.labelCredentials.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelCredentials.Location = new System.Drawing.Point(18, 151);
            this.labelCredentials.Name = "labelCredentials";
            this.labelCredentials.Size = new System.Drawing.Size(114, 27);
            this.labelCredentials.TabIndex = 10;
            this.labelCredentials.Text = "Credentials";
            this.labelCredentials.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboTreeCreds
            // 
            this.comboTreeCreds.BackColor = System.Drawing.SystemColors.Window;
            // 
            // 
            // 
            this.comboTreeCreds.BackgroundStyle.Class = "TextBoxBorder";
            this.comboTreeCreds.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.comboTreeCreds.ButtonDropDown.Visible = true;
            this.tableLayoutPanel1.SetColumnSpan(this.comboTreeCreds, 2);
            this.comboTreeCreds.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboTreeCreds.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.comboTreeCreds.Location = new System.Drawing.Point(138, 154);
            this.comboTreeCreds.Name = "comboTreeCreds";
            this.comboTreeCreds.Size = new System.Drawing.Size(499, 21);
            this.comboTreeCreds.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboTreeCreds.TabIndex = 11;
            // 
            // labelDeleteOptions
            // 
            this.labelDeleteOptions.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelDeleteOptions, 2);
            this.labelDeleteOptions.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelDeleteOptions.Location = new System.Drawing.Point(18, 267);
            this.labelDeleteOptions.Name = "labelDeleteOptions";
            this.labelDeleteOptions.Size = new System.Drawing.Size(114, 27);
            this.labelDeleteOptions.TabIndex = 15;
            this.labelDeleteOptions.Text = "Delete options";
            this.labelDeleteOptions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxSynchSubFolders
            // 
            this.checkBoxSynchSubFolders.AutoSize = true;
            this.checkBoxSynchSubFolders.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxSynchSubFolders.Location = new System.Drawing.Point(138, 297);
            this.checkBoxSynchSubFolders.Name = "checkBoxSynchSubFolders";
            this.checkBoxSynchSubFolders.Size = new System.Drawing.Size(474, 21);
            this.checkBoxSynchSubFolders.TabIndex = 17;
            this.checkBoxSynchSubFolders.Text = "Include subfolders";
            this.checkBoxSynchSubFolders.UseVisualStyleBackColor = true;
            // 
            // buttonXSynchNow
            // 
            this.buttonXSynchNow.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXSynchNow.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.tableLayoutPanel1.SetColumnSpan(this.buttonXSynchNow, 2);
            this.buttonXSynchNow.Dock = System.Windows.Forms.DockStyle.Left;
            this.buttonXSynchNow.Location = new System.Drawing.Point(138, 324);
            this.buttonXSynchNow.Name = "buttonXSynchNow";
            this.buttonXSynchNow.Size = new System.Drawing.Size(114, 21);
            this.buttonXSynchNow.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXSynchNow.TabIndex = 18;
            this.buttonXSynchNow.Text = "Synchronize now";
            this.buttonXSynchNow.Click += new System.EventHandler(this.buttonXSynchNow_Click);
            // 
            // labelSourceExcludes
            // 
            this.labelSourceExcludes.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelSourceExcludes, 2);
            this.labelSourceExcludes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSourceExcludes.Location = new System.Drawing.Point(18, 124);
            this.labelSourceExcludes.Name = "labelSourceExcludes";
            this.labelSourceExcludes.Size = new System.Drawing.Size(114, 27);
            this.labelSourceExcludes.TabIndex = 7;
            this.labelSourceExcludes.Text = "Excludes";
            this.labelSourceExcludes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxExcludes
            // 
            this.textBoxExcludes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxExcludes.Location = new System.Drawing.Point(138, 127);
            this.textBoxExcludes.Name = "textBoxExcludes";
            this.textBoxExcludes.Size = new System.Drawing.Size(474, 20);
            this.textBoxExcludes.TabIndex = 8;
            // 
            // buttonXSourceExcludes
            // 
            this.buttonXSourceExcludes.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXSourceExcludes.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXSourceExcludes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonXSourceExcludes.Location = new System.Drawing.Point(618, 127);
            this.buttonXSourceExcludes.Name = "buttonXSourceExcludes";
            this.buttonXSourceExcludes.Size = new System.Drawing.Size(19, 21);
            this.buttonXSourceExcludes.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXSourceExcludes.TabIndex = 9;
            this.buttonXSourceExcludes.Text = "...";
            this.buttonXSourceExcludes.Click += new System.EventHandler(this.buttonXSourceExcludes_Click);
            // 
            // labelSyncMapping
            // 
            this.labelSyncMapping.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelSyncMapping, 2);
            this.labelSyncMapping.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSyncMapping.Enabled = false;
            this.labelSyncMapping.Location = new System.Drawing.Point(18, 240);
            this.labelSyncMapping.Name = "labelSyncMapping";
            this.labelSyncMapping.Size = new System.Drawing.Size(114, 27);
            this.labelSyncMapping.TabIndex = 19;
            this.labelSyncMapping.Text = "Sync Mapping";
            this.labelSyncMapping.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboBoxExSyncMapping
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExSyncMapping, 2);
            this.comboBoxExSyncMapping.DisplayMember = "Text";
            this.comboBoxExSyncMapping.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExSyncMapping.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExSyncMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExSyncMapping.Enabled = false;
            this.comboBoxExSyncMapping.FormattingEnabled = true;
            this.comboBoxExSyncMapping.ItemHeight = 14;
            this.comboBoxExSyncMapping.Location = new System.Drawing.Point(138, 243);
            this.comboBoxExSyncMapping.Name = "comboBoxExSyncMapping";
            this.comboBoxExSyncMapping.Size = new System.Drawing.Size(499, 20);
            this.comboBoxExSyncMapping.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.comboBoxExSyncMapping.TabIndex = 20;
            // 
            // Synch
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "Synch";
            this.Size = new System.Drawing.Size(640, 391);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private DevComponents.DotNetBar.LabelX labelGeneral;
        private System.Windows.Forms.Label labelSource;
        private System.Windows.Forms.TextBox textBoxSource;
        private DevComponents.DotNetBar.ButtonX buttonXSynchNow;
        private DevComponents.DotNetBar.ButtonX buttonXBrowse;
        private System.Windows.Forms.Label labelSynchField;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExSynchField;
        private System.Windows.Forms.Label labelType;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExType;
        private System.Windows.Forms.Label labelCredentials;
        private DevComponents.DotNetBar.LabelX labelXOptions;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreeCreds;
        private DevComponents.DotNetBar.LabelX labelXSource;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExDeleteOptions;
        private System.Windows.Forms.Label labelDeleteOptions;
        private System.Windows.Forms.CheckBox checkBoxSynchSubFolders;
        private System.Windows.Forms.Label labelSourceExcludes;
        private System.Windows.Forms.TextBox textBoxExcludes;
        private DevComponents.DotNetBar.ButtonX buttonXSourceExcludes;
        private System.Windows.Forms.Label labelSyncMapping;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExSyncMapping;
    }
}
