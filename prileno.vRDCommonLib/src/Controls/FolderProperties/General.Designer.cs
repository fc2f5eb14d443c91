namespace prileno.vRDCommonLib.Controls.FolderProperties
{
    partial class General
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(General));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxSort = new System.Windows.Forms.CheckBox();
            this.radioButtonPersonal = new System.Windows.Forms.RadioButton();
            this.labelCredentials = new DevComponents.DotNetBar.LabelX();
            this.comboBoxTabColorStyle = new System.Windows.Forms.ComboBox();
            this.radioButtonDefault = new System.Windows.Forms.RadioButton();
            this.labelGeneral = new DevComponents.DotNetBar.LabelX();
            this.labelTabColor = new System.Windows.Forms.Label();
            this.radioButtonInherit = new System.Windows.Forms.RadioButton();
            this.labelDescription = new System.Windows.Forms.Label();
            this.labelName = new System.Windows.Forms.Label();
            this.m_tbName = new System.Windows.Forms.TextBox();
            this.colorPickerButtonTabStyle = new DevComponents.DotNetBar.ColorPickerButton();
            this.m_tbDescription = new System.Windows.Forms.TextBox();
            this.labelUsedCred = new System.Windows.Forms.Label();
            this.m_bNew = new DevComponents.DotNetBar.ButtonX();
            this.m_bEdit = new DevComponents.DotNetBar.ButtonX();
            this.comboTreeDefaultCreds = new DevComponents.DotNetBar.Controls.ComboTree();
            this.comboTreePersonalCreds = new DevComponents.DotNetBar.Controls.ComboTree();
            this.comboBoxExImage = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.ColumnCount = 6;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75F));
            this.tableLayoutPanel1.Controls.Add(this.checkBoxSort, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonPersonal, 1, 10);
            this.tableLayoutPanel1.Controls.Add(this.labelCredentials, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxTabColorStyle, 3, 2);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonDefault, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.labelGeneral, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelTabColor, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonInherit, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelDescription, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelName, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.m_tbName, 3, 1);
            this.tableLayoutPanel1.Controls.Add(this.colorPickerButtonTabStyle, 4, 2);
            this.tableLayoutPanel1.Controls.Add(this.m_tbDescription, 3, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelUsedCred, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.m_bNew, 4, 11);
            this.tableLayoutPanel1.Controls.Add(this.m_bEdit, 5, 11);
            this.tableLayoutPanel1.Controls.Add(this.comboTreeDefaultCreds, 2, 9);
            this.tableLayoutPanel1.Controls.Add(this.comboTreePersonalCreds, 2, 11);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExImage, 5, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 13;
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
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(600, 364);
            this.tableLayoutPanel1.TabIndex = 1;
            // 
            // checkBoxSort
            // 
            this.checkBoxSort.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxSort, 2);
            this.checkBoxSort.Location = new System.Drawing.Point(18, 119);
            this.checkBoxSort.Name = "checkBoxSort";
            this.checkBoxSort.Size = new System.Drawing.Size(45, 17);
            this.checkBoxSort.TabIndex = 10;
            this.checkBoxSort.Text = "Sort";
            this.checkBoxSort.UseVisualStyleBackColor = true;
            this.checkBoxSort.Visible = false;
            // 
            // radioButtonPersonal
            // 
            this.radioButtonPersonal.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.radioButtonPersonal, 5);
            this.radioButtonPersonal.Dock = System.Windows.Forms.DockStyle.Fill;
            this.radioButtonPersonal.Location = new System.Drawing.Point(18, 289);
            this.radioButtonPersonal.Name = "radioButtonPersonal";
            this.radioButtonPersonal.Size = new System.Drawing.Size(579, 21);
            this.radioButtonPersonal.TabIndex = 16;
            this.radioButtonPersonal.TabStop = true;
            this.radioButtonPersonal.Text = "Use assigned personal credentials";
            this.radioButtonPersonal.UseVisualStyleBackColor = true;
            // 
            // labelCredentials
            // 
            this.labelCredentials.BackgroundStyle.Class = "";
            this.labelCredentials.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelCredentials, 6);
            this.labelCredentials.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelCredentials.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelCredentials.Location = new System.Drawing.Point(3, 146);
            this.labelCredentials.Name = "labelCredentials";
            this.labelCredentials.Size = new System.Drawing.Size(594, 29);
            this.labelCredentials.TabIndex = 11;
            this.labelCredentials.Text = "Credentials";
            // 
            // comboBoxTabColorStyle
            // 
            this.comboBoxTabColorStyle.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxTabColorStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTabColorStyle.FormattingEnabled = true;
            this.comboBoxTabColorStyle.Location = new System.Drawing.Point(138, 65);
            this.comboBoxTabColorStyle.Name = "comboBoxTabColorStyle";
            this.comboBoxTabColorStyle.Size = new System.Drawing.Size(309, 21);
            this.comboBoxTabColorStyle.TabIndex = 6;
            // 
            // radioButtonDefault
            // 
            this.radioButtonDefault.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.radioButtonDefault, 5);
            this.radioButtonDefault.Dock = System.Windows.Forms.DockStyle.Fill;
            this.radioButtonDefault.Location = new System.Drawing.Point(18, 235);
            this.radioButtonDefault.Name = "radioButtonDefault";
            this.radioButtonDefault.Size = new System.Drawing.Size(579, 21);
            this.radioButtonDefault.TabIndex = 14;
            this.radioButtonDefault.TabStop = true;
            this.radioButtonDefault.Text = "Use assigned default credentials";
            this.radioButtonDefault.UseVisualStyleBackColor = true;
            // 
            // labelGeneral
            // 
            this.labelGeneral.BackgroundStyle.Class = "";
            this.labelGeneral.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelGeneral, 6);
            this.labelGeneral.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelGeneral.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelGeneral.Location = new System.Drawing.Point(3, 3);
            this.labelGeneral.Name = "labelGeneral";
            this.labelGeneral.Size = new System.Drawing.Size(594, 29);
            this.labelGeneral.TabIndex = 1;
            this.labelGeneral.Text = "General";
            // 
            // labelTabColor
            // 
            this.labelTabColor.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelTabColor, 2);
            this.labelTabColor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelTabColor.Location = new System.Drawing.Point(18, 62);
            this.labelTabColor.Name = "labelTabColor";
            this.labelTabColor.Size = new System.Drawing.Size(114, 27);
            this.labelTabColor.TabIndex = 5;
            this.labelTabColor.Text = "Tab color:";
            this.labelTabColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // radioButtonInherit
            // 
            this.radioButtonInherit.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.radioButtonInherit, 5);
            this.radioButtonInherit.Dock = System.Windows.Forms.DockStyle.Fill;
            this.radioButtonInherit.Location = new System.Drawing.Point(18, 181);
            this.radioButtonInherit.Name = "radioButtonInherit";
            this.radioButtonInherit.Size = new System.Drawing.Size(579, 21);
            this.radioButtonInherit.TabIndex = 12;
            this.radioButtonInherit.TabStop = true;
            this.radioButtonInherit.Text = "Use inhertied credentials from parent folder";
            this.radioButtonInherit.UseVisualStyleBackColor = true;
            // 
            // labelDescription
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.labelDescription, 2);
            this.labelDescription.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelDescription.Location = new System.Drawing.Point(18, 89);
            this.labelDescription.Name = "labelDescription";
            this.labelDescription.Size = new System.Drawing.Size(114, 27);
            this.labelDescription.TabIndex = 8;
            this.labelDescription.Text = "Description:";
            this.labelDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelName
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.labelName, 2);
            this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelName.Location = new System.Drawing.Point(18, 35);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(114, 27);
            this.labelName.TabIndex = 2;
            this.labelName.Text = "Name:";
            this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_tbName
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.m_tbName, 2);
            this.m_tbName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbName.Location = new System.Drawing.Point(138, 38);
            this.m_tbName.MaxLength = 255;
            this.m_tbName.Name = "m_tbName";
            this.m_tbName.Size = new System.Drawing.Size(384, 20);
            this.m_tbName.TabIndex = 3;
            // 
            // colorPickerButtonTabStyle
            // 
            this.colorPickerButtonTabStyle.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.colorPickerButtonTabStyle.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.colorPickerButtonTabStyle.Dock = System.Windows.Forms.DockStyle.Fill;
            this.colorPickerButtonTabStyle.Image = ((System.Drawing.Image)(resources.GetObject("colorPickerButtonTabStyle.Image")));
            this.colorPickerButtonTabStyle.Location = new System.Drawing.Point(453, 65);
            this.colorPickerButtonTabStyle.Name = "colorPickerButtonTabStyle";
            this.colorPickerButtonTabStyle.SelectedColorImageRectangle = new System.Drawing.Rectangle(2, 2, 12, 12);
            this.colorPickerButtonTabStyle.Size = new System.Drawing.Size(69, 21);
            this.colorPickerButtonTabStyle.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.colorPickerButtonTabStyle.TabIndex = 7;
            this.colorPickerButtonTabStyle.ThemeAware = true;
            // 
            // m_tbDescription
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.m_tbDescription, 3);
            this.m_tbDescription.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbDescription.Location = new System.Drawing.Point(138, 92);
            this.m_tbDescription.MaxLength = 255;
            this.m_tbDescription.Multiline = true;
            this.m_tbDescription.Name = "m_tbDescription";
            this.tableLayoutPanel1.SetRowSpan(this.m_tbDescription, 2);
            this.m_tbDescription.Size = new System.Drawing.Size(459, 48);
            this.m_tbDescription.TabIndex = 9;
            // 
            // labelUsedCred
            // 
            this.labelUsedCred.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.labelUsedCred, 2);
            this.labelUsedCred.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelUsedCred.Location = new System.Drawing.Point(35, 205);
            this.labelUsedCred.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.labelUsedCred.Name = "labelUsedCred";
            this.labelUsedCred.Size = new System.Drawing.Size(412, 27);
            this.labelUsedCred.TabIndex = 13;
            this.labelUsedCred.Text = "Used inherited credentials:";
            this.labelUsedCred.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_bNew
            // 
            this.m_bNew.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.m_bNew.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.m_bNew.Enabled = false;
            this.m_bNew.Location = new System.Drawing.Point(453, 316);
            this.m_bNew.Name = "m_bNew";
            this.m_bNew.Size = new System.Drawing.Size(69, 20);
            this.m_bNew.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.m_bNew.TabIndex = 18;
            this.m_bNew.Text = "New";
            // 
            // m_bEdit
            // 
            this.m_bEdit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.m_bEdit.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.m_bEdit.Enabled = false;
            this.m_bEdit.Location = new System.Drawing.Point(528, 316);
            this.m_bEdit.Name = "m_bEdit";
            this.m_bEdit.Size = new System.Drawing.Size(69, 20);
            this.m_bEdit.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.m_bEdit.TabIndex = 0;
            this.m_bEdit.Text = "Edit";
            // 
            // comboTreeDefaultCreds
            // 
            this.comboTreeDefaultCreds.BackColor = System.Drawing.SystemColors.Window;
            this.comboTreeDefaultCreds.BackgroundStyle.Class = "TextBoxBorder";
            this.comboTreeDefaultCreds.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.comboTreeDefaultCreds.ButtonDropDown.Visible = true;
            this.tableLayoutPanel1.SetColumnSpan(this.comboTreeDefaultCreds, 2);
            this.comboTreeDefaultCreds.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboTreeDefaultCreds.LicenseKey = "YOUR-LICENSE-KEY";
            this.comboTreeDefaultCreds.Location = new System.Drawing.Point(38, 262);
            this.comboTreeDefaultCreds.Name = "comboTreeDefaultCreds";
            this.comboTreeDefaultCreds.Size = new System.Drawing.Size(409, 21);
            this.comboTreeDefaultCreds.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboTreeDefaultCreds.TabIndex = 15;
            // 
            // comboTreePersonalCreds
            // 
            this.comboTreePersonalCreds.BackColor = System.Drawing.SystemColors.Window;
            this.comboTreePersonalCreds.BackgroundStyle.Class = "TextBoxBorder";
            this.comboTreePersonalCreds.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.comboTreePersonalCreds.ButtonDropDown.Visible = true;
            this.tableLayoutPanel1.SetColumnSpan(this.comboTreePersonalCreds, 2);
            this.comboTreePersonalCreds.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboTreePersonalCreds.LicenseKey = "YOUR-LICENSE-KEY";
            this.comboTreePersonalCreds.Location = new System.Drawing.Point(38, 316);
            this.comboTreePersonalCreds.Name = "comboTreePersonalCreds";
            this.comboTreePersonalCreds.Size = new System.Drawing.Size(409, 21);
            this.comboTreePersonalCreds.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboTreePersonalCreds.TabIndex = 17;
            // 
            // comboBoxExImage
            // 
            this.comboBoxExImage.DisplayMember = "Text";
            this.comboBoxExImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExImage.FormattingEnabled = true;
            this.comboBoxExImage.ItemHeight = 16;
            this.comboBoxExImage.Location = new System.Drawing.Point(528, 38);
            this.comboBoxExImage.Name = "comboBoxExImage";
            this.comboBoxExImage.Size = new System.Drawing.Size(69, 22);
            this.comboBoxExImage.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExImage.TabIndex = 4;
            // 
            // General
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "General";
            this.Size = new System.Drawing.Size(600, 364);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.CheckBox checkBoxSort;
        private System.Windows.Forms.RadioButton radioButtonPersonal;
        private DevComponents.DotNetBar.LabelX labelCredentials;
        private System.Windows.Forms.ComboBox comboBoxTabColorStyle;
        private System.Windows.Forms.RadioButton radioButtonDefault;
        private DevComponents.DotNetBar.LabelX labelGeneral;
        private System.Windows.Forms.Label labelTabColor;
        private System.Windows.Forms.RadioButton radioButtonInherit;
        private System.Windows.Forms.Label labelDescription;
        private System.Windows.Forms.Label labelName;
        public System.Windows.Forms.TextBox m_tbName;
        private DevComponents.DotNetBar.ColorPickerButton colorPickerButtonTabStyle;
        private System.Windows.Forms.TextBox m_tbDescription;
        public System.Windows.Forms.Label labelUsedCred;
        private DevComponents.DotNetBar.ButtonX m_bNew;
        private DevComponents.DotNetBar.ButtonX m_bEdit;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreeDefaultCreds;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreePersonalCreds;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExImage;
    }
}
