namespace CloudAdminCommon.Security
{
    /// <summary>
    /// Rights asked for with DataAccessor.SecurityItemIsAllowedForIdent.
    /// </summary>
    public static class SecurityIdents
    {
        public const string UserAccountsAdmin = "_UserAccountsAdmin_";
        public const string SyncRun = "_SyncRun_";
    }
}
