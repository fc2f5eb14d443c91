using System;

namespace CloudAdminCommon.DataObjects
{
    /// <summary>
    /// A user that has logged in to the environment; internal users carry the hash of their password.
    /// </summary>
    public class ConsoleUser
    {
        public Guid Id;
        public string Username = string.Empty;
        public string Domain = string.Empty;
        public string Sid = string.Empty;
        public string PasswordHash = string.Empty;
        public CloudAdminAPI.Security.SecurityUserTypes UserType;
    }
}
