using PlugInSync.Properties;

namespace PlugInSync.Controls
{
    partial class ActiveDirectorySync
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
            this.labelLastSync = new System.Windows.Forms.Label();
            this.checkBoxFlat = new System.Windows.Forms.CheckBox();
            this.checkBoxX8 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.buttonXCommandLine = new DevComponents.DotNetBar.ButtonX();
            this.checkBoxX7 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX6 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.labelXOptions = new DevComponents.DotNetBar.LabelX();
            this.labelXSource = new DevComponents.DotNetBar.LabelX();
            this.labelCredentials = new System.Windows.Forms.Label();
            this.labelOU = new System.Windows.Forms.Label();
            this.labelCompareField = new System.Windows.Forms.Label();
            this.checkBoxStructure = new System.Windows.Forms.CheckBox();
            this.buttonXSync = new DevComponents.DotNetBar.ButtonX();
            this.textBoxOU = new System.Windows.Forms.TextBox();
            this.comboBoxExCompare = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.comboTreeCredentials = new DevComponents.DotNetBar.Controls.ComboTree();
            this.labelExcludeOU = new System.Windows.Forms.Label();
            this.textBoxExcludeOU = new System.Windows.Forms.TextBox();
            this.buttonXBrowseOU = new DevComponents.DotNetBar.ButtonX();
            this.buttonXBrowseExcludeOU = new DevComponents.DotNetBar.ButtonX();
            this.labelNameMapping = new System.Windows.Forms.Label();
            this.labelDeleteObjects = new System.Windows.Forms.Label();
            this.comboBoxExNameMapping = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.comboBoxExDeleteObjects = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.checkBoxSyncDeactivated = new System.Windows.Forms.CheckBox();
            this.labelSyncType = new System.Windows.Forms.Label();
            this.comboBoxExSyncType = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.checkBoxX9 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.labelProtocol = new System.Windows.Forms.Label();
            this.comboBoxExProtocol = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.ColumnCount = 6;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExProtocol, 2, 9);
            this.tableLayoutPanel1.Controls.Add(this.labelProtocol, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX9, 0, 9);
            this.tableLayoutPanel1.Controls.Add(this.labelLastSync, 2, 14);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxFlat, 2, 12);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX8, 0, 10);
            this.tableLayoutPanel1.Controls.Add(this.buttonXCommandLine, 3, 13);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX7, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX6, 0, 11);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelXOptions, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.labelXSource, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelCredentials, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelOU, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelCompareField, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxStructure, 2, 11);
            this.tableLayoutPanel1.Controls.Add(this.buttonXSync, 2, 13);
            this.tableLayoutPanel1.Controls.Add(this.textBoxOU, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExCompare, 2, 6);
            this.tableLayoutPanel1.Controls.Add(this.comboTreeCredentials, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelExcludeOU, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.textBoxExcludeOU, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.buttonXBrowseOU, 4, 2);
            this.tableLayoutPanel1.Controls.Add(this.buttonXBrowseExcludeOU, 4, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelNameMapping, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.labelDeleteObjects, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExNameMapping, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExDeleteObjects, 2, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxSyncDeactivated, 2, 10);
            this.tableLayoutPanel1.Controls.Add(this.labelSyncType, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExSyncType, 2, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 16;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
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
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(639, 482);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // labelLastSync
            // 
            this.labelLastSync.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelLastSync, 3);
            this.labelLastSync.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelLastSync.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelLastSync.Location = new System.Drawing.Point(148, 394);
            this.labelLastSync.Name = "labelLastSync";
            this.labelLastSync.Size = new System.Drawing.Size(470, 27);
            this.labelLastSync.TabIndex = 34;
            this.labelLastSync.Text = "Last sync:";
            this.labelLastSync.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxFlat
            // 
            this.checkBoxFlat.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxFlat, 3);
            this.checkBoxFlat.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxFlat.Location = new System.Drawing.Point(148, 343);
            this.checkBoxFlat.Name = "checkBoxFlat";
            this.checkBoxFlat.Size = new System.Drawing.Size(470, 21);
            this.checkBoxFlat.TabIndex = 31;
            this.checkBoxFlat.Text = "Sync all objects to this folder (flat sync)";
            this.checkBoxFlat.UseVisualStyleBackColor = true;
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
            this.checkBoxX8.Location = new System.Drawing.Point(3, 289);
            this.checkBoxX8.Name = "checkBoxX8";
            this.checkBoxX8.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX8.TabIndex = 27;
            this.checkBoxX8.Tag = "MultiEdit:";
            this.checkBoxX8.Visible = false;
            // 
            // buttonXCommandLine
            // 
            this.buttonXCommandLine.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXCommandLine.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.tableLayoutPanel1.SetColumnSpan(this.buttonXCommandLine, 2);
            this.buttonXCommandLine.Dock = System.Windows.Forms.DockStyle.Right;
            this.buttonXCommandLine.Location = new System.Drawing.Point(498, 370);
            this.buttonXCommandLine.Name = "buttonXCommandLine";
            this.buttonXCommandLine.Size = new System.Drawing.Size(120, 21);
            this.buttonXCommandLine.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXCommandLine.TabIndex = 33;
            this.buttonXCommandLine.Text = "Command line";
            this.buttonXCommandLine.Click += new System.EventHandler(this.buttonXCommandLine_Click);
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
            this.checkBoxX7.Location = new System.Drawing.Point(3, 208);
            this.checkBoxX7.Name = "checkBoxX7";
            this.checkBoxX7.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX7.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX7.TabIndex = 18;
            this.checkBoxX7.Tag = "MultiEdit:";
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
            this.checkBoxX6.Location = new System.Drawing.Point(3, 316);
            this.checkBoxX6.Name = "checkBoxX6";
            this.checkBoxX6.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX6.TabIndex = 29;
            this.checkBoxX6.Tag = "MultiEdit:";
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
            this.checkBoxX5.Location = new System.Drawing.Point(3, 235);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX5.TabIndex = 21;
            this.checkBoxX5.Tag = "MultiEdit:";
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
            this.checkBoxX3.Location = new System.Drawing.Point(3, 181);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX3.TabIndex = 15;
            this.checkBoxX3.Tag = "MultiEdit:";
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
            this.checkBoxX2.Location = new System.Drawing.Point(3, 65);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX2.TabIndex = 3;
            this.checkBoxX2.Tag = "MultiEdit:";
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
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX1.TabIndex = 11;
            this.checkBoxX1.Tag = "MultiEdit:";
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
            this.checkBoxX4.Location = new System.Drawing.Point(3, 92);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX4.TabIndex = 7;
            this.checkBoxX4.Tag = "MultiEdit:";
            this.checkBoxX4.Visible = false;
            // 
            // labelXOptions
            // 
            // 
            // 
            // 
            this.labelXOptions.BackgroundStyle.Class = "";
            this.labelXOptions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXOptions, 3);
            this.labelXOptions.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXOptions.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXOptions.Location = new System.Drawing.Point(3, 146);
            this.labelXOptions.Name = "labelXOptions";
            this.labelXOptions.Size = new System.Drawing.Size(362, 29);
            this.labelXOptions.TabIndex = 14;
            this.labelXOptions.Text = "Options";
            // 
            // labelXSource
            // 
            // 
            // 
            // 
            this.labelXSource.BackgroundStyle.Class = "";
            this.labelXSource.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelXSource, 3);
            this.labelXSource.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelXSource.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXSource.Location = new System.Drawing.Point(3, 3);
            this.labelXSource.Name = "labelXSource";
            this.labelXSource.Size = new System.Drawing.Size(362, 29);
            this.labelXSource.TabIndex = 0;
            this.labelXSource.Text = "Source";
            // 
            // labelCredentials
            // 
            this.labelCredentials.AutoSize = true;
            this.labelCredentials.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelCredentials.Location = new System.Drawing.Point(28, 116);
            this.labelCredentials.Name = "labelCredentials";
            this.labelCredentials.Size = new System.Drawing.Size(114, 27);
            this.labelCredentials.TabIndex = 12;
            this.labelCredentials.Text = "Credentials";
            this.labelCredentials.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelOU
            // 
            this.labelOU.AutoSize = true;
            this.labelOU.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelOU.Location = new System.Drawing.Point(28, 62);
            this.labelOU.Name = "labelOU";
            this.labelOU.Size = new System.Drawing.Size(114, 27);
            this.labelOU.TabIndex = 4;
            this.labelOU.Text = "OU";
            this.labelOU.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelCompareField
            // 
            this.labelCompareField.AutoSize = true;
            this.labelCompareField.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelCompareField.Location = new System.Drawing.Point(28, 178);
            this.labelCompareField.Name = "labelCompareField";
            this.labelCompareField.Size = new System.Drawing.Size(114, 27);
            this.labelCompareField.TabIndex = 16;
            this.labelCompareField.Text = "Compare Field";
            this.labelCompareField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxStructure
            // 
            this.checkBoxStructure.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxStructure, 3);
            this.checkBoxStructure.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxStructure.Location = new System.Drawing.Point(148, 316);
            this.checkBoxStructure.Name = "checkBoxStructure";
            this.checkBoxStructure.Size = new System.Drawing.Size(470, 21);
            this.checkBoxStructure.TabIndex = 30;
            this.checkBoxStructure.Text = "Include folder structure";
            this.checkBoxStructure.UseVisualStyleBackColor = true;
            // 
            // buttonXSync
            // 
            this.buttonXSync.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXSync.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXSync.Location = new System.Drawing.Point(148, 370);
            this.buttonXSync.Name = "buttonXSync";
            this.buttonXSync.Size = new System.Drawing.Size(120, 21);
            this.buttonXSync.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXSync.TabIndex = 32;
            this.buttonXSync.Text = "Sync";
            this.buttonXSync.Click += new System.EventHandler(this.buttonXSync_Click);
            // 
            // textBoxOU
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxOU, 2);
            this.textBoxOU.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxOU.Location = new System.Drawing.Point(148, 65);
            this.textBoxOU.Name = "textBoxOU";
            this.textBoxOU.Size = new System.Drawing.Size(440, 20);
            this.textBoxOU.TabIndex = 5;
            // 
            // comboBoxExCompare
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExCompare, 3);
            this.comboBoxExCompare.DisplayMember = "Text";
            this.comboBoxExCompare.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExCompare.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExCompare.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExCompare.FormattingEnabled = true;
            this.comboBoxExCompare.ItemHeight = 16;
            this.comboBoxExCompare.Location = new System.Drawing.Point(148, 181);
            this.comboBoxExCompare.Name = "comboBoxExCompare";
            this.comboBoxExCompare.Size = new System.Drawing.Size(470, 22);
            this.comboBoxExCompare.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExCompare.TabIndex = 17;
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
            this.tableLayoutPanel1.SetColumnSpan(this.comboTreeCredentials, 3);
            this.comboTreeCredentials.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboTreeCredentials.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.comboTreeCredentials.Location = new System.Drawing.Point(148, 119);
            this.comboTreeCredentials.Name = "comboTreeCredentials";
            this.comboTreeCredentials.Size = new System.Drawing.Size(470, 21);
            this.comboTreeCredentials.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboTreeCredentials.TabIndex = 13;
            // 
            // labelExcludeOU
            // 
            this.labelExcludeOU.AutoSize = true;
            this.labelExcludeOU.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelExcludeOU.Location = new System.Drawing.Point(28, 89);
            this.labelExcludeOU.Name = "labelExcludeOU";
            this.labelExcludeOU.Size = new System.Drawing.Size(114, 27);
            this.labelExcludeOU.TabIndex = 8;
            this.labelExcludeOU.Text = "Exclude OU";
            this.labelExcludeOU.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxExcludeOU
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxExcludeOU, 2);
            this.textBoxExcludeOU.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxExcludeOU.Location = new System.Drawing.Point(148, 92);
            this.textBoxExcludeOU.Name = "textBoxExcludeOU";
            this.textBoxExcludeOU.Size = new System.Drawing.Size(440, 20);
            this.textBoxExcludeOU.TabIndex = 9;
            // 
            // buttonXBrowseOU
            // 
            this.buttonXBrowseOU.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXBrowseOU.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXBrowseOU.Location = new System.Drawing.Point(594, 65);
            this.buttonXBrowseOU.Name = "buttonXBrowseOU";
            this.buttonXBrowseOU.Size = new System.Drawing.Size(24, 21);
            this.buttonXBrowseOU.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXBrowseOU.TabIndex = 6;
            this.buttonXBrowseOU.Text = "...";
            this.buttonXBrowseOU.Click += new System.EventHandler(this.buttonXBrowseOU_Click);
            // 
            // buttonXBrowseExcludeOU
            // 
            this.buttonXBrowseExcludeOU.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXBrowseExcludeOU.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXBrowseExcludeOU.Location = new System.Drawing.Point(594, 92);
            this.buttonXBrowseExcludeOU.Name = "buttonXBrowseExcludeOU";
            this.buttonXBrowseExcludeOU.Size = new System.Drawing.Size(24, 21);
            this.buttonXBrowseExcludeOU.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXBrowseExcludeOU.TabIndex = 10;
            this.buttonXBrowseExcludeOU.Text = "...";
            this.buttonXBrowseExcludeOU.Click += new System.EventHandler(this.buttonXBrowseExcludeOU_Click);
            // 
            // labelNameMapping
            // 
            this.labelNameMapping.AutoSize = true;
            this.labelNameMapping.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelNameMapping.Location = new System.Drawing.Point(28, 205);
            this.labelNameMapping.Name = "labelNameMapping";
            this.labelNameMapping.Size = new System.Drawing.Size(114, 27);
            this.labelNameMapping.TabIndex = 19;
            this.labelNameMapping.Text = "Name mapping";
            this.labelNameMapping.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelDeleteObjects
            // 
            this.labelDeleteObjects.AutoSize = true;
            this.labelDeleteObjects.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelDeleteObjects.Location = new System.Drawing.Point(28, 232);
            this.labelDeleteObjects.Name = "labelDeleteObjects";
            this.labelDeleteObjects.Size = new System.Drawing.Size(114, 27);
            this.labelDeleteObjects.TabIndex = 22;
            this.labelDeleteObjects.Text = "Delete objects";
            this.labelDeleteObjects.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboBoxExNameMapping
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExNameMapping, 3);
            this.comboBoxExNameMapping.DisplayMember = "Text";
            this.comboBoxExNameMapping.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExNameMapping.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExNameMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExNameMapping.FormattingEnabled = true;
            this.comboBoxExNameMapping.ItemHeight = 14;
            this.comboBoxExNameMapping.Location = new System.Drawing.Point(148, 208);
            this.comboBoxExNameMapping.Name = "comboBoxExNameMapping";
            this.comboBoxExNameMapping.Size = new System.Drawing.Size(470, 20);
            this.comboBoxExNameMapping.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExNameMapping.TabIndex = 20;
            // 
            // comboBoxExDeleteObjects
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExDeleteObjects, 3);
            this.comboBoxExDeleteObjects.DisplayMember = "Text";
            this.comboBoxExDeleteObjects.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExDeleteObjects.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExDeleteObjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExDeleteObjects.FormattingEnabled = true;
            this.comboBoxExDeleteObjects.ItemHeight = 14;
            this.comboBoxExDeleteObjects.Location = new System.Drawing.Point(148, 235);
            this.comboBoxExDeleteObjects.Name = "comboBoxExDeleteObjects";
            this.comboBoxExDeleteObjects.Size = new System.Drawing.Size(470, 20);
            this.comboBoxExDeleteObjects.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExDeleteObjects.TabIndex = 23;
            // 
            // checkBoxSyncDeactivated
            // 
            this.checkBoxSyncDeactivated.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxSyncDeactivated, 3);
            this.checkBoxSyncDeactivated.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxSyncDeactivated.Location = new System.Drawing.Point(148, 289);
            this.checkBoxSyncDeactivated.Name = "checkBoxSyncDeactivated";
            this.checkBoxSyncDeactivated.Size = new System.Drawing.Size(470, 21);
            this.checkBoxSyncDeactivated.TabIndex = 28;
            this.checkBoxSyncDeactivated.Text = "Sync deactivated objects";
            this.checkBoxSyncDeactivated.UseVisualStyleBackColor = true;
            // 
            // labelSyncType
            // 
            this.labelSyncType.AutoSize = true;
            this.labelSyncType.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSyncType.Location = new System.Drawing.Point(28, 35);
            this.labelSyncType.Name = "labelSyncType";
            this.labelSyncType.Size = new System.Drawing.Size(114, 27);
            this.labelSyncType.TabIndex = 1;
            this.labelSyncType.Text = "Type";
            this.labelSyncType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboBoxExSyncType
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExSyncType, 3);
            this.comboBoxExSyncType.DisplayMember = "Text";
            this.comboBoxExSyncType.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExSyncType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExSyncType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExSyncType.FormattingEnabled = true;
            this.comboBoxExSyncType.ItemHeight = 16;
            this.comboBoxExSyncType.Location = new System.Drawing.Point(148, 38);
            this.comboBoxExSyncType.Name = "comboBoxExSyncType";
            this.comboBoxExSyncType.Size = new System.Drawing.Size(470, 22);
            this.comboBoxExSyncType.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExSyncType.TabIndex = 2;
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
            this.checkBoxX9.Location = new System.Drawing.Point(3, 262);
            this.checkBoxX9.Name = "checkBoxX9";
            this.checkBoxX9.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX9.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX9.TabIndex = 24;
            this.checkBoxX9.Tag = "MultiEdit:";
            this.checkBoxX9.Visible = false;
            // 
            // labelProtocol
            // 
            this.labelProtocol.AutoSize = true;
            this.labelProtocol.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelProtocol.Location = new System.Drawing.Point(28, 259);
            this.labelProtocol.Name = "labelProtocol";
            this.labelProtocol.Size = new System.Drawing.Size(114, 27);
            this.labelProtocol.TabIndex = 25;
            this.labelProtocol.Text = "Protocol";
            this.labelProtocol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboBoxExProtocol
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExProtocol, 3);
            this.comboBoxExProtocol.DisplayMember = "Text";
            this.comboBoxExProtocol.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExProtocol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExProtocol.FormattingEnabled = true;
            this.comboBoxExProtocol.ItemHeight = 14;
            this.comboBoxExProtocol.Location = new System.Drawing.Point(148, 262);
            this.comboBoxExProtocol.Name = "comboBoxExProtocol";
            this.comboBoxExProtocol.Size = new System.Drawing.Size(470, 20);
            this.comboBoxExProtocol.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExProtocol.TabIndex = 26;
            // 
            // ActiveDirectorySync
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ActiveDirectorySync";
            this.Size = new System.Drawing.Size(639, 482);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private DevComponents.DotNetBar.LabelX labelXOptions;
        private DevComponents.DotNetBar.LabelX labelXSource;
        private System.Windows.Forms.Label labelCredentials;
        private System.Windows.Forms.Label labelOU;
        private System.Windows.Forms.Label labelCompareField;
        private System.Windows.Forms.CheckBox checkBoxStructure;
        private DevComponents.DotNetBar.ButtonX buttonXSync;
        private System.Windows.Forms.TextBox textBoxOU;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExCompare;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExSyncType;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreeCredentials;
        private System.Windows.Forms.Label labelExcludeOU;
        private System.Windows.Forms.TextBox textBoxExcludeOU;
        private DevComponents.DotNetBar.ButtonX buttonXBrowseOU;
        private DevComponents.DotNetBar.ButtonX buttonXBrowseExcludeOU;
        private System.Windows.Forms.Label labelNameMapping;
        private System.Windows.Forms.Label labelDeleteObjects;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExNameMapping;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExDeleteObjects;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX7;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX6;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private DevComponents.DotNetBar.ButtonX buttonXCommandLine;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX8;
        private System.Windows.Forms.CheckBox checkBoxSyncDeactivated;
        private System.Windows.Forms.CheckBox checkBoxFlat;
        private System.Windows.Forms.Label labelSyncType;
        private System.Windows.Forms.Label labelLastSync;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExProtocol;
        private System.Windows.Forms.Label labelProtocol;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX9;
    }
}
