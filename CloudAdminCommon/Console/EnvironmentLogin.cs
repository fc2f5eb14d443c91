using System;
using System.Security.Cryptography;
using System.Text;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CommonHelper.License;
using CloudAdminCommon.Helper;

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
        /// Opens the environment named by DataAccessor.StartEnvironment, checks its licence and logs the user in:
        /// an internal user by name and password, else the Windows account running the session.
        /// Returns 0 on success, a negative value when the login failed.
        /// </summary>
        public static int LoginSilent(CmdLineArguments args)
        {
            TimeBombError = false;

            if (!DataAccessor.Initialize())
                return -1;

            LicenseClass license = LicenseHandler.GetLicense(EnvironmentAccessor.CurrentEnvironment.LicenseKey);
            if (license == null)
                return -2;

            if (license.ExpireDate < DateTime.Now)
            {
                TimeBombError = true;
                return -3;
            }

            ConfigDataAccessor.License = license;

            ConsoleUser user;
            if (args.LoginMethod == "1")
            {
                string hash = GetPasswordHash(args.LoginPassword);
                user = EnvironmentAccessor.CurrentEnvironment.Users.Find(u => u.Username == args.LoginUsername && u.Domain == args.LoginDomain
                    && u.PasswordHash.Length > 0 && u.PasswordHash == hash);
            }
            else
            {
                user = EnvironmentAccessor.CurrentEnvironment.Users.Find(u => u.Username == Environment.UserName && u.Domain == Environment.UserDomainName);
                if (user == null)
                {
                    user = new ConsoleUser { Id = Guid.NewGuid(), Username = Environment.UserName, Domain = Environment.UserDomainName };
                    EnvironmentAccessor.CurrentEnvironment.Users.Add(user);
                }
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
