/*
 * A preferences tab that loads the authorization, local-account, public-password-parsing and
 * database-upgrade-password settings into its controls. It keeps the loaded values in fields and
 * compares them with the controls to detect and save changes. The host must call LoadPreferences
 * before HasChanged or SavePreferences, because those compare against the fields it fills. Saving
 * writes each changed value to the configuration database. Authorization, local-account and
 * upgrade-password changes are written only for administrators and are recorded in the change log,
 * and turning authorization on also registers the current user as a security group user.
 */
using System;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.Preferences;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib;
using prileno.vRDControls.Properties;
using System.Security.Principal;
using prileno.CommonLib.Helper;

namespace prileno.vRDControls.SettingsTabs
{
    /// <summary>
    /// Permission settings tab page
    /// </summary>
    public partial class PermissionSettings : UserControl, IPreferencesTabPage, IPreferencesTabPageHelpTopic
    {
        #region Fields
        /// <summary>
        /// Value read from the UseAuthorization preference in LoadPreferences; it is the baseline
        /// that HasChanged and SavePreferences compare the checkbox against.
        /// </summary>
        private bool m_ActivateAuthentication;
        /// <summary>
        /// Decrypted stored upgrade password, or empty when nothing is stored; the baseline
        /// compared with m_NewUpdatePassword.
        /// </summary>
        private string m_UpgradePassword = string.Empty;
        /// <summary>
        /// Candidate upgrade password, copied from the text box by HasChanged and SavePreferences.
        /// </summary>
        private string m_NewUpdatePassword = string.Empty;

