/*
 * Starts the desktop application. Main first reads a one-shot registry flag, portable-file
 * defaults and command-line arguments into static configuration holders, then sets up tracing,
 * resources and the UI culture, and loads configuration from a settings file, a data source or the
 * start instance. It loops through a database-connection dialog until preferences and modules
 * load, checks the license's time limit and host, and then logs the user in by pass-through, by
 * submitted command-line credentials or through a login dialog. The Desktop form runs only after a
 * successful login. UpgradeConfigFiles copies older configuration files once, and WndProc forwards
 * device-change messages to the topic tree.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;
using System.Resources;
using System.Reflection;
using System.Data;
using Microsoft.Win32;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCAPI.Common;
using prileno.CommonLib.Helper;
using prileno.vCCDesktop.Dialogs;
using prileno.CommonLib.Provider.Database;
using TD.SandDock;
using prileno.vCCCommonLib.Dialogs;
using System.Threading;
using System.Globalization;
using System.IO;
using prileno.CommonLib.License;
using prileno.CommonLib.ExceptionHandler;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCDesktopFrontend.Dialogs;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Database;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.User;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.User;
using prileno.vCCCommonLib.Helper;
using DevComponents.DotNetBar;
using prileno.Win32APICommonLib;
using prileno.vCCDesktopFrontend;
using prileno.vCCAPI;

namespace prileno.vCCDesktop
{
    partial class Desktop
    {
        #region Application startup

        /// <summary>
        /// Single-threaded apartment is required for the Windows Forms dialogs shown from here. The
        /// return value is the process exit code: 0 for a normal exit, a user cancel or a restart;
        /// 1 for a failed silent install, a missing connection or a run failure; and -1 when
        /// switching environments is not allowed.
        /// </summary>
        [STAThread]
        static int Main(string[] args)
        {
            // Registered before anything else, so exceptions thrown anywhere during startup reach
            // the handler, including those outside the try blocks.
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
            TD.SandDock.SandDockManager.ActivateProduct("YOUR_SANDDOCK_LICENSE_KEY");
            // These are declared outside the try so the second phase can read executeApplication.
            // Any exception during setup leaves it false, which skips Application.Run.
            CmdLineArguments cmdArguments = null;
            bool executeApplication = false;
            bool offlineStart = false;
            StreamWriter startupLogFile = null;

            try
            {
                Application.EnableVisualStyles();

                // True when a previous run left the IgnoreCommandLine flag. In that case parsing
                // of the command-line arguments is skipped below.
                bool dataShare = false;

                // Registry failures are swallowed. dataShare then stays false and the arguments
                // are parsed normally.
                try
                {
                    // The key is opened writable because the flag is consumed: it is deleted after
                    // being read, so it applies to one start only. The key itself is removed once
                    // it holds no other values.
                    using (RegistryKey appKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\prileno\vRD2012", true))
                    {
                        if (appKey != null)
                        {
                            dataShare = Convert.ToBoolean(appKey.GetValue("IgnoreCommandLine", false));
                            if (dataShare)
                                appKey.DeleteValue("IgnoreCommandLine");

                            if (appKey.ValueCount == 0)
                                Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(@"Software\prileno\vRD2012");
                        }
                    }
                }
                catch (Exception) { }

                RegistryHelper.CheckForEventSource("prileno");
                cmdArguments = new CmdLineArguments();

                // Values from the portable file, when it exists, fill in the profile, settings and
                // data-source paths before ReadArguments is called.
                PortableData portableData = new PortableData(true);
                if (File.Exists(portableData.PortableFileName))
                {
                    cmdArguments.ProfileFile = portableData.GetValueAsString("ProfileFile");
                    cmdArguments.SettingsFile = portableData.GetValueAsString("SettingsFile");
                    cmdArguments.DCS = portableData.GetValueAsString("DCS");
                }

                // When dataShare is true the arguments are never read, so only the portable-file
                // values and defaults apply. A false result from ReadArguments ends the program
                // with exit code 0.
                if (!dataShare && !cmdArguments.ReadArguments(args))
                    return 0;

                // These static settings are copied before any configuration is loaded, so later
                // code that reads them sees the command-line values.
                GetXmlConfiguration.NoVideoRecording = cmdArguments.NoVideoRecording;
                GetXmlConfiguration.UpgradeSilent = cmdArguments.UpgradeSilent;
                GetXmlConfiguration.OnlyOneInstance = cmdArguments.OnlyOneInstance;
                DialogDatabaseManager.CheckVersion = cmdArguments.CheckVersion;
                DbProviderSql.SqlCmdTimeOut = cmdArguments.SqlCmdTimeOut;
                Desktop.m_NoEnvironmentSwitch = cmdArguments.NoEnvironmentSwitch;

                // The trace log must exist before the later LogTrace calls. Each of those calls
                // checks TraceActivated first.
                TraceLogAccessor.TraceLog = new TraceLogHelper(cmdArguments.TraceFile);
                if (TraceLogAccessor.TraceLog.TraceActivated)
                    TraceLogAccessor.TraceLog.LogTrace("TraceLog initialized...");

                // The resource accessors and the string and error resource managers are set up
                // before the first GetResources call, which is made by the offline-start prompt,
                // the error messages and the dialogs below.
                ResourcesAccessor.StandardImages = new StandardImages();
                ResourcesAccessor.StandardStrings = new StandardResources();
                ChangeLogAccessor.ChangeLog = new ChangeLogHelper();
                ExtensionAccessor.Extensions = new ExtensionDb();
                GetResources.LoadResourceManager(new ResourceManager("prileno.vCCResources.vCCStrings", Assembly.Load("vCCResources")),
                    new ResourceManager("prileno.vCCResources.vCCErrors", Assembly.Load("vCCResources")));
                GetXmlConfiguration.ShowTreeNodeInfo = cmdArguments.TreeNodeInfo;

                // The profile path is set before any ProfileData read below, such as the language
                // and offline-start keys.
                if (!string.IsNullOrEmpty(cmdArguments.ProfileFile))
                    ProfileData.ProfileFilePath = cmdArguments.ProfileFile;
                if (!string.IsNullOrEmpty(cmdArguments.ConfigFile))
                    GetXmlConfiguration.CustomizedConfigurationFile = cmdArguments.ConfigFile;

                // 1033 is the LCID for English (United States). It is used when the registry value
                // is missing or unreadable. The installer language is only the fallback passed to
                // GetValueAsInt32; a GUI language stored in the profile takes precedence.
                int installerLanguage = 1033;
                try
                {
                    using (RegistryKey appKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\prileno\vRD2012", false))
                    {
                        if (appKey != null)
                            installerLanguage = Convert.ToInt32(appKey.GetValue("Installer Language", 1033));
                    }
                }
                catch (Exception) { installerLanguage = 1033; }
                Thread.CurrentThread.CurrentUICulture = new CultureInfo(ProfileData.GetValueAsInt32(ProfileKeys.guiLanguage, installerLanguage));

                if (TraceLogAccessor.TraceLog.TraceActivated)
                    TraceLogAccessor.TraceLog.LogTrace("Start upgrade check...");

                // Runs once the profile path is known and before the configuration is loaded
                // below.
                UpgradeConfigFiles();

                // The offline-start profile key is a one-shot request. The user is asked whether
                // to continue offline, and the key is deleted whatever the answer, so the next
                // start is normal.
                if (ProfileData.GetValueAsBoolean(ProfileKeys.offlineStart))
                {
                    if (MessageBox.Show(GetResources.Res("OfflineStart_Continue"), GetXmlConfiguration.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                        offlineStart = true;

                    ProfileData.DeleteKey(ProfileKeys.offlineStart);
                }

                // Configuration source precedence: first an explicit settings file, loaded as the
                // Offline instance by its file name; else a data-source argument, loaded as a
                // Database instance; else the start instance from the arguments.
                if (!string.IsNullOrEmpty(cmdArguments.SettingsFile))
                {
                    GetXmlConfiguration.CustomizedSettingsFilePath = cmdArguments.SettingsFile;
                    FileInfo fileInfo = new FileInfo(cmdArguments.SettingsFile);
                    GetXmlConfiguration.LoadConfiguration("Offline", fileInfo.Name);
                }
                else
                {
                    if (string.IsNullOrEmpty(cmdArguments.DCS))
                        GetXmlConfiguration.LoadConfiguration(cmdArguments.StartInstance);
                    else
                        GetXmlConfiguration.LoadConfiguration(cmdArguments.DCS, "Database");
                }

                bool startupProblem = false;
                // File mode means the connection setting names the offline source. It decides
                // below whether the database dialog loop or the file-based preference load runs.
                GetXmlConfiguration.FileMode = GetXmlConfiguration.GetValueAsString("vCCDbConnection") == "Offline";
                GetXmlConfiguration.RemoteDesktop = true;

                // An install file turns the run into a silent database creation. No login or UI
                // follows, and the exit code is 0 on success and 1 on failure.
                if (!string.IsNullOrEmpty(cmdArguments.InstallFile))
                {
                    DialogDatabaseManager dialogDB = new DialogDatabaseManager(false);
                    bool successful = dialogDB.CreateDatabaseSilent(cmdArguments.InstallFile);
                    dialogDB.Dispose();
                    if (successful)
                        return 0;
                    else
                        return 1;
                }

                if (TraceLogAccessor.TraceLog.TraceActivated)
                    TraceLogAccessor.TraceLog.LogTrace("Environment manager initialising...");

                // loginState begins as a normal logon and is changed by module or license
                // problems. Any other state disables pass-through and is handed to the login
                // dialog.
                LoginState loginState = LoginState.NormalLogon;
                bool modulesOk = false, databaseOk = false, start = true;

                // The outer loop repeats until preferences load. In file mode, a failed load
                // switches FileMode off and retries through the database branch on the next pass.
                if (!offlineStart)
                {
                    while (!databaseOk)
                    {
                        if (!GetXmlConfiguration.FileMode)
                        {
                            // first marks the first pass of the inner loop. Because start is true
                            // at the top of every pass, the connection dialog is always shown from
                            // the second pass on. On the first pass it appears only when a problem
                            // was recorded or the connection string check fails.
                            bool first = true;
                            while (start)
                            {
                                // A dialog is created on every pass, even when it is not shown,
                                // because CheckModuleVersions is called on it below.
                                DialogDatabaseManager dialogDb = new DialogDatabaseManager(true);

                                if (startupProblem || (!GetDbProvider.CheckConnectionString() || (!first && start != false)))
                                {
                                    // With environment switching forbidden the user cannot pick
                                    // another database, so the program exits with -1 instead of
                                    // showing the dialog.
                                    if (Desktop.m_NoEnvironmentSwitch)
                                    {
                                        MessageBox.Show(GetResources.Res("DatabaseNotAvailable.SwitchNotAllowed"), GetXmlConfiguration.ApplicationName,
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                        return -1;
                                    }
                                    dialogDb.ResetActiveConnection();
                                    dialogDb.ShowDialog();

                                    // Retry requests a restart through StaticRestartApplication,
                                    // and this process then exits with 0.
                                    if (dialogDb.DialogResult == DialogResult.Retry)
                                    {
                                        StaticRestartApplication(true);
                                        return 0;
                                    }

                                    // Closing the dialog without a connection ends the program
                                    // with exit code 1.
                                    if (!dialogDb.Connected)
                                        return 1;

                                    // After a connection is chosen, configuration is reloaded with
                                    // an empty instance name. start is cleared so the loop ends if
                                    // the remaining steps succeed.
                                    GetXmlConfiguration.LoadConfiguration(string.Empty);
                                    start = false;
                                }

                                first = false;
                                // A failed preference load sets startupProblem, which forces the
                                // connection dialog on the next pass. It is not cleared here, so
                                // every later pass shows the dialog as well.
                                try
                                {
                                    GetPreferences.LoadConfigurationFromDatabase();
                                }
                                catch (Exception err)
                                {
                                    vCCException.LogError(vCCExceptionType.BasicException, err, vCCExceptionSource.Database,
                                        GetResources.ResError("Desktop.LoadConfigFromDatabase.Text"), true);
                                    startupProblem = true;
                                    start = true;
                                    continue;
                                }

                                modulesOk = ModuleAccessor.LoadModules();

                                // A module version mismatch repeats the pass. Since first is now
                                // false, the next pass shows the connection dialog.
                                if (!dialogDb.CheckModuleVersions())
                                {
                                    start = true;
                                    continue;
                                }

                                // On success, preferences and modules are loaded once more and the
                                // inner loop ends. databaseOk then stops the outer loop.
                                start = false;
                                GetPreferences.LoadConfigurationFromDatabase();
                                modulesOk = ModuleAccessor.LoadModules();
                            }
                            databaseOk = true;
                        }
                        else
                        {
                            // In file mode the modules are loaded with the true flag, the same
                            // call that the offline start uses.
                            if (!GetPreferences.LoadConfigurationFromDatabase())
                            {
                                GetXmlConfiguration.FileMode = false;
                                start = true;
                                continue;
                            }

                            databaseOk = true;
                            modulesOk = ModuleAccessor.LoadModules(true);
                        }
                    }

                    if (TraceLogAccessor.TraceLog.TraceActivated)
                        TraceLogAccessor.TraceLog.LogTrace("Start loading module definitions...");

                    // The license checks run only when the modules loaded, since they read
                    // ModuleAccessor.License.
                    if (!modulesOk)
                        loginState = LoginState.ErrorModulesNotFound;
                    else
                    {
                        // A time-limited license is checked against the date from
                        // ConfigDb.GetCurrentDBDate rather than the local clock.
                        if (ModuleAccessor.License.IsTimeBombed)
                        {
                            try
                            {
                                TimeBomb bomb = LicenseHandler.GetTimeBombInfoFromLicense(GetPreferences.GetValueAsString(PreferencesTypes.LICENSE_KEY));
                                // Missing time-limit data is turned into an exception, so it ends
                                // up as ErrorVerifyTimeBomb in the catch below.
                                if (bomb == null)
                                    throw new ApplicationException("Timebomb error!");
                                System.DateTime dbDate = ConfigDb.GetCurrentDBDate();

                                if (ModuleAccessor.CheckForExpiredLicense(bomb, dbDate, ModuleAccessor.License))
                                {
                                    // An expired evaluation license gives EvalLicenseExpired. The
                                    // exception is when the last recorded logon is later than the
                                    // current date, which counts as a verification error instead.
                                    // For example, a last logon on the 10th with a current date of
                                    // the 5th gives ErrorVerifyTimeBomb.
                                    if (ModuleAccessor.License.EvalLicense)
                                    {
                                        loginState = LoginState.EvalLicenseExpired;

                                        if (bomb.LastLogonDate > dbDate)
                                            loginState = LoginState.ErrorVerifyTimeBomb;
                                    }
                                    else
                                    {
                                        loginState = LoginState.LicenseExpired;
                                    }
                                }
                                else
                                {
                                    // When the license has not expired, the current date is
                                    // written into it as the last logon date and stored.
                                    // Preferences are then reloaded so the cached license key
                                    // matches what was saved. This stored date is what the
                                    // later-than check above compares against.
                                    bomb.SetLastLogonDate(dbDate.Ticks);
                                    ConfigDb.UpdateLicense(LicenseHandler.SetTimeBombInfoToLicense(GetPreferences.GetValueAsString(PreferencesTypes.LICENSE_KEY), bomb), false);
                                    GetPreferences.LoadConfigurationFromDatabase();
                                }
                            }
                            catch (Exception error)
                            {
                                vCCException.LogError(vCCExceptionType.BasicException, error, vCCExceptionSource.Database, GetResources.ResError("Desktop.ErrorValidatingLicense.Text"));
                                loginState = LoginState.ErrorVerifyTimeBomb;
                            }
                        }

                        // The host check runs after the time-limit check and overrides any state
                        // that check set.
                        if (!ModuleAccessor.License.IsAllowedForCurrentHost())                        
                            loginState = LoginState.HostNotAllowed;
                    }

                    // The evaluation splash is shown, except in beta builds, in two cases: an
                    // evaluation license installed 14 or more days before the current date, or the
                    // True4Eyes product type. For example, installed on day 1 with a current date
                    // of day 15: day 1 + 14 = day 15, which is <= day 15, so the splash shows.
                    TimeBomb timebomb = LicenseHandler.GetTimeBombInfoFromLicense(GetPreferences.GetValueAsString(PreferencesTypes.LICENSE_KEY));
                    System.DateTime currentDate = ConfigDb.GetCurrentDBDate();

                    if (((ModuleAccessor.License.EvalLicense && timebomb.InstallDate.AddDays(14) <= currentDate) || ModuleAccessor.License.ProdLicType == ProductType.True4Eyes)
                        && !GetXmlConfiguration.BetaBuild)
                    {
                        DialogSplashEval eval = new DialogSplashEval();
                        DialogResult result = eval.ShowDialog();
                        // Cancel ends the program and Retry restarts it. Any other result
                        // continues to the login.
                        if (result == DialogResult.Cancel)
                            return 0;
                        else if (result == DialogResult.Retry)
                        {
                            StaticRestartApplication();
                            return 0;
                        }
                    }
                }
                else
                {
                    // Offline start takes the profile's offline file-mode value and stores it
                    // under the license-key preference and as the current settings file name. It
                    // then loads modules with the same flag the file mode uses.
                    string strSettingsFile = ProfileData.GetValueAsString(ProfileKeys.offlineFileMode);
                    GetPreferences.UpdateConfigValue(PreferencesTypes.LICENSE_KEY.ToString(), strSettingsFile);
                    ProfileData.SetValue(ProfileKeys.currentSettingsFileName, strSettingsFile);
                    GetXmlConfiguration.OfflineMode = true;
                    modulesOk = ModuleAccessor.LoadModules(true);
                    if (!modulesOk)
                        loginState = LoginState.ErrorModulesNotFound;
                }

                if (TraceLogAccessor.TraceLog.TraceActivated)
                    TraceLogAccessor.TraceLog.LogTrace("Start login process...");

                // Pass-through is decided in three steps: the profile value first, then a
                // command-line value if it parses as a boolean (text such as "yes" makes
                // Convert.ToBoolean throw and is ignored). In file mode the user-management type
                // overrides both: type 2 disables pass-through and any other type enables it.
                bool passThrough = ProfileData.GetValueAsBoolean(ProfileKeys.passThrough);
                if (!string.IsNullOrEmpty(cmdArguments.PassThrough))
                {
                    try
                    {
                        passThrough = Convert.ToBoolean(cmdArguments.PassThrough);
                    }
                    catch (Exception) { }
                }
                if (GetXmlConfiguration.FileMode)
                {
                    if (GetPreferences.GetValueAsInt32(PreferencesTypes.USERMANTYPE) == 2)
                        passThrough = false;
                    else
                        passThrough = true;
                }

                // Pass-through is used only for a normal logon state. Any other state falls to the
                // else branch, where the login dialog receives it; submitted command-line
                // credentials do not use it.
                if (passThrough && loginState == LoginState.NormalLogon)
                {
                    UserLogin.InitPassThrough();
                    executeApplication = true;
                }
                else
                {
                    DialogResult result;
                    // LoginSubmit logs in with the command-line credentials without showing a
                    // dialog. The integrated flag is true only for the text "true" in any letter
                    // case, and the domain is looked up in the trusted-domain list.
                    if (cmdArguments.LoginSubmit)
                    {
                        List<DsDomainTrust> trustedDomains = UserLogin.GetDomainList();
                        string errorMsg = string.Empty;

                        result = UserLogin.Login(null, UserLogin.GetEnvironmentProtection(), cmdArguments.LoginUsername, cmdArguments.LoginPassword,
                            (cmdArguments.LoginIntegrated.ToLower().Equals("true") ? true : false), 1,
                            UserLogin.GetDSDomainTrustFromList(cmdArguments.LoginDomain, trustedDomains), trustedDomains, false, ref errorMsg);
                    }
                    else
                    {
                        // Non-empty command-line values prefill the login dialog.
                        DialogLogin login = new DialogLogin(loginState);

                        if (!string.IsNullOrEmpty(cmdArguments.LoginIntegrated))
                            login.Integrated = cmdArguments.LoginIntegrated;

                        if (!string.IsNullOrEmpty(cmdArguments.LoginDomain))
                            login.Domain = cmdArguments.LoginDomain;

                        if (!string.IsNullOrEmpty(cmdArguments.LoginUsername))
                            login.Username = cmdArguments.LoginUsername;

                        if (!string.IsNullOrEmpty(cmdArguments.LoginPassword))
                            login.Password = cmdArguments.LoginPassword;

                        if (Desktop.m_NoEnvironmentSwitch)
                            login.NoEnvironmentSwitch = Desktop.m_NoEnvironmentSwitch;

                        result = login.ShowDialog();
                    }
                    // Retry from either login path opens the database manager and exits with 0.
                    // Only OK lets the application run.
                    if (result == DialogResult.Retry)
                    {
                        EnterDialogDatabaseManager(true);
                        return 0;
                    }

                    if (result == DialogResult.OK)
                        executeApplication = true;
                }
            }
            catch (vCCException vcCException)
            {
                // A vCCException carries its own title. Any other exception gets a generic
                // start-error message with its own text appended.
                vCCException.LogError(vCCExceptionType.BasicException, vcCException, vCCExceptionSource.Database,
                    vcCException.Title, true);
                executeApplication = false;
            }
            catch (Exception err)
            {
                vCCException.LogError(vCCExceptionType.BasicException, err, vCCExceptionSource.Database,
                    GetResources.ResError("Dialog.Error.Title"), GetResources.ResError("Desktop.Start.Error") + Environment.NewLine + Environment.NewLine + err.Message, true);
                executeApplication = false;
            }

            // This second phase does real work only after a successful login.
            try
            {
                if (executeApplication)
                {
                    // Preferences are reloaded from the database after login unless the
                    // application runs offline.
                    if (!GetXmlConfiguration.OfflineMode)
                        GetPreferences.LoadConfigurationFromDatabase();

                    // In file mode, access is not verified. Otherwise the current principal must
                    // pass VerifyUserAccess; a user who fails it is shown the database manager
                    // with the active connection reset instead of the desktop.
                    if (GetXmlConfiguration.FileMode || UserLogin.VerifyUserAccess((vCCPrincipal)Thread.CurrentPrincipal))
                    {
                        if (!GetXmlConfiguration.RemoteDesktop)
                        {
                            //Check if on another machine already logged on!
                            if (IsUserAlreadyLoggedOn())
                                return 0;

                            // The machine name and start time saved here are what
                            // IsUserAlreadyLoggedOn shows at this user's next login.
                            UserSetting userSettings = new UserSetting();
                            userSettings.UserSetting4 = Environment.MachineName;
                            userSettings.UserSetting5 = System.DateTime.Now;
                            UserSettingsDb.SaveUserSettings(vCCUser.GetUserIdentity().FullName, UserSettingTypes.LOGIN_START, userSettings);
                        }

                        // A security log entry is written only when the LOGGING preference is on,
                        // and that preference defaults to false.
                        if (GetPreferences.GetValueAsBoolean(PreferencesTypes.LOGGING, false))
                            LogsDb.InsertSecurityLog(vCCUser.GetUserIdentity().FullName, SecurityLogActions.StartDesktop, true);

                        // UI-thread exceptions are routed to the handler from this point on, just
                        // before the message loop starts.
                        Application.ThreadException += new System.Threading.ThreadExceptionEventHandler(Application_ThreadException);
                        
                        Application.Run(new Desktop(startupLogFile));
                    }
                    else
                    {
                        DialogDatabaseManager dialogDb = new DialogDatabaseManager(true);
                        dialogDb.ResetActiveConnection();
                        dialogDb.ShowDialog();
                    }
                }
            }
            catch (Exception err)
            {
                // Exceptions from the desktop run, including those escaping Application.Run, go to
                // the global handler and give exit code 1.
                GlobalExceptionHandler(err);
                return 1;
            }

            return 0;
        }

        /// <summary>
        /// Copies the 'vRD.config', 'settings.xml' and 'profile.xml' files of vRD 2011 into the vRD 2012 folders
        /// if they do not exist there yet. Runs only once.
        /// </summary>
        private static void UpgradeConfigFiles()
        {
            // Beta builds skip the upgrade entirely. Otherwise the profile flag is set before
            // copying, so a failed copy is not attempted again on the next start.
            if (GetXmlConfiguration.BetaBuild)
                return;

            if (ProfileData.GetValueAsBoolean(ProfileKeys.UpgradeConfigFiles, false))
                return;

            ProfileData.SetValue(ProfileKeys.UpgradeConfigFiles, true);

            // Each file is copied only when it exists in the older folder and is absent from the
            // new one, so files already in the new folder are never overwritten. Target folders
            // are created first so File.Copy has a destination.
            try
            {
                string oldLocation = GetXmlConfiguration.ConfigurationFolderUser; //The user config folder.
                string newLocation = string.Empty;
                //AppData folder set
                oldLocation = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                newLocation = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                //prileno folder set
                oldLocation = Path.Combine(oldLocation, @"prileno");
                newLocation = Path.Combine(newLocation, @"prileno");
                //Old and new folder set
                oldLocation = Path.Combine(oldLocation, @"vRD 2011");
                oldLocation = Path.Combine(oldLocation, @"vRD.config");
                newLocation = Path.Combine(newLocation, @"vRD 2012");
                if (!Directory.Exists(newLocation))
                {
                    Directory.CreateDirectory(newLocation);
                }
                newLocation = Path.Combine(newLocation, @"vRD.config");
                
                //Does the file exist in old location? Can't move to new if doesn't exist.
                if (File.Exists(oldLocation) && !File.Exists(newLocation))
                {
                    File.Copy(oldLocation, newLocation);
                }
                
                // The machine-wide config copy has its own catch. A failure there does not stop
                // the per-user settings and profile copies that follow.
                try
                {
                    oldLocation = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData); //The common user config folder.

                    oldLocation = Path.Combine(oldLocation, @"prileno");
                    oldLocation = Path.Combine(oldLocation, @"vRD 2011");
                    oldLocation = Path.Combine(oldLocation, @"vRD.config");

                    newLocation = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                    newLocation = Path.Combine(newLocation, @"prileno");
                    newLocation = Path.Combine(newLocation, @"vRD 2012");
                    if (!Directory.Exists(newLocation))
                    {
                        Directory.CreateDirectory(newLocation);
                    }
                    newLocation = Path.Combine(newLocation, @"vRD.config");

                    //Does the file exist in old location? Can't move to new if doesn't exist.
                    if (File.Exists(oldLocation) && !File.Exists(newLocation))
                    {
                        File.Copy(oldLocation, newLocation);
                    }
                }
                catch (Exception) { }

                // The settings and profile files are copied only within the user's roaming
                // application data folder.
                string oldSettingsFileLocation = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                string newSettingsFileLocation = string.Empty;

                newSettingsFileLocation = Path.Combine(oldSettingsFileLocation, @"prileno");
                oldSettingsFileLocation = Path.Combine(oldSettingsFileLocation, @"prileno");
                oldSettingsFileLocation = Path.Combine(oldSettingsFileLocation, @"vRD 2011");
                oldSettingsFileLocation = Path.Combine(oldSettingsFileLocation, @"settings.xml");

                newSettingsFileLocation = Path.Combine(newSettingsFileLocation, @"vRD 2012");
                if (!Directory.Exists(newSettingsFileLocation))
                {
                    Directory.CreateDirectory(newSettingsFileLocation);
                }
                newSettingsFileLocation = Path.Combine(newSettingsFileLocation,@"settings.xml");

                if (File.Exists(oldSettingsFileLocation) && !File.Exists(newSettingsFileLocation))
                {
                    File.Copy(oldSettingsFileLocation, newSettingsFileLocation);
                }

                string oldProfileFileLocation = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                string newProfileFileLocation = string.Empty;

                newProfileFileLocation = Path.Combine(oldProfileFileLocation, @"prileno");
                oldProfileFileLocation = Path.Combine(oldProfileFileLocation, @"prileno");
                oldProfileFileLocation = Path.Combine(oldProfileFileLocation, @"vRD 2011");
                oldProfileFileLocation = Path.Combine(oldProfileFileLocation, @"profile.xml");

                newProfileFileLocation = Path.Combine(newProfileFileLocation, @"vRD 2012");
                if (!Directory.Exists(newProfileFileLocation))
                {
                    Directory.CreateDirectory(newProfileFileLocation);
                }
                newProfileFileLocation = Path.Combine(newProfileFileLocation,@"profile.xml");

                if (File.Exists(oldProfileFileLocation) && !File.Exists(newProfileFileLocation))
                {
                    File.Copy(oldProfileFileLocation, newProfileFileLocation);
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Verify if user is already logged on on another machine.
        /// </summary>
        /// <returns></returns>
        private static bool IsUserAlreadyLoggedOn()
        {
            // Returns true only when a login record exists for this user and the user answers No
            // to continuing. Answering Yes, or having no record, lets the start proceed.
            UserSetting userSettings = UserSettingsDb.GetUserSettings(vCCUser.GetUserIdentity().FullName, UserSettingTypes.LOGIN_START);
            if (userSettings.UserSettingExists)
            {
                // The message shows the date, time and machine name saved when this user last
                // started the desktop.
                DialogResult result = MessageBox.Show(null, string.Format(GetResources.Res("UserLogOn.AlreadyLoggedOn.Text"), userSettings.UserSetting5.ToShortDateString(), userSettings.UserSetting5.ToShortTimeString(), userSettings.UserSetting4), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.CaptionInfo), MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                if (result == DialogResult.No)
                    return true;
            }
            return false;
        }
        #endregion

        #region Other override Methods

        /// <summary>
        /// WndProc: Device lost and device added messages
        /// </summary>
        /// <param name="m">Message</param>
        protected override void WndProc(ref Message m)
        {
            // Only device-change messages are forwarded, and only when the first control of the
            // selected navigation panel is a topic tree. Every message, forwarded or not, still
            // goes to the base handler.
            if (m.Msg == WM_DEVICECHANGE)
                if (navigationPane1.SelectedPanel != null)
                    if (navigationPane1.SelectedPanel.Controls.Count > 0 && navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
                        ((TopicTreeViewControl)navigationPane1.SelectedPanel.Controls[0])._WndProc(ref m);
            base.WndProc(ref m);
        }
        #endregion
    }
}
