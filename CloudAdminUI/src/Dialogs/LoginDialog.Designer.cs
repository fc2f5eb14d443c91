namespace CloudAdminUI.Dialogs
{
    partial class LoginDialog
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelEx1 = new DevComponents.DotNetBar.PanelEx();
            this.labelLoginMethod = new System.Windows.Forms.Label();
            this.labelEnvironment = new System.Windows.Forms.Label();
            this.checkBoxIntegrated = new System.Windows.Forms.CheckBox();
            this.labelDomain = new System.Windows.Forms.Label();
            this.textBoxPassword = new System.Windows.Forms.TextBox();
            this.textBoxUser = new System.Windows.Forms.TextBox();
            this.labelUsername = new System.Windows.Forms.Label();
            this.labelPassword = new System.Windows.Forms.Label();
            this.buttonXChooseEnvironment = new DevComponents.DotNetBar.ButtonX();
            this.comboBoxExLoginType = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.comboBoxExDomain = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.buttonXCancel = new DevComponents.DotNetBar.ButtonX();
            this.buttonXLogin = new DevComponents.DotNetBar.ButtonX();
            this.textBoxEnvironment = new System.Windows.Forms.TextBox();
            this.checkBoxChangePassword = new System.Windows.Forms.CheckBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxConnectOffline = new System.Windows.Forms.CheckBox();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelEx1
            // 
            this.panelEx1.CanvasColor = System.Drawing.SystemColors.Control;
            this.panelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.panelEx1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelEx1.Font = new System.Drawing.Font("Verdana", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.panelEx1.Location = new System.Drawing.Point(0, 0);
            this.panelEx1.Name = "panelEx1";
            this.panelEx1.Size = new System.Drawing.Size(399, 67);
            this.panelEx1.Style.Alignment = System.Drawing.StringAlignment.Center;
            this.panelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.panelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.panelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.panelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.panelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.panelEx1.Style.GradientAngle = 90;
            this.panelEx1.TabIndex = 0;
            // 
            // labelLoginMethod
            // 
            this.labelLoginMethod.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelLoginMethod.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.labelLoginMethod.Location = new System.Drawing.Point(3, 54);
            this.labelLoginMethod.Name = "labelLoginMethod";
            this.labelLoginMethod.Size = new System.Drawing.Size(119, 27);
            this.labelLoginMethod.TabIndex = 6;
            this.labelLoginMethod.Text = "Login type:";
            this.labelLoginMethod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelEnvironment
            // 
            this.labelEnvironment.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelEnvironment.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.labelEnvironment.Location = new System.Drawing.Point(3, 0);
            this.labelEnvironment.Name = "labelEnvironment";
            this.labelEnvironment.Size = new System.Drawing.Size(119, 27);
            this.labelEnvironment.TabIndex = 2;
            this.labelEnvironment.Text = "Environment:";
            this.labelEnvironment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxIntegrated
            // 
            this.checkBoxIntegrated.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxIntegrated, 4);
            this.checkBoxIntegrated.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxIntegrated.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.checkBoxIntegrated.Location = new System.Drawing.Point(128, 84);
            this.checkBoxIntegrated.Name = "checkBoxIntegrated";
            this.checkBoxIntegrated.Size = new System.Drawing.Size(254, 21);
            this.checkBoxIntegrated.TabIndex = 8;
            this.checkBoxIntegrated.Text = "Integrated";
            this.checkBoxIntegrated.CheckedChanged += new System.EventHandler(this.checkBoxIntegrated_CheckedChanged);
            // 
            // labelDomain
            // 
            this.labelDomain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelDomain.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.labelDomain.Location = new System.Drawing.Point(3, 162);
            this.labelDomain.Name = "labelDomain";
            this.labelDomain.Size = new System.Drawing.Size(119, 27);
            this.labelDomain.TabIndex = 13;
            this.labelDomain.Text = "Domain:";
            this.labelDomain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxPassword
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxPassword, 4);
            this.textBoxPassword.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.textBoxPassword.Location = new System.Drawing.Point(128, 138);
            this.textBoxPassword.MaxLength = 255;
            this.textBoxPassword.Name = "textBoxPassword";
            this.textBoxPassword.PasswordChar = '*';
            this.textBoxPassword.Size = new System.Drawing.Size(254, 20);
            this.textBoxPassword.TabIndex = 12;
            this.textBoxPassword.TextChanged += new System.EventHandler(this.textBoxPassword_TextChanged);
            // 
            // textBoxUser
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxUser, 4);
            this.textBoxUser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxUser.Location = new System.Drawing.Point(128, 111);
            this.textBoxUser.MaxLength = 255;
            this.textBoxUser.Name = "textBoxUser";
            this.textBoxUser.Size = new System.Drawing.Size(254, 20);
            this.textBoxUser.TabIndex = 10;
            this.textBoxUser.TextChanged += new System.EventHandler(this.textBoxUser_TextChanged);
            // 
            // labelUsername
            // 
            this.labelUsername.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelUsername.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.labelUsername.Location = new System.Drawing.Point(3, 108);
            this.labelUsername.Name = "labelUsername";
            this.labelUsername.Size = new System.Drawing.Size(119, 27);
            this.labelUsername.TabIndex = 9;
            this.labelUsername.Text = "Username:";
            this.labelUsername.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelPassword
            // 
            this.labelPassword.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.labelPassword.Location = new System.Drawing.Point(3, 135);
            this.labelPassword.Name = "labelPassword";
            this.labelPassword.Size = new System.Drawing.Size(119, 27);
            this.labelPassword.TabIndex = 11;
            this.labelPassword.Text = "Password:";
            this.labelPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // buttonXChooseEnvironment
            // 
            this.buttonXChooseEnvironment.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXChooseEnvironment.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXChooseEnvironment.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonXChooseEnvironment.Location = new System.Drawing.Point(358, 3);
            this.buttonXChooseEnvironment.Name = "buttonXChooseEnvironment";
            this.buttonXChooseEnvironment.Size = new System.Drawing.Size(24, 21);
            this.buttonXChooseEnvironment.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXChooseEnvironment.TabIndex = 4;
            this.buttonXChooseEnvironment.Text = "...";
            this.buttonXChooseEnvironment.Click += new System.EventHandler(this.buttonXChooseEnvironment_Click);
            // 
            // comboBoxExLoginType
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExLoginType, 4);
            this.comboBoxExLoginType.DisplayMember = "Value";
            this.comboBoxExLoginType.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExLoginType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExLoginType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExLoginType.FormattingEnabled = true;
            this.comboBoxExLoginType.ItemHeight = 14;
            this.comboBoxExLoginType.Location = new System.Drawing.Point(128, 57);
            this.comboBoxExLoginType.Name = "comboBoxExLoginType";
            this.comboBoxExLoginType.Size = new System.Drawing.Size(254, 20);
            this.comboBoxExLoginType.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExLoginType.TabIndex = 7;
            this.comboBoxExLoginType.SelectedIndexChanged += new System.EventHandler(this.comboBoxExSecurity_SelectedIndexChanged);
            // 
            // comboBoxExDomain
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.comboBoxExDomain, 4);
            this.comboBoxExDomain.DisplayMember = "Text";
            this.comboBoxExDomain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExDomain.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExDomain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExDomain.FormattingEnabled = true;
            this.comboBoxExDomain.ItemHeight = 14;
            this.comboBoxExDomain.Location = new System.Drawing.Point(128, 165);
            this.comboBoxExDomain.Name = "comboBoxExDomain";
            this.comboBoxExDomain.Size = new System.Drawing.Size(254, 20);
            this.comboBoxExDomain.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExDomain.TabIndex = 14;
            // 
            // buttonXCancel
            // 
            this.buttonXCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonXCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.tableLayoutPanel1.SetColumnSpan(this.buttonXCancel, 2);
            this.buttonXCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonXCancel.Location = new System.Drawing.Point(308, 219);
            this.buttonXCancel.Name = "buttonXCancel";
            this.buttonXCancel.Size = new System.Drawing.Size(74, 21);
            this.buttonXCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXCancel.TabIndex = 1;
            this.buttonXCancel.Text = "Cancel";
            // 
            // buttonXLogin
            // 
            this.buttonXLogin.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXLogin.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonXLogin.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXLogin.Location = new System.Drawing.Point(228, 219);
            this.buttonXLogin.Name = "buttonXLogin";
            this.buttonXLogin.Size = new System.Drawing.Size(74, 21);
            this.buttonXLogin.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXLogin.TabIndex = 0;
            this.buttonXLogin.Text = "Login";
            this.buttonXLogin.Click += new System.EventHandler(this.buttonXLogin_Click);
            // 
            // textBoxEnvironment
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxEnvironment, 3);
            this.textBoxEnvironment.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxEnvironment.Location = new System.Drawing.Point(128, 3);
            this.textBoxEnvironment.Name = "textBoxEnvironment";
            this.textBoxEnvironment.ReadOnly = true;
            this.textBoxEnvironment.Size = new System.Drawing.Size(224, 20);
            this.textBoxEnvironment.TabIndex = 3;
            this.textBoxEnvironment.TabStop = false;
            // 
            // checkBoxChangePassword
            // 
            this.checkBoxChangePassword.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxChangePassword, 4);
            this.checkBoxChangePassword.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxChangePassword.Location = new System.Drawing.Point(128, 192);
            this.checkBoxChangePassword.Name = "checkBoxChangePassword";
            this.checkBoxChangePassword.Size = new System.Drawing.Size(254, 21);
            this.checkBoxChangePassword.TabIndex = 15;
            this.checkBoxChangePassword.Text = "Change password";
            this.checkBoxChangePassword.UseVisualStyleBackColor = true;
            this.checkBoxChangePassword.Visible = false;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 6;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 125F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.labelEnvironment, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.textBoxEnvironment, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.buttonXChooseEnvironment, 4, 0);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxChangePassword, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExDomain, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelLoginMethod, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExLoginType, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.textBoxPassword, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.labelDomain, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.textBoxUser, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxIntegrated, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelUsername, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelPassword, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.buttonXLogin, 2, 8);
            this.tableLayoutPanel1.Controls.Add(this.buttonXCancel, 3, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxConnectOffline, 1, 1);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(8, 81);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 10;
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
            this.tableLayoutPanel1.Size = new System.Drawing.Size(393, 220);
            this.tableLayoutPanel1.TabIndex = 1;
            // 
            // checkBoxConnectOffline
            // 
            this.checkBoxConnectOffline.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.checkBoxConnectOffline, 4);
            this.checkBoxConnectOffline.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxConnectOffline.Location = new System.Drawing.Point(128, 30);
            this.checkBoxConnectOffline.Name = "checkBoxConnectOffline";
            this.checkBoxConnectOffline.Size = new System.Drawing.Size(254, 21);
            this.checkBoxConnectOffline.TabIndex = 5;
            this.checkBoxConnectOffline.Text = "Connect to offline data";
            this.checkBoxConnectOffline.UseVisualStyleBackColor = true;
            this.checkBoxConnectOffline.CheckedChanged += new System.EventHandler(this.checkBoxConnectOffline_CheckedChanged);
            // 
            // LoginDialog
            // 
            this.AcceptButton = this.buttonXLogin;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonXCancel;
            this.ClientSize = new System.Drawing.Size(399, 328);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.panelEx1);
            this.DoubleBuffered = true;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(415, 366);
            this.Name = "LoginDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "LoginDialog";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private DevComponents.DotNetBar.PanelEx panelEx1;
        private System.Windows.Forms.Label labelLoginMethod;
        private System.Windows.Forms.Label labelEnvironment;
        private System.Windows.Forms.CheckBox checkBoxIntegrated;
        private System.Windows.Forms.Label labelDomain;
        private System.Windows.Forms.TextBox textBoxPassword;
        private System.Windows.Forms.TextBox textBoxUser;
        private System.Windows.Forms.Label labelUsername;
        private System.Windows.Forms.Label labelPassword;
        private DevComponents.DotNetBar.ButtonX buttonXChooseEnvironment;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExLoginType;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExDomain;
        private DevComponents.DotNetBar.ButtonX buttonXCancel;
        private DevComponents.DotNetBar.ButtonX buttonXLogin;
        private System.Windows.Forms.TextBox textBoxEnvironment;
        private System.Windows.Forms.CheckBox checkBoxChangePassword;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.CheckBox checkBoxConnectOffline;
    }
}
