using System;
using System.Collections.Generic;
using System.Windows.Forms;
using CloudAdminCommon.Config;
using CloudAdminConsole.Helper;
using CloudAdminCommon.Helper;
using prileno.Win32APICommonLib;

namespace CloudAdminCommon.User
{
    /// <summary>
    /// Login from the login dialog.
    /// </summary>
    public static class UserLogin
    {
        /// <summary>
        /// The domains the computer trusts; outside a domain, the computer itself, whose accounts are local.
        /// </summary>
        public static List<DsDomainTrust> GetDomainList()
        {
            var domains = new List<DsDomainTrust>(IdentityHelp.AllTrustedDomains);
            if (domains.Count == 0)
                domains.Add(new DsDomainTrust(Environment.UserDomainName, string.Empty, null, 0, 0, 0, 0));
            return domains;
        }

        /// <summary>
        /// Logs in as the silent login does (licence check included): an internal user (login type 1)
        /// by name and password, else the Windows account running the program. Shows why a login
        /// failed and returns None then, OK on success.
        /// </summary>
        public static DialogResult Login(Control owner, EnvironmentProtectionTypes protection, string username, string password, bool integrated,
            int loginType, DsDomainTrust domain, List<DsDomainTrust> domains, bool changePassword)
        {
            var args = new CmdLineArguments
            {
                LoginMethod = loginType.ToString(), LoginUsername = username, LoginPassword = password,
                LoginDomain = loginType == 1 || domain == null ? string.Empty : domain.NetbiosDomainName, LoginIntegrated = integrated
            };
            int result = EnvironmentLogin.LoginSilent(args);
            if (result == 0)
                return DialogResult.OK;
            string reason = EnvironmentLogin.TimeBombError ? "The licence has expired."
                : result == -1 ? "The environment can't be opened." : result == -2 ? "The environment has no valid licence." : "Wrong user name or password.";
            MessageBox.Show(owner, reason, Access.ProgramName.Fullname, MessageBoxButtons.OK, MessageBoxIcon.Error);
            return DialogResult.None;
        }
    }
}
