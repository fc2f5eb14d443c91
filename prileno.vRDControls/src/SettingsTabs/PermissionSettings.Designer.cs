namespace prileno.vRDControls.SettingsTabs
{
    partial class PermissionSettings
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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.labelXPermissions = new DevComponents.DotNetBar.LabelX();
            this.checkBoxAllowLocalAccounts = new System.Windows.Forms.CheckBox();
            this.checkBoxUseAuthorization = new System.Windows.Forms.CheckBox();
            this.labelXSecurity = new DevComponents.DotNetBar.LabelX();
            this.checkBoxParsePublicPwd = new System.Windows.Forms.CheckBox();
            this.checkBoxSetUpgradePassword = new System.Windows.Forms.CheckBox();
            this.textBoxUpgradePasswords = new System.Windows.Forms.TextBox();
            this.buttonSetPassword = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // labelXPermissions
            // 
            this.labelXPermissions.AutoSize = true;
            this.labelXPermissions.BackgroundStyle.Class = "";
            this.labelXPermissions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelXPermissions.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXPermissions.Location = new System.Drawing.Point(3, 3);
            this.labelXPermissions.Name = "labelXPermissions";
            this.labelXPermissions.Size = new System.Drawing.Size(277, 18);
            this.labelXPermissions.TabIndex = 0;
            this.labelXPermissions.Text = "Activate user permissions and configure options";
            // 
            // checkBoxAllowLocalAccounts
            // 
            this.checkBoxAllowLocalAccounts.AutoSize = true;
            this.checkBoxAllowLocalAccounts.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.checkBoxAllowLocalAccounts.Location = new System.Drawing.Point(14, 55);
            this.checkBoxAllowLocalAccounts.Name = "checkBoxAllowLocalAccounts";
            this.checkBoxAllowLocalAccounts.Size = new System.Drawing.Size(267, 17);
            this.checkBoxAllowLocalAccounts.TabIndex = 2;
            this.checkBoxAllowLocalAccounts.Text = "Lokalen Benutzerkonten Berechtigungen zuweisen";
            // 
            // checkBoxUseAuthorization
            // 
            this.checkBoxUseAuthorization.AutoSize = true;
            this.checkBoxUseAuthorization.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.checkBoxUseAuthorization.Location = new System.Drawing.Point(14, 32);
            this.checkBoxUseAuthorization.Name = "checkBoxUseAuthorization";
            this.checkBoxUseAuthorization.Size = new System.Drawing.Size(142, 17);
            this.checkBoxUseAuthorization.TabIndex = 1;
            this.checkBoxUseAuthorization.Text = "Authorisierung aktivieren";
            this.checkBoxUseAuthorization.CheckedChanged += new System.EventHandler(this.checkBoxUseAuthorization_CheckedChanged);
            // 
            // labelXSecurity
            // 
            this.labelXSecurity.AutoSize = true;
            this.labelXSecurity.BackgroundStyle.Class = "";
            this.labelXSecurity.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelXSecurity.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelXSecurity.Location = new System.Drawing.Point(3, 87);
            this.labelXSecurity.Name = "labelXSecurity";
            this.labelXSecurity.Size = new System.Drawing.Size(97, 18);
            this.labelXSecurity.TabIndex = 3;
            this.labelXSecurity.Text = "Security settings";
            // 
            // checkBoxParsePublicPwd
            // 
            this.checkBoxParsePublicPwd.AutoSize = true;
            this.checkBoxParsePublicPwd.Location = new System.Drawing.Point(14, 113);
            this.checkBoxParsePublicPwd.Name = "checkBoxParsePublicPwd";
            this.checkBoxParsePublicPwd.Size = new System.Drawing.Size(327, 17);
            this.checkBoxParsePublicPwd.TabIndex = 4;
            this.checkBoxParsePublicPwd.Text = "Allow parsing passwords from public credentials to external apps";
            this.checkBoxParsePublicPwd.UseVisualStyleBackColor = true;
            // 
            // checkBoxSetUpgradePassword
            // 
            this.checkBoxSetUpgradePassword.AutoSize = true;
            this.checkBoxSetUpgradePassword.Location = new System.Drawing.Point(14, 136);
            this.checkBoxSetUpgradePassword.Name = "checkBoxSetUpgradePassword";
            this.checkBoxSetUpgradePassword.Size = new System.Drawing.Size(240, 17);
            this.checkBoxSetUpgradePassword.TabIndex = 6;
            this.checkBoxSetUpgradePassword.Text = "Set password for possible database upgrades";
            this.checkBoxSetUpgradePassword.UseVisualStyleBackColor = true;
            this.checkBoxSetUpgradePassword.CheckedChanged += new System.EventHandler(this.checkBoxSetUpgradePassword_CheckedChanged);
            // 
            // textBoxUpgradePasswords
            // 
            this.textBoxUpgradePasswords.Location = new System.Drawing.Point(34, 159);
            this.textBoxUpgradePasswords.Name = "textBoxUpgradePasswords";
            this.textBoxUpgradePasswords.PasswordChar = '*';
            this.textBoxUpgradePasswords.Size = new System.Drawing.Size(181, 20);
            this.textBoxUpgradePasswords.TabIndex = 7;
            this.textBoxUpgradePasswords.UseSystemPasswordChar = true;
            // 
            // buttonSetPassword
            // 
            this.buttonSetPassword.AutoSize = true;
            this.buttonSetPassword.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.buttonSetPassword.Location = new System.Drawing.Point(221, 157);
            this.buttonSetPassword.Name = "buttonSetPassword";
            this.buttonSetPassword.Size = new System.Drawing.Size(82, 23);
            this.buttonSetPassword.TabIndex = 8;
            this.buttonSetPassword.Text = "Set Password";
            this.buttonSetPassword.UseVisualStyleBackColor = true;
            this.buttonSetPassword.Click += new System.EventHandler(this.buttonSetPassword_Click);
            // 
            // PermissionSettings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.Controls.Add(this.buttonSetPassword);
            this.Controls.Add(this.textBoxUpgradePasswords);
            this.Controls.Add(this.checkBoxSetUpgradePassword);
            this.Controls.Add(this.checkBoxParsePublicPwd);
            this.Controls.Add(this.labelXSecurity);
            this.Controls.Add(this.checkBoxAllowLocalAccounts);
            this.Controls.Add(this.checkBoxUseAuthorization);
            this.Controls.Add(this.labelXPermissions);
            this.Name = "PermissionSettings";
            this.Size = new System.Drawing.Size(511, 365);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DevComponents.DotNetBar.LabelX labelXPermissions;
        private System.Windows.Forms.CheckBox checkBoxAllowLocalAccounts;
        private System.Windows.Forms.CheckBox checkBoxUseAuthorization;
        private DevComponents.DotNetBar.LabelX labelXSecurity;
        private System.Windows.Forms.CheckBox checkBoxParsePublicPwd;
        private System.Windows.Forms.CheckBox checkBoxSetUpgradePassword;
        private System.Windows.Forms.TextBox textBoxUpgradePasswords;
        private System.Windows.Forms.Button buttonSetPassword;
    }
}
