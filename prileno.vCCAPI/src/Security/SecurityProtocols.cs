namespace prileno.vCCAPI.Security
{
    /// <summary>
    /// The logon methods of a login.
    /// </summary>
    public static class SecurityProtocols
    {
        /// <summary>
        /// Logon with an encrypted password.
        /// </summary>
        public const int Encrypted = 2;
    }
}
