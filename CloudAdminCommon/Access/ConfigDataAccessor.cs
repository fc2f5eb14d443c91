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

        /// <summary>
        /// True when the session runs without a window (command-line sync): nothing asks the desktop to refresh.
        /// </summary>
        public static bool RunInSilentMode;

        /// <summary>
        /// True when the user may not pick another environment at login.
        /// </summary>
        public static bool NoEnvironmentSwitch;

        /// <summary>
        /// Settings of the quick search in the navigation panels.
        /// </summary>
        public static QuickSearchSettings QuickSearchSettings = new QuickSearchSettings();

        /// <summary>
        /// Id of the item that holds the environment's settings, created when the environment lacks it.
        /// </summary>
        public static System.Guid SettingsId
        {
            get
            {
                if (DataAccessor.BaseItemGet(ConnectionManager.ID_SETTINGS) == null)
                    DataAccessor.BaseItemSet(new CloudAdminAPI.DataObjects.BaseItem { ItemId = ConnectionManager.ID_SETTINGS, NodeTypeId = CloudAdminAPI.BaseIds.NodeTypeIds.Settings, Text = "Settings" });
                return ConnectionManager.ID_SETTINGS;
            }
        }
    }

    /// <summary>
    /// Quick search: the typed text is kept for SearchBufferExpireTimeout milliseconds.
    /// </summary>
    public class QuickSearchSettings
    {
        public int SearchBufferExpireTimeout = 1000;
        public bool ExtendNavigationSearch;
        public bool UseRegEx;
    }

    /// <summary>
    /// Names of the program shown in titles.
    /// </summary>
    public static class ProgramName
    {
        public static string Name = "CloudAdmin";
        public static string Fullname = "CloudAdmin Console";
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
        public static readonly System.Guid ID_SETTINGS = new System.Guid("6a1c0000-0000-4000-8000-000000000005");
    }
}
