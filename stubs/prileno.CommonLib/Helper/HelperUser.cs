// Stand-in for the maker's shared library prileno.CommonLib (account name helpers); written from the callers in this program.
using System;

namespace prileno.CommonLib.Helper
{
    /// <summary>
    /// Splits account names written as user@domain (UPN), DOMAIN\user or .\user (this machine).
    /// </summary>
    public static class HelperUser
    {
        public static string GetDomainWithoutUser(string userName, out bool isUPN)
        {
            int at = userName.IndexOf('@');
            isUPN = at >= 0;
            if (isUPN)
            {
                return userName.Substring(at + 1);
            }
            int slash = userName.IndexOf('\\');
            if (slash < 0)
            {
                return string.Empty;
            }
            string domain = userName.Substring(0, slash);
            return domain == "." ? Environment.MachineName : domain;
        }

        public static string GetUserWithoutDomain(string userName)
        {
            int at = userName.IndexOf('@');
            if (at >= 0)
            {
                return userName.Substring(0, at);
            }
            return userName.Substring(userName.IndexOf('\\') + 1);
        }
    }
}
