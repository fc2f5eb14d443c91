/*
 * A WinForms user control that edits one credentials record: its name, description, user name,
 * domain, password with confirmation, and two flags. The CredentialsParams setter fills the fields
 * from a record, and the getter writes the fields back into that same record. The password is
 * replaced only for new records or after the user changed it, which depends on m_Modify being set
 * before the setter runs and on the m_PwdChanged flag kept by the password handlers. Host forms
 * learn through CredentialsCanOK whether password and confirmation match, and through
 * DisplayNameChanged what the typed name is.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using prileno.vSIT2;
using prileno.WinCommonLibC.Controls;
using prileno.vCCCommonLib.Dialogs;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.CredentialsProperties
{
	public class General : UserControl
	{
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private DevComponents.DotNetBar.LabelX labelMiscellaneous;
        private DevComponents.DotNetBar.LabelX labelGeneral;
        private System.Windows.Forms.TextBox m_tbDescription;
        private System.Windows.Forms.Label labelDescription;
        private System.Windows.Forms.TextBox m_tbConfPassword;
        private System.Windows.Forms.Label labelName;
        private System.Windows.Forms.TextBox m_tbPassword;
        private System.Windows.Forms.Label labelConfPassword;
        public System.Windows.Forms.TextBox m_tbName;
        private System.Windows.Forms.TextBox m_tbUserName;
        private System.Windows.Forms.CheckBox m_cbPasswordPrompt;
        private System.Windows.Forms.Label labelPassword;
        private System.Windows.Forms.Label labelUserName;
        private System.Windows.Forms.TextBox m_tbDomain;
        private System.Windows.Forms.Label labelDomain;
        private System.Windows.Forms.CheckBox checkBoxUseLocalComputer;
        private DevComponents.DotNetBar.ButtonX buttonMakePublic;
        private DevComponents.DotNetBar.ButtonX buttonSelectUser;

        /// <summary>
        /// Invoked from the password handlers with true when both password boxes hold identical
        /// text; exposed through the CredentialsCanOK property.
        /// </summary>
        private event CredentialsControlCanOK m_CredentialsCanOK;

        /// <summary>
        /// The record being edited: the getter copies the field values into this same instance and
        /// returns it, so any caller holding it sees later edits.
        /// </summary>
        private CredentialsParams m_CredentialsParams;
        /// <summary>
        /// When true, typing a name copies it into the user name box and raises DisplayNameChanged,
        /// until the user name box has been entered.
        /// </summary>
        private bool m_AutoFillUserName;
        /// <summary>
        /// Set the first time the user name box gains focus and never cleared here, so autofill
        /// stops for the rest of this control's life.
        /// </summary>
        private bool m_UserNameEntered;
        /// <summary>
        /// True when an existing record is edited; the setter and the password Leave handler read
        /// it to show a masked placeholder instead of a blank box.
        /// </summary>
        private bool m_Modify;
        /// <summary>
        /// True once the password boxes hold user input instead of the loaded placeholder; in
        /// modify mode the getter keeps the stored password unless this is set.
        /// </summary>
        private bool m_PwdChanged;

        // passes the Name to replace the default hosts name or the current name
        public delegate void DisplayNameEventHandler(string newName);
        public event DisplayNameEventHandler DisplayNameChanged;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Four columns: a 15 px indent, 120 px labels, stretching fields and 39 px for the
        /// select-user button; the texts set here are overwritten by LoadResources.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.labelMiscellaneous = new DevComponents.DotNetBar.LabelX();
            this.labelGeneral = new DevComponents.DotNetBar.LabelX();
            this.m_tbDescription = new System.Windows.Forms.TextBox();
            this.labelDescription = new System.Windows.Forms.Label();
            this.m_tbConfPassword = new System.Windows.Forms.TextBox();
            this.labelName = new System.Windows.Forms.Label();
            this.m_tbPassword = new System.Windows.Forms.TextBox();
            this.labelConfPassword = new System.Windows.Forms.Label();
            this.m_tbName = new System.Windows.Forms.TextBox();
            this.m_tbUserName = new System.Windows.Forms.TextBox();
            this.m_cbPasswordPrompt = new System.Windows.Forms.CheckBox();
            this.labelPassword = new System.Windows.Forms.Label();
            this.labelUserName = new System.Windows.Forms.Label();
            this.m_tbDomain = new System.Windows.Forms.TextBox();
            this.labelDomain = new System.Windows.Forms.Label();
            this.checkBoxUseLocalComputer = new System.Windows.Forms.CheckBox();
            this.buttonMakePublic = new DevComponents.DotNetBar.ButtonX();
            this.buttonSelectUser = new DevComponents.DotNetBar.ButtonX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 39F));
            this.tableLayoutPanel1.Controls.Add(this.labelMiscellaneous, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.labelGeneral, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.m_tbDescription, 2, 9);
            this.tableLayoutPanel1.Controls.Add(this.labelDescription, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.m_tbConfPassword, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.labelName, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.m_tbPassword, 2, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelConfPassword, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.m_tbName, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.m_tbUserName, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.m_cbPasswordPrompt, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.labelPassword, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelUserName, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.m_tbDomain, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelDomain, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxUseLocalComputer, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.buttonMakePublic, 2, 11);
            this.tableLayoutPanel1.Controls.Add(this.buttonSelectUser, 3, 2);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 13;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(628, 411);
            this.tableLayoutPanel1.TabIndex = 1;
            // 
            // labelMiscellaneous
            // 
            this.labelMiscellaneous.BackgroundStyle.Class = "";
            this.labelMiscellaneous.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelMiscellaneous, 4);
            this.labelMiscellaneous.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelMiscellaneous.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelMiscellaneous.Location = new System.Drawing.Point(3, 227);
            this.labelMiscellaneous.Name = "labelMiscellaneous";
            this.labelMiscellaneous.Size = new System.Drawing.Size(622, 29);
            this.labelMiscellaneous.TabIndex = 14;
            this.labelMiscellaneous.Text = "Miscellaneous";
            // 
            // labelGeneral
            // 
            this.labelGeneral.BackgroundStyle.Class = "";
            this.labelGeneral.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.labelGeneral, 4);
            this.labelGeneral.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelGeneral.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelGeneral.Location = new System.Drawing.Point(3, 3);
            this.labelGeneral.Name = "labelGeneral";
            this.labelGeneral.Size = new System.Drawing.Size(622, 29);
            this.labelGeneral.TabIndex = 0;
            this.labelGeneral.Text = "General";
            // 
            // m_tbDescription
            // 
            this.m_tbDescription.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbDescription.Location = new System.Drawing.Point(138, 262);
            this.m_tbDescription.MaxLength = 255;
            this.m_tbDescription.Multiline = true;
            this.m_tbDescription.Name = "m_tbDescription";
            this.tableLayoutPanel1.SetRowSpan(this.m_tbDescription, 2);
            this.m_tbDescription.Size = new System.Drawing.Size(448, 48);
            this.m_tbDescription.TabIndex = 16;
            // 
            // labelDescription
            // 
            this.labelDescription.AutoSize = true;
            this.labelDescription.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelDescription.Location = new System.Drawing.Point(18, 259);
            this.labelDescription.Name = "labelDescription";
            this.labelDescription.Size = new System.Drawing.Size(114, 27);
            this.labelDescription.TabIndex = 15;
            this.labelDescription.Text = "Description:";
            this.labelDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_tbConfPassword
            // 
            this.m_tbConfPassword.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbConfPassword.Location = new System.Drawing.Point(138, 200);
            this.m_tbConfPassword.Name = "m_tbConfPassword";
            this.m_tbConfPassword.Size = new System.Drawing.Size(448, 20);
            this.m_tbConfPassword.TabIndex = 13;
            this.m_tbConfPassword.UseSystemPasswordChar = true;
            // 
            // labelName
            // 
            this.labelName.AutoSize = true;
            this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelName.Location = new System.Drawing.Point(18, 35);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(114, 27);
            this.labelName.TabIndex = 1;
            this.labelName.Text = "Name:";
            this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_tbPassword
            // 
            this.m_tbPassword.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbPassword.Location = new System.Drawing.Point(138, 173);
            this.m_tbPassword.MaxLength = 255;
            this.m_tbPassword.Name = "m_tbPassword";
            this.m_tbPassword.Size = new System.Drawing.Size(448, 20);
            this.m_tbPassword.TabIndex = 11;
            this.m_tbPassword.UseSystemPasswordChar = true;
            // 
            // labelConfPassword
            // 
            this.labelConfPassword.AutoSize = true;
            this.labelConfPassword.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelConfPassword.Location = new System.Drawing.Point(18, 197);
            this.labelConfPassword.Name = "labelConfPassword";
            this.labelConfPassword.Size = new System.Drawing.Size(114, 27);
            this.labelConfPassword.TabIndex = 12;
            this.labelConfPassword.Text = "Confirm password:";
            this.labelConfPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_tbName
            // 
            this.m_tbName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbName.Location = new System.Drawing.Point(138, 38);
            this.m_tbName.MaxLength = 255;
            this.m_tbName.Name = "m_tbName";
            this.m_tbName.Size = new System.Drawing.Size(448, 20);
            this.m_tbName.TabIndex = 2;
            this.m_tbName.TextChanged += new System.EventHandler(this.m_tbName_TextChanged);
            // 
            // m_tbUserName
            // 
            this.m_tbUserName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbUserName.Location = new System.Drawing.Point(138, 65);
            this.m_tbUserName.MaxLength = 255;
            this.m_tbUserName.Name = "m_tbUserName";
            this.m_tbUserName.Size = new System.Drawing.Size(448, 20);
            this.m_tbUserName.TabIndex = 4;
            // 
            // m_cbPasswordPrompt
            // 
            this.m_cbPasswordPrompt.AutoSize = true;
            this.m_cbPasswordPrompt.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbPasswordPrompt.Location = new System.Drawing.Point(138, 146);
            this.m_cbPasswordPrompt.Name = "m_cbPasswordPrompt";
            this.m_cbPasswordPrompt.Size = new System.Drawing.Size(448, 21);
            this.m_cbPasswordPrompt.TabIndex = 9;
            this.m_cbPasswordPrompt.Text = "Always prompt for password";
            this.m_cbPasswordPrompt.CheckedChanged += new System.EventHandler(this.m_cbPasswordPrompt_CheckedChanged);
            // 
            // labelPassword
            // 
            this.labelPassword.AutoSize = true;
            this.labelPassword.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelPassword.Location = new System.Drawing.Point(18, 170);
            this.labelPassword.Name = "labelPassword";
            this.labelPassword.Size = new System.Drawing.Size(114, 27);
            this.labelPassword.TabIndex = 10;
            this.labelPassword.Text = "Password:";
            this.labelPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelUserName
            // 
            this.labelUserName.AutoSize = true;
            this.labelUserName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelUserName.Location = new System.Drawing.Point(18, 62);
            this.labelUserName.Name = "labelUserName";
            this.labelUserName.Size = new System.Drawing.Size(114, 27);
            this.labelUserName.TabIndex = 3;
            this.labelUserName.Text = "User Name:";
            this.labelUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_tbDomain
            // 
            this.m_tbDomain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tbDomain.Location = new System.Drawing.Point(138, 92);
            this.m_tbDomain.MaxLength = 255;
            this.m_tbDomain.Name = "m_tbDomain";
            this.m_tbDomain.Size = new System.Drawing.Size(448, 20);
            this.m_tbDomain.TabIndex = 7;
            // 
            // labelDomain
            // 
            this.labelDomain.AutoSize = true;
            this.labelDomain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelDomain.Location = new System.Drawing.Point(18, 89);
            this.labelDomain.Name = "labelDomain";
            this.labelDomain.Size = new System.Drawing.Size(114, 27);
            this.labelDomain.TabIndex = 6;
            this.labelDomain.Text = "Domain:";
            this.labelDomain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxUseLocalComputer
            // 
            this.checkBoxUseLocalComputer.AutoSize = true;
            this.checkBoxUseLocalComputer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxUseLocalComputer.Location = new System.Drawing.Point(138, 119);
            this.checkBoxUseLocalComputer.Name = "checkBoxUseLocalComputer";
            this.checkBoxUseLocalComputer.Size = new System.Drawing.Size(448, 21);
            this.checkBoxUseLocalComputer.TabIndex = 8;
            this.checkBoxUseLocalComputer.Text = "Use local computer for login";
            this.checkBoxUseLocalComputer.CheckedChanged += new System.EventHandler(this.checkBoxUseLocalComputer_CheckedChanged);
            // 
            // buttonMakePublic
            // 
            this.buttonMakePublic.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonMakePublic.AutoSize = true;
            this.buttonMakePublic.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.buttonMakePublic.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonMakePublic.Location = new System.Drawing.Point(138, 316);
            this.buttonMakePublic.Name = "buttonMakePublic";
            this.buttonMakePublic.Size = new System.Drawing.Size(66, 22);
            this.buttonMakePublic.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonMakePublic.TabIndex = 17;
            this.buttonMakePublic.Text = "Make Public";
            this.buttonMakePublic.Click += new System.EventHandler(this.buttonMakePublic_Click);
            // 
            // buttonSelectUser
            // 
            this.buttonSelectUser.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonSelectUser.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonSelectUser.Location = new System.Drawing.Point(592, 65);
            this.buttonSelectUser.Name = "buttonSelectUser";
            this.buttonSelectUser.Size = new System.Drawing.Size(33, 20);
            this.buttonSelectUser.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonSelectUser.TabIndex = 5;
            this.buttonSelectUser.Text = "...";
            this.buttonSelectUser.Click += new System.EventHandler(this.buttonSelectUser_Click);
            // 
            // General
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "General";
            this.Size = new System.Drawing.Size(628, 411);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }

		public General()
		{
			InitializeComponent();
			LoadResources();
            // Only a first guess; the CredentialsParams setter decides the button's visibility
            // again for each record.
            if (StoreManager.StoreProvider is XMLStoreProvider)
                buttonMakePublic.Visible = false;

			m_CredentialsParams = new CredentialsParams();
            m_tbConfPassword.TextChanged += new EventHandler(m_tbConfPassword_TextChanged);
            m_tbConfPassword.Enter += new EventHandler(m_tbConfPassword_Enter);
            m_tbConfPassword.Leave += new EventHandler(m_tbConfPassword_Leave);

            m_tbPassword.TextChanged += new EventHandler(m_tbPassword_TextChanged);
            m_tbPassword.Enter += new EventHandler(m_tbPassword_Enter);
            m_tbPassword.Leave += new EventHandler(m_tbPassword_Leave);

            m_tbUserName.Enter += new EventHandler(m_tbUserName_Enter);
            m_tbName.TextChanged += new EventHandler(m_tbName_TextChanged);

            // Walks the whole control tree so that every nested control, not just the table panel,
            // triggers ValueChanged on losing focus.
            RegisterFocusLostHandlers(Controls);
        }

        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control control in controls)
            {
                RegisterFocusLostHandlers(control.Controls); //recursive
                control.LostFocus += new EventHandler(ValueChanged);
            }
        }

        private void ValueChanged(object sender, EventArgs e)
        {
            // Reading the getter pushes the current text box values into m_CredentialsParams; the
            // returned value itself is not used.
            CredentialsParams credentialsParams = CredentialsParams;
        }

        private void LoadResources()
        {
            labelGeneral.Text = Resources.CredentialsProperties_Group_General;
            labelMiscellaneous.Text = Resources.CredentialsProperties_Group_Miscellaneous;
            labelName.Text = Resources.CredentialsProperties_LabelName_Text;
            labelDescription.Text = Resources.CredentialsProperties_LabelDescription_Text;
            labelUserName.Text = Resources.CredentialsProperties_LabelUserName_Text;
            labelPassword.Text = Resources.CredentialsProperties_LabelPassword_Text;
            labelConfPassword.Text = Resources.CredentialsProperties_LabelConfPassword_Text;
            labelDomain.Text = Resources.CredentialsProperties_LabelDomain_Text;
            buttonMakePublic.Text = Resources.CredentialsProperties_ButtonMakePublic_Text;
            m_cbPasswordPrompt.Text = Resources.CredentialsProperties_PasswordPrompt_Text;
            checkBoxUseLocalComputer.Text = Resources.CredentialsProperties_UseLocalComputer_Text;
		}

		/// <summary>
		/// Write-only: disabling the user control also disables every child field and button.
		/// </summary>
		public bool ReadOnly
		{
			set
			{
				Enabled = !value;
			}
		}
        
        public bool AutoFillUserName
		{
			get
			{
				return m_AutoFillUserName;
			}

            set
            {
                m_AutoFillUserName = value;
            }
		}

        /// <summary>
        /// Must be assigned before CredentialsParams, because the setter reads it to choose between
        /// placeholder and blank password boxes.
        /// </summary>
        public bool Modify
        {
            set
            {
                m_Modify = value;
            }
        }

        public CredentialsControlCanOK CredentialsCanOK
        {
            get
            {
                return m_CredentialsCanOK;
            }

            set
            {
                m_CredentialsCanOK = value;
            }
        }

		/// <summary>
		/// Checked clears and disables both password boxes; unchecked re-enables them and marks the
		/// password changed, so the getter stores whatever is typed, even an empty string.
		/// </summary>
		private void m_cbPasswordPrompt_CheckedChanged(object sender, EventArgs e)
		{
			if (m_cbPasswordPrompt.Checked)
			{
				m_tbPassword.Text = "";
				m_tbPassword.Enabled = false;

                m_tbConfPassword.Text = "";
                m_tbConfPassword.Enabled = false;
			}
			else
			{
				m_tbPassword.Enabled = true;
                m_tbConfPassword.Enabled = true;
                m_PwdChanged = true;
			}
		}

		public CredentialsParams CredentialsParams
		{
			get
			{
				m_CredentialsParams.Name = m_tbName.Text;
				m_CredentialsParams.Description = m_tbDescription.Text;
				m_CredentialsParams.UserName = m_tbUserName.Text;
                m_CredentialsParams.Domain = m_tbDomain.Text;
				m_CredentialsParams.PasswordPrompt = m_cbPasswordPrompt.Checked;
                m_CredentialsParams.UseLocalComputer = checkBoxUseLocalComputer.Checked;

				// For example, in modify mode with an untouched placeholder the stored password is
				// kept; a new record always takes the box text; with prompting on, the password
				// becomes null.
				if (!m_CredentialsParams.PasswordPrompt)
				{
                    if (!m_Modify || m_PwdChanged)
                        m_CredentialsParams.Password = vSecureIT2.SetClearTextPassword(m_tbPassword.Text);
				}
				else
					m_CredentialsParams.Password = null;
                
				return m_CredentialsParams;
			}
			// Assigning the text boxes and check boxes fires their change handlers, which set
			// m_PwdChanged, so the flag is cleared only after all fields are filled.
			set
			{
				m_CredentialsParams = value;
				m_tbName.Text = value.Name;
				m_tbDescription.Text = value.Description;
				m_tbUserName.Text = value.UserName;

                if (m_Modify && !value.PasswordPrompt)
                {
                    m_tbPassword.Text = "**********";
                    m_tbConfPassword.Text = "**********";
                }
                else
                {
                    m_tbPassword.Text = "";
                    m_tbConfPassword.Text = "";
                }

                m_tbDomain.Text = value.Domain;
				m_cbPasswordPrompt.Checked = value.PasswordPrompt;
                checkBoxUseLocalComputer.Checked = value.UseLocalComputer;
                // Called directly because assigning Checked its current value raises no
                // CheckedChanged, which would leave the domain box's enabled state stale.
                checkBoxUseLocalComputer_CheckedChanged(null, null);
                m_PwdChanged = false;

                // Make Public appears only for private records in the SQL store, and is clickable
                // only in modify mode with the "AllowPrivateToPublic" permission.
                if (m_CredentialsParams.Private && StoreManager.StoreProvider is SQLStoreProvider)
                {
                    buttonMakePublic.Visible = true;
                    buttonMakePublic.Enabled = m_Modify && SecurityAccessor.IsAllowedForSecurityIdent("AllowPrivateToPublic");
                }
                else
                    buttonMakePublic.Visible = false;
            }
		}

        /// <summary>
        /// show dialog to select user account
        /// </summary>
        private void buttonSelectUser_Click(object sender, EventArgs e)
        {
            Cursor = Cursors.WaitCursor;

            DialogUserAndGroup DialogUserAndGroup;
            DialogResult dlgResult;

            DialogUserAndGroup = new DialogUserAndGroup(vCCCommonLib.Dialogs.ADBrowseType.RD,
                true, SecurityObjectDisplayType.DomainAndName);

            dlgResult = DialogUserAndGroup.ShowDialog();
            if (dlgResult == DialogResult.OK)
            {
                SecurityListViewItem selectedItem = DialogUserAndGroup.ListViewSelectedItem;
                if (selectedItem != null)
                {
                    m_tbUserName.Text = selectedItem.Name;
                    // Strips the suffix from the domain, so "corp.domain.local" becomes "corp".
                    m_tbDomain.Text = selectedItem.Domain.Replace(".domain.local",string.Empty);
                }
            }

            // Restored only after the dialog closes, so the wait cursor spans the dialog's setup
            // and display.
            Cursor = Cursors.Default;
        }

        private void m_tbPassword_Enter(object sender, EventArgs e)
        {
            // On the first entry after loading, both boxes are emptied so the user types a fresh
            // password instead of editing the placeholder.
            if (!m_PwdChanged)
            {
                //clear fields
                m_tbPassword.Text = "";
                m_tbConfPassword.Text = "";
                // Clearing the boxes fired TextChanged and set the flag; resetting it means merely
                // entering the box does not count as a change.
                m_PwdChanged = false;
            }
        }

        private void m_tbPassword_TextChanged(object sender, EventArgs e)
        {
            m_PwdChanged = true;
            // For example, "abc" in the password box and "ab" in the confirmation box report false
            // to the host.
            if (m_CredentialsCanOK != null)
                m_CredentialsCanOK(m_tbPassword.Text == m_tbConfPassword.Text);
        }

        private void m_tbPassword_Leave(object sender, EventArgs e)
        {
            //if no modification happens -> reset original
            if (!m_PwdChanged)
            {
                if (m_Modify)
                {
                    m_tbPassword.Text = "**********";
                    m_tbConfPassword.Text = "**********";
                }
                else
                {
                    m_tbPassword.Text = "";
                    m_tbConfPassword.Text = "";
                }
                m_PwdChanged = false;
            }
        }

        /// <summary>
        /// The confirmation box shares the password box's Enter, TextChanged and Leave logic, so
        /// either box updates the same flag and the same match check.
        /// </summary>
        private void m_tbConfPassword_Enter(object sender, EventArgs e)
        {
            m_tbPassword_Enter(null, null);
        }

        private void m_tbConfPassword_TextChanged(object sender, EventArgs e)
        {
            m_tbPassword_TextChanged(null, null);
        }

        private void m_tbConfPassword_Leave(object sender, EventArgs e)
        {
            m_tbPassword_Leave(null, null);
        }

        private void m_tbName_TextChanged(object sender, EventArgs e)
        {
            // For example, typing "Admin" raises DisplayNameChanged with "Admin" and fills the
            // user name box with "Admin", until that box has been focused.
            if (m_AutoFillUserName && !m_UserNameEntered)
            {
                if (DisplayNameChanged != null)
                    DisplayNameChanged(m_tbName.Text);
            }
            if (m_AutoFillUserName && !m_UserNameEntered)
                m_tbUserName.Text = m_tbName.Text;
        }

        private void m_tbUserName_Enter(object sender, EventArgs e)
        {
            m_UserNameEntered = true;
        }

        private void buttonMakePublic_Click(object sender, EventArgs e)
        {
            // Only after a Yes answer is the held record flagged public and the button disabled;
            // the parent form is told only when it implements ICredentialsForm.
            if (MessageHandler.ShowMessage(Resources.CredentialsProperties_MakePublicQuestion_Text, MessageTypes.Warning, string.Empty, false, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                m_CredentialsParams.Private = false;
                buttonMakePublic.Enabled = false;

                if (typeof(ICredentialsForm).IsInstanceOfType(ParentForm))
                    ((ICredentialsForm)ParentForm).MakePublic();
            }
        }

        private void checkBoxUseLocalComputer_CheckedChanged(object sender, EventArgs e)
        {
            // The domain box is only disabled, so any domain text already in it is kept and still
            // copied by the getter.
            if (checkBoxUseLocalComputer.Checked)
                m_tbDomain.Enabled = false;
            else
                m_tbDomain.Enabled = true;
        }
    }
}
