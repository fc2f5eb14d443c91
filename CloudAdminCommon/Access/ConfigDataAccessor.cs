using CommonHelper.License;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// Settings of the running session.
    /// </summary>
    public static class ConfigDataAccessor
    {
        /// <summary>
        /// The licence of the environment, set by the login once the licence check has passed.
        /// </summary>
        public static LicenseClass License;

        /// <summary>
        /// True when the session runs in the PowerShell module, without dialogs.
        /// </summary>
        public static bool RunInPowershellMode;
    }

    /// <summary>
    /// Plug-ins of the console.
    /// </summary>
    public static class PlugInAccessor
    {
        /// <summary>
        /// The plug-ins contribute property pages and sync dialogs only, so PowerShell mode starts none of them.
        /// </summary>
        public static void InitializeForPS()
        {
        }
    }

    /// <summary>
    /// Fixed ids of the root items of the four trees.
    /// </summary>
    public static class ConnectionManager
    {
        public static readonly System.Guid ID_CONNECTIONS_ROOT = new System.Guid("6a1c0000-0000-4000-8000-000000000001");
        public static readonly System.Guid ID_APPLICATIONS_ROOT = new System.Guid("6a1c0000-0000-4000-8000-000000000002");
        public static readonly System.Guid ID_CREDENTIALS_ROOT = new System.Guid("6a1c0000-0000-4000-8000-000000000003");
        public static readonly System.Guid ID_FAVORITES_ROOT = new System.Guid("6a1c0000-0000-4000-8000-000000000004");
    }
}
