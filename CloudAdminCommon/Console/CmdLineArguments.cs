namespace CloudAdminCommon.Helper
{
    /// <summary>
    /// Login arguments; LoginMethod "1" logs in an internal user, anything else the Windows account.
    /// </summary>
    public class CmdLineArguments
    {
        public string LoginMethod = string.Empty;
        public string LoginUsername = string.Empty;
        public string LoginPassword = string.Empty;
        public string LoginDomain = string.Empty;
        public bool LoginIntegrated;
        public bool LoginIntegratedSet;
    }
}
