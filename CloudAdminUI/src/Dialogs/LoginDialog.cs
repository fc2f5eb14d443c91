/*
 * Runs the login step for the current environment: it fills the fields from the saved profile and
 * command-line arguments, adapts the layout to the environment type, keeps the Login button's
 * enabled state in step with what has been entered, and hands the credentials to UserLogin.Login.
 * The constructor's call order matters, because each step relies on the one before it: localize,
 * then restore settings, then reshape the dialog. Several handlers are also called directly with
 * null arguments to re-apply state. The profile is read on open and written on close and on each
 * login attempt.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using CloudAdminCommon;
using CloudAdminCommon.Access;
using CloudAdminCommon.Config;
using CloudAdminCommon.Helper;
using CloudAdminCommon.User;
using CloudAdminUI.Properties;
using CommonUIHelper.KeyValue;
using DevComponents.DotNetBar;

namespace CloudAdminUI.Dialogs
{
    /// <summary>
    /// Login dialog
    /// </summary>
    public partial class LoginDialog : Office2007Form
    {
        /// <summary>
        /// Domain and user of the last login, captured at the end of GetLastLoginSettings;
        /// SetIntegratedState copies them back when integrated login is switched off. Until that
        /// capture they are empty.
        /// </summary>
        private string m_lastLoginDomain = String.Empty;
        private string m_lastLoginUser = String.Empty;
        /// <summary>
        /// Domains offered in the domain combo box; the whole list is also passed to
        /// UserLogin.Login.
        /// </summary>
        public List<DsDomainTrust> m_DomainList;
        /// <summary>
        /// Taken from the current environment in CustomizeLoginDialog. For a cloud environment,
        /// buttonXLogin_Click replaces it with the key of the selected login type.
        /// </summary>
        private EnvironmentProtectionTypes m_EnvironmentProtection;

        /// <summary>
        /// Setting true ticks and locks the offline checkbox, so buttonXLogin_Click skips its own
        /// offline switch. Setting false afterwards does not unlock the box.
        /// </summary>
        public bool StartOffline
        {
            get { return m_StartOffline; }
            set
            {
                m_StartOffline = value;
                if (m_StartOffline)
                {
                    checkBoxConnectOffline.Checked = true;
                    checkBoxConnectOffline.Enabled = false;
                }
            }
        }

        private bool m_StartOffline;        

        /// <summary>
        /// Create login dialog
        /// </summary>
        /// <param name="showInTaskbar">Show login form in taskbar</param>
        /// <param name="cmdArgs">pass command line arguments</param>
        public LoginDialog(bool showInTaskbar, CmdLineArguments cmdArgs)
        {
            // Controls must exist before anything below touches them.
            InitializeComponent();

            ShowInTaskbar = showInTaskbar;
            // Must come before GetLastLoginSettings: it adds the two login-type items (keys 0 and
            // 1), and setting SelectedIndex on an empty list would fail.
            LocalizeControls();
            GetLastLoginSettings(cmdArgs);

            // Saved window state is applied only when the profile already holds one, for example
            // after an earlier close.
            if (ProfileAccessor.Profile.LoginWindow != null)
            {
                WindowsFormPropertiesHelper.LoadWindowPropertiesOnlyState(this, ProfileAccessor.Profile.LoginWindow);
                WindowsFormPropertiesHelper.CheckForValidScreenWithoutResize(this, ProfileAccessor.Profile.LoginWindow);
            }
            // Runs after the saved window state has been loaded, so the height reductions it makes
            // apply to the restored size.
            CustomizeLoginDialog();

            // add event handlers
            this.HelpButtonClicked += new CancelEventHandler(LoginDialog_HelpButtonClicked);
            this.HelpRequested += new HelpEventHandler(LoginDialog_HelpRequested);
            this.FormClosing += new FormClosingEventHandler(LoginDialog_FormClosing);

            // Focus is set on Shown, not here, because a control cannot take focus before the form
            // is visible.
            this.Shown += new EventHandler(LoginDialog_Shown);
        }

        /// <summary>
        /// Set input focus after load
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void LoginDialog_Shown(object sender, EventArgs e)
        {            
            SetInputFocus();
        }

        /// <summary>
        /// Save last settings
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LoginDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Runs on every close, whatever the DialogResult, so Cancel and Retry also store the
            // window placement.
            ProfileAccessor.Profile.LoginWindow = WindowsFormPropertiesHelper.SaveWindowProperties(this);
        }

        /// <summary>
        /// Call help method
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="hlpevent"></param>
        void LoginDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 goes through the same path; null arguments skip the cancel step there.
            LoginDialog_HelpButtonClicked(null, null);
        }

        /// <summary>
        /// Call help method
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void LoginDialog_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            if (e != null)
            {
                // Cancelling the help-button click stops Windows Forms from entering its
                // context-help mode, so only the help topic opens.
                e.Cancel = true;
            }
            HelpFileCaller.OpenHelpTopic(HelpTopicIds.main_menu_help_login);
        }
        /// <summary>
        /// Set input focus to control
        /// </summary>
        void SetInputFocus()
        {
            // In a command center only the password field is shown, so it is the only focus
            // target.
            if(EnvironmentAccessor.CurrentEnvironment.EnvironmentType == EnvironmentTypes.COMMAND_CENTER)
            {
                if (this.textBoxPassword.Enabled && this.textBoxPassword.Visible)
                {
                    this.textBoxPassword.Focus();
                }
            }
            else
            {
                // With integrated login checked, user and password are disabled and no focus is
                // set.
                if (this.checkBoxIntegrated.Checked == false)
                {
                    // An empty user name gets focus first; a restored name sends the user straight
                    // to the password.
                    if (this.textBoxUser.Enabled && (this.textBoxUser.Text == string.Empty))
                    {
                        this.textBoxUser.Focus();
                    }
                    else if (this.textBoxPassword.Enabled && this.textBoxPassword.Visible)
                    {
                        this.textBoxPassword.Focus();
                    }
                }
            }
            
        }

        /// <summary>
        /// Customize dialog for the current environment type
        /// </summary>
        private void CustomizeLoginDialog()
        {
            // Command center: only environment, password, change-password and the buttons stay
            // visible. Rows 1–4 and 6 are collapsed to zero height.
            if (EnvironmentAccessor.CurrentEnvironment.EnvironmentType == EnvironmentTypes.COMMAND_CENTER)
            {
                this.labelUsername.Visible = false;
                this.textBoxUser.Visible = false;
                this.labelLoginMethod.Visible = false;
                this.comboBoxExDomain.Visible = false;
                this.comboBoxExLoginType.Visible = false;
                this.labelDomain.Visible = false;
                this.labelLoginMethod.Visible = false;
                this.labelPassword.Enabled = true;
                this.textBoxPassword.Enabled = true;
                checkBoxChangePassword.Visible = true;
                checkBoxIntegrated.Visible = false;

                // Each row is 27 pixels high, so five hidden rows take 135 pixels off the form.
                // The designer's minimum height of 366 becomes 231.
                this.MinimumSize = new Size(MinimumSize.Width, MinimumSize.Height - (int)(this.tableLayoutPanel1.RowStyles[5].Height * 5));
                this.Size = new System.Drawing.Size(Width, Height - (int)(this.tableLayoutPanel1.RowStyles[5].Height * 5));

                this.tableLayoutPanel1.RowStyles[1].Height = 0;
                this.tableLayoutPanel1.RowStyles[2].Height = 0;
                this.tableLayoutPanel1.RowStyles[3].Height = 0;
                this.tableLayoutPanel1.RowStyles[4].Height = 0;
                this.tableLayoutPanel1.RowStyles[6].Height = 0;
                if (DataAccessor.Offline)
                {
                    this.checkBoxChangePassword.Enabled = false;
                }
                // Sets the initial Login state from the password text, which is empty unless it
                // was filled earlier.
                textBoxPassword_TextChanged(null, null);
                this.textBoxPassword.Focus();
            }
            else
            {                
                // In all other environments the change-password row (7) is hidden, so one 27-pixel
                // row is removed, for example 366 to 339.
                this.MinimumSize = new Size(MinimumSize.Width, MinimumSize.Height - (int)(this.tableLayoutPanel1.RowStyles[5].Height));
                this.Size = new System.Drawing.Size(Width, Height - (int)(this.tableLayoutPanel1.RowStyles[5].Height));                

                tableLayoutPanel1.RowStyles[7].Height = 0;

                // Without an offline data file, the "Connect to offline data" row is collapsed and
                // the form shrinks by another row.
                if (DataAccessor.ExistOfflineFile() == false)
                {
                    this.tableLayoutPanel1.RowStyles[1].Height = 0;

                    // This minimum is derived from the current Size, not the previous minimum.
                    this.MinimumSize = new Size(MinimumSize.Width, this.Size.Height - (int)(this.tableLayoutPanel1.RowStyles[2].Height));
                    this.Size = new System.Drawing.Size(Width, Height - (int)(this.tableLayoutPanel1.RowStyles[2].Height));
                }
            }
            m_EnvironmentProtection = EnvironmentAccessor.CurrentEnvironment.EnvironmentProtection;

            // A configuration flag can lock the user into the current environment.
            if (ConfigDataAccessor.NoEnvironmentSwitch == true)
            {
                this.buttonXChooseEnvironment.Enabled = false;
            }
        }

        /// <summary>
        /// Localize form and controls
        /// </summary>
        private void LocalizeControls()
        {           
            Text = Resources.Login_Header;

            panelEx1.Style.BackgroundImage = CloudAdminResources.Images.img_logon;
            
            this.buttonXCancel.Text = CloudAdminResources.Resources.ButtonCancel;
            this.buttonXLogin.Text = Resources.ButtonLogin;
            this.labelDomain.Text = Resources.Login_Domain;
            this.labelEnvironment.Text = Resources.Login_Environment;
            this.labelUsername.Text = Resources.Login_Username;
            this.labelPassword.Text = Resources.Login_Password;
            this.checkBoxChangePassword.Text = Resources.Login_ChangePassword;
            this.checkBoxIntegrated.Text = Resources.Login_Integrated;
            this.checkBoxConnectOffline.Text = Resources.Login_ConnectOffline;
            this.labelLoginMethod.Text = Resources.Login_LoginType;

            // Item keys 0 and 1 match the SelectedIndex values the other handlers test: index 0 is
            // Windows account login, index 1 is user name and password.
            comboBoxExLoginType.Items.Add(new KeyValueIntString(0,
                Resources.LoginType_WindowsAccount));
            comboBoxExLoginType.Items.Add(new KeyValueIntString(1,
                Resources.LoginType_UsernamePassword));
        }

        /// <summary>
        /// Get last login settings from user settings object
        /// </summary>
        /// <param name="cmdArgs">pass command line arguments</param>
        private void GetLastLoginSettings(CmdLineArguments cmdArgs)
        {
            textBoxEnvironment.Text = CloudAdminCommon.Access.EnvironmentAccessor.CurrentEnvironment.EnvironmentName;

            m_DomainList = UserLogin.GetDomainList();

            comboBoxExDomain.Items.Clear();
            comboBoxExDomain.DisplayMember = "DisplayName";
            foreach (DsDomainTrust trust in m_DomainList)
            {
                comboBoxExDomain.Items.Add(trust);
            }
            comboBoxExDomain.Refresh();
            comboBoxExDomain.SelectedIndex = 0;

            // convert login type
            comboBoxExLoginType.SelectedIndex = ProfileAccessor.Profile.LastLoginType;

            // set login type from command line
            if (cmdArgs != null && String.IsNullOrEmpty(cmdArgs.LoginMethod) == false)
            {
                try
                {
                    // Non-numeric text throws and is ignored by the empty catch. Only 0 or 1 is
                    // accepted, so "1" selects user/password and "5" leaves the profile's choice
                    // in place.
                    int loginMethod = Convert.ToInt32(cmdArgs.LoginMethod);
                    if (loginMethod == 0 || loginMethod == 1)
                    {
                        comboBoxExLoginType.SelectedIndex = loginMethod;
                    }
                }
                catch (Exception)
                {
                }
            }

            // set integrated login
            if (cmdArgs != null && cmdArgs.LoginIntegratedSet == true)
            {
                checkBoxIntegrated.Checked = cmdArgs.LoginIntegrated;
            }
            else
            {
                checkBoxIntegrated.Checked = ProfileAccessor.Profile.LastLoginIntegrated;
            }            
            // Called explicitly because setting Checked to its current value raises no event, and
            // the enabled states must still be applied.
            checkBoxIntegrated_CheckedChanged(null, null);

            if (checkBoxIntegrated.Checked == false)
            {
                // set domain value
                if (cmdArgs != null && String.IsNullOrEmpty(cmdArgs.LoginDomain) == false)
                {
                    SetDomainValue(cmdArgs.LoginDomain);
                }
                else
                {
                    SetDomainValue(ProfileAccessor.Profile.LastLoginDomain);
                }

                // set username
                if (cmdArgs != null && String.IsNullOrEmpty(cmdArgs.LoginUsername) == false)
                {
                    textBoxUser.Text = cmdArgs.LoginUsername;
                }
                else
                {
                    textBoxUser.Text = ProfileAccessor.Profile.LastLoginUsername;
                }

                // set password
                if (cmdArgs != null && String.IsNullOrEmpty(cmdArgs.LoginPassword) == false)
                {
                    // A password can come only from the command line; the profile does not hold
                    // one.
                    textBoxPassword.Text = cmdArgs.LoginPassword;
                }
            }

            // These values are captured after all restoring, so later switches of integrated login
            // bring back exactly what was shown here.
            m_lastLoginUser = textBoxUser.Text;
            m_lastLoginDomain = ((DsDomainTrust)comboBoxExDomain.SelectedItem).DnsDomainName;
        }

        /// <summary>
        /// Set domain value by domain name
        /// </summary>
        /// <param name="domain"></param>
        private void SetDomainValue(string domain)
        {
            // The comparison is exact and case-sensitive. If nothing matches, or domain is null,
            // the current selection stays, which is index 0 on first load.
            for (int i = 0; i < comboBoxExDomain.Items.Count; i++)
            {
                if (((DsDomainTrust)comboBoxExDomain.Items[i]).DnsDomainName.Equals(domain))
                {
                    comboBoxExDomain.SelectedIndex = i;
                    break;
                }
            }
        }

        /// <summary>
        /// Save last login settings to profile
        /// </summary>
        private void SetLastLoginSettings()
        {
            // The password is never stored. The domain falls back to empty when nothing is
            // selected.
            ProfileAccessor.Profile.LastLoginDomain = comboBoxExDomain.SelectedItem != null ? ((DsDomainTrust)comboBoxExDomain.SelectedItem).DnsDomainName : String.Empty;
            ProfileAccessor.Profile.LastLoginType = comboBoxExLoginType.SelectedIndex;
            ProfileAccessor.Profile.LastLoginUsername = textBoxUser.Text;
            ProfileAccessor.Profile.LastLoginIntegrated = checkBoxIntegrated.Checked;
        }

        /// <summary>
        /// Close login form and call login again with a new environment
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonXChooseEnvironment_Click(object sender, EventArgs e)
        {
            // Assigning a DialogResult closes the modal form; the caller receives Retry rather
            // than OK or Cancel.
            this.DialogResult = DialogResult.Retry;
        }

        /// <summary>
        /// Enable / disable username, password, domain based on integrated checkbox
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void checkBoxIntegrated_CheckedChanged(object sender, EventArgs e)
        {
            // true restores the remembered user and domain when integrated login is turned off.
            SetIntegratedState(true);

            // set enabled value for environment only
            if(CloudAdminCommon.Access.EnvironmentAccessor.CurrentEnvironment.EnvironmentType == EnvironmentTypes.CLOUD_ENVIRONMENT)
            {
                this.labelPassword.Enabled = !checkBoxIntegrated.Checked;
                this.textBoxPassword.Enabled = !checkBoxIntegrated.Checked;
                this.labelUsername.Enabled = !checkBoxIntegrated.Checked;
                this.textBoxUser.Enabled = !checkBoxIntegrated.Checked;
                this.labelDomain.Enabled = !checkBoxIntegrated.Checked;
                this.comboBoxExDomain.Enabled = !checkBoxIntegrated.Checked;
            }
        }

        /// <summary>
        /// Show selected integrated setting
        /// </summary>
        private void SetIntegratedState(bool setLastUser)
        {
            // Integrated login needs no typed credentials. The fields are cleared, the first
            // domain is selected, and Login is always allowed.
            if (checkBoxIntegrated.Checked == true)
            {
                textBoxUser.Enabled = false;
                textBoxUser.Text = String.Empty;

                textBoxPassword.Enabled = false;
                textBoxPassword.Text = String.Empty;

                comboBoxExDomain.Enabled = false;
                comboBoxExDomain.SelectedIndex = 0;

                buttonXLogin.Enabled = true;
            }
            else
            {
                textBoxUser.Enabled = true;
                textBoxPassword.Enabled = true;

                // Windows account login: the domain is chosen, and Login depends on the user name
                // alone.
                if(this.comboBoxExLoginType.SelectedIndex == 0)
                {
                    comboBoxExDomain.Enabled = true;

                    // restore last user
                    if (setLastUser)
                    {
                        int i = 0;
                        // The index advances alongside the foreach loop. If no domain matches
                        // m_lastLoginDomain, the selection is left unchanged.
                        foreach (DsDomainTrust trust in comboBoxExDomain.Items)
                        {
                            if (trust.DnsDomainName.Equals(m_lastLoginDomain))
                            {
                                comboBoxExDomain.SelectedIndex = i;
                                break;
                            }
                            else
                            {
                                i++;
                            }
                        }

                        textBoxUser.Text = m_lastLoginUser;
                        // Login needs only a user name here; the password may be empty.
                        if (String.IsNullOrEmpty(textBoxUser.Text))
                        {
                            buttonXLogin.Enabled = false;
                        }
                        else
                        {
                            buttonXLogin.Enabled = true;
                        }
                    }
                }
                else
                {
                    // restore last user
                    if (setLastUser)
                    {
                        textBoxUser.Text = m_lastLoginUser;
                    }

                    // User/password login needs both fields filled.
                    if((!String.IsNullOrEmpty(textBoxPassword.Text)) && (!String.IsNullOrEmpty(textBoxUser.Text)))
                    {
                        buttonXLogin.Enabled = true;
                    }
                    else
                    {
                        buttonXLogin.Enabled = false;
                    }
                }
            }
        }

        /// <summary>
        /// Switch between Domain settings on Username/Password login and Password only login 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBoxExSecurity_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index 0 (Windows account) shows the domain and hides change-password. Index 1 does
            // the reverse and forbids integrated login.
            if (comboBoxExLoginType.SelectedIndex == 0)
            {
                labelDomain.Visible = true;
                comboBoxExDomain.Visible = true;

                checkBoxChangePassword.Visible = false;

                labelDomain.Enabled = true;
                if (this.checkBoxIntegrated.Enabled == false)
                {
                    comboBoxExDomain.Enabled = true;
                }
                else
                {
                    comboBoxExDomain.Enabled = false;
                }
                this.checkBoxIntegrated.Enabled = true;
            }
            else
            {
                labelDomain.Visible = false;
                comboBoxExDomain.Visible = false;

                checkBoxChangePassword.Visible = true;

                this.checkBoxIntegrated.Enabled = false;
                // Unchecking raises checkBoxIntegrated_CheckedChanged if the box was checked.
                this.checkBoxIntegrated.Checked = false;

                // Passwords cannot be changed while working on offline data.
                if (CloudAdminCommon.Access.DataAccessor.Offline)
                {
                    this.checkBoxChangePassword.Enabled = false;
                }
                else
                {
                    this.checkBoxChangePassword.Enabled = true;
                }
            }

            // Re-evaluates the Login button for the new login type through the matching handler.
            if (checkBoxIntegrated.Checked == true)
            {                
                this.checkBoxIntegrated_CheckedChanged(null, null);
            }
            else
            {
                this.textBoxUser_TextChanged(null, null);
            }
        }

        /// <summary>
        /// Enable / disable login button. Show / hide labels
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxUser_TextChanged(object sender, EventArgs e)
        {
            // Windows account login: the user name is entered without a domain part, because the
            // domain comes from the combo box.
            if (comboBoxExLoginType.SelectedIndex == 0)
            {
                if (String.IsNullOrEmpty(this.textBoxUser.Text))
                {
                    this.buttonXLogin.Enabled = false;
                }
                else
                {
                    this.buttonXLogin.Enabled = true;
                }

                // This second check decides the final state: a name containing '@' or '\' disables
                // Login, any other text enables it.
                if (this.textBoxUser.Text.IndexOf("@") >= 0 || this.textBoxUser.Text.IndexOf("\\") >= 0)
                {
                    this.buttonXLogin.Enabled = false;
                }
                else
                {
                    this.buttonXLogin.Enabled = true;
                }
            }
            else
            {
                // User/password login requires both fields to be filled.
                if ((!String.IsNullOrEmpty(textBoxPassword.Text)) && (!String.IsNullOrEmpty(textBoxUser.Text)))
                {
                    this.buttonXLogin.Enabled = true;
                }
                else
                {
                    this.buttonXLogin.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Try to login user and close login dialog
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonXLogin_Click(object sender, EventArgs e)
        {
            // store last login configuration
            SetLastLoginSettings();

            try
            {
                // Switches to offline data only when the user ticked the box here. A dialog
                // started offline is already set up.
                if (checkBoxConnectOffline.Checked == true && StartOffline == false)
                {
                    CloudAdminCommon.Access.DataAccessor.Offline = true;
                    CloudAdminCommon.Access.DataAccessor.InitializeOfflineData();
                    CloudAdminCommon.Access.DataAccessor.Initialize();
                }

                if(EnvironmentAccessor.CurrentEnvironment.EnvironmentType == EnvironmentTypes.CLOUD_ENVIRONMENT)
                {
                    // Cloud protection follows the chosen login type; key 0 or 1 is cast to
                    // EnvironmentProtectionTypes.
                    this.m_EnvironmentProtection = (EnvironmentProtectionTypes)((KeyValueIntString)comboBoxExLoginType.SelectedItem).Key;
                }

                if ((EnvironmentAccessor.CurrentEnvironment.EnvironmentType == EnvironmentTypes.COMMAND_CENTER) &&
                    (EnvironmentAccessor.CurrentEnvironment.EnvironmentProtection == EnvironmentProtectionTypes.PASSWORD_PROTECTED))
                {
                    // A password-protected command center is unlocked with the typed password
                    // before the normal login.
                    if (!DataAccessor.InitializeWithPassword(textBoxPassword.Text))
                    {
                        // On a read error the method returns without setting DialogResult, so the
                        // dialog stays open and no wrong-password message is shown.
                        if (DataAccessor.PwdReadError == true)
                        {
                            // Cannot access the Command Center Service
                            return;
                        }
                        TaskDialog.Show(new TaskDialogInfo(
                            ProgramName.Fullname,
                            eTaskDialogIcon.Exclamation,
                            Resources.Login_Failed_Header,
                            Resources.Login_Failed_WrongPassword,
                            eTaskDialogButton.Ok));

                        // None keeps the modal dialog open for another try.
                        this.DialogResult = DialogResult.None;
                        return;
                    }
                }

                // The flag is set only for the duration of UserLogin.Login; the finally block
                // resets it even when the login throws.
                DataAccessor.TryFirstLogin = true;
                // Whatever UserLogin.Login returns becomes the dialog result; any value other than
                // None closes the dialog.
                this.DialogResult = UserLogin.Login(this, this.m_EnvironmentProtection,
                    this.textBoxUser.Text, this.textBoxPassword.Text,
                    this.checkBoxIntegrated.Checked, this.comboBoxExLoginType.SelectedIndex,
                    (DsDomainTrust)this.comboBoxExDomain.SelectedItem, this.m_DomainList, checkBoxChangePassword.Checked);
            }
            catch(Exception ex)
            {
                // A failed attempt keeps the dialog open unless the offline retry below succeeds.
                this.DialogResult = DialogResult.None;

                // A cloud environment with an offline file offers to continue offline instead of
                // only reporting the error.
                if (EnvironmentAccessor.CurrentEnvironment.EnvironmentType == EnvironmentTypes.CLOUD_ENVIRONMENT && DataAccessor.ExistOfflineFile())
                {
                    if (TaskDialog.Show(new TaskDialogInfo(
                        ProgramName.Name,
                        eTaskDialogIcon.Exclamation,
                        Resources.OfflineStart_ContinueOfflineExitTitle,
                        Resources.OfflineStart_ContinueOfflineExitDetails,
                        eTaskDialogButton.Yes | eTaskDialogButton.No
                    )) == eTaskDialogResult.Yes)
                    {
                        // The retry runs this handler again. With the box now checked and
                        // StartOffline false, it switches to offline data first. A nested call
                        // also resets TryFirstLogin in its own finally block.
                        this.checkBoxConnectOffline.Checked = true;
                        buttonXLogin_Click(null, null);
                    }
                }                
                else
                {
                    // Otherwise the dialog stays open and says why the login failed.
                    TaskDialog.Show(new TaskDialogInfo(ProgramName.Fullname, eTaskDialogIcon.Exclamation, Resources.Login_Failed_Header, ex.Message, eTaskDialogButton.Ok));
                }
            }
            finally
            {
                DataAccessor.TryFirstLogin = false;
            }            
        }

        /// <summary>
        /// Check password for enabled login button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxPassword_TextChanged(object sender, EventArgs e)
        {
            // A command center needs only a password, so its text alone decides the Login state.
            if(EnvironmentAccessor.CurrentEnvironment.EnvironmentType == EnvironmentTypes.COMMAND_CENTER)
            {
                buttonXLogin.Enabled = !String.IsNullOrEmpty(this.textBoxPassword.Text);
            }
            else
            {
                // check username and password for username/password login
                if (comboBoxExLoginType.SelectedIndex == 1)
                {
                    this.buttonXLogin.Enabled = !String.IsNullOrEmpty(this.textBoxUser.Text) &&
                        !String.IsNullOrEmpty(this.textBoxPassword.Text);
                }
            }
        }

        private void checkBoxConnectOffline_CheckedChanged(object sender, EventArgs e)
        {
        }
    }
}
