using System;
using System.Security.Principal;
using prileno.vCCAPI.User;

namespace prileno.vCCCommonLib.User
{
    /// <summary>
    /// The logged-on user: the Windows account running the program (integrated), a domain or
    /// local account logged on with its password, or an internal user name.
    /// </summary>
    [Serializable]
    public class vCCIdentity : IvCCIdentity
    {
        private string m_Name;
        private string m_Domain;
        private bool m_IsAuthenticated;

        /// <summary>
        /// The Windows account running the program.
        /// </summary>
        public vCCIdentity(bool isAuthenticated)
            : this(vCCAuthType.DomainIntegrated, isAuthenticated, Environment.UserName, Environment.UserDomainName, string.Empty)
        {
        }

        public vCCIdentity(vCCAuthType authType, bool isAuthenticated, string userName, string domain, string password)
        {
            vCCAuthType = authType;
            m_IsAuthenticated = isAuthenticated;
            m_Name = userName;
            m_Domain = domain;
        }

        /// <summary>
        /// Turns the identity into the internal user of that name.
        /// </summary>
        public void SetUsernamePwd(string userName)
        {
            vCCAuthType = vCCAuthType.StandaloneUsernamePassword;
            m_Name = userName;
            m_Domain = string.Empty;
        }

        public vCCAuthType vCCAuthType { get; private set; }

        /// <summary>
        /// True for an account of this machine rather than of a domain.
        /// </summary>
        public bool LoggedOnLocal
        {
            get { return string.Equals(m_Domain, Environment.MachineName, StringComparison.OrdinalIgnoreCase); }
        }

        #region IvCCIdentity Members

        public string Name
        {
            get { return m_Name; }
        }

        public string Domain
        {
            get { return m_Domain; }
        }

        /// <summary>
        /// domain\user, or the user name alone for an internal user.
        /// </summary>
        public string FullName
        {
            get { return string.IsNullOrEmpty(m_Domain) ? m_Name : m_Domain + "\\" + m_Name; }
        }

        public string FullNameNT4
        {
            get { return FullName; }
        }

        public string AuthenticationType
        {
            get { return vCCAuthType.ToString(); }
        }

        public bool IsAuthenticated
        {
            get { return m_IsAuthenticated; }
        }

        #endregion
    }
}
