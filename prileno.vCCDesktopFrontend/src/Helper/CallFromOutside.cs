namespace prileno.vCCDesktopFrontend.Helper
{
    using System;

    /// <summary>
    /// Entry points for outside callers. Each method builds its own TopicTreeViewControl for the
    /// OPC server topic type, so no control state carries over between calls.
    /// </summary>
    public static class CallFromOutside
    {
        #region CreateServer
        /// <summary>
        /// Creates a new OPC Server or PLant with given name under Parent with Id parentid
        /// </summary>
        /// <param name="parentId">Id of the parent Object</param>
        /// <param name="name">Name of the Object</param>
        /// <param name="errorDetails">Error Details if failed</param>
        /// <returns>Success: True | Failed: False</returns>
        public static bool CreateServer(int parentId, string name, ref string errorDetails)
        {
            try
            {
                prileno.vCCDesktopFrontend.Controls.TopicTreeViewControl ttvc = new prileno.vCCDesktopFrontend.Controls.TopicTreeViewControl(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetTopicObjectFromTopicTypes(prileno.vCCAPI.TopicTypes.OpcServerTopic), null, null);
                // Set before the call; if CreateServer throws, the catch block replaces it with
                // the exception message.
                errorDetails = "TreeView complete";
                return ttvc.CreateServer(parentId, name, ref errorDetails);
            }
            catch (Exception ex)
            {
                // Exceptions are reported as false, with the exception message written to
                // errorDetails.
                errorDetails = ex.Message;
                return false;
            }
        } 

        #endregion

        #region CloneServer
        /// <summary>
        /// Clones an OPC Server with given name to Parent with Id parentid
        /// </summary>
        /// <param name="sourceId">opc server topic id to clone</param>
        /// <param name="destinationName">Name of the Clone</param>
        /// <param name="errorDetails">Error Details if failed</param>
        /// <returns>Success: True | Failed: False</returns>
        public static bool CloneServer(int sourceId, string destinationName, ref string errorDetails)
        {
            try
            {
                prileno.vCCDesktopFrontend.Controls.TopicTreeViewControl ttvc = new prileno.vCCDesktopFrontend.Controls.TopicTreeViewControl(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetTopicObjectFromTopicTypes(prileno.vCCAPI.TopicTypes.OpcServerTopic), null, null);
                // Set before the call; if CloneServer throws, the catch block replaces it with the
                // exception message.
                errorDetails = "TreeView complete";
                return ttvc.CloneServer(sourceId, destinationName, ref errorDetails);
            }
            catch (Exception ex)
            {
                errorDetails = ex.Message;
                return false;
            }
        }
        #endregion

        #region DeleteDataItem
        /// <summary>
        /// Deletes the provided DataItem
        /// </summary>
        /// <param name="id">Id of the DataItem</param>
        /// <returns>Success: True | Failed: False</returns>
        public static bool DeleteDataItem(int id)
        {
            try
            {
                prileno.vCCDesktopFrontend.Controls.TopicTreeViewControl ttvc = new prileno.vCCDesktopFrontend.Controls.TopicTreeViewControl(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetTopicObjectFromTopicTypes(prileno.vCCAPI.TopicTypes.OpcServerTopic), null, null);
                return ttvc.DeleteDataItem(id);
            }
            catch (Exception ex)
            {
                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error, ex, prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.UI, "Error on deleting dataitem automatically");
                return false;
            }
        }
        #endregion

        /// <summary>
        /// Initialize without User Interface
        /// </summary>
        /// <param name="databaseConnection"></param>
        /// <param name="errorMessage"></param>
        /// <returns></returns>
        public static bool InitializeWithoutUI(string databaseConnection, ref string errorMessage)
        {
            // MAIN
            //  1) WebAppPath
            Uri asmurl = System.Web.HttpContext.Current.Request.Url;
            // This needs a live ASP.NET request. Outside one, HttpContext.Current is null and this
            // line throws.
            string webrootpath = System.Web.HttpContext.Current.Server.MapPath(asmurl.AbsolutePath);
            System.IO.FileInfo fi = new System.IO.FileInfo(webrootpath);

            // The license folder is the bin folder beside the requested page. For example, a
            // request mapped to C:\site\app\page.aspx gives C:\site\app\bin.
            prileno.CommonLib.License.LicenseHandler.WebAppFolder = System.IO.Path.Combine(fi.DirectoryName, "bin");
            // Each step overwrites errorMessage through the ref parameter. If a later step throws,
            // and nothing here catches it, the caller still sees the last completed step.
            errorMessage = "Step 1 - Successfull";

            // API Constructor
            //  Language File laden (Wird für den ersten Start hier statisch geladen)
            vCCCommonLib.Configuration.GetResources.LoadResourceManager(
                new System.Resources.ResourceManager("prileno.vCCResources.vCCStrings", System.Reflection.Assembly.Load("vCCResources")),
                new System.Resources.ResourceManager("prileno.vCCResources.vCCErrors", System.Reflection.Assembly.Load("vCCResources")));
            errorMessage = "Step 2 - Successfull";

            // 0 Init TraceLog
            prileno.vCCAPI.Helper.TraceLogAccessor.TraceLog = new vCCCommonLib.Helper.TraceLogHelper(string.Empty);
            // The guard skips the trace call when tracing is off.
            if (prileno.vCCAPI.Helper.TraceLogAccessor.TraceLog.TraceActivated) prileno.vCCAPI.Helper.TraceLogAccessor.TraceLog.LogTrace("TraceLog initialized...");

            // 1 Ressourcen initialisieren
            prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages = new prileno.vCCCommonLib.Helper.StandardImages();
            prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings = new prileno.vCCCommonLib.Helper.StandardResources();

            // 2 ChangeLog initialisieren
            prileno.vCCAPI.Helper.ChangeLogAccessor.ChangeLog = new prileno.vCCCommonLib.Helper.ChangeLogHelper();

            // 3 Extensions initialisieren
            prileno.vCCAPI.Common.ExtensionAccessor.Extensions = new prileno.vCCCommonLib.Database.ExtensionDb();

            errorMessage = "Step 3 - Successfull";

            // 4 Load XmlConfiguration
            prileno.vCCCommonLib.Configuration.GetXmlConfiguration.LoadConfiguration(databaseConnection, "API");
            errorMessage = "Step 4 - Successfull";

            // Lade Konfiguration
            prileno.vCCCommonLib.Factory.Preferences.GetPreferences.LoadConfigurationFromDatabase();
            errorMessage = "Step 5 - Successfull";

            // Load Modules
            if (!prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.LoadModules()) throw new Exception("Modules load failed");
            // A module load failure throws instead of returning false, so callers must be ready to
            // catch exceptions as well as check the result.
            errorMessage = "Step 6 - Successfull";

            // Initialisiert alle Module nochmals, damit diese wissen 'wo' und 'wie' sie
            // wieder auf den Server zugreifen k√∂nnen.
            prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.InitializeModules();
            // Runs only after LoadModules has succeeded.
            errorMessage = "Step 7 - Successfull";

            // Login Ausf√ºhren und Initialisierung(GetConfig) der Module im Login Pfad
            System.Collections.Generic.List<prileno.Win32APICommonLib.DsDomainTrust> userDomains = prileno.vCCCommonLib.User.UserLogin.GetDomainList();
            // Set before Login is called, so this login runs with the silent flag on.
            prileno.vCCCommonLib.User.UserLogin.SilentLogin = true;
            string loginError = string.Empty;
            System.Windows.Forms.DialogResult loginresult = prileno.vCCCommonLib.User.UserLogin.Login(
                null,
                prileno.vCCCommonLib.User.UserLogin.GetEnvironmentProtection(),
                string.Empty,
                string.Empty,
                true,
                prileno.vCCAPI.Security.SecurityProtocols.Encrypted,
                prileno.vCCCommonLib.User.UserLogin.GetDSDomainTrustFromList(string.Empty, userDomains),
                userDomains, false, ref loginError);

            if (loginresult != System.Windows.Forms.DialogResult.OK)
            {
                // A failed login is the only step that returns false. The login error text is
                // appended to the step message.
                errorMessage = "Step 8 - Login failed: " + loginError;
                return false;
            }

            errorMessage = "Step 9 - Successfull";

            // 5) Read Topictree
            prileno.vCCCommonLib.Factory.TopicCollection topicColl = new prileno.vCCCommonLib.Factory.TopicCollection();

            // On success the step text is cleared, so no progress message is left behind.
            errorMessage = string.Empty;
            return true;
        }
    }
}
