namespace prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials
{
    partial class General
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose( bool disposing )
        {
            if ( disposing && ( components != null ) )
            {
                components.Dispose( );
            }
            base.Dispose( disposing );
        }

        private void InitializeComponent( )
        {
            this.lblAssignedCredentials = new DevComponents.DotNetBar.LabelX();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.rbInherited = new System.Windows.Forms.RadioButton();
            this.lblUsedCreds = new System.Windows.Forms.Label();
            this.rbDefault = new System.Windows.Forms.RadioButton();
            this.rbPersonal = new System.Windows.Forms.RadioButton();
            this.btnNew = new DevComponents.DotNetBar.ButtonX();
            this.btnEdit = new DevComponents.DotNetBar.ButtonX();
            this.comboTreePersonalCreds = new DevComponents.DotNetBar.Controls.ComboTree();
            this.comboTreeDefaultCreds = new DevComponents.DotNetBar.Controls.ComboTree();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblAssignedCredentials
            // 
            this.lblAssignedCredentials.BackgroundStyle.Class = "";
            this.lblAssignedCredentials.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblAssignedCredentials, 6);
            this.lblAssignedCredentials.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblAssignedCredentials.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAssignedCredentials.Location = new System.Drawing.Point(3, 3);
            this.lblAssignedCredentials.Name = "lblAssignedCredentials";
            this.lblAssignedCredentials.Size = new System.Drawing.Size(569, 29);
            this.lblAssignedCredentials.TabIndex = 0;
            this.lblAssignedCredentials.Text = "Assigned Credentials";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 7;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 227F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.rbInherited, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblAssignedCredentials, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblUsedCreds, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.rbDefault, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.rbPersonal, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.btnNew, 4, 4);
            this.tableLayoutPanel1.Controls.Add(this.btnEdit, 5, 4);
            this.tableLayoutPanel1.Controls.Add(this.comboTreePersonalCreds, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.comboTreeDefaultCreds, 2, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 4);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 8;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(575, 245);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 173);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX2.TabIndex = 16;
            this.checkBoxX2.Tag = "MultiEdit:DefaultCredId";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // 
            // rbInherited
            // 
            this.rbInherited.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.rbInherited, 5);
            this.rbInherited.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rbInherited.Location = new System.Drawing.Point(28, 38);
            this.rbInherited.Name = "rbInherited";
            this.rbInherited.Size = new System.Drawing.Size(544, 21);
            this.rbInherited.TabIndex = 1;
            this.rbInherited.TabStop = true;
            this.rbInherited.Text = "Use inhertied credentials from parent folder";
            this.rbInherited.UseVisualStyleBackColor = true;
            this.rbInherited.CheckedChanged += new System.EventHandler(this.rbInherit_CheckedChanged);
            // 
            // lblUsedCreds
            // 
            this.lblUsedCreds.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.lblUsedCreds, 4);
            this.lblUsedCreds.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblUsedCreds.Location = new System.Drawing.Point(48, 62);
            this.lblUsedCreds.Name = "lblUsedCreds";
            this.lblUsedCreds.Size = new System.Drawing.Size(524, 27);
            this.lblUsedCreds.TabIndex = 2;
            this.lblUsedCreds.Text = "Used inherited credentials:";
            this.lblUsedCreds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // rbDefault
            // 
            this.rbDefault.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.rbDefault, 5);
            this.rbDefault.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rbDefault.Location = new System.Drawing.Point(28, 146);
            this.rbDefault.Name = "rbDefault";
            this.rbDefault.Size = new System.Drawing.Size(544, 21);
            this.rbDefault.TabIndex = 7;
            this.rbDefault.TabStop = true;
            this.rbDefault.Text = "Use assigned default credentials";
            this.rbDefault.UseVisualStyleBackColor = true;
            this.rbDefault.CheckedChanged += new System.EventHandler(this.rbDefault_CheckedChanged);
            // 
            // rbPersonal
            // 
            this.rbPersonal.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.rbPersonal, 5);
            this.rbPersonal.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rbPersonal.Location = new System.Drawing.Point(28, 92);
            this.rbPersonal.Name = "rbPersonal";
            this.rbPersonal.Size = new System.Drawing.Size(544, 21);
            this.rbPersonal.TabIndex = 3;
            this.rbPersonal.TabStop = true;
            this.rbPersonal.Text = "Use assigned personal credentials";
            this.rbPersonal.UseVisualStyleBackColor = true;
            this.rbPersonal.CheckedChanged += new System.EventHandler(this.rbPersonal_CheckedChanged);
            // 
            // btnNew
            // 
            this.btnNew.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.btnNew.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnNew.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnNew.Location = new System.Drawing.Point(352, 119);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(107, 21);
            this.btnNew.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.btnNew.TabIndex = 5;
            this.btnNew.Text = "New";
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // btnEdit
            // 
            this.btnEdit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.btnEdit.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnEdit.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnEdit.Location = new System.Drawing.Point(465, 119);
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Size = new System.Drawing.Size(107, 21);
            this.btnEdit.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.btnEdit.TabIndex = 6;
            this.btnEdit.Text = "Edit";
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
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
            this.comboTreePersonalCreds.Location = new System.Drawing.Point(48, 119);
            this.comboTreePersonalCreds.Name = "comboTreePersonalCreds";
            this.comboTreePersonalCreds.Size = new System.Drawing.Size(298, 21);
            this.comboTreePersonalCreds.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboTreePersonalCreds.TabIndex = 4;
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
            this.comboTreeDefaultCreds.Location = new System.Drawing.Point(48, 173);
            this.comboTreeDefaultCreds.Name = "comboTreeDefaultCreds";
            this.comboTreeDefaultCreds.Size = new System.Drawing.Size(298, 21);
            this.comboTreeDefaultCreds.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboTreeDefaultCreds.TabIndex = 8;
            // 
            // checkBoxX4
            // 
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX4.TabIndex = 14;
            this.checkBoxX4.Tag = "MultiEdit:CredentialsUsage";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 119);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX1.TabIndex = 15;
            this.checkBoxX1.Tag = "MultiEdit:PersonalCredId";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // 
            // General
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "General";
            this.Size = new System.Drawing.Size(575, 245);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private DevComponents.DotNetBar.LabelX lblAssignedCredentials;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.RadioButton rbInherited;
        public System.Windows.Forms.Label lblUsedCreds;
        private System.Windows.Forms.RadioButton rbDefault;
        private System.Windows.Forms.RadioButton rbPersonal;
        private DevComponents.DotNetBar.ButtonX btnNew;
        private DevComponents.DotNetBar.ButtonX btnEdit;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreePersonalCreds;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreeDefaultCreds;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
    }
}
