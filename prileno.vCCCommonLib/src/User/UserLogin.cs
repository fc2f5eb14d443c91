/*
 * Logs a user into the application and sets the thread's current principal. Three paths are
 * supported: a pass-through login with the current Windows account, a file-mode login checked
 * against an encrypted marker, and a login with username and password, either integrated or
 * through domain impersonation. Each path builds a vCCPrincipal, records its SID in LastSid and
 * initializes vSecureIT2 with a matching key. Login then loads security roles, checks access
 * through VerifyUserAccess and, for the password method, compares a stored encrypted value.
 * Helpers change the login password, remember the last logon choices and build the domain list
 * that the login dialog uses.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Security.Principal;
using Microsoft.Win32;
using prileno.CommonLib.Helper;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Dialogs;
using prileno.Win32APICommonLib;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCAPI;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Helper;
using prileno.vCCAPI.Resources;
using prileno.WinCommonLibC.Helper;
using prileno.vCCCommonLib.Security;

namespace prileno.vCCCommonLib.User
{
    public class UserLogin
    {
        /// <summary>
        /// When true, Login skips the error box after a failed domain sign-on, VerifyUserAccess
        /// shows no dialogs, and SaveLastLogonData stores nothing. Other message boxes, such as the
        /// file-mode and password-check warnings, still appear.
        /// </summary>
        public static bool SilentLogin = false;

        /// <summary>
        /// SID of the principal most recently built by InitPassThrough or Login. VerifyUserAccess
        /// copies it into the AccountInfo it offers on the clipboard.
        /// </summary>
        private static string m_LastSid = string.Empty;
        public static string LastSid
        {
            get { return m_LastSid; }
            set { m_LastSid = value; }
        }

        /// <summary>
        /// Sets the principal before vSecureIT2 is initialized, and loads roles only after that. In
        /// file mode the stored ProtectionMode picks the key: WindowsSID, which is also the default
        /// when the preference is missing, uses the Windows-based key, and any other mode uses the
        /// standard password. Outside file mode the Windows-based key is always used. The user name
        /// is taken from the identity only after the roles are loaded.
        /// </summary>
        public static void InitPassThrough()
        {
            vCCPrincipal principal = new vCCPrincipal(new vCCIdentity(true));
            System.Threading.Thread.CurrentPrincipal = principal;
            LastSid = principal.UserSid;

            if (GetXmlConfiguration.FileMode)
            {
                if (GetPreferences.GetValueAsInt32(PreferencesTypes.ProtectionMode, (int)EnvironmentProtection.WindowsSID) == (int)EnvironmentProtection.WindowsSID)
                {
                    vSIT2.vSecureIT2.Initialize();
                }
                else
                {
                    vSIT2.vSecureIT2.InitializeWithStandardPwd();
                }
            }
            else
            {
                vSIT2.vSecureIT2.Initialize();
            }


            principal.InitSecurityRoles();
            ConfigDb.CurrentUserName = prileno.vCCAPI.User.vCCUser.GetUserIdentity().FullName;
        }

        /// <summary>
        /// Returns OK only when a principal was built, passed VerifyUserAccess and, for the
        /// password method, passed the stored check; every other case returns None. errorMsg is
        /// overwritten with Step markers as the integrated or password path and the role loading
        /// advance, so after an exception the last marker shows how far it got. On an access denial
        /// it holds the user name and SID instead.
        /// </summary>
        public static DialogResult Login(Control parent, EnvironmentProtection protection, string username, string password, bool integrated, int logonMethod, DsDomainTrust selectedDomain, List<DsDomainTrust> domainList, bool changePassword, ref string errorMsg)
        {
            System.Security.Principal.IPrincipal principal = null;
            DialogResult res = DialogResult.None;

            if (GetXmlConfiguration.FileMode)
            {
                // File mode always takes the password route in the second half, which grants login
                // once the principal passes access checks.
                logonMethod = (int)logonMethodTypes.password;

                // Check login type
                vCCIdentity ident = new vCCIdentity(true);
                if (protection == EnvironmentProtection.WindowsSID)
                {
                    vSIT2.vSecureIT2.Initialize();
                }
                else if (protection == EnvironmentProtection.Password)
                {
                    vSIT2.vSecureIT2.InitializeWithPwd(password);

                    // ProtectionInfo holds a Base64 value that was encrypted from a fixed marker
                    // string when the password was set. It only decrypts back to that marker under
                    // the same password, so a wrong password either yields another string or
                    // throws. Both cases show the same error and return None.
                    string compareTo = GetPreferences.GetValueAsString(PreferencesTypes.ProtectionInfo);
                    try
                    {
                        string value = vSIT2.vSecureIT2.GetClearTextPassword(Convert.FromBase64String(compareTo));
                        if (value != "MyPwdCheck")
                        {
                            MessageBox.Show(parent, GetResources.ResError("DialogLogin.File.WrongPassword.Text"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return DialogResult.None;
                        }
                    }
                    catch (Exception)
                    {
                        MessageBox.Show(parent, GetResources.ResError("DialogLogin.File.WrongPassword.Text"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return DialogResult.None;
                    }
                }
                else if (protection == EnvironmentProtection.Standard)
                {
                    vSIT2.vSecureIT2.InitializeWithStandardPwd();
                }

                // Under Standard protection, or any value not handled above, no extra check is
                // made and the principal is built directly.
                principal = new vCCPrincipal(ident);
                LastSid = ((vCCPrincipal)principal).UserSid;
            }
            else if (integrated || logonMethod == (int)logonMethodTypes.password)
            {
                try
                {
                    errorMsg = "Step1";
                    vCCIdentity ident = new vCCIdentity(true);
                    // For the password method, the name is stored in ConfigDb and the key is
                    // derived from the username and password before the principal is built.
                    // Integrated logon uses the plain Windows-based key.
                    if (logonMethod == (int)logonMethodTypes.password)
                    {
                        // need to save username for vsit2
                        prileno.vCCCommonLib.Database.ConfigDb.CurrentUserName = username;
                        ident.SetUsernamePwd(username);
                        prileno.vSIT2.vSecureIT2.InitializeWithUserPwd(username, password);
                    }
                    else
                    {
                        prileno.vSIT2.vSecureIT2.Initialize();
                    }
                    errorMsg = "Step2";
                    principal = new vCCPrincipal(ident);
                    errorMsg = "Step3";

                    LastSid = ((vCCPrincipal)principal).UserSid;
                    errorMsg = "Step4";
                }
                catch (Exception ex)
                {
                    // On failure only a log entry is written. principal stays null, so the code
                    // after the branches returns None.
                    vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.Login, GetResources.ResError("DialogLogin.CreatePrincipal.Text"));
                }

                SaveLastLogonData(username, integrated, logonMethod, null);
            }
            else
            {
                // Sign onto AD with username and password
                ImpersonateUser iu = null;
                // Sign-on with explicit credentials through impersonation. domainOrMachine ends up
                // as the DNS domain or the machine name, and userName ends up as the bare account
                // name passed to the identity.
                string domainOrMachine;
                string userName;
                bool isUPN;
                try
                {

                    /*
        UPN              - valid - normal 
        Domain\User      - valid - most used in your days :) 
        Machine\User     - valid - normal
        .\User           - valid - floating domain is same as machine on which the application is running 
        samAccountName   - valid - normal */


                    if (username.IndexOf("@") < 0 && username.IndexOf("\\") < 0)
                    {
                        // No "\" or "@" -> use only username

                        if (selectedDomain.DnsDomainName.EndsWith("(local)"))
                        {
                            domainOrMachine = System.Environment.MachineName;
                            iu = new ImpersonateUser(username, password);
                        }
                        else
                        {
                            domainOrMachine = selectedDomain.DnsDomainName;
                            iu = new ImpersonateUser(username + "@" + selectedDomain.DnsDomainName, password);
                        }
                        userName = username;
                    }
                    else
                    {
                        domainOrMachine = prileno.CommonLib.Helper.HelperUser.GetDomainWithoutUser(username, out isUPN);
                        userName = username;
                        if (!isUPN)
                        {
                            // Domain\User -> get UPN, as impersonation does not work with Domain\User

                            foreach (DsDomainTrust dstrust in domainList)
                            {
                                if (String.Compare(dstrust.NetbiosDomainName, domainOrMachine, true) == 0)
                                {
                                    domainOrMachine = dstrust.DnsDomainName;
                                    userName = prileno.CommonLib.Helper.HelperUser.GetUserWithoutDomain(userName) + "@" + domainOrMachine;
                                    break;
                                }
                            }
                        }
                        else
                        {
                            if (domainOrMachine.ToLower().EndsWith("domain.local"))
                            {
                                domainOrMachine = System.Environment.MachineName;

                                // Remove domain from username
                                userName = prileno.CommonLib.Helper.HelperUser.GetUserWithoutDomain(userName);
                            }
                        }

                        iu = new ImpersonateUser(userName, password);
                        // The impersonation object keeps the full form, while the identity below
                        // gets the account name without its domain.
                        userName = prileno.CommonLib.Helper.HelperUser.GetUserWithoutDomain(userName);
                    }

                    // The identity, the SID and the vSecureIT2 key are all created while
                    // impersonating the signed-on user, and impersonation ends only afterwards.
                    // The last logon data is saved only when all of these steps succeed.
                    iu.Impersonate();

                    principal = new vCCPrincipal(new vCCIdentity(vCCAuthType.DomainUsernamePassword, true, userName, domainOrMachine, password));
                    LastSid = ((vCCPrincipal)principal).UserSid;
                    prileno.vSIT2.vSecureIT2.Initialize();

                    iu.Undo();

                    SaveLastLogonData(username, integrated, logonMethod, selectedDomain);
                }
                catch (Exception ex)
                {


                    // Impersonation is undone first, so the logging and dialogs that follow run as
                    // the original user. A failure while undoing is logged as a warning and does
                    // not stop the error handling.
                    try
                    {
                        if (iu != null)
                        {
                            iu.Undo();
                        }
                    }
                    catch (Exception exUndo)
                    {
                        vCCException.LogError(vCCExceptionType.Warning, exUndo, vCCExceptionSource.Login, GetResources.ResError("DialogLogin.UndoImpersonation.Text"));
                    }


                    vCCException.LogError(vCCExceptionType.Warning, ex, vCCExceptionSource.Login, GetResources.ResError("DialogLogin.GeneralLogOn.Text"));

                    if (!SilentLogin)
                    {
                        MessageBox.Show(parent, GetResources.ResError("DialogLogin.labelLoginMessage.Text"), GetResources.ResError("Dialog.Error.Title"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }

                    if (GetPreferences.GetValueAsBoolean(PreferencesTypes.CoreActivateSecurityLog, false))
                    {
                        // The security log entry always combines the typed name with the selected
                        // domain, even when the typed name already contained a domain.
                        string logUsername = username + "@" + selectedDomain.DnsDomainName;
                        prileno.vCCCommonLib.Database.LogsDb.InsertSecurityLog(logUsername, SecurityLogActions.Logon, false);
                    }

                    principal = null;
                }
            }


            bool LoginSuccessfull = false;

            if (principal != null)
            {
                // The principal must be the thread's current principal before InitSecurityRoles
                // and VerifyUserAccess run, because the role check goes through SecurityAccessor
                // and not through the local variable.
                System.Threading.Thread.CurrentPrincipal = principal;

                errorMsg = "Step5";
                ((vCCPrincipal)principal).InitSecurityRoles();
                errorMsg = "Step6";


                if (!VerifyUserAccess((vCCPrincipal)principal))
                {
                    errorMsg = "User has no access - " + ((vCCPrincipal)principal).Identity.Name + " - SID: " + ((vCCPrincipal)principal).UserSid;
                    return DialogResult.None;
                }

                if (logonMethod == (int)logonMethodTypes.password)
                {
                    if (GetXmlConfiguration.FileMode)
                    {
                        // Logged in
                        res = DialogResult.OK;
                        LoginSuccessfull = true;

                        if (changePassword)
                        {
                            ChangePasswordLocal(parent, password);
                        }
                    }
                    else
                    {
                        // confStr is the user's UPConfig value: the username encrypted under a key
                        // made from the username and password. An empty value means the user has
                        // never set a password.
                        string confStr = string.Empty;

                        if (GetXmlConfiguration.OfflineMode)
                        {
                            RegistryKey key = null;
                            try
                            {
                                // In offline mode the check value is handed over once through the
                                // registry and deleted right after reading, so a second logon in
                                // the same state finds it empty. DeleteValue ignores an absent
                                // value.
                                key = Registry.CurrentUser.CreateSubKey("Software\\prileno\\vRD2012");
                                confStr = (string)key.GetValue("UPConfig", string.Empty);

                                key.DeleteValue("UPConfig", false);
                            }
                            finally
                            {
                                if (key != null)
                                    key.Close();
                            }
                        }
                        else
                        {
                            // Outside offline mode the value is read from the configuration
                            // database under PreferencesTypes.UPConfig for this username.
                            confStr = ConfigDb.LoadConfigurationValue(PreferencesTypes.UPConfig.ToString(), username);
                        }

                        // First use: the user must choose a non-empty new password, and the dialog
                        // is prefilled with the password just typed. The username is encrypted
                        // under the new key and saved as UPConfig, so the comparison below
                        // succeeds on the next login. This path returns OK directly, and a
                        // cancelled dialog returns None.
                        if (confStr == string.Empty)
                        {
                            MessageBox.Show(parent, GetResources.Res("DialogLogin.FirstUseUsername.Info"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Information);

                            DialogChangePwd dcp = new DialogChangePwd();
                            dcp.AllowEmptyPwd = false;
                            dcp.SetPwd(password);
                            if (dcp.ShowDialog() == DialogResult.OK)
                            {
                                prileno.vSIT2.vSecureIT2.InitializeWithUserPwd(username, dcp.NewPassword);
                                ConfigDb.CurrentUserName = username;
                                ConfigDb.SaveConfigurationValue(PreferencesTypes.UPConfig, Convert.ToBase64String(prileno.vSIT2.vSecureIT2.SetClearTextPassword(username)), PreferencesPageTypes.User);
                                return DialogResult.OK;
                            }
                            return DialogResult.None;
                        }

                        try
                        {
                            // The key is rebuilt from the typed credentials, and decrypting the
                            // stored value must give back exactly the username. A different result
                            // means a wrong password, and an exception during decryption is
                            // reported as a wrong username and password.
                            prileno.vSIT2.vSecureIT2.InitializeWithUserPwd(username, password);
                            if (username == prileno.vSIT2.vSecureIT2.GetClearTextPassword(Convert.FromBase64String(confStr)))
                            {
                                // Logged in
                                res = DialogResult.OK;
                                LoginSuccessfull = true;

                                if (changePassword)
                                {
                                    ChangePasswordDatabase(parent, username, password);
                                }
                            }
                            else
                            {
                                MessageBox.Show(parent, GetResources.Res("DialogLogin.WrongPwd.Text"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.OK, MessageBoxIcon.Error);
                                LoginSuccessfull = false;
                            }
                        }
                        catch (Exception)
                        {
                            MessageBox.Show(parent, GetResources.Res("DialogLogin.WrongUserAndPwd.Text"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.OK, MessageBoxIcon.Error);
                            LoginSuccessfull = false;
                        }
                    }
                }
                else
                {
                    // Minimum Login
                    res = DialogResult.OK;
                    LoginSuccessfull = true;
                }

                // If no earlier step set a user name, it is filled from the identity's full name,
                // as in InitPassThrough.
                if (String.IsNullOrEmpty(prileno.vCCCommonLib.Database.ConfigDb.CurrentUserName))
                {
                    prileno.vCCCommonLib.Database.ConfigDb.CurrentUserName = prileno.vCCAPI.User.vCCUser.GetUserIdentity().FullName;
                }
            }

            if (!LoginSuccessfull) return DialogResult.None;

            return res;
        }

        /// <summary>
        /// Access is always granted in file mode, and in remote-desktop mode when vRD
        /// authentication is off. Otherwise the user needs at least one role. With no role, a
        /// failed logon is logged when the security log is on, a dialog is shown unless SilentLogin
        /// is set, and the result is false.
        /// </summary>
        public static bool VerifyUserAccess(vCCPrincipal princ)
        {
            if (GetXmlConfiguration.FileMode ||
                (GetXmlConfiguration.RemoteDesktop && !(GetPreferences.GetValueAsBoolean(PreferencesTypes.vRD_ActivateAuthentication))))
            {
                // Offline file mode or identity checking deactivated
                // =====
                return true;
            }

            if (SecurityAccessor.HasAnyRole() == false)
            {
                if (GetPreferences.GetValueAsBoolean(PreferencesTypes.CoreActivateSecurityLog, false))
                {
                    prileno.vCCCommonLib.Database.LogsDb.InsertSecurityLog(((vCCIdentity)princ.Identity).FullName, SecurityLogActions.Logon, false);
                }

                // The clipboard offer is made only if local accounts are allowed, the identity is
                // not a standalone username/password one, and it logged on locally. An
                // administrator can then paste the copied account data to assign roles.
                if (GetPreferences.GetValueAsBoolean(PreferencesTypes.CoreAllowLocalAccounts, false) &&
                    ((vCCIdentity)princ.Identity).vCCAuthType != vCCAuthType.StandaloneUsernamePassword &&
                    ((vCCIdentity)princ.Identity).LoggedOnLocal)
                {
                    if (!SilentLogin && MessageBox.Show(GetResources.ResError("Dialog.Login.NoRolesAssignedCopyLocalInfo.Text"), GetXmlConfiguration.ApplicationName, MessageBoxButtons.OKCancel, MessageBoxIcon.Error) == DialogResult.OK)
                    {
                        AccountInfo ai = new AccountInfo();
                        ai.Description = princ.Identity.Name;
                        ai.DisplayName = princ.Identity.Name;
                        ai.DistinguishedName = ((vCCIdentity)princ.Identity).FullName;
                        ai.Domain = ((vCCIdentity)princ.Identity).Domain;
                        ai.Sid = m_LastSid;

                        string retiString = string.Empty;
                        // The AccountInfo is serialized as XML and Base64-encoded. If
                        // serialization fails, the exception is swallowed and an empty string is
                        // placed on the clipboard.
                        System.IO.MemoryStream ms = new System.IO.MemoryStream();
                        try
                        {
                            XmlSerializer xmlSerializer = new XmlSerializer(typeof(AccountInfo));
                            xmlSerializer.Serialize(ms, ai);
                            retiString = Convert.ToBase64String(ms.ToArray());
                        }
                        catch (Exception) { }
                        finally
                        {
                            ms.Close();
                            ms = null;
                        }

                        Clipboard.SetDataObject(retiString);
                    }
                }
                else
                {
                    if (!SilentLogin)
                        MessageBox.Show(GetResources.ResError("Dialog.Login.NoRolesAssigned.Text"), GetXmlConfiguration.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                return false;
            }

            return true;
        }

        /// <summary>
        /// Changes the file-mode password. It acts only when the dialog returns OK with a non-empty
        /// password different from the current one. vSecureIT2 is re-keyed between the
        /// ModuleAccessor before and after calls, then a new check marker encrypted under the new
        /// key is saved as ProtectionInfo, which the file-mode check in Login decrypts on the next
        /// login.
        /// </summary>
        public static void ChangePasswordLocal(Control parent, string password)
        {
            try
            {
                DialogChangePwd dcp = new DialogChangePwd();
                dcp.AllowEmptyPwd = false;
                if (dcp.ShowDialog() == DialogResult.OK &&
                    dcp.NewPassword != password)
                {
                    ModuleAccessor.ChangeLoginPwdBefore();

                    prileno.vSIT2.vSecureIT2.InitializeWithPwd(dcp.NewPassword);

                    ModuleAccessor.ChangeLoginPwdAfter();

                    string key = Convert.ToBase64String(prileno.vSIT2.vSecureIT2.SetClearTextPassword("MyPwdCheck"));

                    // preference file!
                    System.IO.FileInfo file = new System.IO.FileInfo(GetXmlConfiguration.SettingsFilePath);
                    // The settings file is loaded into GetXmlConfiguration.SettingsFile before the
                    // save and cleared afterwards. A missing file throws, and the exception is
                    // shown in the catch below. By that point vSecureIT2 already holds the new
                    // key.
                    if (file.Exists)
                    {
                        GetXmlConfiguration.SettingsFile = new XmlDocument();
                        GetXmlConfiguration.SettingsFile.Load(GetXmlConfiguration.SettingsFilePath);
                    }
                    else
                    {
                        throw new Exception("Settings file could no be read");
                    }

                    ConfigDb.SaveConfigurationValue(PreferencesTypes.ProtectionInfo, key, PreferencesPageTypes.User);

                    GetXmlConfiguration.SettingsFile = null;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(parent, GetResources.Res("DialogLogin.ErrorOnChangePwd.File.Text") + "\r\n\r\n" + ex.Message, ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Database version of the password change. After re-keying with the username and new
        /// password, the username is encrypted again and saved as UPConfig, so the check in Login
        /// matches the new password. Errors are shown in a message box and are not rethrown.
        /// </summary>
        public static void ChangePasswordDatabase(Control parent, string username, string password)
        {
            try
            {
                DialogChangePwd dcp = new DialogChangePwd();
                dcp.AllowEmptyPwd = false;
                if (dcp.ShowDialog() == DialogResult.OK &&
                    dcp.NewPassword != password)
                {
                    ModuleAccessor.ChangeLoginPwdBefore();

                    prileno.vSIT2.vSecureIT2.InitializeWithUserPwd(username, dcp.NewPassword);

                    ModuleAccessor.ChangeLoginPwdAfter();

                    string key = Convert.ToBase64String(prileno.vSIT2.vSecureIT2.SetClearTextPassword("MyPwdCheck"));

                    // Config DB for Username
                    ConfigDb.SaveConfigurationValue(PreferencesTypes.UPConfig, Convert.ToBase64String(prileno.vSIT2.vSecureIT2.SetClearTextPassword(username)), PreferencesPageTypes.User);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(parent, GetResources.Res("DialogLogin.ErrorOnChangePwd.File.Text") + "\r\n\r\n" + ex.Message, ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Remembers the integrated flag and logon method for the next login dialog. The user name
        /// is stored only for non-integrated logons outside file mode or with the password method,
        /// and the domain only when one was given. Nothing is written while SilentLogin is set.
        /// </summary>
        private static void SaveLastLogonData(string username, bool integrated, int logonMethod, DsDomainTrust selectedDomain)
        {
            if (SilentLogin) return;

            ProfileData.SetValue(ProfileKeys.LastLogonIntegrated, integrated);
            ProfileData.SetValue(ProfileKeys.LastLogonMethod, logonMethod);

            if (!integrated)
            {
                if (!GetXmlConfiguration.FileMode || logonMethod == (int)logonMethodTypes.password)
                {
                    ProfileData.SetValue(ProfileKeys.LastLogonUser, username);
                }

                if (selectedDomain != null)
                {
                    ProfileData.SetValue(ProfileKeys.LastLogonDomain, selectedDomain.DnsDomainName);
                }
            }
        }

        public static List<DsDomainTrust> GetDomainList()
        {
            List<DsDomainTrust> ret = new List<DsDomainTrust>();

            try
            {
                // Trusts with a blank DNS name are dropped, and an entry for the local machine is
                // appended last. If reading the trusts throws, the error is logged and the partial
                // list, possibly without the machine entry, is returned.
                DsDomainTrust[] dstrust = IdentityHelp.AllTrustedDomains;

                foreach (DsDomainTrust d in dstrust)
                {
                    // Remove domains with no name (empty domains)
                    if (d.DnsDomainName.Trim().Length > 0)
                    {
                        ret.Add(d);
                    }
                }
                ret.Add(new DsDomainTrust(Environment.MachineName, Environment.MachineName + " (local)", null, 0, 0, 0, 0));

            }
            catch (Exception ex)
            {
                vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.Login, GetResources.ResError("DialogLogin.GetDomainList.Text"), true);
            }

            return ret;
        }

        /// <summary>
        /// A stored ProtectionMode of 0, which is also what a missing preference reads as, maps to
        /// WindowsSID. Any other number is cast to EnvironmentProtection unchecked.
        /// </summary>
        public static EnvironmentProtection GetEnvironmentProtection()
        {
            EnvironmentProtection protection = EnvironmentProtection.WindowsSID;
            int val = GetPreferences.GetValueAsInt32(PreferencesTypes.ProtectionMode);
            if (val != 0)
            {
                protection = (EnvironmentProtection)val;
            }
            return protection;
        }

        /// <summary>
        /// Matches on DisplayName with a case-sensitive comparison and returns the first hit, or
        /// null when nothing matches. Callers must handle null before passing the result to Login,
        /// which reads DnsDomainName.
        /// </summary>
        public static DsDomainTrust GetDSDomainTrustFromList(string domainName, List<DsDomainTrust> domains)
        {
            foreach (DsDomainTrust dst in domains)
            {
                if (dst.DisplayName == domainName)
                {
                    return dst;
                }
            }
            return null;
        }


    }
}