        private bool m_AllowLocalAccounts;
        private bool m_AllowParsePublicPwd;
        #endregion
        //-----------------------------------------------------------------------
        #region Constructor - Destructor
        /// <summary>
        /// Constructor
        /// </summary>
        public PermissionSettings()
        {
            // ReadResources must run after this, because it writes to the controls created here
            // and replaces their designer texts.
            InitializeComponent();
            ReadResources();
        }
        #endregion Constructor - Destructor
        //-----------------------------------------------------------------------
        #region public - IPreferencesTabPage Members
        /// <summary>
        /// Gets the Text
        /// </summary>
        public string Title
        {
            get { return Resources.Settings_Permissions_Title; }
        }
        #endregion IPreferencesTabPage Members
        //-----------------------------------------------------------------------
        #region public - IPreferencesTabPageHelpTopic Members
        public int HelpTopicId
        {
            get { return 8961; }
        }
        #endregion IPreferencesTabPageHelpTopic Members
        //-----------------------------------------------------------------------
        #region private - Methods
        /// <summary>
        /// Read label text strings for resources
        /// </summary>
        private void ReadResources()
        {
            labelXPermissions.Text = Resources.PermissionSettings_Group_Authorization_Text;
            checkBoxUseAuthorization.Text = GetResources.Res("CommonPreferences.Label.UseAuthorization.Text");
            checkBoxAllowLocalAccounts.Text = GetResources.Res("CommonPreferences.CheckBox.AllowLocalAccounts.Text");
            labelXSecurity.Text = Resources.PermissionSettings_Group_Security_Text;
            checkBoxParsePublicPwd.Text = Resources.PermissionSettings_AllowParsingPublicPwd;
            // The text box stays disabled, so its content changes only through LoadPreferences or
            // the Set Password dialog.
            textBoxUpgradePasswords.Enabled = false;
            checkBoxSetUpgradePassword.Text = Resources.PermissionSettings_DatebaseUpgrade_CheckBox;
            buttonSetPassword.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ChangePassword);
        }
        #endregion private - Methods
        //-----------------------------------------------------------------------
        #region public - IPreferencesTabPage Interface Implementations
        /// <summary>
        /// Determines whether this instance has changed.
        /// </summary>
        /// <returns></returns>
        public bool HasChanged()
        {
            // Besides answering, this updates m_NewUpdatePassword; an empty box leaves the
            // previous candidate in place rather than resetting it.
            if (textBoxUpgradePasswords.Text.Length > 0)
            {
                m_NewUpdatePassword = textBoxUpgradePasswords.Text;
            }

            // Any single difference counts; for example, authorization loaded as false with the
            // box now checked returns true.
            if ((m_ActivateAuthentication != checkBoxUseAuthorization.Checked) ||
                (m_AllowLocalAccounts != checkBoxAllowLocalAccounts.Checked) ||
                (m_AllowParsePublicPwd != checkBoxParsePublicPwd.Checked) ||
                (m_UpgradePassword != m_NewUpdatePassword))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Save user preferences
        /// </summary>
        public bool SavePreferences()
        {
            // For non-administrators only the AllowParsePublicPwd block further down can save
            // anything.
            if (SecurityAccessor.IsAdministrator)
            {
                if (textBoxUpgradePasswords.Text.Length > 0)
                {
                    m_NewUpdatePassword = textBoxUpgradePasswords.Text;
                }
                else
                {
                    // An empty box means the stored password is to be cleared, which is a change
                    // whenever a password was loaded.
                    m_NewUpdatePassword = string.Empty;
                }

                // save enable/disable permission usage
                if (m_ActivateAuthentication != checkBoxUseAuthorization.Checked)
                {
                    // Booleans are stored as their ToString form, "True" or "False".
                    ConfigDb.SaveConfigurationValue(PreferencesTypes.UseAuthorization, checkBoxUseAuthorization.Checked.ToString(), PreferencesPageTypes.CommonPreferences);
                    // The change log detail is "old|new", for example "False|True" when
                    // authorization is switched on.
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(TopicTypes.Unknown, ModuleTypes.vModule, ChangeLogActions.Preferences, "ChangeLogActions.Preferences.ActivateAuthorization", m_ActivateAuthentication.ToString() + "|" + checkBoxUseAuthorization.Checked.ToString());

                    if (checkBoxUseAuthorization.Checked)
                    {
                        // user just activate authorization usage
                        vCCAPI.User.IvCCIdentity identity = vCCAPI.User.vCCUser.GetUserIdentity();
                        // The current identity is added directly to the security users with
                        // GroupId -1 as soon as authorization is turned on.
                        SecurityGroupUser addUser = new SecurityGroupUser();
                        addUser.GroupId = -1;
                        addUser.Username = identity.Name;
                        // The identity is cast to vCCIdentity; native users are stored by name
                        // only, while others also get the SID of the current Windows identity and
                        // the domain.
                        if (((vCCCommonLib.User.vCCIdentity)identity).vCCAuthType == vCCCommonLib.User.vCCAuthType.Native)
                        {
                            addUser.UserType = SecurityGroupUserTypes.Native;
                        }
                        else
                        {
                            addUser.UserType = SecurityGroupUserTypes.Active;
                            addUser.SID = WindowsIdentity.GetCurrent().User.Value;
                            addUser.Domain = identity.Domain;
                        }
                        SecurityDb.AddSecurityGroupUser(addUser);                      
                    }
                }
                // save allow local/active accounts
                if (m_AllowLocalAccounts != checkBoxAllowLocalAccounts.Checked)
                {
                    ConfigDb.SaveConfigurationValue(PreferencesTypes.AllowLocalAccounts, checkBoxAllowLocalAccounts.Checked.ToString(), PreferencesPageTypes.CommonPreferences);
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(TopicTypes.Unknown, ModuleTypes.vModule, ChangeLogActions.Preferences, "ChangeLogActions.Preferences.AllowLocalAccounts", m_AllowLocalAccounts.ToString() + "|" + checkBoxAllowLocalAccounts.Checked.ToString());
                }

                //save upgrade password settings
                if (m_UpgradePassword != m_NewUpdatePassword)
                {
                    // The new value goes through SecretKey.EncryptData even when it is empty, so
                    // clearing still writes a value.
                    ConfigDb.SaveConfigurationValue(PreferencesTypes.UpgradeDbPassword, SecretKey.EncryptData(m_NewUpdatePassword), PreferencesPageTypes.CommonPreferences);
                    // The log records only whether protection was turned on or off, never the
                    // password itself.
                    if (!string.IsNullOrEmpty(m_NewUpdatePassword))
                    {
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(TopicTypes.Unknown, ModuleTypes.vModule, ChangeLogActions.Preferences, "ChangeLogActions.Preferences.ActivateDatabasePasswordProtection", string.Empty);
                    }
                    else
                    {
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(TopicTypes.Unknown, ModuleTypes.vModule, ChangeLogActions.Preferences, "ChangeLogActions.Preferences.DeactivateDatabasePasswordProtection", string.Empty);                     
                    }
                }
            }

            //save  AllowParsePublicPwd setting
            if (m_AllowParsePublicPwd != checkBoxParsePublicPwd.Checked)
            {
                // This save has no administrator check and writes no change log entry, but
                // LoadPreferences disables the checkbox for non-administrators.
                ConfigDb.SaveConfigurationValue(PreferencesTypes.AllowParsePublicPwd, checkBoxParsePublicPwd.Checked.ToString(), PreferencesPageTypes.CommonPreferences);
            }

            // Always reports success; failures inside the database calls are not turned into false
            // here.
            return true;
        }

        /// <summary>
        /// Load user preferences
        /// </summary>
        public bool LoadPreferences()
        {
            // deactivate events
            checkBoxUseAuthorization.CheckedChanged -= checkBoxUseAuthorization_CheckedChanged;

            // Non-administrators get all four checkboxes disabled; the Set Password button is
            // disabled by checkBoxSetUpgradePassword_CheckedChanged.
            if (!SecurityAccessor.IsAdministrator)
            {
                // user is not administrator, deactivate settings
                checkBoxUseAuthorization.Enabled = false;
                checkBoxAllowLocalAccounts.Enabled = false;
                checkBoxParsePublicPwd.Enabled = false;
                checkBoxSetUpgradePassword.Enabled = false;
            }

            // Offline mode disables authorization and local accounts even for administrators.
            if (GetXmlConfiguration.OfflineMode)
            {
                // deactivate local account setting when in offline mode
                checkBoxUseAuthorization.Enabled = false;
                checkBoxAllowLocalAccounts.Enabled = false;
            }

            // check if authorization is active
            m_ActivateAuthentication = GetPreferences.GetValueAsBoolean(PreferencesTypes.UseAuthorization, false);
            // The CheckedChanged handler was detached above, so loading a stored true here does
            // not show the activation confirmation.
            checkBoxUseAuthorization.Checked = m_ActivateAuthentication;

            m_AllowLocalAccounts = GetPreferences.GetValueAsBoolean(PreferencesTypes.AllowLocalAccounts, false);
            checkBoxAllowLocalAccounts.Checked = m_AllowLocalAccounts;

            //load  AllowParsePublicPwd setting
            m_AllowParsePublicPwd = GetPreferences.GetValueAsBoolean(PreferencesTypes.AllowParsePublicPwd, false);
            checkBoxParsePublicPwd.Checked = m_AllowParsePublicPwd;

            //loade upgrade password settings
            string uPwd = GetPreferences.GetValueAsString(PreferencesTypes.UpgradeDbPassword, false);
            // Decryption runs only when a value is stored; otherwise the field keeps its current
            // value, which is empty on first load.
            if (!string.IsNullOrEmpty(uPwd))
            {
                m_UpgradePassword = SecretKey.DecryptData(uPwd);
            }
            textBoxUpgradePasswords.Text = m_UpgradePassword;
            // The upgrade-password checkbox reflects only whether a password is stored.
            checkBoxSetUpgradePassword.Checked = m_UpgradePassword.Length > 0;
            // Called directly so the button state is set even when Checked did not change and no
            // event was raised.
            checkBoxSetUpgradePassword_CheckedChanged(null, null);

            // activate events
            checkBoxUseAuthorization.CheckedChanged += checkBoxUseAuthorization_CheckedChanged;

            // Always returns true.
            return true;
        }

        #endregion IPreferencesTabPage Interface Implementations
        //-----------------------------------------------------------------------
        #region private - Event Handlers
        /// <summary>
        /// checkBoxUseAuthorization Checked Changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void checkBoxUseAuthorization_CheckedChanged(object sender, EventArgs e)
        {
            // show info message
            if (checkBoxUseAuthorization.Checked)
            {

                // ask user to confirm activation
                if (MessageHandler.ShowMessage(Resources.PermissionSettings_ActivatePermissions_Warning, MessageTypes.Question, string.Empty, false, MessageBoxButtons.YesNo) == DialogResult.No)
                {
                    // Declining unchecks the box; the event that this raises sees Checked false
                    // and shows no second prompt.
                    checkBoxUseAuthorization.Checked = false;
                }
            }
        }

        /// <summary>
        /// checkBoxSetUpgradePassword Checked Changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void checkBoxSetUpgradePassword_CheckedChanged(object sender, EventArgs e)
        {
            // The button follows the checkbox, then the administrator check below can override it.
            if (checkBoxSetUpgradePassword.Checked)
            {
                buttonSetPassword.Enabled = true;
            }
            else
            {
                buttonSetPassword.Enabled = false;
            }

            if (!SecurityAccessor.IsAdministrator)
            {
                // Non-administrators can never set a password, whatever the checkbox says.
                buttonSetPassword.Enabled = false;
            }
        }

        /// <summary>
        /// buttonSetPassword Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonSetPassword_Click(object sender, EventArgs e)
        {
            // The new password only reaches the text box when the dialog returns OK; it is stored
            // when SavePreferences runs.
            DialogChangePwd dialog = new DialogChangePwd();
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                textBoxUpgradePasswords.Text = dialog.NewPassword;
            }
        }
        #endregion private - Event Handlers
    }
}
