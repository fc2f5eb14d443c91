/*
 * Shows a wizard page that asks for a password and accepts it only if it equals the decrypted
 * upgrade password. Typing in the box and activating the page both call VerifySettings, which
 * toggles the host wizard's Next button on whether the box is empty. The actual match is checked
 * only in ValidateDetails. UpgradePassword must be set before validation, or the empty default is
 * what gets decrypted.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using prileno.CommonLib.Helper;
using prileno.vCCAPI.Wizard;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Dialogs;

namespace prileno.vCCDesktopFrontend.Controls.DatabaseManager
{
    public class PwdProtection : UserControl, IWizardUserControl, IWizardUserControlAccessParent, IWizardUserControlActivated
    {
        //fields
        private IDialogWizardTemplate m_WizardTemplate;
        /// <summary>
        /// Holds text that ValidateDetails passes to SecretKey.DecryptData before comparing.
        /// </summary>
        private string m_UpgradePassword = string.Empty;

        private DatabaseManagerData m_DatabaseManagerData;

        private IContainer components;
        private TextBox textBoxPassword;
        private Label labelPassword;

        //
        // constructor
        //
        public PwdProtection()
        {
            InitializeComponent();
            labelPassword.Text = prileno.vCCCommonLib.Configuration.GetResources.Res("DialogCreateDatabase.PwdProtection.Password.Text");
            textBoxPassword.TextChanged += new EventHandler(textBoxPassword_TextChanged);
        }

        /// <summary>
        /// Write-only, and it should be assigned before ValidateDetails runs.
        /// </summary>
        public string UpgradePassword
        {
            set { m_UpgradePassword = value; }
        }

        //
        //interface IWizardUserControl
        //
        public string HeaderTitle
        {
            get { return GetResources.Res("DialogCreateDatabase.PwdProtection.HeaderTitle"); }
        }

        public string HeaderDescription
        {
            get { return GetResources.Res("DialogCreateDatabase.PwdProtection.HeaderDescription"); }
        }

        public bool WelcomePage
        {
            get { return false; }
        }

        public bool ValidateDetails()
        {
            // The string comparison is exact and case-sensitive, so a stored value decrypting to
            // "abc" rejects "ABC".
            if (prileno.CommonLib.Helper.SecretKey.DecryptData(m_UpgradePassword) == textBoxPassword.Text)
                return true;

            return false;
        }
        public IDialogWizardTemplate WizardTemplate
        {
            get { return m_WizardTemplate; }
            set { m_WizardTemplate = value; }
        }
        #region INTERFACE : IWizardUserControlActivated

        public void UserControlActivated()
        {
            // Re-evaluates Next on entry, so an empty box does not inherit an enabled Next from
            // the previous page.
            VerifySettings();
        }

        #endregion

        // EventHandler

        private void textBoxPassword_TextChanged(object sender, EventArgs e)
        {
            VerifySettings();
        }
        private void VerifySettings()
        {
            bool enabled = true;

            // Only emptiness gates Next here, and whether the password is correct is left to
            // ValidateDetails.
            if (String.IsNullOrEmpty(textBoxPassword.Text))
            {
                enabled = false;
            }
            if (enabled)
            {
                // The cast expects a DialogWizardTemplate, and while no template is set the button
                // update is simply skipped.
                if (m_WizardTemplate != null)
                {
                    ((DialogWizardTemplate)m_WizardTemplate).buttonNext.Enabled = true;
                }
            }
            else
            {
                if (m_WizardTemplate != null)
                {
                    ((DialogWizardTemplate)m_WizardTemplate).buttonNext.Enabled = false;
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The label text set here is replaced by the resource string in the constructor, and
        /// UseSystemPasswordChar takes precedence over PasswordChar for masking.
        /// </summary>
        private void InitializeComponent()
        {
            this.textBoxPassword = new TextBox();
            this.labelPassword = new Label();
            this.SuspendLayout();
            // 
            // textBoxPassword
            // 
            this.textBoxPassword.Location = new Point(36, 37);
            this.textBoxPassword.MaxLength = 255;
            this.textBoxPassword.Name = "textBoxPassword";
            this.textBoxPassword.PasswordChar = '*';
            this.textBoxPassword.Size = new Size(279, 20);
            this.textBoxPassword.TabIndex = 1;
            this.textBoxPassword.UseSystemPasswordChar = true;
            // 
            // labelPassword
            // 
            this.labelPassword.AutoSize = true;
            this.labelPassword.Location = new Point(16, 16);
            this.labelPassword.Name = "labelPassword";
            this.labelPassword.Size = new Size(97, 13);
            this.labelPassword.TabIndex = 0;
            this.labelPassword.Text = "Upgrade-Password";
            // 
            // PwdProtection
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.AutoScroll = true;
            this.Controls.Add(this.textBoxPassword);
            this.Controls.Add(this.labelPassword);
            this.Name = "PwdProtection";
            this.Size = new Size(582, 329);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
