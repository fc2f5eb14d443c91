using System;
using System.Security.Cryptography;
using System.Text;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CommonHelper.License;
using CloudAdminCommon.Helper;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.User;

namespace CloudAdminConsole.Helper
{
    /// <summary>
    /// Login to an environment without dialogs.
    /// </summary>
    public static class EnvironmentLogin
    {
        /// <summary>
        /// True when the last login failed because the licence has expired.
        /// </summary>
        public static bool TimeBombError;

        /// <summary>
        /// Opens the environment named by DataAccessor.StartEnvironment, checks the licence the program keeps in
        /// its preferences and logs the user in: an internal user by name and password, else the Windows account
        /// running the session, as the program's pass-through login does.
        /// Returns 0 on success, a negative value when the login failed.
        /// </summary>
        public static int LoginSilent(CmdLineArguments args)
        {
            TimeBombError = false;

            if (!DataAccessor.Initialize())
                return -1;

            LicenseClass license = LicenseHandler.GetLicense(GetPreferences.GetValueAsString(PreferencesTypes.CoreLicense));
            if (license == null)
                return -2;

            if (license.ExpireDate < DateTime.Now)
            {
                TimeBombError = true;
                return -3;
            }

            ConfigDataAccessor.License = license;
            return Login(args);
        }

        /// <summary>
        /// Logs the user in once the licence check has passed. Both logins set up the environment's encryption
        /// key as the program's pass-through login does; an internal user is then the current user.
        /// Returns 0 on success, -4 when the login failed.
        /// </summary>
        public static int Login(CmdLineArguments args)
        {
            UserLogin.InitPassThrough();
            ConsoleUser user;
            if (args.LoginMethod == "1")
            {
                string hash = GetPasswordHash(args.LoginPassword);
                user = EnvironmentAccessor.CurrentEnvironment.Users.Find(u => u.Username == args.LoginUsername && u.Domain == args.LoginDomain
                    && u.PasswordHash.Length > 0 && u.PasswordHash == hash);
                ConfigDb.CurrentUserName = (args.LoginDomain.Length > 0 ? args.LoginDomain + "\\" : string.Empty) + args.LoginUsername;
            }
            else
            {
                user = DataAccessor.ConsoleUserGetAll().Find(u => (u.Domain.Length > 0 ? u.Domain + "\\" : string.Empty) + u.Username == ConfigDb.CurrentUserName);
            }

            DataAccessor.CurrentUsername = user == null ? args.LoginUsername : user.Username;
            DataAccessor.Log(new LogItem { LogType = LogTypes.Security, Action = "Login", Status = user == null ? "Failed" : "Success" });
            return user == null ? -4 : 0;
        }

        /// <summary>
        /// Returns the hash an internal user's password is stored as: SHA-256, in hexadecimal.
        /// </summary>
        public static string GetPasswordHash(string password)
        {
            using (var sha = SHA256.Create())
                return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(password ?? string.Empty))).Replace("-", string.Empty);
        }
    }
}
