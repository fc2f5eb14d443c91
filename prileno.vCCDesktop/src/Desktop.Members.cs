/*
 * Builds and drives the main window's shell around the loaded modules: a navigation pane with one
 * tree per module topic, topic menus, toolbar and menu state, administration entries, language and
 * icon-size menus, offline and protection modes, closing and restarting, and the standard dialogs.
 * Each topic tree gets CustomizeToolbarHandler as a callback, so selecting a node is what enables
 * or disables the toolbar buttons and menu items. Switching topics and closing the window both
 * pass through LeaveActiveTopicPossible, which asks the active tree and then the modules whether
 * the current topic may be left. Settings chosen here go to the user profile or the configuration
 * database.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Microsoft.Win32;
using prileno.CommonLib.Helper;
using prileno.vCCAPI;
using prileno.vCCAPI.Preferences;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.User;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCDesktopFrontend.Dialogs;
using prileno.vCCDesktopFrontend.Dialogs.Security;

namespace prileno.vCCDesktop
{
    internal partial class Desktop
    {
        #region IDesktop

        public Form DesktopWindow
        {
            // The form itself serves as the desktop window handed to modules.
            get { return this; }
        }

        public bool ExpertMode
        {
            // Expert mode is read from the toolbar button's checked state, which ExpertModeChanged
            // keeps in step with the menu item and the profile.
            get { return toolbarExpertMode.Checked; }
        }

        public void SetTitle(string title)
        {
            Text = title;
        }

        public void ShowTreeviewControl(bool show)
        {
            // Hides or shows the whole dock container that holds the navigation pane and its
            // trees.
            dockContainer1.Visible = show;
        }

        public void ChangeTopic(TopicTypes topicType)
        {
            // Every pane item whose tag matches the topic is checked; the other items are not
            // touched here.
            foreach (BaseItem item in navigationPane1.Items)
                if ((TopicTypes)item.Tag == topicType)
                    ((ButtonItem)item).Checked = true;
        }

        public void RefreshTreeView(TopicTypes topicType, TreeNode startNode)
        {
            // No tree may exist for the topic, in which case nothing is refreshed.
            TopicTreeViewControl tree = GetTreeViewControl(topicType);
            if (tree != null)
                tree.RefreshTree(startNode);
        }

        public void ExitApplication()
        {
            // Reuses the Exit menu handler with no sender or event args, so both paths take the
            // same exit route.
            buttonItemExit_Click(null, null);
        }

        #endregion

        #region Navigation pane

        /// <summary>
        /// One navigation pane panel per topic of the loaded modules, each holding the topic's tree.
        /// </summary>
        private void BuildNavigationPane()
        {
            navigationPane1.Items.Clear();
            // Runs backwards so that RemoveAt does not shift controls that are still to be
            // checked; only topic panels are removed, not the pane's other controls.
            for (int i = navigationPane1.Controls.Count - 1; i >= 0; i--)
                if (navigationPane1.Controls[i] is NavigationPanePanel)
                    navigationPane1.Controls.RemoveAt(i);

            TopicCollection topics = new TopicCollection();
            // The same collection is passed to GetTopics, and its Images list is read afterwards
            // for the topic icons.
            foreach (Topic topic in ModuleAccessor.GetTopics(topics))
            {
                ButtonItem item = new ButtonItem("buttonItemTopic" + (int)topic.TopicType, topic.Name);
                item.Tag = topic.TopicType;
                // Guards against a missing image list and an index past its end, leaving the item
                // without an image.
                if (topics.Images != null && topic.ImageIndex < topics.Images.Images.Count)
                    item.Image = topics.Images.Images[topic.ImageIndex];

                NavigationPanePanel panel = new NavigationPanePanel();
                panel.ParentItem = item;
                // The tree gets the details panel and the toolbar callback, so its node selection
                // can fill the details and set the toolbar.
                TopicTreeViewControl tree = new TopicTreeViewControl(topic, panelDetails, new ToolbarCaller(CustomizeToolbarHandler));
                tree.Dock = DockStyle.Fill;
                panel.Controls.Add(tree);
                navigationPane1.Controls.Add(panel);
                navigationPane1.Items.Add(item);

                // Besides the pane button, each topic also gets an entry in the Topics menu that
                // checks the matching pane button.
                ButtonItem topicMenu = new ButtonItem("buttonItemTopicMenu" + (int)topic.TopicType, topic.Name);
                topicMenu.Tag = topic.TopicType;
                // topicMenu is declared inside the loop, so each delegate captures its own item
                // and switches to that item's topic.
                topicMenu.Click += delegate { ChangeTopic((TopicTypes)topicMenu.Tag); };
                buttonItemTopics.SubItems.Add(topicMenu);
            }
            navigationPane1.RecalcLayout();
        }

        private void navigationPane1_ItemClick(object sender, EventArgs e)
        {
            // Only a tree as the panel's first control counts; anything else yields null and the
            // click is ignored.
            TopicTreeViewControl tree = navigationPane1.SelectedPanel == null ? null : navigationPane1.SelectedPanel.Controls[0] as TopicTreeViewControl;
            if (tree == null || tree.TreeViewDataItems.Nodes.Count == 0)
                return;
            // With no node selected, the first root node is selected so the details panel always
            // shows something for the new topic.
            if (tree.TreeViewDataItems.SelectedNode == null)
                tree.TreeViewDataItems.SelectedNode = tree.TreeViewDataItems.Nodes[0];
            tree.TreeViewItemSelected((TreeNodeItem)tree.TreeViewDataItems.SelectedNode.Tag);
            tree.SetFocusOnTreeView();
        }

        /// <summary>
        /// A topic is selected when the active one may be left and the modules allow the change.
        /// </summary>
        private bool TopicItemClick(TopicTypes topicType)
        {
            // Leaving is checked first; if it is refused, the modules are never told about the new
            // topic.
            if (!LeaveActiveTopicPossible())
                return false;
            return ModuleAccessor.NotifyModulesTopicSelect(ModuleAccessor.GetTopicObjectFromTopicTypes(topicType));
        }

        private bool LeaveActiveTopicPossible()
        {
            if (navigationPane1.SelectedPanel == null || !(navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl))
                return true;
            TopicTreeViewControl tree = (TopicTreeViewControl)navigationPane1.SelectedPanel.Controls[0];
            // The modules' TopicLeave is only called when the tree itself allows leaving its
            // active item.
            return tree.LeaveActiveItemPossible() && ModuleAccessor.TopicLeave(tree.TopicType);
        }

        private TopicTreeViewControl SelectedTreeViewControl
        {
            get { return navigationPane1.SelectedPanel == null ? null : navigationPane1.SelectedPanel.Controls[0] as TopicTreeViewControl; }
        }

        /// <summary>
        /// Enables the toolbar and menu items the selected tree node allows.
        /// </summary>
        private void CustomizeToolbarHandler(ToolbarItems item, bool enable, object extraTag)
        {
            switch (item)
            {
                case ToolbarItems.New:
                    // Each case sets the toolbar button and its matching menu item to the same
                    // state.
                    toolbarNew.Enabled = buttonItemNew.Enabled = enable;
                    // The New submenu is rebuilt on every call, and the tooltip is reset to the
                    // default text before any entries are added.
                    buttonItemNew.SubItems.Clear();
                    toolbarNew.Tooltip = GetResources.Res("Toolbar.New.ToolTipText");
                    List<ListOfValues> newItems = extraTag as List<ListOfValues>;
                    if (newItems != null && newItems.Count > 0)
                    {
                        // With entries, the tooltip shows the first one; for entries A and B the
                        // tooltip becomes A and the submenu gets A and B.
                        toolbarNew.Tooltip = newItems[0].Text;
                        foreach (ListOfValues newItem in newItems)
                        {
                            ButtonItem newButton = new ButtonItem("buttonItemNew" + newItem.Id, newItem.Text);
                            // The selected tree is looked up at click time, not when the button is
                            // built, and the entry's text is passed to NewTreeNode.
                            newButton.Click += delegate { if (SelectedTreeViewControl != null) SelectedTreeViewControl.NewTreeNode(newButton.Text); };
                            buttonItemNew.SubItems.Add(newButton);
                        }
                    }
                    break;
                case ToolbarItems.Save:
                    toolbarSave.Enabled = buttonItemSave.Enabled = enable;
                    break;
                case ToolbarItems.Delete:
                    toolbarDelete.Enabled = buttonItemDelete.Enabled = enable;
                    break;
                case ToolbarItems.Print:
                    toolbarPrint.Enabled = buttonItemPrint.Enabled = enable;
                    break;
                case ToolbarItems.Help:
                    toolbarHelp.Enabled = buttonItemHelpHelp.Enabled = enable;
                    break;
                case ToolbarItems.Find:
                    toolbarFind.Enabled = buttonItemFind.Enabled = enable;
                    break;
                case ToolbarItems.Lock:
                case ToolbarItems.Unlock:
                    // Lock and Unlock share one button; the image shows the lock picture for Lock
                    // and the unlock picture for Unlock.
                    toolbarLock.Enabled = buttonItemLock.Enabled = enable;
                    toolbarLock.Image = buttonItemLock.Image = item == ToolbarItems.Lock ? lockImage : unlockImage;
                    break;
                case ToolbarItems.RefreshView:
                    toolbarRefreshView.Enabled = buttonItemRefreshView.Enabled = enable;
                    break;
                case ToolbarItems.Export:
                    toolbarExport.Enabled = buttonItemExport.Enabled = enable;
                    break;
                case ToolbarItems.Import:
                    toolbarImport.Enabled = buttonItemImport.Enabled = enable;
                    break;
                case ToolbarItems.RefreshObject:
                    toolbarRefreshObject.Enabled = buttonItemRefresh.Enabled = enable;
                    break;
                case ToolbarItems.ExpertMode:
                    toolbarExpertMode.Enabled = buttonItemExpertMode.Enabled = enable;
                    break;
                case ToolbarItems.History:
                    // From here on the items have no toolbar button, only a menu item.
                    buttonItemHistory.Enabled = enable;
                    break;
                case ToolbarItems.Rename:
                    buttonItemRename.Enabled = enable;
                    break;
                case ToolbarItems.Copy:
                    buttonItemCopy.Enabled = enable;
                    break;
                case ToolbarItems.Paste:
                    buttonItemPaste.Enabled = enable;
                    break;
                case ToolbarItems.Cut:
                    buttonItemCut.Enabled = enable;
                    break;
                case ToolbarItems.Permissions:
                    buttonItemPermissions.Enabled = enable;
                    break;
            }
        }

        #endregion

        #region Menus

        /// <summary>
        /// The administration entries of the modules for the selected topic, in the menu and,
        /// where they ask for it, in the admin toolbar.
        /// </summary>
        private void CreateAdministrationMenu()
        {
            // Iterates over a copy so items can be removed from SubItems during the loop; only
            // module entries tagged as administration items are removed, fixed menu entries stay.
            foreach (BaseItem old in new ArrayList(buttonItemAdministration.SubItems))
                if (old.Tag is AdministrationMenuItem)
                    buttonItemAdministration.SubItems.Remove(old);
            // The admin toolbar holds only module entries, so it is cleared completely.
            barAdminToolbar.Items.Clear();

            // With no tree selected, the modules are asked for their entries under
            // TopicTypes.None.
            TopicTypes topicType = SelectedTreeViewControl == null ? TopicTypes.None : SelectedTreeViewControl.TopicType;
            foreach (AdministrationMenuItem adminItem in ModuleAccessor.GetAdministrationMenuItems(topicType))
            {
                buttonItemAdministration.SubItems.Add(CreateAdministrationItem(adminItem));
                // A second, separate item is built for the toolbar when ShowInToolbar is above
                // zero.
                if (adminItem.ShowInToolbar > 0)
                    barAdminToolbar.Items.Add(CreateAdministrationItem(adminItem));
            }
            barAdminToolbar.RecalcLayout();
        }

        private ButtonItem CreateAdministrationItem(AdministrationMenuItem adminItem)
        {
            ButtonItem item = new ButtonItem(adminItem.ClassFullName, adminItem.MenuText);
            item.Tag = adminItem;
            item.BeginGroup = adminItem.BeginGroup;
            if (adminItem.Icon != null)
                item.Image = adminItem.Icon.ToBitmap();
            item.Click += delegate
            {
                // The assembly, type and start method are resolved on each click; GetType is told
                // to throw if the type is missing and to ignore case.
                Assembly assembly = Assembly.LoadFrom(adminItem.AssemblyName);
                Type type = assembly.GetType(adminItem.ClassFullName, true, true);
                // A static start method is invoked without an instance; otherwise a new instance
                // is created through the type's parameterless constructor.
                MethodInfo start = type.GetMethod(adminItem.StartFunction);
                // the modules' menu functions take the icon of their item
                start.Invoke(start.IsStatic ? null : Activator.CreateInstance(type), start.GetParameters().Length == 1 ? new object[] { adminItem.Icon } : null);
            };
            return item;
        }

        private void buildLanguageMenu(List<CultureInfo> languages)
        {
            buttonItemLanguage.SubItems.Clear();
            foreach (CultureInfo language in languages)
            {
                // Each item is named by the culture's LCID and checked when that LCID equals the
                // current UI culture's.
                ButtonItem item = new ButtonItem("buttonItemLanguage" + language.LCID, language.NativeName);
                item.Tag = language.LCID;
                item.Checked = System.Threading.Thread.CurrentThread.CurrentUICulture.LCID == language.LCID;
                item.Click += delegate
                {
                    // The LCID is stored in the profile before the restart question, so the choice
                    // persists even if the user answers No.
                    ProfileData.SetValue(ProfileKeys.guiLanguage, (int)item.Tag);
                    AskForRestart();
                };
                buttonItemLanguage.SubItems.Add(item);
            }
        }

        private void ReadResources()
        {
            Text = GetXmlConfiguration.ApplicationName;
            toolbarNew.Tooltip = GetResources.Res("Toolbar.New.ToolTipText");
        }

        private void ReadIconSize()
        {
            // A missing value reads as 0; 0 checks 16x16, 1 checks 24x24, and any other value
            // checks neither.
            int size = ProfileData.GetValueAsInt32(ProfileKeys.ToolStripStringTableSize, 0);
            buttonItem16x16.Checked = size == 0;
            buttonItem24x24.Checked = size == 1;
        }

        private void HideStatusBar()
        {
            progressBarItem1.Visible = false;
            labelItemStatusDetails.Text = string.Empty;
        }

        /// <summary>
        /// Offline and Take Offline switch the modules between the database and their offline
        /// data; offline only when every module can.
        /// </summary>
        private void buttonItemOffline_Click(object sender, EventArgs e)
        {
            // Toggles the configured mode; only switching on asks the modules first, switching off
            // always goes ahead.
            bool on = !GetXmlConfiguration.OfflineMode;
            if (on && !ModuleAccessor.CanSwitchToOfflineMode())
                return;
            GetXmlConfiguration.OfflineMode = on;
            // Both menu items are kept in the same checked state, then modules and toolbar are
            // switched.
            buttonItemOffline.Checked = buttonItemTakeOffline.Checked = on;
            CustomizeOfflineMode(on, true);
        }

        /// <summary>
        /// Protection Mode (file mode) protects the private credentials and the settings with a
        /// password, asked for as Change password asks for it; with a password in force, with the
        /// Windows account again. The next start asks for the password or passes through.
        /// </summary>
        private void buttonItemProtectionMode_Click(object sender, EventArgs e)
        {
            // The target is the opposite of the current setting: Password goes to WindowsSID,
            // anything else to Password.
            EnvironmentProtection protection = UserLogin.GetEnvironmentProtection() == EnvironmentProtection.Password ? EnvironmentProtection.WindowsSID : EnvironmentProtection.Password;
            DialogChangePwd dialog = new DialogChangePwd();
            dialog.AllowEmptyPwd = false;
            // The password dialog is only shown when switching to Password, and cancelling it
            // stops the change; in either direction a false ChangeLoginPwdBefore aborts before
            // anything is reinitialized.
            if ((protection == EnvironmentProtection.Password && dialog.ShowDialog(this) != DialogResult.OK) || !ModuleAccessor.ChangeLoginPwdBefore())
                return;
            // Reinitializes the encryption library with the new password or with the account, and
            // only then calls the modules' after hook.
            if (protection == EnvironmentProtection.Password)
                prileno.vSIT2.vSecureIT2.InitializeWithPwd(dialog.NewPassword);
            else
                prileno.vSIT2.vSecureIT2.Initialize();
            ModuleAccessor.ChangeLoginPwdAfter();
            // Stores the library's result for a fixed text under the new setting, Base64-encoded,
            // in the user's configuration.
            ConfigDb.SaveConfigurationValue(PreferencesTypes.ProtectionInfo, Convert.ToBase64String(prileno.vSIT2.vSecureIT2.SetClearTextPassword("MyPwdCheck")), PreferencesPageTypes.User);
            // The same protection value is saved under two preference keys.
            ConfigDb.SaveConfigurationValue(PreferencesTypes.ProtectionMode, ((int)protection).ToString(), PreferencesPageTypes.User);
            ConfigDb.SaveConfigurationValue(PreferencesTypes.USERMANTYPE, ((int)protection).ToString(), PreferencesPageTypes.User);
        }

        private void CustomizeOfflineMode(bool on, bool switchModules)
        {
            // With switchModules false only the toolbar is adapted and the modules keep their
            // current mode.
            if (switchModules)
                ModuleAccessor.SwitchOfflineMode(on);
            CustomizeToolbarOfflineMode(on);
        }

        private void ExpertModeChanged(bool expertMode)
        {
            // Keeps toolbar and menu in step, persists the choice, then lets the selected tree
            // react.
            toolbarExpertMode.Checked = buttonItemExpertMode.Checked = expertMode;
            ProfileData.SetValue(ProfileKeys.ExpertMode, expertMode);
            if (SelectedTreeViewControl != null)
                SelectedTreeViewControl.ExpertModeChanged();
        }

        private void ExecuteSave()
        {
            if (SelectedTreeViewControl != null)
                SelectedTreeViewControl.SaveTreeNode();
        }

        private void ExecuteLock()
        {
            // Passes LockAction.Reverse to the selected tree; with no tree selected nothing
            // happens.
            if (SelectedTreeViewControl != null)
                SelectedTreeViewControl.LockItem_MenuClick(LockAction.Reverse);
        }

        #endregion

        #region Close and restart

        private bool _Close()
        {
            // Uses the same leave check as closing the window.
            return LeaveActiveTopicPossible();
        }

        private void Desktop_Closing(object sender, CancelEventArgs e)
        {
            // Closing is cancelled when the active topic may not be left, before any layout is
            // saved or modules exit.
            if (!LeaveActiveTopicPossible())
            {
                e.Cancel = true;
                return;
            }
            // Both layouts are written only when SaveLayoutData is set.
            if (SaveLayoutData)
            {
                ConfigDb.SaveConfigurationValue(PreferencesTypes.DesktopLayoutDefinition, dotNetBarManager1.LayoutDefinition);
                ConfigDb.SaveConfigurationValue(PreferencesTypes.NavigationPaneLayoutDefinition, navigationPane1.LayoutDefinition);
            }
            // Modules are exited last, only once the close is certain to go ahead.
            ModuleAccessor.ExitModules();
        }

        private void AskForRestart()
        {
            if (MessageBox.Show(this, GetResources.Res("Desktop.AskForRestart.Text"), GetXmlConfiguration.ApplicationName,
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                RestartApplication();
        }

        private void RestartApplication()
        {
            // Closing first runs the Closing handler, which saves layout and exits the modules
            // before the restart.
            Close();
            StaticRestartApplication();
        }

        /// <summary>
        /// Starts the program again; with ignoreCommandLine the next start leaves out the command line.
        /// </summary>
        private static void StaticRestartApplication(bool ignoreCommandLine = false)
        {
            // The flag is written to the current user's registry key, created if missing, before
            // the restart begins.
            if (ignoreCommandLine)
                using (RegistryKey appKey = Registry.CurrentUser.CreateSubKey(@"Software\prileno\vRD2012"))
                    appKey.SetValue("IgnoreCommandLine", true);
            Application.Restart();
        }

        #endregion

        #region Dialogs

        private static void EnterDialogDatabaseManager(bool restartOnConnect)
        {
            // The dialog is disposed after use; a Retry result, or a connection when
            // restartOnConnect is set, restarts without the command line.
            using (DialogDatabaseManager dialogDb = new DialogDatabaseManager(true))
            {
                dialogDb.ShowDialog();
                if (dialogDb.DialogResult == DialogResult.Retry || (restartOnConnect && dialogDb.Connected))
                    StaticRestartApplication(true);
            }
        }

        private void EnterDialogErrorLog()
        {
            // The three log dialogs differ only in the log type they show, each modal and owned by
            // this window.
            new DialogLogs(LogsDb.LogTypes.error).ShowDialog(this);
        }

        private void EnterDialogChangeLog()
        {
            new DialogLogs(LogsDb.LogTypes.common).ShowDialog(this);
        }

        private void EnterDialogSecurityLog()
        {
            new DialogLogs(LogsDb.LogTypes.security).ShowDialog(this);
        }

        private void EnterDialogAuthorization()
        {
            new DialogSecurityGroups().ShowDialog(this);
        }

        private void EnterDialogPreferences()
        {
            new DialogPreferences().ShowDialog(this);
        }

        private void EnterDialogFind()
        {
            // Find is shown modeless, so the user can keep working, and gets the navigation pane
            // to search through.
            new DialogFind(navigationPane1).Show(this);
        }

        private void EnterDialogInfoAbout()
        {
            new DialogInfoAbout().ShowDialog(this);
        }

        #endregion
    }
}
