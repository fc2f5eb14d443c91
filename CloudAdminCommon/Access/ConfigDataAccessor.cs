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
        /// Id under which the environment's settings keep their properties.
        /// </summary>
        public static System.Guid SettingsId
        {
            get { return ConnectionManager.ID_SETTINGS; }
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
    /// Fixed ids of the root items of the trees: the root folders of the program's store (0, -1, -2).
    /// The store holds no favourites; their id stays reserved.
    /// </summary>
    public static class ConnectionManager
    {
        public static readonly System.Guid ID_CONNECTIONS_ROOT = DataAccessor.ToItemId(0, (int)prileno.vCCAPI.ObjectTypes.vRD_Folder);
        public static readonly System.Guid ID_APPLICATIONS_ROOT = DataAccessor.ToItemId(-2, (int)prileno.vCCAPI.ObjectTypes.vRD_ExternalApplicationsFolder);
        public static readonly System.Guid ID_CREDENTIALS_ROOT = DataAccessor.ToItemId(-1, (int)prileno.vCCAPI.ObjectTypes.vRD_CredentialsFolder);
        public static readonly System.Guid ID_FAVORITES_ROOT = new System.Guid("6a1c0000-0000-4000-8000-000000000004");
        public static readonly System.Guid ID_SETTINGS = new System.Guid("6a1c0000-0000-4000-8000-000000000005");
    }
}
