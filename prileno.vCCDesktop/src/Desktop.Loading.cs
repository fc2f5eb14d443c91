/*
 * Builds and loads the main desktop window in stages. On Load it hides or disables menu and
 * toolbar items by file mode, offline locks and security rights, sets icons, and starts a
 * background worker that initializes modules and removes old logs. When the worker finishes, back
 * on the UI thread, the completed handler calls CreateDesktop(false), applies permission checks,
 * may show the hints dialog, and starts a second worker that checks a server for a newer news id.
 * CreateDesktop restores saved layouts, rebuilds navigation, selects the start topic and sets
 * m_DesktopInitialized, which navigationPane1_PanelChanging needs before it acts. StartSilent runs
 * the same path synchronously, without the log cleanup.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using static prileno.vCCAPI.Helper.TraceLogAccessor;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.User;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vCCDesktopFrontend;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCDesktopFrontend.Dialogs;
using GetPreferences = prileno.vCCCommonLib.Factory.Preferences.GetPreferences;

namespace prileno.vCCDesktop
{
    /// <summary>
    /// Main window of vCC.
    /// </summary>
    internal partial class Desktop : Form, IDesktop
    {
        private void Desktop_Load(object sender, EventArgs e)
        {
            // The wait cursor covers this synchronous setup; the completed handler sets it again
            // and resets it to Default at the end.
            Cursor.Current = Cursors.WaitCursor;
            if (TraceLog.TraceActivated) TraceLog.LogTrace("Desktop started");

            // Find, print, save, lock and refresh-object start hidden, and their toolbar entries
            // get CanCustomize = false so the user cannot bring them back through bar
            // customization.
            toolbarFind.Enabled = false;
            toolbarFind.Visible = false;
            toolbarFind.CanCustomize = false;
            buttonItemFind.Visible = false;
            // With the find item hidden, the refresh-view item starts its own group in the menu
            // instead.
            buttonItemRefreshView.BeginGroup = true;
            buttonItemFind.Enabled = false;
            buttonItemCustomModules.Visible = false;
            buttonItemExpertMode.Visible = false;
            toolbarExpertMode.Visible = false;
            toolbarExpertMode.CanCustomize = false;
            toolbarLock.Visible = false;
            toolbarLock.CanCustomize = false;

            buttonItemLock.Visible = false;
            buttonItemOverviewLock.Visible = false;
            toolbarRefreshObject.Visible = false;
            toolbarRefreshObject.CanCustomize = false;
            buttonItemTopics.Visible = false;
            buttonItemRefresh.Visible = false;
            buttonItemHistory.Visible = false;

            buttonItemPrint.Visible = false;
            toolbarPrint.Visible = false;
            toolbarPrint.CanCustomize = false;
            toolbarSave.Visible = false;
            toolbarSave.CanCustomize = false;
            buttonItemSave.Visible = false;

            buttonItemPermissions.Visible = false;
            // In file mode the log, security-group and user-account items are hidden. Otherwise
            // logs and security groups are shown, and security groups are clickable only when the
            // UseActiveDirectoryGroups preference is true. User-account visibility is not changed
            // in that branch.
            if (GetXmlConfiguration.FileMode)
            {
                buttonItemLogs.Visible = false;
                buttonItemSecurityGroups.Visible = false;
                buttonItemUserAccounts.Visible = false;
            }
            else
            {
                buttonItemLogs.Visible = true;
                buttonItemSecurityGroups.Visible = true;
                buttonItemSecurityGroups.Enabled = GetPreferences.GetValueAsBoolean(PreferencesTypes.UseActiveDirectoryGroups);
            }

            // Offline items and the protection-mode item are mutually exclusive: offline items
            // appear only outside file mode, protection mode only inside it.
            buttonItemOffline.Visible = !GetXmlConfiguration.FileMode;
            buttonItemTakeOffline.Visible = !GetXmlConfiguration.FileMode;
            buttonItemOffline.CanCustomize = !GetXmlConfiguration.FileMode;
            buttonItemProtectionMode.Visible = GetXmlConfiguration.FileMode;

            // The offline items are disabled when the profile locks offline mode or the user lacks
            // the OfflineMode right. The completed handler checks the right again and copies
            // buttonItemOffline.Enabled to buttonItemTakeOffline, so the profile lock carries
            // through.
            if (ProfileData.GetValueAsBoolean(ProfileKeys.OfflineModeLocked) ||
                !SecurityAccessor.IsAllowedForSecurityIdent("OfflineMode"))
            {
                buttonItemOffline.Enabled = false;
                buttonItemTakeOffline.Enabled = false;
            }

            dockableWindowNavigation.TabImage =
                ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop, "prileno.vCCResources.Icons.earth.ico");

            ReadResources();
            CreateToolbarIcons();
            barToolbar.Visible = true;

            // Closing is subscribed here, in Load, not in CreateDesktop, so reloading the desktop
            // does not attach it again.
            Closing += Desktop_Closing;

            // The expert-mode state comes from the user profile, and the menu item copies the
            // toolbar's checked state so both start out the same.
            toolbarExpertMode.Checked = ProfileData.GetValueAsBoolean(ProfileKeys.ExpertMode);
            buttonItemExpertMode.Checked = toolbarExpertMode.Checked;
            // The current UI culture is passed as the worker argument because the worker thread
            // does not take it over on its own. DoWork applies it before initializing modules, and
            // the RunWorkerCompleted handler then finishes loading on the UI thread.
            backgroundWorkerInitModules.RunWorkerAsync(Thread.CurrentThread.CurrentUICulture);
        }

        /// <summary>
        /// Same initialization as the Load path, but on the calling thread and without the
        /// automatic log deletion done in backgroundWorkerInitModules_DoWork.
        /// </summary>
        public void StartSilent()
        {
            ModuleAccessor.InitializeModules();
            // The completed handler reads neither sender nor e, so calling it with nulls is valid
            // here.
            backgroundWorkerInitModules_RunWorkerCompleted(null, null);
        }

        private void backgroundWorkerInitModules_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Runs after module initialization, on the UI thread in the worker path, so it can
            // build controls and show dialogs directly.
            Cursor.Current = Cursors.WaitCursor;

            string localConfigurationPath = GetXmlConfiguration.ConfigurationFolderUser;
            // Creates the per-user configuration folder when it is missing. A failure to create it
            // does not stop loading.
            try
            {
                if (!Directory.Exists(localConfigurationPath)) Directory.CreateDirectory(localConfigurationPath);
            }
            catch (Exception)
            {
                localConfigurationPath = Environment.GetEnvironmentVariable("temp");
            }

            HideStatusBar();
            // false means a first build: panelDetails is not cleared, and the navigation pane,
            // menus and layouts are built as on a reload.
            CreateDesktop(false);

            // These checks run after CreateDesktop, which rebuilds menus, so the disabled states
            // it sets are not overwritten afterwards.
            if (!SecurityAccessor.IsAllowedForSecurityIdent("EnvironmentManagerRead"))
                buttonItemEnvironments.Enabled = false;
            if (m_NoEnvironmentSwitch) buttonItemEnvironments.Enabled = false;
            if (!SecurityAccessor.IsAllowedForSecurityIdent("ErrorLogRead"))
                buttonItemErrorLog.Enabled = false;
            if (!SecurityAccessor.IsAllowedForSecurityIdent("ChangeLogRead"))
                buttonItemChangeLog.Enabled = false;
            if (!SecurityAccessor.IsAllowedForSecurityIdent("PortableVersion"))
                buttonItemUSB.Enabled = false;
            if (!SecurityAccessor.IsAllowedForSecurityIdent("OfflineMode")) buttonItemOffline.Enabled = false;
            // Take-offline always mirrors the offline item, including a disable made in
            // Desktop_Load because of the profile lock.
            buttonItemTakeOffline.Enabled = buttonItemOffline.Enabled;
            buttonItemUserAccounts.Enabled = SecurityAccessor.IsAllowedForSecurityIdent("UserAccountsAdmin");

            CustomizeMenuOnPreferences();

            // When the configuration starts in offline mode, both items show as checked and the
            // desktop is switched into offline customization. The false argument is passed through
            // unchanged.
            if (GetXmlConfiguration.OfflineMode)
            {
                buttonItemTakeOffline.Checked = true;
                buttonItemOffline.Checked = true;
                CustomizeOfflineMode(buttonItemOffline.Checked, false);
            }

            // The hints dialog is shown modally unless running in remote-desktop mode or the
            // user's HideHints setting equals 1. Any other value, such as 0, shows it. Loading
            // pauses until it is closed.
            if (!GetXmlConfiguration.RemoteDesktop &&
                UserSettingsDb.GetUserSettings(vCCUser.GetUserIdentity().FullName, UserSettingTypes.HideHints).
                    UserSetting1 != 1)
            {
                var hintsForm = new DialogHints();
                hintsForm.ShowDialog(this);
            }

            // The update check runs in its own worker, so m_DesktopLoaded becomes true without
            // waiting for the server reply.
            CheckForNewsUpdate();
            m_DesktopLoaded = true;
            Cursor.Current = Cursors.Default;
        }

        private void backgroundWorkerInitModules_DoWork(object sender, DoWorkEventArgs e)
        {
            // Applies the culture passed from Desktop_Load so resources looked up during module
            // initialization match the UI thread's language.
            Thread.CurrentThread.CurrentUICulture = (CultureInfo) e.Argument;

            // ModuleAccessor.InitializeModules runs here off the UI thread. No UI controls are
            // touched in this method.
            if (TraceLog.TraceActivated) TraceLog.LogTrace("Start initializing modules...");
            ModuleAccessor.InitializeModules();
            if (TraceLog.TraceActivated) TraceLog.LogTrace("Modules initialized");

            // delete logs automatically
            try
            {
                // Each log type (change, error, security) is purged only when its automatic-remove
                // preference is true; the preference defaults to false when not set. The day count
                // is read as a string and converted. For example, "30" gives 30 days, while a
                // non-numeric value throws a FormatException.
                if (GetPreferences.GetValueAsBoolean(PreferencesTypes.ChangeLogAutomaticRemove, false))
                {
                    int days = Convert.ToInt32(GetPreferences.GetValueAsString(PreferencesTypes.ChangeLogRemoveLogsOlderThan));
                    // The 0 and empty-string arguments are passed through unchanged for every log
                    // type.
                    LogsDb.DeleteHistoryLogs(LogsDb.LogTypes.common, days, 0, string.Empty);
                }
                if (GetPreferences.GetValueAsBoolean(PreferencesTypes.ErrorLogAutomaticRemove, false))
                {
                    int days = Convert.ToInt32(GetPreferences.GetValueAsString(PreferencesTypes.ErrorLogRemoveLogsOlderThan));
                    LogsDb.DeleteHistoryLogs(LogsDb.LogTypes.error, days, 0, string.Empty);
                }
                if (GetPreferences.GetValueAsBoolean(PreferencesTypes.SecurityLogAutomaticRemove, false))
                {
                    int days = Convert.ToInt32(GetPreferences.GetValueAsString(PreferencesTypes.SecurityLogRemoveLogsOlderThan));
                    LogsDb.DeleteHistoryLogs(LogsDb.LogTypes.security, days, 0, string.Empty);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs only when the profile's LastUpdateCheck value is true. The last seen news id is
        /// passed in so the worker can compare it with the server's value.
        /// </summary>
        private void CheckForNewsUpdate()
        {
            if (ProfileData.GetValueAsBoolean(ProfileKeys.LastUpdateCheck))
            {
                // The worker is created on the UI thread, so updateCheckBgw_RunWorkerCompleted
                // runs there too and may show a MessageBox.
                var updateCheckBgw = new BackgroundWorker();
                updateCheckBgw.DoWork += updateCheckBgw_DoWork;
                updateCheckBgw.RunWorkerCompleted += updateCheckBgw_RunWorkerCompleted;
                updateCheckBgw.RunWorkerAsync(new NewsUpdateInfo(ProfileData.GetValueAsInt32(ProfileKeys.LastNewsId)));
            }
        }

        private void updateCheckBgw_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // DoWork sets e.Result in both its success and catch paths, so the cast gets a
            // NewsUpdateInfo after a normal run.
            var result = (NewsUpdateInfo) e.Result;
            // The check time is stored as DateTime ticks in a string, and it is written even when
            // the check failed or found nothing new.
            ProfileData.SetValue(ProfileKeys.LastUpdateCheckDateTime, DateTime.Now.Ticks.ToString());

            if (result.UpdateAvailable)
            {
                // The new id is saved before the question is shown. Answering No still marks this
                // news as seen, so the next check only reports a higher id.
                ProfileData.SetValue(ProfileKeys.LastNewsId, result.NewNewsId);

                if (MessageBox.Show(GetResources.Res("MessageBox.Question.NewsAvailableOnNewsAndUpdatesPage"),
                                    GetResources.Res("General.MessageBox.Information.Title"), MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    // Yes opens the news page through the same handler as the menu click, with
                    // null arguments.
                    buttonItemNewsAndUpdates_Click(null, null);
                }
            }
        }

        private void updateCheckBgw_DoWork(object sender, DoWorkEventArgs e)
        {
            // The same NewsUpdateInfo object passed in is filled and returned as the result.
            var oldInfo = (NewsUpdateInfo) e.Argument;
            try
            {
                int newVersionIdentifier;
                bool isUpdateAvailable = IsUpdateAvailable(oldInfo.OldNewsId, out newVersionIdentifier);
                oldInfo.UpdateAvailable = isUpdateAvailable;
                oldInfo.NewNewsId = newVersionIdentifier;

                e.Result = oldInfo;
            }
            catch (Exception exc)
            {
                vCCException.LogError(vCCExceptionType.Error, exc, vCCExceptionSource.CheckForUpdates, "Update check failed", false);
                oldInfo.UpdateAvailable = false;
                oldInfo.NewNewsId = oldInfo.OldNewsId;
                e.Result = oldInfo;
            }
        }

        /// <summary>
        /// Downloads the current news id as plain text from the URL held in the resource string and
        /// compares it with lastUpdateId. For example, last 5 and server "7" gives currentUpdateId
        /// 7 and true; server "5" gives false. An unparsable reply, or an empty one after a failed
        /// download, throws.
        /// </summary>
        private bool IsUpdateAvailable(int lastUpdateId, out int currentUpdateId)
        {
            string onlineVersion = string.Empty;
            try
            {
                // The out parameter is set before the download so it is already assigned if the
                // download throws into the empty catch below.
                currentUpdateId = lastUpdateId;
                var webClient = new WebClient();
                onlineVersion = webClient.DownloadString(GetResources.Res("Menu.CheckForNewsUpdate.vRD.Url"));
            }
            catch (Exception)
            {
            }

            // int.TryParse with default styles accepts surrounding whitespace, so a reply such as
            // "7" followed by a line break still parses as 7.
            if (int.TryParse(onlineVersion, out currentUpdateId))
            {
                if (currentUpdateId > lastUpdateId)
                    return true;

                return false;
            }

            // The exception text includes the raw server reply so the logged error shows what was
            // received.
            throw new Exception("Bad Data returned from Server. Data returned: \"" + onlineVersion + "\"");
        }

        /// <summary>
        /// Each toolbar button and its matching menu item get the same 16-pixel image, so both
        /// entries look alike. Standard images come from the shared resources, and the rest are
        /// embedded icons loaded by resource name from a module.
        /// </summary>
        private void CreateToolbarIcons()
        {
            toolbarDelete.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Delete);
            buttonItemDelete.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Delete);
            toolbarNew.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.New);
            buttonItemNew.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.New);
            toolbarSave.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Save);
            buttonItemSave.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Save);
            toolbarPrint.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Print);
            buttonItemPrint.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Print);
            toolbarHelp.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Help);
            buttonItemHelpHelp.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Help);
            toolbarFind.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Find);
            buttonItemFind.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Find);
            // Both lock images are kept in fields. The lock toolbar button and menu item start
            // with lockImage.
            lockImage = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.IObjectSstemlockediconpng);
            unlockImage = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Iconunlockedpng40px);
            toolbarLock.Image = lockImage;
            buttonItemLock.Image = lockImage;
            toolbarRefreshObject.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Refresh);
            buttonItemExit.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Power);
            buttonItemRefresh.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Refresh);
            toolbarExport.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Export);
            toolbarImport.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Import);
            buttonItemExport.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Export);
            buttonItemImport.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Import);
            toolbarRefreshView.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.List);
            buttonItemRefreshView.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.List);
            toolbarExpertMode.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.IconProfessionalScientistpng71);

            buttonItemExpertMode.Image = ResourcesAccessor.StandardImages.GetStandardImage16(
                StandardImageTypes.IconProfessionalScientistpng71);
            // The split literals join at compile time into one full embedded-resource name. The
            // pieces only break up long lines.
            toolbarNewsAndUpdates.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                              "prileno.vCCResources.Icons.newspaper_vi" +
                                                                              "ew.ico");
            toolbarNewsAndUpdates.CanCustomize = false;
            buttonItemNewsAndUpdates.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                                 "prileno.vCCResources.Icons.newspaper_v" +
                                                                                 "iew.ico");
            buttonItemCustomModules.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                                "prileno.vCCResources.Icons.components.i" +
                                                                                "co");
            buttonItemOptions.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                          "prileno.vCCResources.Icons.preferences.ico");
            buttonItemPermissions.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                              "prileno.vCCResources.Icons.users2.ico");
            buttonItemSecurityGroups.Image =
                ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                    "prileno.vCCResources.Icons.users2.ico");
            buttonItemChangeLog.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                            "prileno.vCCResources.Icons.scroll_inform" +
                                                                            "ation.ico");
            buttonItemErrorLog.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                           "prileno.vCCResources.Icons.scroll_error.i" +
                                                                           "co");
            buttonItemSecurityLog.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                              "prileno.vCCResources.Icons.document_cert" +
                                                                              "ificate.ico");
            buttonItemOverviewLock.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                               "prileno.vCCResources.Icons.document_loc" +
                                                                               "k.ico");
            buttonItemEnvironments.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                               "prileno.vCCResources.Icons.data_copy.ico");
            buttonItemHistory.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                          "prileno.vCCResources.Icons.scroll_inform" +
                                                                          "ation.ico");
            // These icons are loaded from the vcRD module type; the others come from vCCDesktop.
            buttonItemInfoAbout.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vcRD, "prileno.vRDResources.Icons.vRD.ico");
            buttonItemOffline.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vcRD,
                                                                          "prileno.vRDResources.Icons.hard_drive_netw" +
                                                                          "ork_warning.ico");
            buttonItemTakeOffline.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vcRD,
                                                                          "prileno.vRDResources.Icons.hard_drive_netw" +
                                                                          "ork_warning.ico");
            buttonItemUSB.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                      "prileno.vCCResources.Icons.plug_usb.ico");
            buttonItemProtectionMode.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vCCDesktop,
                                                                                 "prileno.vCCResources.Icons.key.ico");
        }

        #region Desktop create

        /// <summary>
        /// Exposes the dock container, SandDock manager and DotNetBar manager under base types, so
        /// IDesktop callers can reach them without the concrete control types.
        /// </summary>
        public ContainerControl DockContainerControl
        {
            get { return dockContainer1; }
        }

        public Component SandDockManager
        {
            get { return sandDockManager1; }
        }

        public Component DotNetBarManager
        {
            get { return dotNetBarManager1; }
        }

        /// <summary>
        /// Builds or rebuilds the navigation pane, menus and layouts. reloadOnly true clears
        /// panelDetails first, but only outside file mode. Handlers are detached before being
        /// attached so repeated calls do not stack them.
        /// </summary>
        public void CreateDesktop(bool reloadOnly)
        {
            KeyDown -= Desktop_KeyDown;
            KeyDown += Desktop_KeyDown;
            if (!GetXmlConfiguration.FileMode)
            {
                if (reloadOnly)
                {
                    panelDetails.Controls.Clear();
                }
            }
            // Module data initialization is told not to use the cache during the build. The flag
            // is set again after topic selection.
            DataItemsDb.UseCacheForInitialize = false;
            // The topics submenu is cleared so a rebuild does not add duplicate entries.
            buttonItemTopics.SubItems.Clear();

            panelDetails.Visible = false;

            #region restoring layout

            string lastLayout = string.Empty;
            try
            {
                // A saved toolbar layout is applied only when one exists. Every bar is then made
                // visible, so a layout that hid a bar cannot keep it hidden.
                lastLayout = GetPreferences.GetValueAsString(PreferencesTypes.DesktopLayoutDefinition);
                if (!String.IsNullOrEmpty(lastLayout)) dotNetBarManager1.LayoutDefinition = lastLayout;
                foreach (Bar bar in dotNetBarManager1.Bars)
                {
                    if (!bar.Visible) bar.Visible = true;
                }
            }
            catch (Exception exc)
            {
                vCCException.LogError(vCCExceptionType.Error, exc, vCCExceptionSource.Desktop,
                                      GetResources.Res("ErrorRestoringLayoutData"), false);
            }

            #endregion

            BuildNavigationPane();

            // These handlers are detached before being attached, so calling CreateDesktop(true)
            // leaves each one attached once. Desktop_KeyDown is handled in the same
            // way.
            navigationPane1.PanelChanging -= navigationPane1_PanelChanging;
            navigationPane1.PanelChanging += navigationPane1_PanelChanging;
            navigationPane1.ItemClick -= navigationPane1_ItemClick;
            navigationPane1.ItemClick += navigationPane1_ItemClick;

            // The language menu is rebuilt from every installed language on each call.
            var languages = GetResources.GetAllInstalledLanguages();
            buildLanguageMenu(languages);

            // With no navigation topics the object and topics menus are disabled, and so is every
            // item in barToolbar, which the loop treats as PopupItem.
            if (navigationPane1.Items.Count == 0)
            {
                buttonItemObject.Enabled = false;
                buttonItemTopics.Enabled = false;
                foreach (PopupItem item in barToolbar.Items)
                    item.Enabled = false;
            }
            else
            {
                var tType = (TopicTypes) (-1); // undefined
                // Setting the flag here lets navigationPane1_PanelChanging act on every panel
                // change from this point on.
                m_DesktopInitialized = true;

                // Select the Systemadministration Topic at desktop start 
                var lastSelectedTopicType = TopicTypes.SystemAdministration;
                tType = lastSelectedTopicType;

                // Each navigation item's Tag must hold a TopicTypes value for the cast to work.
                // The matching item is checked, and the first NavigationPanePanel whose first
                // control is a TopicTreeViewControl gets its tree selected.
                foreach (ButtonItem pi in navigationPane1.Items)
                {
                    if ((TopicTypes) pi.Tag == tType)
                    {
                        pi.Checked = true;
                        foreach (Control c in navigationPane1.Controls)
                        {
                            if (c is NavigationPanePanel)
                            {
                                var p = (NavigationPanePanel) c;
                                if (p.Controls[0] is TopicTreeViewControl)
                                {
                                    var tvc = (TopicTreeViewControl) p.Controls[0];
                                    // With no selected node the first root node is chosen, so the
                                    // tree must hold at least one node. The node's Tag is treated
                                    // as a TreeNodeItem and passed to TreeViewItemSelected to load
                                    // its details.
                                    if (tvc.TreeViewDataItems.SelectedNode == null)
                                    {
                                        tvc.TreeViewDataItems.SelectedNode = tvc.TreeViewDataItems.Nodes[0];
                                    }

                                    var ti = (TreeNodeItem) tvc.TreeViewDataItems.SelectedNode.Tag;
                                    tvc.TreeViewItemSelected(ti);
                                    tvc.Select();
                                    tvc.Focus();
                                    // break leaves only the panel loop. The outer loop still
                                    // visits the remaining navigation items.
                                    break;
                                }
                            }
                        }
                    }
                }
            }

            // Also reached when there are no topics, so the flag ends up true on both branches.
            m_DesktopInitialized = true;

            DataItemsDb.UseCacheForInitialize = false;
            ReadIconSize();
            CreateAdministrationMenu();
            lastLayout = string.Empty;
            try
            {
                // An empty saved navigation-pane layout, or one that fails to load, falls back to
                // a 240-pixel navigation bar height.
                lastLayout = GetPreferences.GetValueAsString(PreferencesTypes.NavigationPaneLayoutDefinition);
                if (string.IsNullOrEmpty(lastLayout))
                    navigationPane1.NavigationBarHeight = 240;
                else
                    navigationPane1.LayoutDefinition = lastLayout;
            }
            catch (Exception exc)
            {
                navigationPane1.NavigationBarHeight = 240;
                vCCException.LogError(vCCExceptionType.Error, exc, vCCExceptionSource.Desktop,
                                      GetResources.Res("ErrorRestoringLayoutData"), false);
            }
        }

        /// <summary>
        /// Ctrl+Shift+Backspace runs the reset-settings handler as if its menu item were clicked.
        /// </summary>
        private void Desktop_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Shift && e.Control && e.KeyCode == Keys.Back)
            {
                buttonItemResetSettings_Click(null, null);
            }
        }

        /// <summary>
        /// Before initialization every panel change is allowed unchecked. Afterwards, a panel whose
        /// first control is a TopicTreeViewControl is switched to only if TopicItemClick returns
        /// true for its topic. Otherwise the change is cancelled and the old panel stays. The new
        /// panel must contain at least one control.
        /// </summary>
        private void navigationPane1_PanelChanging(object sender, PanelChangingEventArgs e)
        {
            if (!m_DesktopInitialized) return;
            if (e.NewPanel.Controls[0] as TopicTreeViewControl != null)
            {
                if (!TopicItemClick((e.NewPanel.Controls[0] as TopicTreeViewControl).TopicType))
                {
                    e.Cancel = true;
                }
            }
        }

        #endregion        
    }
}
