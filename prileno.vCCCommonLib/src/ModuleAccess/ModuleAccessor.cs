/*
 * Finds, loads and caches the plug-in modules that a license allows, and serves the data read from
 * their embedded XML structure files. LoadModules reads and verifies the license.
 * LoadModulesByList then loads each listed DLL, creates every IModule type in it, and keeps the
 * XML documents whose ModuleInfo matches the license entry, filling the static lists of active
 * modules and of all modules; custom modules from the database follow the same path. Most other
 * methods scan the active modules' documents to build topics, object types, tab pages, security
 * entries, roles and menus, and store each result in a static cache that later calls copy from
 * until ClearCache resets it. The remaining methods pass events and data-item operations to
 * modules that implement an optional interface, so modules must be loaded before any of them is
 * called.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Security.Principal;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using prileno.CommonLib.Helper;
using prileno.CommonLib.License;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.TabPage;
using prileno.vCCAPI.User;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Factory.Security;
using prileno.vCCCommonLib.Configuration;
using prileno.CommonLib.ExceptionHandler;
using System.Reflection;
using prileno.vCCCommonLib.Database;
using prileno.WinCommonLibC.Helper;
using prileno.vCCAPI;

namespace prileno.vCCCommonLib.ModuleAccess
{
    /// <summary>
    /// Every member is static, so the loaded modules and every cache are shared by the whole
    /// process. Callers of Modules and AllModules get the live lists, not copies, so anything they
    /// change is seen by all other callers.
    /// </summary>
    public class ModuleAccessor
    {
        #region Member Variablen

        /// <summary>
        /// Active modules: those loaded and not marked inactive. A new empty list replaces it on
        /// each LoadModules(bool) call, and InitializeModules removes modules whose initialization
        /// fails.
        /// </summary>
        private static List<IModuleComplete> m_Modules = null;
        /// <summary>
        /// Every loaded module, deactivated ones included. IsModuleLoaded, GetModuleFromRegistered
        /// and the Core check in LoadModules search this list, so a deactivated module still counts
        /// as loaded.
        /// </summary>
        private static List<IModuleComplete> m_AllModules = null;
        /// <summary>
        /// Tab page cache keyed by the int value of an ObjectTypes. Each entry is an object[] whose
        /// first element is the sorted ArrayList of TabPageType built by GetTabPages.
        /// </summary>
        private static Hashtable m_TabPages = new Hashtable();
        /// <summary>
        /// Maps the int value of an object type to the first NodeObjectType registered for it by
        /// ExtendAndAddNodeObjectTypeToList. Image, category and split-security lookups find
        /// nothing until GetNodeObjectTypes has run for the topic that holds that type.
        /// </summary>
        private static Hashtable m_ObjectTypes = new Hashtable();
        /// <summary>
        /// Keyed by the boxed TopicTypes value, not its int, so lookups must pass the enum; an int
        /// key finds nothing in a Hashtable. Each entry is object[] { list of NodeObjectType, the
        /// NodeObjectTypeCollection holding their images }.
        /// </summary>
        private static Hashtable m_TopicObjects = new Hashtable();
        /// <summary>
        /// Item security cache keyed by the int object type. Each entry is an object[] holding the
        /// ArrayList built by GetSecurityTypes.
        /// </summary>
        private static Hashtable m_ItemSecurity = new Hashtable();
        private static ArrayList m_GlobalSecurity = null;
        /// <summary>
        /// Sorted topic list cached by the first GetTopics call; null means it has not been built
        /// since the last ClearCache.
        /// </summary>
        private static ArrayList m_Topics = null;
        /// <summary>
        /// Cached, sorted preference tab pages; stays null until GetPreferencesTabPages first
        /// succeeds.
        /// </summary>
        private static ArrayList m_PreferencesList = null;
        /// <summary>
        /// Cached security functions from all active modules. GetAllRoles also uses it through
        /// GetSecurityFunction.
        /// </summary>
        private static ArrayList m_SecurityFunctions = null;
        /// <summary>
        /// Cached predefined roles, built by GetAllRoles.
        /// </summary>
        private static ArrayList m_Roles = null;
        /// <summary>
        /// Administration menu items per topic, keyed by the boxed TopicTypes value. Each list
        /// holds the topic's own items plus those declared for every topic with TopicType -1.
        /// </summary>
        private static Hashtable m_AdminMenueList = new Hashtable();
        /// <summary>
        /// The collection passed to the first GetTopics call. Its Images are handed to the
        /// collections of all later callers, so the cached topic ImageIndex values stay valid for
        /// them.
        /// </summary>
        private static TopicCollection m_TopicCollection = null;
        /// <summary>
        /// License read by LoadModules(bool), filled through the ref parameter of the four-argument
        /// overload; null until then.
        /// </summary>
        private static LicenseClass m_License;
        /// <summary>
        /// Plain flag that the CPULimitReached property stores and returns.
        /// </summary>
        private static bool m_CPULimitReached = false;

        /// <summary>
        /// possible vmsy versions to use for secure migration to newer versions
        /// </summary>
        public static string[] VCCVERSIONS = new string[]{"6.2", "7.0"};
        
        /// <summary>
        /// check the license file for valid version?
        /// </summary>
        public static bool DoNotCheckLicenseVersion = false;

        #endregion

        #region Methods

        /// <summary>
        /// Current executing path - important if used with WebApp
        /// </summary>
        public static string CurrentExecutionPath
        {
            // A non-empty LicenseHandler.WebAppFolder takes priority over the WinForms startup
            // folder. This base path is combined with DLL names when tab page and node images are
            // loaded.
            get
            {
                if (string.IsNullOrEmpty(LicenseHandler.WebAppFolder))
                {
                    return Application.StartupPath;
                }
                else
                {
                    return LicenseHandler.WebAppFolder;
                }
            }
        }

        /// <summary>
        /// Load modules dependent which modules are in our license file
        /// </summary>
        /// <returns>true if modules loaded successful</returns>
        public static bool LoadModules()
        {
            // Remote desktop sessions load without custom modules. The same flag also turns off
            // the deactivated-module lookup, as the next overload shows.
            if (GetXmlConfiguration.RemoteDesktop)
            {
                return LoadModules(true);
            }
            else
            {
                return LoadModules(false);
            }
        }

        /// <summary>
        /// Load modules dependent which modules are in our license file
        /// </summary>
        /// <returns>true if modules loaded successful</returns>
        public static bool LoadModules(bool ignoreCustomModules)
        {
            // Both lists are replaced before loading, so a repeated call drops the modules loaded
            // before. LoadCustomModules appends to these same fields and must therefore run after
            // this.
            m_Modules = new List<prileno.vCCCommonLib.Factory.IModuleComplete>();
            m_AllModules = new List<IModuleComplete>();

            // The ignore flag is passed on as ignoreDeactivatedModules. When custom modules are
            // skipped, the database list of deactivated modules is not read either, so none of the
            // licensed modules is marked inactive by it.
            bool ret = LoadModules(ref m_License, string.Empty, m_Modules, m_AllModules, ignoreCustomModules);
            // Custom modules are loaded only after the licensed ones succeed, so a failed license
            // load never reaches the database query for custom modules.
            if (ret && !ignoreCustomModules)
            {
                ret = LoadCustomModules();
            }

            return ret;
        }

        /// <summary>
        /// new method to load modules to work with webapp and old system
        /// </summary>
        public static bool LoadModules(ref LicenseClass licenseClass, string licenseText, List<IModuleComplete> modules,
            List<IModuleComplete> allModules, bool ignoreDeactivatedModules)
        {
            string licenseString;
            // read license file
            try
            {
                // An empty licenseText means the caller has no license text, as LoadModules(bool)
                // passes string.Empty. The stored CoreLicense preference is then read instead,
                // while a caller such as a web app can pass its own text.
                licenseString = licenseText;
                if (string.IsNullOrEmpty(licenseString))
                {
                    licenseString = GetPreferences.GetValueAsString(PreferencesTypes.CoreLicense);
                }
                // Parsing comes before verification, so licenseClass is already assigned through
                // the ref parameter when verification fails and the method throws.
                licenseClass = LicenseHandler.readLicense(licenseString);                
                // A license that parses but fails verification is turned into a vCCException
                // telling the user that the file was modified.
                if (!LicenseHandler.verifyLicense(licenseString))
                {
                    throw new vCCException(
                        prileno.CommonLib.ExceptionHandler.CustomExceptionType.Error,
                        prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                        "Error to verify Licensefile!",
                        "Make sure that you have not modified the original license file!");
                }
            }
            catch (vCCException ex)
            {
                // vCCExceptions, including the verification failure above, are passed on
                // unchanged, so the general handler below does not wrap them a second time.
                throw ex;
            }
            catch (Exception ex)
            {
                // Any other failure while reading or parsing is wrapped in a vCCException with the
                // original exception attached.
                throw new vCCException(
                    prileno.CommonLib.ExceptionHandler.CustomExceptionType.Error,
                    ex,
                    prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                    "Error reading license file",
                    "");
            }

            // load modules
            ArrayList modulesFromLicense = new ArrayList();

            // License modules are copied into an ArrayList because LoadModulesByList takes the
            // same untyped list that LoadCustomModules builds.
            for (int counter = 0; counter < licenseClass.Modules.Length; counter++)
            {
                modulesFromLicense.Add((LicenseModule)licenseClass.Modules[counter]);
            }

            // False from LoadModulesByList means a DLL could not be loaded. The lists keep
            // whatever was added before that point.
            if (!LoadModulesByList(modulesFromLicense, ignoreDeactivatedModules, modules, allModules))
            {
                return false;
            }

            // The Core module must be among all loaded modules, active or not. Without it the
            // method logs an error and returns false instead of throwing.
            if (!IsModuleLoaded(ModuleTypes.Core, allModules))
            {
                vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error, prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC, "Could not load core module. Please verify license!", string.Empty);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Load modules dependent on custom modules
        /// </summary>
        /// <returns>Method success</returns>
        public static bool LoadCustomModules()
        {
            ArrayList modulesFromCustom = new ArrayList();

            // The custom module entries are read from the database. A null result leaves the list
            // empty, and an empty list then loads nothing and succeeds.
            List<prileno.CommonLib.Helper.ListOfValues> customModules = ModulesDb.GetCustomModules();
            if (customModules != null)
            {
                string userName = string.Empty;
                if (typeof(IvCCIdentity).IsInstanceOfType(System.Threading.Thread.CurrentPrincipal.Identity))
                {
                    userName = vCCUser.GetUserIdentity().FullName;
                }

                foreach (prileno.CommonLib.Helper.ListOfValues item in customModules)
                {
                    // Each custom entry gets a built-in LicenseModule. Its Text is the first
                    // argument; "Custom" is the marker value that LoadModulesByList compares
                    // UniqueName with; the version is the first VCCVERSIONS entry; and both int
                    // arguments are int.MaxValue.
                    modulesFromCustom.Add(new LicenseModule(item.Text, "Custom", VCCVERSIONS[0], string.Empty, null, int.MaxValue, int.MaxValue, false, prileno.CommonLib.License.ProductType.c));
                }
            }

            // Deactivation is always applied to custom modules, since false is passed. The results
            // go into the same static lists as the licensed modules, which LoadModules must
            // already have created.
            if (!LoadModulesByList(modulesFromCustom, false, m_Modules, m_AllModules))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Load modules dependent on list which modules are avaliable
        /// </summary>
        /// <param name="loadModules">List of objects</param>
        /// <returns>Method success</returns>
        private static bool LoadModulesByList(ArrayList loadModules, bool ignoreDeactivatedModules, List<IModuleComplete> modules, List<IModuleComplete> allModules)
        {
            // The schema embedded in this assembly is opened once and read again from the start
            // for every structure file. The finally block closes it.
            Stream xsdStream = null;

            try
            {
                xsdStream = Assembly.GetExecutingAssembly().GetManifestResourceStream("prileno.vCCCommonLib.ModuleAccess.ModuleStructure.xsd");
                prileno.CommonLib.Helper.ListOfValues item = null;
                List<prileno.CommonLib.Helper.ListOfValues> deactivatedModules = null;
                // When deactivation is not ignored, the database list of deactivated entries is
                // read once for the whole batch.
                if (!ignoreDeactivatedModules)
                {
                    deactivatedModules = ModulesDb.GetDeactivatedModules();
                }
                // Each license entry is handled in turn. A DLL that cannot be loaded stops the
                // whole batch, while errors inside a loaded DLL are logged and the next entry is
                // processed.
                foreach (LicenseModule module in loadModules)
                {
                    Assembly modAssem = null;
                    try
                    {
                        // DllName is passed to Assembly.LoadFrom as it is, without
                        // CurrentExecutionPath, unlike the tab page image loader further down.
                        modAssem = Assembly.LoadFrom(module.DllName);
                    }
                    catch (Exception)
                    {                        
                        // A custom DLL that fails to load is reported to the user in a warning
                        // box; a licensed one is only logged. Either way the method returns false
                        // at once and later entries are not loaded.
                        if (module.UniqueName == "Custom")
                        {
                            MessageBox.Show(null, string.Format(GetResources.ResError("DialogCustomModules.Message.DllAccessException.Text"), module.DllName), prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.vCC), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                        else
                        {
                            prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error, prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.Login,
                                "Error loading module file '" + module.DllName + ".", "License includes one or more unknown modules", true);
                        }
                        return false;
                    }

                    try
                    {
                        // A custom DLL signed with the same public key as this assembly is skipped
                        // without being scanned. Licensed DLLs are not subject to this test.
                        if (module.UniqueName.Equals("Custom") && prileno.CommonLib.Helper.CollectionFunctions.CompareByteArrays(modAssem.GetName().GetPublicKey(), Assembly.GetExecutingAssembly().GetName().GetPublicKey()))
                        {
                            continue;
                        }

                        // GetTypes can throw ReflectionTypeLoadException when a dependency cannot
                        // be resolved. The handler below catches it and logs each loader error
                        // with the DLL name.
                        System.Type[] classTypes = modAssem.GetTypes();
                        Type classType = null;
                        foreach (Type atype in classTypes)
                        {
                            // Types are matched by the interface's full name, case-sensitively.
                            // Every matching type in the DLL produces its own ModuleComplete, so
                            // one DLL can supply several modules.
                            if (atype.GetInterface(typeof(IModule).ToString(), false) != null)
                            {
                                classType = atype;

                                // CreateInstance looks the type up by its full name and uses its
                                // parameterless constructor.
                                IModule instModul = (IModule)modAssem.CreateInstance(classType.ToString());

                                ModuleComplete modComp = new ModuleComplete();
                                modComp.ModuleDescription = instModul.ModuleDescription;
                                modComp.ModuleName = instModul.ModuleName;
                                // modname, struct filename und administration filename bekommen
                                modComp.ModuleStructXmlName = instModul.ModuleStructXmlName;
                                modComp.ResourceManager = instModul.ResourceManager;
                                // Modules without IModuleChangeLogs fall back to their main
                                // ResourceManager for change log texts.
                                if (typeof(IModuleChangeLogs).IsInstanceOfType(instModul))
                                {
                                    modComp.ChangeLogResources = ((IModuleChangeLogs)instModul).ChangeLogResources;
                                }
                                else
                                {
                                    modComp.ChangeLogResources = instModul.ResourceManager;
                                }
                                modComp.ResourceManager = instModul.ResourceManager;
                                modComp.ModuleData = new ModuleData();
                                // firstFlag records that the module's data has been filled from
                                // its first accepted ModuleInfo document. Later accepted documents
                                // only add their XML.
                                bool firstFlag = false;
                                foreach (string file in instModul.ModuleStructXmlName)
                                {
                                    XmlDataDocument xmlDoc = new XmlDataDocument();
                                    // Each structure file gets a new XmlDataDocument whose DataSet
                                    // needs the schema before Load. The shared stream is rewound
                                    // first because the previous ReadXmlSchema left it at the end.
                                    xsdStream.Seek(0, SeekOrigin.Begin);
                                    xmlDoc.DataSet.ReadXmlSchema(xsdStream);
                                    // The structure file is an embedded resource of the module
                                    // DLL, named by the entry in ModuleStructXmlName.
                                    xmlDoc.Load(modAssem.GetManifestResourceStream(file));
                                    // Pruefen ob das Attribut ModuleInfo ausgelesen werden soll
                                    XmlNode node = xmlDoc.SelectSingleNode("descendant::ModuleInfo");
                                    // A document with a filled ModuleInfo is accepted only if its
                                    // UniqueName equals the license entry's, ignoring case, and
                                    // the license version passes CheckLicenseVersion; custom
                                    // entries are accepted regardless. For example, a license
                                    // entry "Core" with version "7.0" accepts ModuleInfo
                                    // UniqueName "core", but the same entry with version "5.0" is
                                    // rejected.
                                    if (node != null && node.HasChildNodes)
                                    {
                                        if ((module.UniqueName.ToLower().Equals(node.GetStringFromXmlChild("UniqueName").ToLower()) &&
                                            CheckLicenseVersion(module.Version)) ||
                                           module.UniqueName.Equals("Custom"))
                                        {
                                            try
                                            {
                                                // The document is stored before the enum is
                                                // resolved, so it stays attached to the module even
                                                // if Enum.Parse below throws and the catch skips the
                                                // rest of this document.
                                                modComp.ModuleData.ModuleStructData.Add(xmlDoc);
                                                if (!firstFlag)
                                                {
                                                    // Custom modules get ModuleTypes.CustomModule unless
                                                    // their ModuleInfo holds a CustomModuleId above
                                                    // 1000, which is cast directly to ModuleTypes. So
                                                    // 1005 gives (ModuleTypes)1005, while 1000 or 900
                                                    // keeps CustomModule.
                                                    if (module.UniqueName == "Custom")
                                                    {
                                                        modComp.ModuleData.ModuleEnum = ModuleTypes.CustomModule;
                                                        modComp.ModuleData.IsCustomModule = true;
                                                        //if we have a customDataitemsModule with a specialized dataitems table it could have a ModuleEnum above 1000
                                                        int customModId = node.GetInt32FromXmlChild("CustomModuleId");
                                                        if (customModId > 1000)
                                                        {
                                                            modComp.ModuleData.ModuleEnum = (ModuleTypes)customModId;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Licensed modules take their enum from the license
                                                        // UniqueName, ignoring case. A name with no
                                                        // ModuleTypes member throws, and the catch below
                                                        // logs it as a warning.
                                                        modComp.ModuleData.ModuleEnum = (ModuleTypes)Enum.Parse(typeof(ModuleTypes), module.UniqueName, true);
                                                    }
                                                    modComp.ModuleData.ImagePath = node.GetStringFromXmlChild("ImagePath");
                                                    modComp.ModuleData.IsAlwaysActive = node.GetBoolFromXmlChild("IsAlwaysActive");
                                                    modComp.ModuleData.IsSubModule = node.GetBoolFromXmlChild("IsSubModule");
                                                    modComp.ModuleData.ModuleVersion = node.GetStringFromXmlChild("Version");
                                                    // The license entry and the live IModule instance
                                                    // are kept. Later lookups reload the DLL by DllName
                                                    // and call optional interfaces on ModuleOriginal.
                                                    modComp.ModuleData.LicenseModule = module;
                                                    modComp.ModuleData.ModuleOriginal = instModul;
                                                    firstFlag = true;
                                                    // A custom module is deactivated when an entry's
                                                    // Text equals its DllName, a licensed one when an
                                                    // entry equals its UniqueName. The match is exact
                                                    // and case-sensitive, so an entry "core" does not
                                                    // deactivate "Core".
                                                    if (deactivatedModules != null)
                                                    {
                                                        foreach (prileno.CommonLib.Helper.ListOfValues deacitem in deactivatedModules)
                                                        {
                                                            if (modComp.ModuleData.IsCustomModule)
                                                            {
                                                                if (modComp.ModuleData.LicenseModule.DllName == deacitem.Text)
                                                                {
                                                                    modComp.ModuleData.IsActive = false;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                if (modComp.ModuleData.LicenseModule.UniqueName == deacitem.Text)
                                                                {
                                                                    modComp.ModuleData.IsActive = false;
                                                                }
                                                            }
                                                        }
                                                    }

                                                    // Only active modules go into the active list,
                                                    // without duplicates by ModuleName. When tracing is
                                                    // on, the trace log records either outcome.
                                                    if (modComp.ModuleData.IsActive)
                                                    {
                                                        if (!ExistModuleInList(modules, modComp))
                                                        {
                                                            modules.Add(modComp);
                                                            if (TraceLogAccessor.TraceLog != null && TraceLogAccessor.TraceLog.TraceActivated)
                                                            {
                                                                TraceLogAccessor.TraceLog.LogTrace("Module " + modComp.ModuleData.ModuleEnum + " (" + modComp.ModuleName + ") loaded - Status: Activated");
                                                            }
                                                        }
                                                    }
                                                    else if (TraceLogAccessor.TraceLog != null && TraceLogAccessor.TraceLog.TraceActivated)
                                                    {
                                                        TraceLogAccessor.TraceLog.LogTrace("Module " + modComp.ModuleData.ModuleEnum + " (" + modComp.ModuleName +  ") loaded - Status: Not activated");
                                                    }
                                                    // Every accepted module, active or not, goes into
                                                    // allModules once per ModuleName. Both lists hold
                                                    // the same ModuleComplete object, so structure
                                                    // documents added after this point still reach them.
                                                    if (!ExistModuleInList(allModules, modComp))
                                                    {
                                                        allModules.Add(modComp);
                                                    }
                                                }
                                            }
                                            catch (Exception e)
                                            {
                                                // A failure for one document, such as an unknown
                                                // enum name, is logged as a warning with the
                                                // ModuleInfo UniqueName and Version. The loop then
                                                // moves on to the next structure file of the same
                                                // module.
                                                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Warning, e,
                                                    prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                                                    "No valid enum found for module", "The module with incorrect unique name is: " + node.GetStringFromXmlChild("UniqueName") +
                                                    " (Version " + node.GetStringFromXmlChild("Version") + ")");
                                                continue;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Documents without a ModuleInfo section are attached
                                        // without any check. Later lookups scan every attached
                                        // document of a module, so its sections may sit in either
                                        // kind of document.
                                        modComp.ModuleData.ModuleStructData.Add(xmlDoc);
                                    }
                                }
                            }
                        }
                    }
                    catch (ReflectionTypeLoadException ex)
                    {
                        // Each loader exception is logged separately with the DLL name, and
                        // processing continues with the next license entry.
                        foreach (Exception e in ex.LoaderExceptions)
                        {
                            prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error, e,
                                                    prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                                                    "Error loading Modules", "On Module:" + module.DllName + "\r\nDetail-LoaderException: " + e.Message + " " + e.StackTrace);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any other failure inside a loaded DLL is logged and that entry is
                        // skipped; the batch still goes on.
                        prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error, ex,
                                                    prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                                                    "Error loading Modules", "On Module:" + module.DllName);
                    }
                }
            }
            catch (Exception)
            {

            }
            finally
            {
                // The schema stream is closed whether the batch finished, returned false early, or
                // failed.
                if (xsdStream != null)
                {
                    xsdStream.Close();
                }
            }

            // True is returned unless a DLL failed to load. Modules skipped because of version,
            // name or type errors do not change the result.
            return true;
        }

        /// <summary>
        /// check if module exist in given list
        /// </summary>
        /// <param name="list">list or available module</param>
        /// <param name="mod">module to check for</param>
        /// <returns>module already in list?</returns>
        private static bool ExistModuleInList(List<IModuleComplete> list, IModuleComplete mod)
        {
            // A module is identified by its ModuleName string alone, compared exactly, so of two
            // DLLs exposing the same ModuleName only the first is kept in each list.
            foreach (IModuleComplete singleLoaded in list)
            {
                if (singleLoaded.ModuleName == mod.ModuleName)
                {
                    return true;
                }
            }

            return false;
        }
        
        /// <summary>
        /// Returns license module information
        /// </summary>
        /// <returns>ArrayList conatins LicenceInfo objects</returns>
        public static ArrayList GetModuleInfos()
        {
            ArrayList modInfos = new ArrayList();
            // One LicenseModule per active module, in load order; custom modules add their
            // built-in entries.
            foreach(IModuleComplete module in m_Modules)
            {
                modInfos.Add(module.ModuleData.LicenseModule);
            }
            return modInfos;
        }



        /// <summary>
        /// get active modules from license
        /// </summary>
        /// <returns>ArrayList of ModuleComplete</returns>
        public static List<IModuleComplete> Modules
        {
            get
            {
                // Returns the live list, not a copy. Anything a caller changes affects every other
                // user and all the lookups below.
                return m_Modules;
            }
        }

        /// <summary>
        /// get available modules from license
        /// all modules that are available, regardless of active status
        /// </summary>
        /// <returns>ArrayList of ModuleComplete</returns>
        public static List<IModuleComplete> AllModules
        {
            get
            {
                // Returns the live list of all loaded modules, deactivated ones included.
                return m_AllModules;
            }
        }

        /// <summary>
        /// License class which is already readed
        /// </summary>
        public static LicenseClass License
        {
            get
            {
                // Null until LoadModules(bool) has read the license.
                return m_License;
            }
        }

        /// <summary>
        /// Returns boolean if protected module is loaded or not
        /// </summary>
        public static bool IsModuleLoaded(ModuleTypes module)
        {
            // Searches all loaded modules, so a deactivated module still reports true.
            return IsModuleLoaded(module, m_AllModules);
        }

        /// <summary>
        /// Returns boolean if protected module is loaded or not
        /// </summary>
        public static bool IsModuleLoaded(ModuleTypes module, List<IModuleComplete> allModules)
        {
            // Linear search by ModuleEnum; an empty list gives false.
            foreach(IModuleComplete modComp in allModules)
            {
                if(modComp.ModuleData.ModuleEnum == module)
                {
                    return true;
                }
            }
            return false;
        }


        /// <summary>
        /// get object from registered modules by module type
        /// </summary>
        /// <param name="module"></param>
        /// <returns></returns>
        public static IModuleComplete GetModuleFromRegistered(ModuleTypes module)
        {
            // Unlike GetModule, this also finds deactivated modules. The first module with the
            // enum wins; null if there is none.
            foreach (IModuleComplete modComp in m_AllModules)
            {
                if (modComp.ModuleData.ModuleEnum == module)
                {
                    return modComp;
                }
            }
            return null;
        }


        /// <summary>
        /// Returns the specific module which is defined in the ModuleTypes Enum
        /// </summary>
        /// <param name="">ModuleTypes</param>
        public static IModuleComplete GetModule(ModuleTypes module)
        {
            // Searches active modules only, and the first match wins. Several custom modules that
            // share ModuleTypes.CustomModule therefore return only the one loaded first.
            foreach(IModuleComplete modComp in m_Modules)
            {
                if(modComp.ModuleData.ModuleEnum == module)
                {
                    return modComp;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the specific module which is defined by DLL name
        /// </summary>
        /// <param name="">ModuleTypes</param>
        public static IModuleComplete GetCustomModule(string dllName)
        {
            // Matches the license DllName exactly, among active modules only. This tells apart
            // custom modules that share one ModuleEnum.
            foreach (IModuleComplete modComp in m_Modules)
            {
                if (modComp.ModuleData.LicenseModule.DllName == dllName)
                {
                    return modComp;
                }
            }
            return null;
        }


        /// <summary>
        /// Returns an Icon to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="iconPath">IconPath</param>
        /// <returns></returns>
        public static Icon GetIconFromModule(ModuleTypes module, string iconPath)
        {
            // A null or empty path returns null without touching any DLL.
            if (iconPath == null || iconPath == "")
                return null;
            try
            {
                // The module DLL is loaded again by its license DllName and the icon is read from
                // its embedded resource. GetModule returns null for a module that is not active,
                // and accessing it then throws.
                return new Icon(Assembly.LoadFrom(ModuleAccessor.GetModule(module).ModuleData.LicenseModule.DllName).GetManifestResourceStream(iconPath));
            }
            catch (Exception)
            {
                // Any failure, such as a missing resource or an inactive module, falls back to the
                // error icon embedded in vCCResources.dll.
                return new Icon(Assembly.LoadFrom("vCCResources.dll").GetManifestResourceStream("prileno.vCCResources.Icons.error.ico"));
            }
        }

        /// <summary>
        /// Same lookup as the overload above, but returns defaultIcon on failure. An empty path
        /// still returns null, not defaultIcon.
        /// </summary>
        public static Icon GetIconFromModule(ModuleTypes module, string iconPath, Icon defaultIcon)
        {
            if (iconPath == null || iconPath == "")
                return null;
            try
            {
                return new Icon(Assembly.LoadFrom(ModuleAccessor.GetModule(module).ModuleData.LicenseModule.DllName).GetManifestResourceStream(iconPath));
            }
            catch (Exception)
            {
                return defaultIcon;
            }
        }
        
        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns></returns>
        private static Image GetImageFromModule(ModuleTypes module, string imagePath, int size)
        {
            // An empty path returns null.
            if (string.IsNullOrEmpty(imagePath))
                return null;
            // Icons are drawn at the requested size through an ImageList. Other formats are
            // decoded by Image.FromStream at the size they were stored in.
            if (imagePath.EndsWith(".ico"))
            {
                ImageList iml = new ImageList();
                // Only 16, 24, 32 and 48 have a matching list size. Any other size, such as 128 or
                // 256 from the wrappers below, uses a 16x16 list, while the icon itself is still
                // requested at that size before the list scales it down.
                switch (size)
                {
                    case 16:
                        iml.ImageSize = new Size(16, 16);
                        break;
                    case 24:
                        iml.ImageSize = new Size(24, 24);
                        break;
                    case 32:
                        iml.ImageSize = new Size(32, 32);
                        break;
                    case 48:
                        iml.ImageSize = new Size(48, 48);
                        break;
                    default:
                        iml.ImageSize = new Size(16, 16);
                        break;
                }
                iml.ColorDepth = prileno.WinCommonLibC.Helper.SystemColorHelper.GetColorDepth();
                // The module must be active, because GetModule returns null for any other module
                // and the DllName access here would then throw. Unlike GetIconFromModule, nothing
                // here catches that.
                Assembly iAssem = Assembly.LoadFrom(ModuleAccessor.GetModule(module).ModuleData.LicenseModule.DllName);
                Stream iStr = iAssem.GetManifestResourceStream(imagePath);
                if (iStr != null)
                {
                    // new Icon(stream, w, h) picks the stored image closest to the requested size.
                    // The stream is closed once the icon is built.
                    Icon recIcon = new Icon(iStr, size, size);
                    iStr.Close();
                    iml.Images.Add(recIcon.ToBitmap());
                    // The bitmap is taken back out of the ImageList, so the caller gets it at the
                    // list's size.
                    return iml.Images[0];
                }
                else return null;
            }
            else
                return Image.FromStream(Assembly.LoadFrom(ModuleAccessor.GetModule(module).ModuleData.LicenseModule.DllName).GetManifestResourceStream(imagePath));
        }

        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns></returns>
        public static Image GetImageFromDll(string dllName, string imagePath, int size)
        {
            // Works like GetImageFromModule but loads the named DLL directly, so it serves any
            // assembly path rather than only active modules.
            if (string.IsNullOrEmpty(imagePath))
                return null;
            if (imagePath.EndsWith(".ico"))
            {
                ImageList iml = new ImageList();
                switch (size)
                {
                    case 16:
                        iml.ImageSize = new Size(16, 16);
                        break;
                    case 24:
                        iml.ImageSize = new Size(24, 24);
                        break;
                    case 32:
                        iml.ImageSize = new Size(32, 32);
                        break;
                    case 48:
                        iml.ImageSize = new Size(48, 48);
                        break;
                    default:
                        iml.ImageSize = new Size(16, 16);
                        break;
                }
                iml.ColorDepth = prileno.WinCommonLibC.Helper.SystemColorHelper.GetColorDepth();
                // dllName goes straight to Assembly.LoadFrom, without CurrentExecutionPath.
                Assembly iAssem = Assembly.LoadFrom(dllName);
                Stream iStr = iAssem.GetManifestResourceStream(imagePath);
                if (iStr != null)
                {
                    Icon recIcon = new Icon(iStr, size, size);
                    iStr.Close();
                    iml.Images.Add(recIcon.ToBitmap());
                    return iml.Images[0];
                }
                else return null;
            }
            else
                return Image.FromStream(Assembly.LoadFrom(dllName).GetManifestResourceStream(imagePath));
        }

        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns>null, if not found</returns>
        public static Image GetImage16FromModule(ModuleTypes module, string imagePath)
        {
            // 16x16 variant; returns null for an empty path or a missing .ico resource.
            return GetImageFromModule(module, imagePath, 16);
        }

        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns>null, if not found</returns>
        public static Image GetImage24FromModule(ModuleTypes module, string imagePath)
        {
            // 24x24 variant, which GetTopics uses for topic images.
            return GetImageFromModule(module, imagePath, 24);
        }

        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns></returns>
        public static Image GetImage32FromModule(ModuleTypes module, string imagePath)
        {
            // 32x32 variant for active modules.
            return GetImageFromModule(module, imagePath, 32);
        }

        /// <summary>
        /// Fixed 32x32 variant that finds the DLL through GetModuleFromRegistered, so it also
        /// serves deactivated modules.
        /// </summary>
        public static Image GetImage32FromModuleALL(ModuleTypes module, string imagePath)
        {
            if (imagePath == null || imagePath == "")
                return null;
            if (imagePath.EndsWith(".ico"))
            {
                ImageList iml = new ImageList();
                iml.ImageSize = new Size(32, 32);
                iml.ColorDepth = prileno.WinCommonLibC.Helper.SystemColorHelper.GetColorDepth();
                Assembly iAssem = Assembly.LoadFrom(ModuleAccessor.GetModuleFromRegistered(module).ModuleData.LicenseModule.DllName);
                Stream iStr = iAssem.GetManifestResourceStream(imagePath);
                if (iStr != null)
                {
                    Icon recIcon = new Icon(iStr, 32, 32);
                    iml.Images.Add(recIcon.ToBitmap());
                    return iml.Images[0];
                }
                else
                    return null;
            }
            else
                return Image.FromStream(Assembly.LoadFrom(ModuleAccessor.GetModuleFromRegistered(module).ModuleData.LicenseModule.DllName).GetManifestResourceStream(imagePath));
        }

        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns></returns>
        public static Image GetImage48FromModule(ModuleTypes module, string imagePath)
        {
            // 48x48 variant for active modules.
            return GetImageFromModule(module, imagePath, 48);
        }

        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns></returns>
        public static Image GetImage128FromModule(ModuleTypes module, string imagePath)
        {
            // 128 is not one of the list sizes, so the result comes from a 16x16 ImageList, as in
            // the size switch of GetImageFromModule.
            return GetImageFromModule(module, imagePath, 128);
        }

        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns></returns>
        public static Image GetImage256FromModule(ModuleTypes module, string imagePath)
        {
            // 256 also falls to the default 16x16 ImageList in GetImageFromModule.
            return GetImageFromModule(module, imagePath, 256);
        }


        /// <summary>
        /// Returns an Image to the given Module
        /// </summary>
        /// <param name="module">Module</param>
        /// <param name="imagePath">ImagePath</param>
        /// <returns></returns>
        public static Image GetImageFromModule(ModuleTypes module, string imagePath)
        {
            // Decodes the resource with Image.FromStream at its stored size, with no size
            // selection and no .ico handling. The module must be active.
            return Image.FromStream(Assembly.LoadFrom(ModuleAccessor.GetModule(module).ModuleData.LicenseModule.DllName).GetManifestResourceStream(imagePath));
        }


        /// <summary>
        /// Returns an ArrayList for the Topics with TopicType, Modul, Name, ImagenameToLoad
        /// </summary>
        /// <returns>ArrayList mit Topics</returns>
        public static ArrayList GetTopics(TopicCollection topicCollection)
        {
            // On a cache hit the caller's collection receives the cached image list, so the
            // ImageIndex values in the returned copy point into it. The copy is shallow, so all
            // callers share the Topic objects.
            if (m_Topics != null)
            {
                topicCollection.Images = m_TopicCollection.Images;
                return (ArrayList)m_Topics.Clone();
            }
            Topic topic = null;
            ArrayList list = new ArrayList();
            // Topics are gathered from every structure document of every active module, in module
            // load order.
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::Topics");
                    if (node != null)
                    {
                        if (node.HasChildNodes)
                        {
                            XmlNodeList subNodeList = node.SelectNodes("Topic");
                            foreach (XmlNode subnode in subNodeList)
                            {
                                topic = new Topic();
                                topic.FromModule = instComp.ModuleData.ModuleEnum;
                                // Id, ImagePath and OrderNum are set before the Contains check.
                                // The check therefore compares a topic that already carries them,
                                // using Topic's own equality.
                                topic.TopicType = (TopicTypes)subnode.GetInt32FromXmlChild("Id");
                                topic.ImagePath = subnode.GetStringFromXmlChild("ImagePath");
                                topic.OrderNum = subnode.GetInt32FromXmlChild("OrderNum");
                                Image image = null;
                                if (!list.Contains(topic))
                                {
                                    // The XML Name is treated as a resource key. If the module has
                                    // no ResourceManager or the key has no string, the raw key is
                                    // shown, so a key "TopicX" without a resource entry names the
                                    // topic "TopicX".
                                    string hresString = null;
                                    string resText = subnode.GetStringFromXmlChild("Name");
                                    if (instComp.ResourceManager != null)
                                        hresString = instComp.ResourceManager.GetString(resText);                                    
                                    if (hresString != null)
                                        resText = hresString;
                                    topic.Name = resText;                                    
                                    // Topic images are loaded at 24x24 from the topic's own
                                    // module; a missing image leaves index 0.
                                    image = ModuleAccessor.GetImage24FromModule(instComp.ModuleData.ModuleEnum, topic.ImagePath);
                                    if (image != null)
                                        topic.ImageIndex = (int)topicCollection.AddImage(image);
                                    else
                                        topic.ImageIndex = 0;
                                    list.Add(topic);
                                }                                
                            }
                        }
                    }
                }
            }
            // The list is sorted with Topic's comparison. The sorted list and the collection that
            // received the images become the cache.
            list.Sort();
            m_Topics = list;
            m_TopicCollection = topicCollection;
            return (ArrayList)m_Topics.Clone();
        }

        /// <summary>
        /// Get detailed topic object from a specified Topic Type
        /// </summary>
        /// <param name="topicType">which topic</param>
        /// <returns>topic object with all details</returns>
        public static Topic GetTopicObjectFromTopicTypes(TopicTypes topicType)
        {
            // Only the cache is searched, so the result is null if GetTopics has not run since the
            // last ClearCache.
            if (m_Topics == null)
            {
                return null;
            }

            foreach (Topic item in m_Topics)
            {
                if (item.TopicType == topicType)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns an ArrayList for the TypeObjects with ObjectType, Modul, ResourceObjektname, ImagePath, IsCategory, MenuTextForNewItem
        /// </summary>
        /// <returns>ArrayList mit Objecttypen pro Topic</returns>
        public static ArrayList GetNodeObjectTypes(TopicTypes topicType, NodeObjectTypeCollection nodeCollection)
        {
            // On a cache hit both image lists of the cached collection are handed to the caller's
            // collection, so the cached ImageIndex values stay valid, and a shallow copy of the
            // list is returned.
            object[] returnObj = (object[])m_TopicObjects[topicType];
            if (returnObj != null)
            {

                nodeCollection.Images = ((NodeObjectTypeCollection)returnObj[1]).Images;
                nodeCollection.Images24 = ((NodeObjectTypeCollection)returnObj[1]).Images24;
                return (ArrayList)((ArrayList)returnObj[0]).Clone();
            }
            NodeObjectType type = null;
            ArrayList list = new ArrayList();
            
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::ObjectTypes");
                    if (node != null)
                    {
                        if (node.HasChildNodes)
                        {
                            // The XPath selects ObjectType elements whose TopicType attribute
                            // equals the topic's int value. A topic with value 3, for example,
                            // gives ObjectType[@TopicType=3].
                            XmlNodeList subNodeList = node.SelectNodes("ObjectType[@TopicType=" + (int)topicType + "]");
                            foreach (XmlNode subnode in subNodeList)
                            {
                                type = new NodeObjectType();
                                type.ModuleType = instComp.ModuleData.ModuleEnum;
                                // Module and object type are set before Contains, so
                                // NodeObjectType's own equality skips a type that another document
                                // or module already added.
                                type.ObjectType = (ObjectTypes)subnode.GetInt32FromXmlChild("ObjectType");

                               
                                
                                if (!list.Contains(type))
                                {
                                    string hresString = null;
                                    string hresString2 = null;
                                    // The category name and the new-item text are resource keys
                                    // resolved through the module's ResourceManager. Each keeps
                                    // its raw key when no string is found.
                                    type.Category = subnode.GetBoolFromXmlChild("Category");
                                    string categoryName = subnode.GetStringFromXmlChild("CategoryName");
                                    string menuText = subnode.GetStringFromXmlChild("TextForNewItem");

                                    // begin Resource Section
                                    if (instComp.ResourceManager != null)
                                        hresString = instComp.ResourceManager.GetString(categoryName);
                                    if (hresString != null)
                                        categoryName = hresString;
                                    if (instComp.ResourceManager != null)
                                        hresString2 = instComp.ResourceManager.GetString(menuText);
                                    if (hresString2 != null)
                                        menuText = hresString2;

                                    type.CategoryName = categoryName;
                                    type.MenuTextForNewItem = menuText;
                                    type.CustomNewDialogClass = subnode.GetStringFromXmlChild("CustomNewDialogClass");
                                    type.CustomNewDialogAssembly = subnode.GetStringFromXmlChild("CustomNewDialogAss");
                                    type.CanMove = subnode.GetBoolFromXmlChild("CanMove");
                                    type.CanCopy = subnode.GetBoolFromXmlChild("CanCopy");
                                    type.MoveOnlyInsideObjectType = (ObjectTypes)subnode.GetInt32FromXmlChild("MoveOnlyInsideObjectType");
                                    type.CopyOnlyInsideObjectType = (ObjectTypes)subnode.GetInt32FromXmlChild("CopyOnlyInsideObjectType");
                                    type.SinglePermission = subnode.GetBoolFromXmlChild("SinglePermission");
                                    type.SinglePermissionByParentObject = (ObjectTypes)subnode.GetInt32FromXmlChild("SinglePermissionByParentObject");
                                    type.LockObjectType = (ObjectTypes)subnode.GetInt32FromXmlChild("LockObjectType");
                                    type.UniqueNameAdditionalObjectType = (ObjectTypes)subnode.GetInt32FromXmlChild("UniqueNameAdditionalObjectType");
                                    type.GroupWithObjectType = (ObjectTypes)subnode.GetInt32FromXmlChild("GroupWithObjectType");
                                    type.LockWithoutChilds = subnode.GetBoolFromXmlChild("LockWithoutChilds");
                                    type.OnlyEnterprise = subnode.GetBoolFromXmlChild("OnlyEnterprise");
                                    type.DynamicDataItems = subnode.GetBoolFromXmlChild("DynamicDataItems");
                                    type.LoadChildsOnSelect = subnode.GetBoolFromXmlChild("LoadChildsOnSelect");
                                    type.LoadOnDoubleClick = subnode.GetBoolFromXmlChild("LoadOnDoubleClick");
                                    type.ImagePath = subnode.GetStringFromXmlChild("ImagePath");
                                    type.ImageDll = subnode.GetStringFromXmlChild("ImageDll");
                                    type.DeleteWithoutChilds = subnode.GetBoolFromXmlChild("DeleteWithoutChilds");
                                    type.DoNotFocusAfterSelect = subnode.GetBoolFromXmlChild("DoNotFocusAfterSelect");
                                    type.RootItem = subnode.GetBoolFromXmlChild("RootItem");
                                    type.TopicType = topicType;
                                    // ForbiddenChars keeps its case, while RequiredChars is
                                    // converted to upper case before being split into characters,
                                    // so "ab" becomes 'A', 'B'.
                                    type.ForbiddenChars = subnode.GetStringFromXmlChild("ForbiddenChars").ToCharArray();
                                    type.RequiredChars = subnode.GetStringFromXmlChild("RequiredChars").ToUpper().ToCharArray();

                                    // NamingRules holds pipe-separated integers min|max|unique
                                    // type, with an optional fourth unique type. "3|40|12" gives
                                    // MinSize 3, MaxSize 40 and UniqueObjectType 12 and leaves
                                    // UniqueObjectType2 unset. A non-empty value needs at least
                                    // three parts, otherwise the arr[2] access throws.
                                    string possibleNames = subnode.GetStringFromXmlChild("NamingRules");
                                    if (possibleNames.Length > 0)
                                    {
                                        string[] arr = possibleNames.Split('|');
                                        type.MinSize = System.Convert.ToInt32(arr[0]);
                                        type.MaxSize = System.Convert.ToInt32(arr[1]);
                                        type.UniqueObjectType = (ObjectTypes)System.Convert.ToInt32(arr[2]);
                                        if (arr.Length > 3)
                                        {
                                            type.UniqueObjectType2 = (ObjectTypes)System.Convert.ToInt32(arr[3]);
                                        }
                                    }

                                    string viewType = subnode.GetStringFromXmlChild("ViewType");
                                    // Only "DOCUMENT", in any letter case, selects the document
                                    // view. Any other value, including an empty one, gives the tab
                                    // view.
                                    if (viewType.ToUpper() == "DOCUMENT")
                                    {
                                        type.ViewType = DetailFormViewTypes.DocumentView;
                                    }
                                    else
                                    {
                                        type.ViewType = DetailFormViewTypes.TabView;
                                    }
                                    type.UseDetailFormFromObject = (ObjectTypes)subnode.GetInt32FromXmlChild("UseDetailFormFromObject");

                                    type.MultiSelectParent = (ObjectTypes)subnode.GetInt32FromXmlChild("MultiSelectParent");

                                    // Images, the license amount and the child types are added,
                                    // then the type is appended to the list and registered in
                                    // m_ObjectTypes.
                                    ExtendAndAddNodeObjectTypeToList(type, list, instComp, nodeCollection);
                                }
                            }
                        }
                    }
                }
            }
            // The list is cached together with its collection, so later callers share its images.
            // Hashtable.Add throws on a repeated key; this is only reached on a cache miss, when
            // the key is absent.
            m_TopicObjects.Add(topicType, new object[] { list, nodeCollection });


            return (ArrayList)list.Clone();
        }
        
        /// <summary>
        /// Extend node object type with images, license amount and childs and add it to the list
        /// </summary>
        /// <param name="type"></param>
        /// <param name="arr"></param>
        /// <param name="mod"></param>
        /// <param name="nodeCollection"></param>
        private static void ExtendAndAddNodeObjectTypeToList(NodeObjectType nodeType, ArrayList arr, IModuleComplete mod, NodeObjectTypeCollection nodeCollection)
        {
            // New child lists are created before AddChildObjectsForNodeType fills them.
            nodeType.AllowedDataItems = new List<ChildNodeObjectType>();
            nodeType.RequiredCategories = new List<ChildNodeObjectType>();

            // ImageHandling - überprüfen und Image Array zusammenstellen
            AddImageToNodeObjectType(nodeType, nodeCollection, mod, nodeType.ImagePath, 0);

            // The main image is stored under extension id 0 and is added first. Extended icons
            // declared for this object type in any active module follow under their own ids.
            AddExtendedImagesToNodeObjectType(nodeType, nodeCollection, mod);

            // add maxAmount for License Count
            nodeType.MaxAmount = mod.ModuleData.LicenseModule.GetMaxAmountForObjectType((int)nodeType.ObjectType);
            
            // Zusammenstellen aller Objekttypen die unter dem Objekt möglich sind
            AddChildObjectsForNodeType(nodeType);

            // Both child lists are sorted once all modules have contributed, using
            // ChildNodeObjectType's comparison.
            nodeType.RequiredCategories.Sort();
            nodeType.AllowedDataItems.Sort();

            arr.Add(nodeType);

            // The first registration wins. If several topics define the same object type,
            // m_ObjectTypes keeps the one built first, and its TopicType decides which topic
            // collection GetImageForObjectType reads.
            if (!m_ObjectTypes.Contains((int)nodeType.ObjectType))
            {
                m_ObjectTypes.Add((int)nodeType.ObjectType, nodeType);
            }
        }

        /// <summary>
        /// Add extended object images to node type
        /// </summary>
        /// <param name="nodeType">target node type</param>
        /// <param name="nodeCollection">collection of images</param>
        /// <param name="mod">module complete</param>
        private static void AddExtendedImagesToNodeObjectType(NodeObjectType nodeType, NodeObjectTypeCollection nodeCollection, IModuleComplete mod)
        {
            // Extra icons may be declared in any active module, not only the owning one, and each
            // is loaded from the module that declares it.
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::ObjectIcons");
                    if (node != null)
                    {
                        if (node.HasChildNodes)
                        {
                            // ObjectIcon elements are selected by their ObjectType attribute. Each
                            // one supplies an Id, used as the extension key, and an ImagePath.
                            XmlNodeList subNodeList = node.SelectNodes("ObjectIcon[@ObjectType=" + (int)nodeType.ObjectType + "]");
                            foreach (XmlNode subnode in subNodeList)
                            {
                                int imageId = subnode.GetInt32FromXmlChild("Id");
                                string imagePath = subnode.GetStringFromXmlChild("ImagePath");

                                AddImageToNodeObjectType(nodeType, nodeCollection, instComp, imagePath, imageId);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// add image to node object type
        /// </summary>
        /// <param name="nodeType">node to add image</param>
        /// <param name="nodeCollection"></param>
        /// <param name="mod"></param>
        /// <param name="imagePath"></param>
        private static void AddImageToNodeObjectType(NodeObjectType nodeType, NodeObjectTypeCollection nodeCollection, IModuleComplete mod, string imagePath, int extensionId)
        {
            Image bmp16 = null;
            Image bmp24 = null;
            bool emptyImagePath = false;
            bool notFound = true;
            // A path of only whitespace counts as empty. imagePath must not be null, because Trim
            // is called on it.
            if (imagePath.Trim().Equals(string.Empty))
            {
                emptyImagePath = true;
            }

            // first look if image already added
            int idx = nodeCollection.IndexOfImage(imagePath);
            // Images are shared by path. A path already in the collection reuses its index, so two
            // object types with the same ImagePath share one image slot, and an empty path that
            // was stored earlier under its raw text is reused the same way.
            if (idx >= 0)
            {
                if (extensionId == 0)
                {
                    nodeType.ImageIndex = idx;
                }
                else
                {
                    if (nodeType.ExtendedImageIndex == null)
                    {
                        nodeType.ExtendedImageIndex = new Dictionary<string, int>();
                    }
                    // Dictionary.Add throws when one object type registers the same extension id
                    // twice, so each ObjectIcon Id must be unique per object type.
                    nodeType.ExtendedImageIndex.Add(extensionId.ToString(), idx);
                }
                notFound = false;
            }
            else if (!emptyImagePath)
            {
                // get assembly - if custom complete image path is full qualfied... otherwise in current module
                Assembly iAssem;
                // When ImageDll is set, it is resolved against CurrentExecutionPath; otherwise the
                // module's own DLL is used, as named in the license.
                if (string.IsNullOrEmpty(nodeType.ImageDll))
                {
                    iAssem = Assembly.LoadFrom(mod.ModuleData.LicenseModule.DllName);
                }
                else
                {
                    iAssem = Assembly.LoadFrom(Path.Combine(CurrentExecutionPath, nodeType.ImageDll));
                }

                // get image
                Stream iStr = iAssem.GetManifestResourceStream(imagePath);
                if (iStr != null)
                {
                    // The icon is loaded once and resized to 24 and 16, each taking the closest
                    // stored image. The resource stream is closed once the first Icon has read it.
                    Icon recIcon = new Icon(iStr);
                    iStr.Close();
                    Icon recIcon24 = new Icon(recIcon, 24, 24);
                    Icon recIcon16 = new Icon(recIcon, 16, 16);
                    bmp16 = recIcon16.ToBitmap();
                    bmp24 = recIcon24.ToBitmap();
                }
            }
            else
            {
                // An empty path with no stored entry falls back to the Core module's preferences
                // icon at both sizes, which needs Core to be active.
                bmp16 = ModuleAccessor.GetImage16FromModule(ModuleTypes.Core, "prileno.vCCResources.Icons.preferences.ico");
                bmp24 = ModuleAccessor.GetImage24FromModule(ModuleTypes.Core, "prileno.vCCResources.Icons.preferences.ico");
            }

            // If the resource was missing, nothing is stored and the type's image indices stay as
            // they were.
            if (bmp16 != null)
            {
                if (notFound)
                {
                    // A missing 24 image reuses the 16 image, so both lists gain an entry.
                    // AddImage receives the path together with both bitmaps and returns the index
                    // recorded on the type.
                    if (bmp24 == null)
                    {
                        bmp24 = bmp16;
                    }
                    if (extensionId == 0)
                    {
                        nodeType.ImageIndex = nodeCollection.AddImage(bmp16, bmp24, imagePath);
                    }
                    else
                    {
                        if (nodeType.ExtendedImageIndex == null)
                        {
                            nodeType.ExtendedImageIndex = new Dictionary<string, int>();
                        }
                        nodeType.ExtendedImageIndex.Add(extensionId.ToString(), nodeCollection.AddImage(bmp16, bmp24, imagePath));
                    }
                }
            }
        }

        /// <summary>
        /// add image to node object type
        /// </summary>
        /// <param name="nodeType">node to add image</param>
        /// <param name="nodeCollection"></param>
        /// <param name="mod"></param>
        /// <param name="imagePath"></param>
        public static void AddImageToNodeObjectType(NodeObjectType nodeType, NodeObjectTypeCollection nodeCollection, Guid imageIdent, Image image16, Image image24, bool overwriteExisting)
        {
            // Lets callers add an image at run time under a Guid key. Nothing happens when image16
            // is null.
            if (image16 != null)
            {
                // As in the private overload, a missing 24 image reuses the 16 image.
                if (image24 == null)
                {
                    image24 = image16;
                }
                if (nodeType.ExtendedImageIndex == null)
                {
                    nodeType.ExtendedImageIndex = new Dictionary<string, int>();
                }
                // The key is the Guid's string form. A Guid not yet on this type is linked to an
                // existing collection entry with the same key, or added as a new entry, so several
                // object types can share one Guid image.
                if (!nodeType.ExtendedImageIndex.ContainsKey(imageIdent.ToString()))
                {
                    int idx = nodeCollection.IndexOfImage(imageIdent.ToString());
                    if (idx < 0)
                    {
                        nodeType.ExtendedImageIndex.Add(imageIdent.ToString(), nodeCollection.AddImage(image16, image24, imageIdent.ToString()));
                    }
                    else
                    {
                        nodeType.ExtendedImageIndex.Add(imageIdent.ToString(), idx);
                    }
                }
                else
                {
                    // For a Guid already on the type, the images are replaced only when
                    // overwriteExisting is set. The replacement uses the same index in the 16 and
                    // 24 lists, which share one index.
                    if (overwriteExisting)
                    {
                        // replace current images with new image
                        int imgIndex = nodeCollection.IndexOfImage(imageIdent.ToString());
                        nodeCollection.Images.Images[imgIndex] = image16;
                        nodeCollection.Images24.Images[imgIndex] = image24;
                    }
                }
            }
        }


        /// <summary>
        /// method to get a list of all allowed childs for a given object type
        /// </summary>
        /// <param name="nodeType">object type for which to get childs</param>
        private static void AddChildObjectsForNodeType(NodeObjectType nodeType)
        {
            ChildNodeObjectType cNt = null;
            // For every ChildObjectType row naming this type in any active module, the child's own
            // ObjectType definition is searched for across all modules, since parent and child may
            // belong to different modules.
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::ChildObjectTypes");
                    if (node != null)
                    {
                        if (node.HasChildNodes)
                        {
                            //select whole childrow for given node type
                            XmlNodeList subNodeList = node.SelectNodes("ChildObjectType[@ObjectType=" + (int)nodeType.ObjectType + "]");

                            foreach (XmlNode subnode in subNodeList)
                            {
                                //get the child by type
                                cNt = new ChildNodeObjectType();
                                // A new ChildNodeObjectType is built for each row. Default,
                                // ShowItemsOnly, DynamicHide and OrderNum come from the row, and
                                // ObjectType records the parent.
                                cNt.ChildObjectType = (ObjectTypes)subnode.GetInt32FromXmlChild("ChildObjectType");
                                cNt.OrderNum = subnode.GetInt32FromXmlChild("OrderNum");
                                cNt.ShowItemsOnly = subnode.GetBoolFromXmlChild("ShowItemsOnly");
                                cNt.DynamicHide = subnode.GetBoolFromXmlChild("DynamicHide");
                                cNt.Default = subnode.GetBoolFromXmlChild("Default");
                                cNt.ObjectType = nodeType.ObjectType;

                                // searching the object in all modules, because child can be in another module
                                foreach (IModuleComplete instCompTypes in m_Modules)
                                {
                                    foreach (XmlDataDocument docDataTypes in instCompTypes.ModuleData.ModuleStructData)
                                    {
                                        // The XPath below filters on a child element,
                                        // ObjectType[ObjectType=n], not on an attribute as the row
                                        // query does. A child defined in several documents is
                                        // offered more than once and is deduplicated when added.
                                        XmlNode nodeTypes = docDataTypes.SelectSingleNode("descendant::ObjectTypes");
                                        if (nodeTypes != null)
                                        {
                                            if (nodeTypes.HasChildNodes)
                                            {
                                                //select the children by type for the right object
                                                XmlNodeList subNodeListTypes = nodeTypes.SelectNodes("ObjectType[ObjectType=" + (int)cNt.ChildObjectType + "]");
                                                foreach (XmlNode subnodeTypes in subNodeListTypes)
                                                {
                                                    if (subnodeTypes != null)
                                                    {
                                                        if (subnodeTypes.HasChildNodes)
                                                        {
                                                            // The child definition's Category flag picks the
                                                            // target list: categories become required
                                                            // categories, all others become allowed data items.
                                                            bool isChildCategory = subnodeTypes.GetBoolFromXmlChild("Category");

                                                            // if object is required field or necessary field
                                                            ExtendAndAddChildNodeObjectType(nodeType, cNt, isChildCategory);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Extend and add ChildNodeObjectType to List
        /// </summary>
        /// <param name="parent"></param>
        /// <param name="child"></param>
        /// <param name="isChildCategory"></param>
        private static void ExtendAndAddChildNodeObjectType(NodeObjectType parent, ChildNodeObjectType child, bool isChildCategory)
        {
            // Entries are deduplicated by ChildNodeObjectType equality, so a child found in
            // several documents is stored once.
            if (isChildCategory)
            {
                if (!parent.RequiredCategories.Contains(child))
                {
                    if (parent.RequiredCategories == null)
                        parent.RequiredCategories = new List<ChildNodeObjectType>();
                    parent.RequiredCategories.Add(child);
                }
            }
            else
            {
                if (!parent.AllowedDataItems.Contains(child))
                {
                    if (parent.AllowedDataItems == null)
                        parent.AllowedDataItems = new List<ChildNodeObjectType>();
                    parent.AllowedDataItems.Add(child);
                }
            }
        }

        /// <summary>
        /// Returns a NodeObjectTypeCollection for the given topic type
        /// </summary>
        /// <param name="topicType">TopicType</param>
        /// <returns>NodeObjectTypeCollection</returns>
        public static NodeObjectTypeCollection GetNodeObjectTypeCollection(TopicTypes topicType)
        {
            // Returns the cached collection for a topic that has been built. Otherwise it returns
            // a new empty collection for that topic, which is not put in the cache.
            object[] returnObj = (object[])m_TopicObjects[topicType];
            if (returnObj != null)
            {
                return (NodeObjectTypeCollection)returnObj[1];
            }
            else
            {
                return new NodeObjectTypeCollection(topicType);
            }
        }

        /// <summary>
        /// Get image for specified 
        /// </summary>
        /// <param name="objType"></param>
        /// <returns></returns>
        public static Image GetImageForObjectType(ObjectTypes objType)
        {
            // Defaults to the 16x16 image.
            return GetImageForObjectType(objType, false);
        }

        /// <summary>
        /// Get image for object depending on size
        /// </summary>
        /// <param name="objType">which object type</param>
        /// <param name="size24">if true returns 24er if false 16er image</param>
        /// <returns>dynamic image with size variants</returns>
        public static Image GetImageForObjectType(ObjectTypes objType, bool size24)
        {
            // Works only after GetNodeObjectTypes has run for the type's topic. The type is found
            // in m_ObjectTypes, then its topic's cached collection, and ImageIndex picks the image
            // from the 16 or 24 list, which share indices.
            NodeObjectType nObjType = (NodeObjectType)m_ObjectTypes[(int)objType];
            if (nObjType == null)
            {
                return null;
            }
            object[] returnObj = (object[])m_TopicObjects[nObjType.TopicType];
            if (returnObj == null)
            {
                return null;
            }
            if (size24)
            {
                return ((NodeObjectTypeCollection)returnObj[1]).Images24.Images[nObjType.ImageIndex];
            }
            else
            {
                return ((NodeObjectTypeCollection)returnObj[1]).Images.Images[nObjType.ImageIndex];
            }
        }

        /// <summary>
        /// Get category text for current object type
        /// </summary>
        /// <param name="objType">which object type</param>
        /// <returns>name for category or null</returns>
        public static string GetCategoryNameForObjectType(ObjectTypes objType)
        {
            // Null when GetNodeObjectTypes has not registered the type yet; otherwise the resolved
            // category name.
            NodeObjectType nObjType = (NodeObjectType)m_ObjectTypes[(int)objType];
            if (nObjType == null)
            {
                return null;
            }
            return nObjType.CategoryName;
        }

        /// <summary>
        /// Returns text for new Item in Context-Menu for specified object type
        /// </summary>
        /// <param name="objType">Specified objecttype</param>
        /// <returns>text for new menu item</returns>
        public static string GetTextForNewItemForObjectType(ObjectTypes objType)
        {
            // Null for types that are not registered; otherwise the type's TextForNewItem.
            NodeObjectType nObjType = (NodeObjectType)m_ObjectTypes[(int)objType];
            if (nObjType == null)
            {
                return null;
            }
            return nObjType.TextForNewItem;
        }
        

        /// <summary>
        /// Returns an ArrayList of PredefinedSecurityRoles
        /// </summary>
        /// <returns>ArrayList with SecurityRoles</returns>
        public static ArrayList GetAllRoles()
        {
            // Cached roles are returned as a shallow copy, so all callers share the
            // SecurityRolePredefined objects.
            if (m_Roles != null)
            {
                return (ArrayList)m_Roles.Clone();
            }
            ArrayList allRoles = new ArrayList();
            ArrayList roleItems;
            ArrayList roleSecFunctions;
            SecurityRolePredefined role;
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::PredefinedSecurityRoles");
                    if (node != null)
                    {
                        if (node.HasChildNodes)
                        {
                            XmlNodeList subNodeList = node.SelectNodes("PredefinedSecurityRole");
                            foreach (XmlNode rNode in subNodeList)
                            {
                                // Each ObjectSecurityType child becomes a SecurityObjectType built
                                // from its TypeId attribute. A missing TabpageRestriction means
                                // all tab pages; otherwise the name is parsed ignoring case.
                                XmlNodeList subNodeListItems = rNode.SelectNodes("ObjectSecurityType");
                                roleItems = new ArrayList(subNodeListItems.Count);
                                foreach(XmlNode n in subNodeListItems)
                                {
                                    roleItems.Add(new SecurityObjectType(
                                        System.Convert.ToInt32(n.Attributes["TypeId"].Value),
                                        (n.Attributes["TabpageRestriction"] == null ? TabPageSecurityTypes.All : (TabPageSecurityTypes)
                                        Enum.Parse(typeof(TabPageSecurityTypes), n.Attributes["TabpageRestriction"].Value, true))));
                                }

                                // The security function list stays empty unless the role has
                                // IsSecurityAdmin or IsLogAdmin set to a value that
                                // Convert.ToBoolean reads as true, such as "true" or "True".
                                roleSecFunctions = new ArrayList();
                                //Spezialisierte Rollen Security
                                if (rNode.Attributes["IsSecurityAdmin"] != null &&
                                    System.Convert.ToBoolean(rNode.Attributes["IsSecurityAdmin"].Value))
                                {
                                    // GetSecurityFunction goes through GetSecurityFunctions, which
                                    // builds and caches that list on first use. It returns null
                                    // when no module declares the function.
                                    roleSecFunctions.Add(GetSecurityFunction(SecurityFunctionTypes.SecurityAdmin.ToString()));
                                }

                                if (rNode.Attributes["IsLogAdmin"] != null &&
                                    System.Convert.ToBoolean(rNode.Attributes["IsLogAdmin"].Value))
                                {
                                    roleSecFunctions.Add(GetSecurityFunction(SecurityFunctionTypes.LogAdmin.ToString()));
                                }

                                // RoleId is cast to PredefinedRoles. RoleName and RoleDescription
                                // are resource keys resolved through the module's ResourceManager,
                                // which must be set for any module that declares roles.
                                role = new SecurityRolePredefined(
                                    instComp.ModuleData.ModuleEnum,
                                    (PredefinedRoles)System.Convert.ToInt32(rNode.Attributes["RoleId"].Value),
                                    instComp.ResourceManager.GetString(rNode.Attributes["RoleName"].Value),
                                    instComp.ResourceManager.GetString(rNode.Attributes["RoleDescription"].Value),
                                    new ArrayList(),
                                    new ArrayList(),
                                    roleItems,
                                    roleSecFunctions);

                                // Roles are not deduplicated, so if two modules declare the same
                                // RoleId both add an entry, and GetRole returns the first.
                                allRoles.Add(role);
                            }
                        }
                    }
                }
            }
            m_Roles = allRoles;
            return (ArrayList)allRoles.Clone();
        }

        /// <summary>
        /// Returns an SecurityRole for the given PredefinedRoles
        /// </summary>
        /// <param name="whichRole">the PredefinedRole</param>
        /// <returns>The SecurityRole</returns>
        public static SecurityRolePredefined GetRole(PredefinedRoles whichRole)
        {
            // Searches a new copy of the cached roles, which are built on first use.
            foreach (SecurityRolePredefined role in ModuleAccessor.GetAllRoles())
            {
                if (role.Role == whichRole)
                {
                    return role;
                }
            }
            return null;
        }

        /// <summary>
        /// returns a tabpagetype from given list
        /// </summary>
        /// <param name="tabpages">tabpages list</param>
        /// <param name="id">id of tabpage</param>
        /// <returns>the ready tabpage or null, if not in list</returns>
        public static TabPageType GetTabPageTypeFromArrayList(ArrayList tabpages, TabPageTypes id)
        {
            // The first TabPageType with the id wins; null if there is none.
            foreach (TabPageType item in tabpages)
            {
                if (item.Id == id)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// returns a tabpagetype from given list
        /// </summary>
        /// <param name="tabpages">tabpages list</param>
        /// <param name="param">which param to match</param>
        /// <returns>the ready tabpage or null, if not in list</returns>
        public static TabPageType GetTabPageTypeFromArrayList(ArrayList tabpages, ExtendedTabPageParameter param)
        {
            foreach (TabPageType item in tabpages)
            {
                // Type, role, template and version must all match; a match on the type alone is
                // not enough.
                if (item.Id == param.TabPageType && item.RoleId == param.RoleId && item.TemplateId == param.TemplateId
                    && item.VersionId == param.VersionId)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// returns a list of visible tabpages for server managed servers
        /// </summary>
        /// <returns>list of visible tabpage types</returns>
        public static List<TabPageTypes> GetManagedServerTabPages(ObjectTypes objectType)
        {
            // A tab page with any ExtendedType other than None counts as a managed-server page for
            // this object type. The ids come from the cached tab page list.
            ArrayList allItems = GetObjectTypeTabPages(objectType);
            List<TabPageTypes> tabPages = new List<TabPageTypes>();
            foreach (TabPageType type in allItems)
            {
                if (type.ExtendedType != TabPageExtendedTypes.None)
                {
                    tabPages.Add(type.Id);
                }
            }
            return tabPages;
        }

        /// <summary>
        /// check if the given farm is a managed server farm
        /// verifyies this by checking tabpage exist
        /// </summary>
        /// <param name="farmId">farm id to check</param>
        /// <returns>the result as boolean</returns>
        public static bool IsFarmManagedServerFarm(int farmId, ObjectTypes objectType)
        {
            // The farm counts as managed when any of the tab pages SelectDataItemTabPages returns
            // for farmId shares an id with the managed list. The first overlap returns true, and
            // an empty managed list gives false.
            List<TabPageTypes> tpList = ModuleAccessor.GetManagedServerTabPages(objectType);
            ArrayList attribArr = GetObjectTypeTabPages(objectType);
            attribArr = prileno.vCCCommonLib.Database.DataItemsDb.SelectDataItemTabPages(attribArr, farmId);
            foreach (TabPageTypes tpType in tpList)
            {
                foreach (TabPageType item in attribArr)
                {
                    if (item.Id == tpType)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Get count of managed servers
        /// rules
        /// - datatitem is managed server?
        /// - more than one tp link check correct 
        /// </summary>
        /// <returns></returns>
        public static int GetManagedServerAmount()
        {
            // Counts distinct server data items linked to at least one managed tab page. A server
            // with id 7 linked to two such pages is counted once.
            List<TabPageTypes> typeList = GetManagedServerTabPages(ObjectTypes.Server);
            List<int> GsIds = new List<int>();

            foreach (TabPageTypes type in typeList)
            {
                List<ITreeNodeItem> gsList = DataItemsDb.GetDataItemsByType(ObjectTypes.Server, type);
                foreach (ITreeNodeItem item in gsList)
                {
                    if (!GsIds.Contains(item.Id))
                    {
                        GsIds.Add(item.Id);
                    }
                }
            }
            // The count is taken before the helper lists are cleared.
            int count = GsIds.Count;
            typeList.Clear();
            GsIds.Clear();
            return count;
        }

        /// <summary>
        /// Get count of managed clients
        /// rules
        /// - datatitem is managed server?
        /// - more than one tp link check correct 
        /// </summary>
        /// <returns></returns>
        public static int GetManagedClientAmount()
        {
            // Same rule as GetManagedServerAmount, applied to client data items.
            List<TabPageTypes> typeList = GetManagedServerTabPages(ObjectTypes.Client);
            List<int> GsIds = new List<int>();

            foreach (TabPageTypes type in typeList)
            {
                List<ITreeNodeItem> gsList = DataItemsDb.GetDataItemsByType(ObjectTypes.Client, type);
                foreach (ITreeNodeItem item in gsList)
                {
                    if (!GsIds.Contains(item.Id))
                    {
                        GsIds.Add(item.Id);
                    }
                }
            }
            int count = GsIds.Count;
            typeList.Clear();
            GsIds.Clear();
            return count;
        }

        /// <summary>
        /// Returns an ArrayList for the TabPagetypes pro ObjectTypes
        /// </summary>
        /// <returns>ArrayList mit Objecttypen pro Topic</returns>
        public static ArrayList GetObjectTypeTabPages(ObjectTypes objectType)
        {
            // A cache hit returns a shallow copy. On a miss, GetTabPages builds, caches and
            // returns the list, which is copied too. Callers can reorder or filter their list
            // without changing the cache, but they share the TabPageType objects.
            object[] returnObj = (object[])m_TabPages[(int)objectType];
            if (returnObj != null)
            {
                return (ArrayList)((ArrayList)returnObj[0]).Clone();
            }
            return (ArrayList)((ArrayList)GetTabPages(objectType)[0]).Clone();
        }

        /// <summary>
        /// Returns an ArrayList for the Securityrights pro ObjectTypes
        /// </summary>
        /// <returns>ArrayList mit Securityrights</returns>
        public static ArrayList GetObjectTypeSecurity(ObjectTypes objectType)
        {
            // Same caching as GetObjectTypeTabPages: a shallow copy of the cached entry, or of the
            // list GetSecurityTypes has just built and stored.
            object[] returnObj = (object[])m_ItemSecurity[(int)objectType];
            if (returnObj != null)
            {
                return (ArrayList)((ArrayList)returnObj[0]).Clone();
            }
            return (ArrayList)((ArrayList)GetSecurityTypes(objectType)[0]).Clone();
        }

        /// <summary>
        /// Ezeugt die Standard Security-Bezeichner (Lesen, Verändern, Löschen, SubObjekt erstellen)
        /// </summary>
        /// <param name="hlpObjPages">Die BufferArrayList</param>
        /// <param name="objectType">Der Eltern-ObjectType für welchen die Security-Bezeichner gelten sollen</param>
        /// <param name="childObjectTypeId">Gruppenübergreifender Kindtyp, für welchen der Bezeichner ausgelesen werden soll. Einzelid aus Standard:2103 Combined:2105</param>  
        /// <param name="groupOrderNum">Position der Gruppe der Security-Bezeichner</param>
        private static void AddStandardSecurityIdents(ArrayList hlpObjPages, ObjectTypes objectType, string childObjectTypeId, int groupOrderNum)
        {
            string standGroup = "Standard";
            NodeObjectType nodeTypeChild = null;
            // Without a child type the four entries go into the "Standard" group. With one, the
            // group name adds the child's new-item text.
            if (!string.IsNullOrEmpty(childObjectTypeId))
            {
                // The child id must already be registered in m_ObjectTypes; otherwise
                // nodeTypeChild is null and the next line throws.
                nodeTypeChild = (NodeObjectType)m_ObjectTypes[Convert.ToInt32(childObjectTypeId)];
                standGroup = "Standard - " + nodeTypeChild.TextForNewItem;
            }
            // The idents get ":" plus the child's int value, so child type 12 gives "_Read_:12",
            // while no child gives plain "_Read_", "_Edit_", "_Delete_" and "_CreateSubItems_".
            string tobjId = nodeTypeChild == null ? string.Empty : ":" + ((int)nodeTypeChild.ObjectType).ToString();
            // OrderNum 1 to 4 orders read, edit, delete and create-sub-items within the group; all
            // four share groupOrderNum.
            hlpObjPages.Add(new ItemSecurityType(objectType, "_Read_" + tobjId, GetResources.Res("StandardSecurity_Read"), 1, standGroup, groupOrderNum, true));
            hlpObjPages.Add(new ItemSecurityType(objectType, "_Edit_" + tobjId, GetResources.Res("StandardSecurity_Edit"), 2, standGroup, groupOrderNum, true));
            hlpObjPages.Add(new ItemSecurityType(objectType, "_Delete_" + tobjId, GetResources.Res("StandardSecurity_Delete"), 3, standGroup, groupOrderNum, true));
            hlpObjPages.Add(new ItemSecurityType(objectType, "_CreateSubItems_" + tobjId, GetResources.Res("StandardSecurity_CreateSubItems"), 4, standGroup, groupOrderNum, true));
        }

        /// <summary>
        /// Returns an object[] with the SecurityTypes for the given ObjectType
        /// </summary>
        /// <param name="objectType">ObjectType</param>
        /// <returns>SecurityTypes</returns>
        private static object[] GetSecurityTypes(ObjectTypes objectType)
        {
            ArrayList hlpObjPages = new ArrayList();
            //die Standard Security-Bezeichner
            int groupOrderNum = -1;
            // The four standard entries always come first, at indices 0 to 3, under group order
            // -1.
            AddStandardSecurityIdents(hlpObjPages, objectType, string.Empty, groupOrderNum);

            // firstFlag makes sure the standard block is removed only once, on the first
            // ItemSecurity that carries SplitObjectTypes.
            bool firstFlag = true;

            ItemSecurityType sec;
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::Permissions");
                    if (node != null)
                    {
                        if (node.HasChildNodes)
                        {
                            // ItemSecurity elements are selected by their ObjectType attribute,
                            // across every document of every active module.
                            XmlNodeList subNodeList = node.SelectNodes("ItemSecurity[@ObjectType=" + (int)objectType + "]");
                            foreach(XmlNode subPerm in subNodeList)
                            {
                                if (subPerm.Attributes["SplitObjectTypes"] != null)
                                {
                                    if (firstFlag)
                                    {
                                        //Standardgruppe löschen
                                        firstFlag = false;
                                        //Standardidentifier erstmal weg damit die nicht doppelt reinkommen;
                                        hlpObjPages.RemoveAt(0);
                                        // Four removals at index 0 drop exactly the four standard
                                        // entries. Other entries are only ever appended, so the
                                        // standard block is still at indices 0 to 3 even if normal
                                        // entries were added first.
                                        hlpObjPages.RemoveAt(0);
                                        hlpObjPages.RemoveAt(0);
                                        hlpObjPages.RemoveAt(0);
                                    }

                                    //Standard Security für die einzelnen Kinder erstellen
                                    NodeObjectType parent = (NodeObjectType)m_ObjectTypes[(int)objectType];
                                    // The parent comes from m_ObjectTypes, so GetNodeObjectTypes
                                    // must have registered this type first. With children, each
                                    // child gets its own standard group, with group order -2, -3
                                    // and so on; without children, one split group is made for the
                                    // parent itself under the current group order.
                                    if (parent.AllChilds != null && parent.AllChilds.Count > 0)
                                    {
                                        //Security-Zweige sollen für eigene ObjektTypen vorhanden sein
                                        foreach (ChildNodeObjectType nodeType in parent.AllChilds)
                                        {
                                            //Absteigender Index für eigene GroupeOrderNums bei den Kindern
                                            groupOrderNum--;
                                            AddStandardSecurityIdents(hlpObjPages, objectType, ((int)nodeType.ChildObjectType).ToString(), groupOrderNum);
                                        }
                                    }
                                    else
                                    {
                                        //Security-Zweige sollen nicht für eigene ObjektTypen vorhanden sein -> ObjectType=ParentType
                                        AddStandardSecurityIdents(hlpObjPages, objectType, ((int)objectType).ToString(), groupOrderNum);
                                    }
                                }
                                else
                                {
                                    // Other ItemSecurity elements become module-specific entries
                                    // built from their Ident, OrderNum and GroupOrderNum
                                    // attributes. All three must be present, and the two numbers
                                    // must parse as integers.
                                    sec = new ItemSecurityType();
                                    sec.ObjectType = objectType;
                                    sec.SecurityIdent = subPerm.Attributes["Ident"].Value;
                                    sec.OrderNum = System.Convert.ToInt32(subPerm.Attributes["OrderNum"].Value);
                                    sec.GroupOrderNum = System.Convert.ToInt32(subPerm.Attributes["GroupOrderNum"].Value);
                                    //Prüfen, ob der Security-Bezeichner schon vorhanden ist
                                    if (!hlpObjPages.Contains(sec))
                                    {
                                        // Resource text and group name are resolved only for
                                        // entries not already present by ItemSecurityType
                                        // equality. Each keeps the raw attribute text when no
                                        // string is found.
                                        string hresString = null;
                                        string resText = subPerm.Attributes["ResText"].Value;
                                        if (instComp.ResourceManager != null)
                                            hresString = instComp.ResourceManager.GetString(resText);
                                        
                                        if (hresString != null)
                                            resText = hresString;
                                        sec.ResourceText = resText;

                                        hresString = null;
                                        resText = subPerm.Attributes["Group"].Value;
                                        if (instComp.ResourceManager != null)
                                            hresString = instComp.ResourceManager.GetString(resText);

                                        if (hresString != null)
                                            resText = hresString;
                                        sec.GroupText = resText;

                                        hlpObjPages.Add(sec);
                                    }
                                }
                            }
                            
                        }
                    }
                }
            }
            object[] returnObj = { hlpObjPages };
            // Stored under the int object type. Hashtable.Add needs the key to be absent, which
            // GetObjectTypeSecurity ensures by checking the cache first.
            m_ItemSecurity.Add((int)objectType, returnObj);
            return returnObj;
        }

        /// <summary>
        /// Returns an ArrayList for the GlobalSecurityTypes
        /// </summary>
        /// <returns>ArrayList mit Securityrights</returns>
        public static ArrayList GetGlobalSecurityTypes()
        {
            // Returns a copy of m_GlobalSecurity when that field is set. Otherwise the list is
            // built from every GlobalSecurity element in the active modules' Permissions sections.
            if (m_GlobalSecurity != null)
            {
                return (ArrayList)m_GlobalSecurity.Clone();
            }
            ArrayList hlpObjPages = new ArrayList();
            ItemSecurityType sec;
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::Permissions");
                    if (node != null)
                    {
                        if (node.HasChildNodes)
                        {
                            XmlNodeList subNodeList = node.SelectNodes("GlobalSecurity");
                            foreach (XmlNode subPerm in subNodeList)
                            {
                                sec = new ItemSecurityType();
                                // Global entries are not tied to an object type, so they carry
                                // ObjectTypes.EmptyChars.
                                sec.ObjectType = ObjectTypes.EmptyChars;
                                sec.SecurityIdent = subPerm.Attributes["Ident"].Value;
                                sec.OrderNum = System.Convert.ToInt32(subPerm.Attributes["OrderNum"].Value);

                                // DependentIdentOn and DependentIdentOff are optional lists
                                // separated by semicolons. Empty segments are dropped, so "a;;b"
                                // gives two idents, and a missing attribute leaves the list null.
                                string dependentIdTrue = subPerm.Attributes["DependentIdentOn"] == null ? string.Empty : subPerm.Attributes["DependentIdentOn"].Value;
                                if (!string.IsNullOrEmpty(dependentIdTrue))
                                {
                                    foreach (string dependentIdent in dependentIdTrue.Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries))
                                    {
                                        if (sec.DependentIdentOn == null)
                                        {
                                            sec.DependentIdentOn = new List<string>();
                                        }
                                        sec.DependentIdentOn.Add(dependentIdent);
                                    }
                                }
                                string dependentIdFalse = subPerm.Attributes["DependentIdentOff"] == null ? string.Empty : subPerm.Attributes["DependentIdentOff"].Value;
                                if (!string.IsNullOrEmpty(dependentIdFalse))
                                {
                                    foreach (string dependentIdent in dependentIdFalse.Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries))
                                    {
                                        if (sec.DependentIdentOff == null)
                                        {
                                            sec.DependentIdentOff = new List<string>();
                                        }
                                        sec.DependentIdentOff.Add(dependentIdent);
                                    }
                                }

                                //Prüfen, ob der Security-Bezeichner schon vorhanden ist
                                if (!hlpObjPages.Contains(sec))
                                {
                                    // Resources are looked up only for entries not yet in the
                                    // list, each keeping the raw attribute text when no string is
                                    // found.
                                    string hresString = null;
                                    string resText = subPerm.Attributes["ResText"].Value;
                                    if (instComp.ResourceManager != null)
                                        hresString = instComp.ResourceManager.GetString(resText);

                                    if (hresString != null)
                                        resText = hresString;
                                    sec.ResourceText = resText;

                                    hresString = null;
                                    resText = subPerm.Attributes["Group"].Value;
                                    if (instComp.ResourceManager != null)
                                        hresString = instComp.ResourceManager.GetString(resText);

                                    if (hresString != null)
                                        resText = hresString;
                                    sec.GroupText = resText;

                                    hlpObjPages.Add(sec);
                                }
                            }
                        }
                    }
                }
            }
            // The built list itself is returned, not a copy.
            return hlpObjPages;
        }

        /// <summary>
        /// Returns an object[] with the TabPages for the given ObjectType
        /// </summary>
        /// <param name="objectType">ObjectType</param>
        /// <returns>TabPages</returns>
        private static object[] GetTabPages(ObjectTypes objectType)
        {
            ArrayList hlpObjPages = new ArrayList();
            TabPageType obj;
            // Collects the tab pages declared for this object type in every active module, then
            // deduplicates, sorts and stores them in m_TabPages.
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::TabPages");
                    if (node != null)
                    {

                        if (node.HasChildNodes)
                        {
                            XmlNodeList subNodeList = node.SelectNodes("TabPage[@ObjectType=" + (int)objectType + "]");
                            foreach (XmlNode subTP in subNodeList)
                            {
                                obj = new TabPageType(objectType);
                                // All fields are read before the Contains check, so TabPageType
                                // equality can compare them. Title, Description and image are
                                // loaded only for new entries.
                                obj.Id = (TabPageTypes)subTP.GetInt32FromXmlChild("Id");
                                obj.AssemblyName = subTP.GetStringFromXmlChild("AssemblyName");
                                obj.ControlFullName = subTP.GetStringFromXmlChild("ControlFullName");
                                obj.ImagePath = subTP.GetStringFromXmlChild("ImagePath");
                                obj.ImageDll = subTP.GetStringFromXmlChild("ImageDll");
                                obj.OrderNum = subTP.GetInt32FromXmlChild("OrderNum");
                                obj.IsDynamic = subTP.GetBoolFromXmlChild("IsDynamic");
                                obj.GroupId = subTP.GetInt32FromXmlChild("GroupId");
                                obj.AssignedGroupId = subTP.GetInt32FromXmlChild("AssignedGroupId");

                                obj.DynamicParents = new ArrayList();
                                // DynamicParents accepts '|', ',' or ';' as separators, so "4,9"
                                // and "4|9" both give two TabPageTypes. An empty segment such as
                                // in "4,,9" makes Convert.ToInt32 throw.
                                string dynamicParentStr = subTP.GetStringFromXmlChild("DynamicParents");
                                if (dynamicParentStr != "")
                                {
                                    string[] arr = dynamicParentStr.Split(new char[] { '|', ',', ';' });
                                    foreach (string type in arr)
                                    {
                                        obj.DynamicParents.Add((TabPageTypes)System.Convert.ToInt32(type));
                                    }
                                }

                                obj.DependentExtendedTypes = new ArrayList();
                                // DependentExtendedTypes uses the same separators and parsing as
                                // DynamicParents.
                                string extendedTypesStr = subTP.GetStringFromXmlChild("DependentExtendedTypes");
                                if (extendedTypesStr != "")
                                {
                                    string[] arr = extendedTypesStr.Split(new char[] { '|', ',', ';' });
                                    foreach (string type in arr)
                                    {
                                        obj.DependentExtendedTypes.Add((TabPageExtendedTypes)System.Convert.ToInt32(type));
                                    }
                                }

                                obj.ShowAlwaysOnDependency = subTP.GetBoolFromXmlChild("ShowAlwaysOnDependency");
                                obj.IsHidden = subTP.GetBoolFromXmlChild("IsHidden");
                                obj.ExtendedType = (TabPageExtendedTypes)subTP.GetInt32FromXmlChild("ExtendedType");
                                obj.ExtraTag = subTP.GetStringFromXmlChild("ExtraTag");

                                if (!hlpObjPages.Contains(obj))
                                {
                                    string hresString = null;
                                    // The title falls back to its raw resource key when no string
                                    // is found.
                                    string resTitle = subTP.GetStringFromXmlChild("Title");
                                    if (instComp.ResourceManager != null)
                                        hresString = instComp.ResourceManager.GetString(resTitle);                                    
                                    if (hresString != null)
                                        resTitle = hresString;
                                    obj.Title = resTitle;

                                    // Unlike Title, Description becomes an empty string when the
                                    // key has no resource or the module has no ResourceManager.
                                    string resDescription = null;
                                    if (instComp.ResourceManager != null)
                                        resDescription = instComp.ResourceManager.GetString(subTP.GetStringFromXmlChild("Description"));
                                    if (string.IsNullOrEmpty(resDescription))
                                    {
                                        resDescription = string.Empty;
                                    }
                                    obj.Description = resDescription;

                                    // The image is loaded only for tab pages that are kept in the
                                    // list.
                                    AddImageToTabPage(obj, instComp);
                                    hlpObjPages.Add(obj);
                                }
                            }
                        }                        
                    }
                }
            }
            // Sorted with TabPageType's comparison before caching, so every copy handed out has
            // the same order.
            hlpObjPages.Sort();
            object[] returnObj = { hlpObjPages };
            // Hashtable.Add requires the key to be absent; GetObjectTypeTabPages calls this only
            // on a cache miss.
            m_TabPages.Add((int)objectType, returnObj);
            return returnObj;
        }

        /// <summary>
        /// add a image to specified tab page image
        /// </summary>
        /// <param name="tabPage">tabpage to add image to</param>
        /// <param name="mod">containing module</param>
        private static void AddImageToTabPage(TabPageType tabPage, IModuleComplete mod)
        {
            Image image = null;
            // Without an ImagePath no image is loaded and Image stays as it was.
            if (string.IsNullOrEmpty(tabPage.ImagePath))
            {
                return;
            }

            // get image
            Assembly iAssem = null;
            // Both DLL choices are combined with CurrentExecutionPath. Path.Combine returns the
            // second part unchanged when it is already a rooted path.
            if (string.IsNullOrEmpty(tabPage.ImageDll))
            {                
                iAssem = Assembly.LoadFrom(Path.Combine(CurrentExecutionPath, mod.ModuleData.LicenseModule.DllName));
            }
            else
            {
                iAssem = Assembly.LoadFrom(Path.Combine(CurrentExecutionPath, tabPage.ImageDll));
            }

            // .ico resources give a 16x16 bitmap, and a missing .ico resource leaves Image unset.
            // Other formats are decoded at their stored size.
            if (tabPage.ImagePath.EndsWith(".ico"))
            {
                Stream iStr = iAssem.GetManifestResourceStream(tabPage.ImagePath);
                if (iStr != null)
                {                    
                    Icon recIcon = new Icon(iStr, 16, 16);
                    iStr.Close();
                    image = recIcon.ToBitmap();
                }
            }
            else
            {
                image = Image.FromStream(iAssem.GetManifestResourceStream(tabPage.ImagePath));
            }

            if (image != null)
            {
                tabPage.Image = image;
            }
        }

        /// <summary>
        /// Returns an ArrayList for the TabPagetypes that are dynamic
        /// </summary>
        /// <returns>ArrayList mit Objecttypen pro Topic</returns>
        public static ArrayList GetDynamicModulTabPages(ModuleTypes modType)
        {
            // Not cached: each call scans the given module's documents again and returns a new
            // sorted list of its dynamic tab pages. They are tied to no object type (EmptyChars)
            // and only id, assembly, control, image path, order and the dynamic flag are set.
            ArrayList hlpArrayList = new ArrayList();
            TabPageType tabPageType;
            foreach (IModuleComplete instComp in m_Modules)
            {
                // Several active modules that share modType, such as custom modules, all
                // contribute, and no deduplication is done.
                if (instComp.ModuleData.ModuleEnum == modType)
                {
                    foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                    {
                        XmlNode node = docData.SelectSingleNode("descendant::TabPages");
                        if (node != null)
                        {
                            if (node.HasChildNodes)
                            {
                                XmlNodeList subNodeList = node.SelectNodes("TabPage");
                                foreach (XmlNode subTP in subNodeList)
                                {
                                    bool dynamic = subTP.GetBoolFromXmlChild("IsDynamic");
                                    if (dynamic)
                                    {
                                        tabPageType = new TabPageType(ObjectTypes.EmptyChars);
                                        tabPageType.Id = (TabPageTypes)subTP.GetInt32FromXmlChild("Id");
                                        tabPageType.AssemblyName = subTP.GetStringFromXmlChild("AssemblyName");
                                        tabPageType.ControlFullName = subTP.GetStringFromXmlChild("ControlFullName");
                                        tabPageType.ImagePath = subTP.GetStringFromXmlChild("ImagePath");
                                        tabPageType.OrderNum = subTP.GetInt32FromXmlChild("OrderNum");
                                        tabPageType.IsDynamic = subTP.GetBoolFromXmlChild("IsDynamic");
                                        hlpArrayList.Add(tabPageType);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            hlpArrayList.Sort();
            return hlpArrayList;
        }

        /// <summary>
        /// returns if a dataitem has a certain tabpage linked to it
        /// </summary>
        /// <param name="dataItemId">dataitem id to check</param>
        /// <param name="tabPageType">tpType to search for</param>
        /// <returns></returns>
        public static bool ExistTabPageForDataItem(int dataItemId, TabPageTypes tabPageType)
        {
            // Loads the data item, takes the tab pages defined for its object type, keeps those
            // SelectDataItemTabPages returns for this item, and then looks for the requested id.
            TreeNodeItem tni = DataItemsDb.GetDataItemById(dataItemId);
            ArrayList attribArr = GetObjectTypeTabPages(tni.ObjectType);
            attribArr = prileno.vCCCommonLib.Database.DataItemsDb.SelectDataItemTabPages(attribArr, tni.Id);
            foreach (TabPageType item in attribArr)
            {
                if (item.Id == tabPageType)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Return an image which is for a specific objectType->tabpage
        /// </summary>
        /// <param name="tabPage"></param>
        /// <returns></returns>
        public static Image GetImageForObjectTypeTabPage(TabPageTypes tabPage)
        {
            // Only cached tab page lists are searched, so the result is null until
            // GetObjectTypeTabPages has run for an object type that declares the page. With
            // several matches, the Hashtable's order decides which one is returned.
            foreach (object[] val in m_TabPages.Values)
            {
                ArrayList al = (ArrayList)(val[0]);
                foreach (TabPageType tabType in al)
                {
                    if (tabType.Id == tabPage)
                    {
                        return tabType.Image;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// returns the security function object for the given enum
        /// </summary>
        /// <param name="secEnum">the securityfunctiontype as string</param>
        /// <returns>ready security function</returns>
        public static SecurityFunction GetSecurityFunction(string secEnum)
        {
            // Compares SecFunctionUniqueId exactly with the given string, such as
            // SecurityFunctionTypes.SecurityAdmin.ToString(), searching a copy of the cached list.
            foreach (SecurityFunction item in GetSecurityFunctions())
            {
                if (item.SecFunctionUniqueId == secEnum)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// Rueckgabe der neuen MenueListe
        /// </summary>
        /// <returns>ArrayList mit neuen Menüpunkten</returns>
        public static ArrayList GetPreferencesTabPages()
        {
            try
            {
                // Later calls get a shallow copy of the cached list.
                if (m_PreferencesList != null)
                {
                    return (ArrayList)m_PreferencesList.Clone();
                }
                PreferencesTabPage item;
                ArrayList hlpObjPages = new ArrayList();
                foreach (IModuleComplete instComp in m_Modules)
                {
                    foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                    {
                        XmlNode node = docData.SelectSingleNode("descendant::PreferencesTabPages");
                        if (node != null)
                        {

                            if (node.HasChildNodes)
                            {
                                XmlNodeList subNodeList = node.SelectNodes("PreferencesTabPage");
                                foreach (XmlNode subTP in subNodeList)
                                {
                                    item = new PreferencesTabPage();
                                    item.FromModule = instComp.ModuleData.ModuleEnum;
                                    try
                                    {
                                        // PageType is parsed ignoring case; an unknown or empty
                                        // value falls back to User.
                                        item.PageType = (PreferencesPageTypes)Enum.Parse(typeof(PreferencesPageTypes),
                                            subTP.GetStringFromXmlChild("PageType"), true);
                                    }
                                    catch (Exception)
                                    {
                                        // default setting for enums
                                        item.PageType = PreferencesPageTypes.User; 
                                    }
                                    item.OrderNum = subTP.GetInt32FromXmlChild("OrderNum");
                                    item.AssemblyName = subTP.GetStringFromXmlChild("AssemblyName");
                                    item.ControlFullName = subTP.GetStringFromXmlChild("ControlFullName");
                                    item.IconPath = subTP.GetStringFromXmlChild("IconPath");
                                    item.OnlySysAdmin = subTP.GetBoolFromXmlChild("OnlySysAdmin");

                                    // Entries are deduplicated by PreferencesTabPage equality,
                                    // then sorted before caching.
                                    if (!hlpObjPages.Contains(item))
                                    {
                                        hlpObjPages.Add(item);
                                    }
                                }
                            }
                        }
                    }
                }
                hlpObjPages.Sort();
                m_PreferencesList = hlpObjPages;
                return (ArrayList)hlpObjPages.Clone();
            }
            catch (Exception e)
            {
                // Any failure is logged and null is returned. The cache stays unset, so the next
                // call builds the list again.
                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(
                    prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error, e,
                    prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                    GetResources.ResError("Dialog.Error.Title"),
                    GetResources.ResError("ModuleAccessor.GetPreferencesTabPages.Error"));
                return null;
            }
        }

        /// <summary>
        /// get all available security functions from modules
        /// </summary>
        /// <returns>arraylist with list of security functions</returns>
        public static ArrayList GetSecurityFunctions()
        {
            try
            {
                // Later calls get a shallow copy of the cached list.
                if (m_SecurityFunctions != null)
                {
                    return (ArrayList)m_SecurityFunctions.Clone();
                }
                ArrayList secFuncArr = new ArrayList();
                SecurityFunction secFunc;
                foreach (IModuleComplete instComp in m_Modules)
                {
                    foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                    {
                        XmlNode node = docData.SelectSingleNode("descendant::SecurityFunctions");
                        if (node != null)
                        {

                            if (node.HasChildNodes)
                            {
                                XmlNodeList subNodeList = node.SelectNodes("SecurityFunction");
                                foreach (XmlNode subSF in subNodeList)
                                {
                                    string hresString = null;
                                    // Display text and category name are resource keys that keep
                                    // their raw value when no string is found. FunctionType
                                    // becomes the id that GetSecurityFunction matches.
                                    string resText = subSF.Attributes["ResDisplayText"].Value;
                                    if (instComp.ResourceManager != null)
                                        hresString = instComp.ResourceManager.GetString(resText);
                                    if (hresString != null)
                                        resText = hresString;
                                    
                                    secFunc = new SecurityFunction(subSF.Attributes["FunctionType"].Value, resText);

                                    hresString = null;
                                    string categoryName = subSF.Attributes["ResCategoryName"].Value;
                                    if (instComp.ResourceManager != null)
                                        hresString = instComp.ResourceManager.GetString(categoryName);
                                    if (hresString != null)
                                        categoryName = hresString;
                                    secFunc.CategoryName = categoryName;

                                    // Sub-functions are optional. Their texts are looked up
                                    // through the module's ResourceManager without a fallback to
                                    // the raw key.
                                    XmlNode subNode = subSF.SelectSingleNode("SecuritySubFunctions");
                                    if (subNode != null)
                                    {
                                        if (subNode.HasChildNodes)
                                        {
                                            XmlNodeList subNodeList2 = subNode.SelectNodes("SecuritySubFunction");
                                            ArrayList childFunctions = new ArrayList();
                                            foreach (XmlNode subNode2 in subNodeList2)
                                            {
                                                childFunctions.Add(new SecurityFunction(subNode2.Attributes["FunctionType"].Value,
                                                    instComp.ResourceManager.GetString(subNode2.Attributes["ResDisplayText"].Value)));
                                            }
                                            secFunc.ChildFunctions = childFunctions;
                                        }
                                    }
                                    // Functions are deduplicated across modules by
                                    // SecurityFunction equality.
                                    if (!secFuncArr.Contains(secFunc))
                                    {
                                        secFuncArr.Add(secFunc);
                                    }
                                }
                            }
                        }
                    }
                }
                m_SecurityFunctions = secFuncArr;
                return (ArrayList)secFuncArr.Clone();
            }
            catch (Exception e)
            {
                // Errors are logged and null is returned. Callers that iterate the result, such as
                // GetSecurityFunction, depend on the build succeeding.
                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(
                    prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error, e,
                    prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                    "ModuleAccessor",
                    "Error to enumerate Securityfunctions");
                return null;
            }
        }

        /// <summary>
        /// second method to get menu item from node
        /// </summary>
        /// <param name="arr">target list</param>
        /// <param name="mod">module from xml</param>
        /// <param name="node">node to use</param>
        /// <param name="forTopic">target topic</param>
        private static void GetAdministratioMenuItemFromNode(System.Collections.ArrayList arr, IModuleComplete mod, XmlNode node, int forTopic)
        {
            // Builds one menu item from an XML node and appends it unless an equal item is already
            // in arr.
            AdministrationMenuItem item = new AdministrationMenuItem();

            // resource handling
            string resString = null;
            string resParentString = null;
            string resTooltipString = null;
            string menuText = node.GetStringFromXmlChild("MenuText");
            string parentMenuText = node.GetStringFromXmlChild("ParentMenuText");
            string tooltipText = node.GetStringFromXmlChild("TooltipText");
            // Menu, parent and tooltip texts are resource keys, and each keeps its raw value when
            // no string is found. An empty ParentMenuText is not looked up and stays empty.
            if (mod.ResourceManager != null)
            {
                resString = mod.ResourceManager.GetString(menuText);
                if (!string.IsNullOrEmpty(parentMenuText))
                {
                    resParentString = mod.ResourceManager.GetString(parentMenuText);
                    if (resParentString != null)
                        parentMenuText = resParentString;
                }
                resTooltipString = mod.ResourceManager.GetString(tooltipText);
                if (resTooltipString != null)
                    tooltipText = resTooltipString;
            }
            
            if (resString != null)
                menuText = resString;

            //item zusammenbauen
            item.ShowForTopicType = forTopic;
            // ShowForTopicType records the topic the item was collected for, or -1 for items shown
            // on all topics.
            item.FromModule = mod.ModuleData.ModuleEnum;
            item.OrderNum = node.GetInt32FromXmlChild("OrderNum");
            item.AssemblyName = node.GetStringFromXmlChild("AssemblyName");
            item.ClassFullName = node.GetStringFromXmlChild("ClassFullName");
            item.StartFunction = node.GetStringFromXmlChild("StartFunction");
            item.IconPath = node.GetStringFromXmlChild("IconPath");
            item.ShowInToolbar = node.GetInt32FromXmlChild("ShowInToolbar");
            item.ToolbarPosition = node.GetInt32FromXmlChild("ToolbarPosition");
            // ButtonType is parsed ignoring case, and only when it is given; otherwise the item
            // keeps its default.
            if (!string.IsNullOrEmpty(node.GetStringFromXmlChild("ButtonType")))
            {
                item.ButtonType = (ToolbarButtonType)Enum.Parse(typeof(ToolbarButtonType), node.GetStringFromXmlChild("ButtonType"), true);
            }
            item.TooltipText = tooltipText;
            item.SaveSetting = node.GetStringFromXmlChild("SaveSetting");
            item.SaveSettingDefault = node.GetStringFromXmlChild("SaveSettingDefault");
            item.Shortcut = node.GetStringFromXmlChild("Shortcut");
            item.BeginGroup = node.GetBoolFromXmlChild("BeginGroup");
            item.DisableOffline = node.GetBoolFromXmlChild("DisableOffline");
            item.ShowAlways = node.GetBoolFromXmlChild("ShowAlways");
            item.MenuText = menuText;
            item.ParentMenuItemText = parentMenuText;

            Icon recIcon = null;
            // Equality is checked before the icon is loaded, so a duplicate costs no DLL access.
            if (!arr.Contains(item))
            {
                //Icon holen, wenn vorhanden
                if (!item.IconPath.Trim().Equals(string.Empty))
                {
                    // The icon comes from the declaring module's DLL. A missing resource leaves
                    // Icon null, as does an empty IconPath.
                    Assembly iAssem = Assembly.LoadFrom(mod.ModuleData.LicenseModule.DllName);
                    Stream iStr = iAssem.GetManifestResourceStream(item.IconPath);
                    if (iStr != null)
                    {
                        recIcon = new Icon(iStr);
                    }
                }
                item.Icon = recIcon;
                arr.Add(item);
            }            
        }

        /// <summary>
        /// Returns a List of AdministrationMenuItems
        /// </summary>
        /// <returns>ArrayList from AdministrationMenuItems</returns>
        public static ArrayList GetAdministrationMenuItems(TopicTypes topicType)
        {
            // Cache keyed by the boxed TopicTypes value; a hit returns a shallow copy.
            ArrayList returnObj = (ArrayList)m_AdminMenueList[topicType];            
            if (returnObj != null)
            {
                return (ArrayList)returnObj.Clone();
            }
            ArrayList list = new ArrayList();
            
            foreach (IModuleComplete instComp in m_Modules)
            {
                foreach (XmlDataDocument docData in instComp.ModuleData.ModuleStructData)
                {
                    XmlNode node = docData.SelectSingleNode("descendant::AdministrationMenuItems");
                    if (node != null)
                    {
                        if (node.HasChildNodes)
                        {
                            // Items for this topic are collected first, then the items marked
                            // TopicType -1 that apply to every topic. The sort afterwards decides
                            // the final order.
                            XmlNodeList subNodeList = node.SelectNodes("AdministrationMenuItem[@TopicType=" + (int)topicType + "]");
                            foreach (XmlNode subnode in subNodeList)
                            {
                                GetAdministratioMenuItemFromNode(list, instComp, subnode, (int)topicType);
                            }
                            subNodeList = node.SelectNodes("AdministrationMenuItem[@TopicType=-1]");
                            foreach (XmlNode subnode in subNodeList)
                            {
                                GetAdministratioMenuItemFromNode(list, instComp, subnode, -1);
                            }
                        }
                    }
                }
            }
            list.Sort();
            // The list is cached only after a complete build.
            m_AdminMenueList.Add(topicType, list);
            return (ArrayList)list.Clone();
        }

        /// <summary>
        /// Sollte gecalled werden, wenn die Daten noch nicht im Cache liegen sollen
        /// </summary>
        public static void ClearCache()
        {
            // Resets the topic, object type, role, tab page, preference, admin menu and security
            // function caches, so the next calls rebuild them from the loaded modules.
            // m_ObjectTypes is reset together with m_TopicObjects because image lookups read both.
            m_Topics = null;
            m_TopicObjects = new Hashtable();
            m_ObjectTypes = new Hashtable();
            m_Roles = null;
            m_TabPages = new Hashtable();
            m_PreferencesList = null;
            m_AdminMenueList = new Hashtable();
            m_SecurityFunctions = null;
        }

        /// <summary>
        /// method to determine if given module has an admin menu entry
        /// for all topics
        /// </summary>
        /// <param name="type">module to verify</param>
        /// <returns></returns>
        public static bool HasAdminMenuEntry(ModuleTypes type)
        {
            // Walks every topic from GetTopics and each topic's admin menu list, which includes
            // items shown on all topics. If topics are not cached yet, the new TopicCollection
            // passed here becomes the cached image collection.
            foreach (Topic topicRec in ModuleAccessor.GetTopics(new TopicCollection()))
            {
                System.Collections.ArrayList adminList = ModuleAccessor.GetAdministrationMenuItems(topicRec.TopicType);
                foreach (AdministrationMenuItem item in adminList)
                {
                    // Returns at the first item from the given module.
                    if (item.FromModule == type)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// call all loaded modules that have interface IModuleLicenseChange and notify them that the license has changed
        /// </summary>
        /// <param name="oldLicense">License before change... if a module needs to see which changes take place</param>
        /// <returns>bool true if all modules could process the new license</returns>
        public static bool NotifyModulesNewLicense(prileno.CommonLib.License.LicenseClass oldLicense)
        {
            bool ret = true;
            
            // Read and check valid license in database - if not valid do not load modules
            try
            {
                // The stored license must parse; if reading it throws, false is returned before
                // any module is notified.
                prileno.CommonLib.License.LicenseClass licenseClass = 
                    prileno.CommonLib.License.LicenseHandler.readLicense(
                        prileno.vCCCommonLib.Factory.Preferences.GetPreferences.GetValueAsString(
                        prileno.vCCCommonLib.Factory.Preferences.PreferencesTypes.CoreLicense));
            }
            catch (System.Exception)
            {
                return false;
            }
            
            // Every active module that implements IModuleLicenseChange is notified, even after an
            // earlier one refused or threw. Any refusal or exception makes the result false.
            foreach (prileno.vCCCommonLib.Factory.IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleLicenseChange).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    try
                    {
                        if (!((IModuleLicenseChange)item.ModuleData.ModuleOriginal).LicenseChanged())
                        {
                            ret = false;
                        }
                    }
                    catch (Exception ex)
                    {
                        prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error, ex,
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                            "Error while notify module for new license",
                            "Module: " + item.ModuleName);
                        ret = false;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// method to notify all loaded modules that implement
        /// </summary>
        /// <param name="type">new topic</param>
        /// <returns></returns>
        public static bool NotifyModulesTopicSelect(prileno.vCCCommonLib.Factory.Topic topic)
        {
            // Only modules whose ModuleEnum equals the topic's owning module are asked. The first
            // refusal returns false, and modules without IModuleTopicSelect never block the
            // change.
            foreach (prileno.vCCCommonLib.Factory.IModuleComplete item in m_Modules)
            {
                if (topic.FromModule == item.ModuleData.ModuleEnum)
                {
                    if (typeof(IModuleTopicSelect).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        if (!((IModuleTopicSelect)item.ModuleData.ModuleOriginal).CanChangeToTopic(topic.TopicType))
                        {
                            return false;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// notify all loaded modules that implement IModuleResetUserSettings to reset their current settings
        /// </summary>
        public static void NotifyModulesUserSettingsReset()
        {
            // Every active module with IModuleResetUserSettings resets its settings. An exception
            // from one of them stops the loop and reaches the caller.
            foreach (prileno.vCCCommonLib.Factory.IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleResetUserSettings).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    ((IModuleResetUserSettings)item.ModuleData.ModuleOriginal).ResetUserSettings();
                }
            }
        }

        /// <summary>
        /// flag for limitation of cpu checking for console factors
        /// </summary>
        public static bool CPULimitReached
        {
            get
            {
                return m_CPULimitReached;
            }
            set
            {
                m_CPULimitReached = value;
            }
        }
        
        /// <summary>
        /// call initialize module and exit for all modules
        /// </summary>
        public static void InitializeModules()
        {
            //Init Module
            List<IModuleComplete> posRemovals = null;
            // Modules whose InitializeModule returns false are collected and removed after the
            // loop, because removing items from m_Modules while iterating it would invalidate the
            // enumerator. They stay in m_AllModules, so IsModuleLoaded still reports them.
            foreach (prileno.vCCCommonLib.Factory.IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleInit).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    if (!((IModuleInit)item.ModuleData.ModuleOriginal).InitializeModule())
                    {
                        if (posRemovals == null)
                        {
                            posRemovals = new List<IModuleComplete>();
                        }
                        posRemovals.Add(item);
                    }
                }
            }
            if (posRemovals != null)
            {
                foreach (IModuleComplete willRemove in posRemovals)
                {
                    m_Modules.Remove(willRemove);
                }
            }
        }

        /// <summary>
        /// Exit modules which implement exit
        /// </summary>
        public static bool ExitModules()
        {
            //Do Exit Module
            foreach (prileno.vCCCommonLib.Factory.IModuleComplete item in m_Modules)
            {
                // Stops at the first module that returns false; later modules are not asked to
                // exit, and the caller gets false.
                if (typeof(IModuleExit).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    if (!((IModuleExit)item.ModuleData.ModuleOriginal).ExitModule())
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Check whether the license has a valid version
        /// </summary>
        /// <param name="versionToCheck">version string to check</param>
        /// <returns>valid version or not</returns>
        public static bool CheckLicenseVersion(string versionToCheck)
        {
            // enables different license versions to still work
            if (DoNotCheckLicenseVersion)
            {
                // With checking turned off every version passes, including versions not in
                // VCCVERSIONS.
                return true;
            }
            else
            {
                // Exact string match: "7.0" passes, while "7" or "7.0.1" does not.
                foreach (string version in VCCVERSIONS)
                {
                    if (versionToCheck.Equals(version))
                    {
                        return true;
                    }                       
                }

                return false;
            }
        }

        /// <summary>
        /// Verify license and determine if license is expired with specific configtable date
        /// </summary>
        /// <param name="bomb">bomb information</param>
        /// <param name="currDate">current date</param>
        /// <param name="license">license structure</param>
        /// <param name="configTableDate">config table date</param>
        /// <returns></returns>
        public static bool CheckForExpiredLicense(TimeBomb bomb, System.DateTime currDate, LicenseClass license, DateTime configTableDate)
        {
            DateTime timebomblogondate = (DateTime)bomb.LastLogonDate;
            // The license counts as expired if any of these holds: the last logon is later than
            // currDate; the bomb's install date differs from configTableDate; more whole days than
            // ExpireDays have passed since install; or an ExpireDate other than DateTime.MaxValue
            // has passed. For example, 31 days after install with ExpireDays 30 gives 31 > 30,
            // which is expired; after 30 days it is not.
            if ((timebomblogondate.Ticks > currDate.Ticks) ||
                (bomb.InstallDate.Ticks != configTableDate.Ticks) ||
                (currDate.Subtract(bomb.InstallDate).Days > license.ExpireDays) ||
                (license.ExpireDate != System.DateTime.MaxValue && currDate > license.ExpireDate))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Verify license and determine if license is expired
        /// </summary>
        /// <param name="bomb">bomb information</param>
        /// <param name="currDate">current date</param>
        /// <param name="license">license structure</param>
        /// <returns></returns>
        public static bool CheckForExpiredLicense(TimeBomb bomb, System.DateTime currDate, LicenseClass license)
        {
            // In file mode the bomb's own install date is passed as the config date, so the
            // install-date comparison always matches and only the other three conditions apply.
            // Otherwise the date is read from the config table.
            if (GetXmlConfiguration.FileMode)
            {
                return CheckForExpiredLicense(bomb, currDate, license, bomb.InstallDate);
            }
            else
            {
                return CheckForExpiredLicense(bomb, currDate, license, prileno.vCCCommonLib.Database.ConfigDb.GetConfigTableDate());
            }
        }

        /// <summary>
        /// Get dynamic DataItems for childItem
        /// </summary>
        /// <param name="obtypes">ObjectTypes</param>
        /// <param name="nodeType">NodeObjectType</param>
        /// <param name="parentItem">TreeParentItem</param>
        /// <returns></returns>
        public static List<ITreeNodeItem> GetDynamicDataItems(NodeObjectType childNodeObjectType, ITreeNodeItem parentItem)
        {
            // The module that owns the child type is found by ModuleEnum, and the first such
            // module with IModuleDynamicDataItems answers. A matching module without the interface
            // is logged and the search goes on; null when no module answers.
            foreach (IModuleComplete item in m_Modules)
            {
                if (item.ModuleData.ModuleEnum == childNodeObjectType.ModuleType)
                {
                    if (typeof(IModuleDynamicDataItems).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        return ((IModuleDynamicDataItems)item.ModuleData.ModuleOriginal).GetDynamicDataItems(childNodeObjectType.ObjectType, parentItem);                        
                    }
                    else
                    {
                        vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error,
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC, "No interface for dynamic dataitems implemented",
                            "The requested dataitems could not be loaded because there is no interface implementation", true);
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Update existing dynamic DataItem
        /// </summary>
        /// <param name="type">NodeObjectType</param>
        /// <param name="treeNodeItem">TreeNodeItem</param>
        /// <returns></returns>
        public static bool UpdateDynamicDataItem(NodeObjectType nodeObjectType, ITreeNodeItem treeNodeItem)
        {
            // Same lookup as GetDynamicDataItems; returns false when no owning module implements
            // IModuleDynamicDataItems.
            foreach (IModuleComplete item in m_Modules)
            {
                if (item.ModuleData.ModuleEnum == nodeObjectType.ModuleType)
                {
                    if (typeof(IModuleDynamicDataItems).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        return ((IModuleDynamicDataItems)item.ModuleData.ModuleOriginal).UpdateDynamicDataItem(treeNodeItem);
                    }
                    else
                    {
                        vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error,
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC, "No interface for dynamic dataitems implemented",
                            "The requested delete operation was terminated because there is no interface implementation", true);
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Delete existing dynamic DataItem
        /// </summary>
        /// <param name="childNodeObjectType"></param>
        /// <param name="dataItemId"></param>
        /// <param name="externalId"></param>
        /// <returns></returns>
        public static bool DeleteDynamicDataItem(NodeObjectType childNodeObjectType, int dataItemId, string externalId)
        {
            // Same lookup; the owning module deletes the item by object type, data item id and
            // external id, and false is returned when none implements the interface.
            foreach (IModuleComplete item in m_Modules)
            {
                if (item.ModuleData.ModuleEnum == childNodeObjectType.ModuleType)
                {
                    if (typeof(IModuleDynamicDataItems).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        return ((IModuleDynamicDataItems)item.ModuleData.ModuleOriginal).DeleteDynamicDataItem(childNodeObjectType.ObjectType, dataItemId, externalId);
                    }
                    else
                    {
                        vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error,
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC, "No interface for dynamic dataitems implemented",
                            "The requested delete operation was terminated because there is no interface implementation", true);
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// insert dynamic DataItem
        /// </summary>
        /// <param name="type">NodeObjectType</param>
        /// <param name="newItem">TreeNodeItem</param>
        /// <param name="extensionObject">ExtensionObject</param>
        /// <param name="newItemId">Target param for new id</param>
        /// <param name="newExtensionId">Target param for extension id</param>
        /// <returns></returns>
        public static bool InsertDynamicDataItem(NodeObjectType type, ITreeNodeItem newItem,  object extensionObject, 
            ref int newItemId, ref string newExtensionId)
        {
            // newItemId and newExtensionId are passed through by ref for the module to fill. They
            // keep the caller's values when no module handles the call.
            foreach (IModuleComplete item in m_Modules)
            {
                if (item.ModuleData.ModuleEnum == type.ModuleType)
                {
                    if (typeof(IModuleDynamicDataItems).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        return ((IModuleDynamicDataItems)item.ModuleData.ModuleOriginal).InsertDynamicDataItem(newItem, extensionObject, ref newItemId, ref newExtensionId);
                    }
                    else
                    {
                        vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error,
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC, "No interface for dynamic dataitems implemented",
                            "The requested insert operation was terminated because there is no interface implementation", true);
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Get current amount for specified object type if dynamic
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        public static int GetDynamicDataItemAmount(NodeObjectType type)
        {
            // Returns the owning module's count for the object type, or 0 when no owning module
            // implements the interface.
            foreach (IModuleComplete item in m_Modules)
            {
                if (item.ModuleData.ModuleEnum == type.ModuleType)
                {
                    if (typeof(IModuleDynamicDataItems).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        return ((IModuleDynamicDataItems)item.ModuleData.ModuleOriginal).GetObjectTypeAmount(type.ObjectType);
                    }
                    else
                    {
                        vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error,
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC, "No interface for dynamic dataitems implemented",
                            "The requested license validation was terminated because there is no interface implementation", true);
                    }
                }
            }
            return 0;
        }


        /// <summary>
        /// Return all child dataitems of given type
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        public static List<ITreeNodeItem> GetDynamicDataItemsOfType(NodeObjectType type)
        {
            // Needs IModuleDynamicDataItemsExtensions rather than the base interface, and returns
            // an empty list instead of null when no module answers.
            foreach (IModuleComplete item in m_Modules)
            {
                if (item.ModuleData.ModuleEnum == type.ModuleType)
                {
                    if (typeof(IModuleDynamicDataItemsExtensions).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        return ((IModuleDynamicDataItemsExtensions)item.ModuleData.ModuleOriginal).GetAllDataItemsOfType(type.ObjectType);
                    }
                    else
                    {
                        vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error,
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC, "No interface for dynamic dataitems extension implemented",
                            string.Format("Interface for ObjectType '{0}' is missing.", type.ObjectType.ToString()), true);
                    }
                }
            }
            return new List<ITreeNodeItem>();
        }

        /// <summary>
        /// Initializes the given TreeNode with additional method
        /// </summary>
        /// <param name="type">NodeObjectType</param>
        /// <param name="treeNodeItem">TreeNodeItem</param>
        /// <returns></returns>
        public static bool InitializeTreeNodeItem(NodeObjectType type, ITreeNodeItem treeNodeItem)
        {
            // Calls the owning module through IModuleLoadChildsOnSelect; returns false, with a
            // logged error, when that module lacks the interface.
            foreach (IModuleComplete item in m_Modules)
            {
                if (item.ModuleData.ModuleEnum == type.ModuleType)
                {
                    if (typeof(IModuleLoadChildsOnSelect).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        return ((IModuleLoadChildsOnSelect)item.ModuleData.ModuleOriginal).InitializeTreeNodeItem(treeNodeItem);
                    }
                    else
                    {
                        vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error,
                            prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC, "No interface for InitializeTreeNodeItem",
                            "The selected dataitem could not be collapsed because there is no interface implementation", true);
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Deletes the TreeNodeItem with locked childs
        /// </summary>
        /// <param name="nObjType">NodeObjectType</param>
        /// <param name="treeNodeItem">TreeNodeItem</param>
        /// <returns></returns>
        public static bool DeleteTreeNodeItemWithLockChilds(NodeObjectType type, ITreeNodeItem treeNodeItem)
        {
            // Unlike the other lookups, the first owning module without IModuleDeleteTreeNodeItem
            // ends the search with false, and nothing is logged.
            foreach (IModuleComplete item in m_Modules)
            {
                if (item.ModuleData.ModuleEnum == type.ModuleType)
                {
                    if (typeof(IModuleDeleteTreeNodeItem).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                    {
                        return ((IModuleDeleteTreeNodeItem)item.ModuleData.ModuleOriginal).DeleteTreeNodeItemWithLockChilds(treeNodeItem);
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            return false;
        }

 
        /// <summary>
        /// Update module versions by interface implementation
        /// usage server or creation of new database
        /// </summary>
        public static void UpdateModuleVersions(string connectionString)
        {
            // Every active module implementing IModuleInstall is called with an empty access user
            // and the ModuleVersion read from its ModuleInfo; the last argument is false.
            foreach (IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleInstall).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    ((IModuleInstall)item.ModuleData.ModuleOriginal).InstallModule(connectionString, string.Empty, item.ModuleData.ModuleVersion, false);
                }
            }
        }

        /// <summary>
        /// create module version infos in database
        /// NOT a complete Database installation :// structure should already be there
        /// </summary>
        public static void CreateModuleVersions(string connectionString, string accessUser)
        {
            // Same call as UpdateModuleVersions, except that accessUser is passed through.
            foreach (IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleInstall).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    ((IModuleInstall)item.ModuleData.ModuleOriginal).InstallModule(connectionString, accessUser, item.ModuleData.ModuleVersion, false);
                }
            }
        }

        /// <summary>
        /// Initializes topicType for modules which want to do some initialization there
        /// </summary>
        /// <param name="topicType">TopicType</param>
        /// <param name="currentTopic">Current topic</param>
        public static void TopicInitialize(TopicTypes topicType, ITopicTreeView currentTopic)
        {
            // Every implementing module is called in load order, and no result is collected.
            foreach (IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleTopicInitialize).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    ((IModuleTopicInitialize)item.ModuleData.ModuleOriginal).InitializeTopic(topicType, currentTopic);
                }
            }
        }


        /// <summary>
        /// Informs all plugins that user will be changed
        /// </summary>
        /// <param name="userNew">user over standard IPrincipal</param>
        /// <param name="switchToStandalone">switch the current login for this user to "standalone without sso" login</param>
        /// <returns></returns>
        public static bool ChangeLoginUser(string userNew, IPrincipal princ, bool switchToStandalone)
        {
            // Stops at the first module that refuses; modules after it are not told about the
            // change.
            foreach (IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleChangeLoginUser).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    if (!((IModuleChangeLoginUser)item.ModuleData.ModuleOriginal).ChangeUserData(userNew, princ, switchToStandalone))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Load necessary data for pwd change from modules
        /// </summary>
        /// <returns></returns>
        public static bool ChangeLoginPwdBefore()
        {
            // Pairs with ChangeLoginPwdAfter. The first module that fails to load its data aborts
            // with false, and later modules are not asked.
            foreach (prileno.vCCCommonLib.Factory.IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleChangeLoginPwd).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    if (!((IModuleChangeLoginPwd)item.ModuleData.ModuleOriginal).LoadDataBefore())
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Write databinding after message from core
        /// </summary>
        /// <returns></returns>
        public static void ChangeLoginPwdAfter()
        {
            // Every implementing module saves its data; no result is collected, so a failure shows
            // only as an exception.
            foreach (prileno.vCCCommonLib.Factory.IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleChangeLoginPwd).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    ((IModuleChangeLoginPwd)item.ModuleData.ModuleOriginal).SaveDataAfter();
                }
            }
        }

        /// <summary>
        /// Mehtod can be used to notify modules that current topic was leaved
        /// </summary>
        /// <param name="topicType"></param>
        public static bool TopicLeave(TopicTypes topicType)
        {
            // Only the first active module implementing IModuleTopicLeave is asked, and its answer
            // is returned. True when no module implements it.
            foreach (prileno.vCCCommonLib.Factory.IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleTopicLeave).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    return ((IModuleTopicLeave)item.ModuleData.ModuleOriginal).LeaveTopic(topicType);
                }
            }
            return true;
        }

        /// <summary>
        /// Methode to notify Modules that supportes offline method for changing state
        /// </summary>
        /// <param name="offline"></param>
        public static void SwitchOfflineMode(bool offline)
        {
            // Passes the new state to every implementing module in load order.
            foreach (IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleOffline).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    ((IModuleOffline)item.ModuleData.ModuleOriginal).SwitchOfflineMode(offline);
                }
            }
        }

        /// <summary>
        /// Methode to notify Modules that supportes offline method for changing state
        /// </summary>
        public static bool CanSwitchToOfflineMode()
        {
            bool allowed = true;
            // Every implementing module is asked, even after one refuses; a single refusal makes
            // the result false.
            foreach (IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleOffline).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    if (!((IModuleOffline)item.ModuleData.ModuleOriginal).CanSwitchToOfflineMode())
                    {
                        allowed = false;
                    }
                }
            }
            return allowed;
        }

        /// <summary>
        /// Method to notify modules about current refresh
        /// </summary>
        /// <param name="topicType">Type of current topic</param>
        public static void PreRefreshView(TopicTypes topicType)
        {
            // Every implementing module is told about the refresh of the given topic before it
            // happens.
            foreach (IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleRefreshView).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    ((IModuleRefreshView)item.ModuleData.ModuleOriginal).PreRefreshView(topicType);
                }
            }
        }

        /// <summary>
        /// Asks the first active module implementing IModuleDynamicDataItemsDelete for the
        /// sub-items of deleteItem, whichever module owns the item; null when no module implements
        /// it.
        /// </summary>
        public static List<ITreeNodeItem> GetDynamicDataItemChildsWithoutSecurity(TreeNodeItem deleteItem)
        {
            foreach (IModuleComplete item in m_Modules)
            {
                if (typeof(IModuleDynamicDataItemsDelete).IsInstanceOfType(item.ModuleData.ModuleOriginal))
                {
                    return ((IModuleDynamicDataItemsDelete)item.ModuleData.ModuleOriginal).GetSubItemsWithoutSecurity(deleteItem);
                }
            }
            return null;
        }

        #endregion
    }
}
