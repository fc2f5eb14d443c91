/*
 * Drives the main desktop form's menus, toolbars and status bar. Most menu handlers take the
 * tree-view control that is the first child of the navigation pane's selected panel and pass the
 * command to it, and toolbar handlers call the matching menu handler with null arguments. A tree
 * refresh finds the tree for a topic type by scanning the navigation panels and runs the module
 * accessor's pre-refresh step before reloading. Web links and video status checks call a type in a
 * controls assembly through reflection and log any exception. Preferences, security checks and
 * offline mode decide which security, log and administration items are enabled.
 */
using System;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Threading;
using System.Windows.Forms;
using DevComponents.DotNetBar;

using TD.SandDock;

using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.Resources;

using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;

using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCDesktopFrontend.Dialogs;













namespace prileno.vCCDesktop
{
	internal partial class Desktop : Form, prileno.vCCAPI.Common.IDesktop
	{
        #region Refresh of ToolBarControl

        /// <summary>
        /// Refreshes the data on view.
        /// </summary>
        public void RefreshTreeView(prileno.vCCAPI.TopicTypes topicType)
        {
            // The wait cursor is set before the lookup, so it stays visible while the pre-refresh
            // step and the tree rebuild run.
            this.Cursor = Cursors.WaitCursor;

            // A null result means no navigation panel hosts a tree for this topic type, and the
            // method returns without refreshing anything.
            TopicTreeViewControl ctrlToolBar = GetTreeViewControl(topicType);
            if (ctrlToolBar == null)
                return;

            // The module accessor's pre-refresh step for this topic type runs before the tree
            // control rebuilds its nodes.
            prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.PreRefreshView(topicType);

            ctrlToolBar.RefreshTree();

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Looks only at the first child control of each navigation panel and returns the first
        /// tree whose TopicType matches. A tree placed at a later child index is never found. For
        /// example, if two panels host trees for two topic types, asking for the second type
        /// returns the second panel's tree.
        /// </summary>
        private TopicTreeViewControl GetTreeViewControl(prileno.vCCAPI.TopicTypes topicType)
        {
            foreach (Control c in this.navigationPane1.Controls)
            {
                // Panels with no children are skipped, and this check also guards the index 0
                // access below.
                if (c.Controls != null && c.Controls.Count > 0)
                {
                    if (c.Controls[0] is TopicTreeViewControl)
                    {
                        TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(c.Controls[0]));

                        if (ctrlToolBar.TopicType == topicType)
                            return ctrlToolBar;
                    }
                }
            }

            // A null return tells RefreshTreeView that there is nothing to refresh.
            return null;
        }

        /// <summary>
        /// When withoutUIRefresh is false, this runs the pre-refresh step and the full rebuild
        /// through the one-argument overload first. In both cases it then reloads the matching
        /// tree's data with RefreshTreeViewData. When withoutUIRefresh is true, only the data
        /// reload runs.
        /// </summary>
        public void RefreshTreeView(TopicTypes topicType, bool withoutUIRefresh)
        {
            if (!withoutUIRefresh)
            {
                prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.PreRefreshView(topicType);

                RefreshTreeView(topicType);
            }

            this.Cursor = Cursors.WaitCursor;

            // This uses the same first-child scan as GetTreeViewControl and stops at the first
            // matching tree. If no tree matches, only the cursor changes.
            foreach (Control c in this.navigationPane1.Controls)
            {
                if (c.Controls != null && c.Controls.Count > 0)
                {
                    if (c.Controls[0] is TopicTreeViewControl)
                    {
                        TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(c.Controls[0]));

                        if (ctrlToolBar.TopicType == topicType)
                        {
                            ctrlToolBar.RefreshTreeViewData();
                            break;
                        }
                    }
                }
            }

            this.Cursor = Cursors.Default;
        }

        #endregion

        #region Init Desktop

        /// <summary>
        /// Reloads all themes of the fraphs.
        /// </summary>
        public void ReloadThemes()
        {
            // If the navigation pane has no items, there is no active topic to leave, so the
            // method goes straight to the reload.
            if (navigationPane1.Items.Count > 0)
            {
                // LeaveActiveTopicPossible decides whether the current topic may be left. If it
                // returns false, the method returns without clearing the cache or rebuilding.
                bool bContinue = LeaveActiveTopicPossible();

                if (bContinue)
                {
                    // The selected node is left, with true passed, only when leaving is allowed
                    // and the selected panel hosts a tree. This happens before the module cache is
                    // cleared.
                    if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
                    {
                        TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                        ctrlToolBar.LeaveSelectedTreeNode(true);
                    }
                }

                if (!bContinue)
                    return;
            }

            // The order is clear, load, then rebuild. The module cache is cleared before
            // LoadModules, and CreateDesktop(true) then builds the desktop from the modules just
            // loaded.
            prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.ClearCache();
            prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.LoadModules();

            CreateDesktop(true);
        }
        #endregion

        #region StatusRoow

        /// <summary>
        /// Showing the bar resets its value to 0 and clears the detail label, so a new operation
        /// starts from empty. Hiding the bar leaves its value and text unchanged.
        /// </summary>
        public void SetProgressBarVisible(bool visible)
        {
            if (visible)
            {
                this.progressBarItem1.Value = 0;
                labelItemStatusDetails.Text = string.Empty;
            }

            this.progressBarItem1.Visible = visible;
        }

        /// <summary>
        /// Only one saved text is kept in m_StatusLabelDetails, so a second call overwrites the
        /// first. RestoreProgressBarText writes the stored text back.
        /// </summary>
        public void SaveProgressBarText()
        {
            m_StatusLabelDetails = labelItemStatusDetails.Text;
        }

        /// <summary>
        /// Writes back whatever the last SaveProgressBarText stored. Before any save, the label
        /// gets the field's initial value.
        /// </summary>
        public void RestoreProgressBarText()
        {
            labelItemStatusDetails.Text = m_StatusLabelDetails;
        }

        public void SetProgressBarText(string text)
        {
            labelItemStatusDetails.Text = text;
        }

        /// <summary>
        /// The percentage goes straight to the progress bar item without any clamping.
        /// SetProgressBarVisible(true) resets the value to 0.
        /// </summary>
        public void SetProgressBarPercentage(int percentage)
        {
            this.progressBarItem1.Value = percentage;
        }

        #endregion

        #region Common Desktop Events
        /// <summary>
        /// UI-thread exceptions and app-domain exceptions both go through GlobalExceptionHandler,
        /// so both are logged the same way.
        /// </summary>
        private static void Application_ThreadException(object sender, ThreadExceptionEventArgs e)
        {
            GlobalExceptionHandler(e.Exception);

            return;
        }

        private static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            // ExceptionObject is typed as object and is cast to Exception here, so a thrown object
            // that is not an Exception makes the cast itself throw.
            GlobalExceptionHandler((Exception)e.ExceptionObject);

            return;
        }

        private static void GlobalExceptionHandler(Exception e)
        {
            // Logs the exception with a generic error text taken from the resources. The last
            // argument is true here and in StartAsConnection, while the two video status queries
            // pass false.
            prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error_Exception,
                                e,
                                prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                                prileno.vCCCommonLib.Configuration.GetResources.ResError("Desktop.UnknownException.Error"),
                                true);

            return;
        }

        /// <summary>
        /// Update the Context Menu and Toolbar of UI on Preference Changed
        /// </summary>
        private void CustomizeMenuOnPreferences()
        {
            // The security groups button is enabled only when the overview-group preference is on
            // and the user passes the SecurityGroupsAdmin check. For example, if the preference is
            // on but the check fails, the button is disabled.
            bool val = GetPreferences.GetValueAsBoolean(PreferencesTypes.GeneralUi_ShowOverviewGroup);

            if (val)
            {
                bool val2 = prileno.vCCCommonLib.Security.SecurityAccessor.IsAllowedForSecurityIdent("SecurityGroupsAdmin");

                if (val2)
                {
                    this.buttonItemSecurityGroups.Enabled = true;
                }
                else
                {
                    this.buttonItemSecurityGroups.Enabled = false;
                }
            }
            else
            {
                this.buttonItemSecurityGroups.Enabled = false;
            }

            // The security log button follows the same rule: its preference is read with false as
            // the default, and the SecurityLogRead check must also pass.
            val = GetPreferences.GetValueAsBoolean(PreferencesTypes.SecurityGeneral_EnableSecurityLog, false);

            if (val)
            {
                bool val2 = prileno.vCCCommonLib.Security.SecurityAccessor.IsAllowedForSecurityIdent("SecurityLogRead");

                if (val2)
                {
                    this.buttonItemSecurityLog.Enabled = true;
                }
                else
                {
                    this.buttonItemSecurityLog.Enabled = false;
                }
            }
            else
            {
                this.buttonItemSecurityLog.Enabled = false;
            }
        }

        /// <summary>
        /// Loads the controls assembly from the application's startup folder and finds the caller
        /// type by name. It then calls its weblink method with the URL and display name. Any
        /// failure while loading, creating or invoking is logged with the URL instead of being
        /// thrown.
        /// </summary>
        private void StartAsConnection(string url, string name)
        {
            try
            {
                String typenName = "prileno.vRDControls.TabPages.PublicCaller";

                Assembly a = Assembly.LoadFrom(Path.Combine(Application.StartupPath, "vRDControls.dll"));
                // CreateInstance ignores case, while GetType is called with throwOnError true, so
                // a missing type throws into the catch block instead of returning null.
                Object o = a.CreateInstance(typenName, true);
                Type type = a.GetType(typenName, true);

                MethodInfo mi = type.GetMethod("CallWeblinkFromConsole");
                // The name has "..." removed before the call, so "Support..." becomes "Support".
                // Callers have already removed the ampersand accelerator markers.
                mi.Invoke(o, new object[] { url, name.Replace("...", string.Empty) });
            }
            catch (Exception ex)
            {
                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error_Exception,
                                ex,
                                prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                                "Error opening weblink '" + url + "'",
                                true);
            }
        }

        /// <summary>
        /// Asks the same caller type whether a video is being recorded. It returns false if loading
        /// or invoking fails, or if the result is not a bool.
        /// </summary>
        private bool IsvRdRecordingVideo()
        {
            try
            {
                String typenName = "prileno.vRDControls.TabPages.PublicCaller";

                Assembly a = Assembly.LoadFrom(Path.Combine(Application.StartupPath, "vRDControls.dll"));
                Object o = a.CreateInstance(typenName, true);
                Type type = a.GetType(typenName, true);

                MethodInfo mi = type.GetMethod("IsRecordingVideo");

                // The empty argument array matches a method that takes no parameters. If the call
                // returns null, m.GetType() throws, the exception is logged in the catch block,
                // and the method returns false.
                var m = mi.Invoke(o, new Object[] { });

                if (m.GetType() == typeof(bool))
                    return (bool)m;
            }
            catch (Exception ex)
            {
                // This status query logs with false as the last flag, unlike the weblink error.
                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error_Exception,
                                ex,
                                prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                                "Error getting video recording status",
                                false);
            }

            return false;
        }

        /// <summary>
        /// Works like IsvRdRecordingVideo but calls IsRenderingVideo. Each call loads the assembly
        /// again through LoadFrom and creates a new caller instance.
        /// </summary>
        private bool IsvRdRenderingVideo()
        {
            try
            {
                String typenName = "prileno.vRDControls.TabPages.PublicCaller";

                Assembly a = Assembly.LoadFrom(Path.Combine(Application.StartupPath, "vRDControls.dll"));
                Object o = a.CreateInstance(typenName, true);
                Type type = a.GetType(typenName, true);

                MethodInfo mi = type.GetMethod("IsRenderingVideo");

                var m = mi.Invoke(o, new Object[] { });

                if (m.GetType() == typeof(bool))
                    return (bool)m;
            }
            catch (Exception ex)
            {
                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error_Exception,
                                ex,
                                prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                                "Error getting video rendering status",
                                false);
            }

            return false;
        }

        /// <summary>
        /// Gets the ToolStripItem from barToolbar that is a AddOnMenu with <paramref name="name"/>.
        /// </summary>
        /// <param name="name">The Name of the Menuentry to search for.</param>
        /// <returns><see cref="System.Windows.Forms.ToolStripItem"/>if found, null otherwise.</returns>
        public System.Windows.Forms.ToolStripItem GetAddOnToolStripItem(string name)
        {
            // Returns the first toolbar item whose Tag is the string "AddOnMenu" and whose Text
            // equals name exactly, including case. It returns null if no item matches.
            foreach (System.Windows.Forms.ToolStripItem item in barToolbar.Items)
                if (item.Tag is string && item.Tag.ToString() == "AddOnMenu" && item.Text == name)
                    return item;

            return null;
        }
        #endregion

        #region Menu Events
        private void buttonItemEnvironments_Click(object sender, System.EventArgs e)
        {
            // Opens the database manager dialog, passing false.
            EnterDialogDatabaseManager(false);
        }

        private void buttonItemExit_Click(object sender, System.EventArgs e)
        {
            // _Close runs first, and the form closes only if it returns true.
            if (this._Close())
                this.Close();
        }

        private void buttonItemErrorLog_Click(object sender, System.EventArgs e)
        {
            EnterDialogErrorLog();
        }

        private void buttonItemChangeLog_Click(object sender, System.EventArgs e)
        {
            EnterDialogChangeLog();
        }

        private void buttonItemSecurityLog_Click(object sender, System.EventArgs e)
        {
            EnterDialogSecurityLog();
        }

        private void buttonItemPermissions_Click(object sender, System.EventArgs e)
        {
            EnterDialogAuthorization();
        }

        private void buttonItemOptions_Click(object sender, System.EventArgs e)
        {
            EnterDialogPreferences();
            // The menu is re-evaluated after the preferences dialog, because the dialog may have
            // changed the preferences that CustomizeMenuOnPreferences reads.
            CustomizeMenuOnPreferences();
        }

        private void buttonItemCustomModules_Click(object sender, System.EventArgs e)
        {
            DialogCustomModules modulDialogCustomModules = new DialogCustomModules();

            modulDialogCustomModules.ShowDialog();
        }

        /// <summary>
        /// Erzeugt das Lock Administration Dialog.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonItemOverviewLock_Click(object sender, System.EventArgs e)
        {
            DialogLockAdministration dlgLockAdministration = new DialogLockAdministration();
            dlgLockAdministration.ShowDialog();
        }

        /// <summary>
        /// Refreshes the if on selected Panel the Tree View.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonItemRefreshView_Click(object sender, System.EventArgs e)
        {
            // Refreshes the selected panel's tree through the one-argument RefreshTreeView, using
            // the TopicType of the panel's first child. Nothing happens if no panel is selected.
            this.Cursor = Cursors.WaitCursor;

            if (navigationPane1.SelectedPanel != null)
            {
                RefreshTreeView(((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0])).TopicType);
            }

            this.Cursor = Cursors.Default;
        }

        private void buttonItemResetSettings_Click(object sender, System.EventArgs e)
        {
            DialogResult messageBoxResult = MessageBox.Show(this,
                    GetResources.Res("CommonPreferences.MessageBox.ResetUserLayout.Text"),
                    ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Caption_Question),
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question);

            if (messageBoxResult == DialogResult.Yes)
            {
                // Only if the user answers Yes, the stored dock layout and toolstrip layout are
                // set to empty. SaveLayoutData is then turned off before RestartApplication runs.
                ConfigDb.SaveConfigurationValue(PreferencesTypes.Layout_DockControls, string.Empty);
                ConfigDb.SaveConfigurationValue(PreferencesTypes.GeneralUi_ToolstripLayout, string.Empty);
                SaveLayoutData = false;
                RestartApplication();
            }
        }

        private void buttonItem16x16_Click(object sender, System.EventArgs e)
        {
            buttonItem16x16.Checked = true;
            buttonItem24x24.Checked = false;
            // The icon size is stored under the ToolStripStringTableSize profile key as 0 for
            // 16x16, and the 24x24 handler stores 1. The two check marks always exclude each
            // other, and AskForRestart runs after the value is saved.
            prileno.vCCCommonLib.Configuration.ProfileData.SetValue(prileno.vCCCommonLib.Configuration.ProfileKeys.ToolStripStringTableSize, 0);

            AskForRestart();
        }

        private void buttonItem24x24_Click(object sender, System.EventArgs e)
        {
            buttonItem16x16.Checked = false;
            buttonItem24x24.Checked = true;
            prileno.vCCCommonLib.Configuration.ProfileData.SetValue(prileno.vCCCommonLib.Configuration.ProfileKeys.ToolStripStringTableSize, 1);

            AskForRestart();
        }

        private void buttonItemInfoAbout_Click(object sender, System.EventArgs e)
        {
            EnterDialogInfoAbout();
        }

        private void buttonItemHelpHelp_Click(object sender, System.EventArgs e)
        {
            // Help and Contents both open the help with an empty page name, while Index and Search
            // pass named pages.
            HelpFileCaller.OpenHelpPage(string.Empty);
        }

        private void buttonItemContents_Click(object sender, System.EventArgs e)
        {
            HelpFileCaller.OpenHelpPage(string.Empty);
        }

        private void buttonItemIndex_Click(object sender, System.EventArgs e)
        {
            HelpFileCaller.OpenHelpPage("indexpage");
        }
        private void buttonItemSearch_Click(object sender, System.EventArgs e)
        {
            HelpFileCaller.OpenHelpPage("dhtml_search");
        }


        private void buttonItemNewsAndUpdates_Click(object sender, System.EventArgs e)
        {
            String url = string.Empty;

            // The product version is appended directly to the resource text with no separator, so
            // the resource string must already end with whatever the target expects before the
            // version.
            url += GetResources.Res("Menu.CheckForUpdates.vRD.Url");
            url += Application.ProductVersion;

            // Ampersand accelerator markers are removed from the menu text to make the display
            // name passed to StartAsConnection.
            StartAsConnection(url, buttonItemNewsAndUpdates.Text.Replace("&", ""));
        }

        private void buttonItemOrderLicense_Click(object sender, System.EventArgs e)
        {
            String url = string.Empty;

            url += GetResources.Res("Menu.OrderLicense.vRD.Url");

            StartAsConnection(url, buttonItemOrderLicense.Text.Replace("&", ""));
        }

        private void buttonItemSupport_Click(object sender, System.EventArgs e)
        {
            String url = string.Empty;

            url += GetResources.Res("Menu.Support.vRD.Url");

            StartAsConnection(url, buttonItemSupport.Text.Replace("&", ""));
        }

        private void buttonItemSave_Click(object sender, System.EventArgs e)
        {
            this.ExecuteSave();
        }

        private void buttonItemRename_Click(object sender, System.EventArgs e)
        {
            // Nothing happens if no control has focus.
            if (this.ActiveControl == null)
                return;

            // If the focus is on SandDock (Alerts)
            bool isSandDockvcc = false;

            // When the focus is in a dock container whose active dock control has this fixed Guid,
            // the tree node is renamed. In every other focus case, the rename goes to the detail
            // form.
            if (typeof(TD.SandDock.DockContainer).IsInstanceOfType(this.ActiveControl))
            {
                if (((this.ActiveControl as TD.SandDock.DockContainer).ActiveControl as TD.SandDock.DockControl).Guid == new Guid("ceea246d-6c7f-4a12-ae3e-f44e3467bedf"))
                {
                    isSandDockvcc = true;

                    if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
                    {
                        TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                        ctrlToolBar.RenameTreeNode();
                    }
                }
            }

            // If the focus is on Browser or Matrix etc.
            if (!isSandDockvcc)
            {
                if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
                {
                    TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                    ctrlToolBar.RenameOnDetailForm();
                }
            }
        }

        private void buttonItemDelete_Click(object sender, System.EventArgs e)
        {
            if (this.ActiveControl == null)
                return;

            // If the focus is on SandDock (Alerts)
            if (typeof(TD.SandDock.DockContainer).IsInstanceOfType(this.ActiveControl))
            {
                // Delete acts only in this single dock-control case. With focus anywhere else, the
                // click does nothing.
                if (((this.ActiveControl as TD.SandDock.DockContainer).ActiveControl as TD.SandDock.DockControl).Guid == new Guid("ceea246d-6c7f-4a12-ae3e-f44e3467bedf"))
                {
                    if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
                    {
                        TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                        ctrlToolBar.DeleteSelectedTreeNode();
                    }
                }
            }
        }

        private void buttonItemCut_Click(object sender, System.EventArgs e)
        {
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                // Calls the tree control's own cut menu handler with null sender and event
                // arguments. Copy and paste below are forwarded the same way.
                ctrlToolBar.menuItemCut_Click(null, null);
            }
        }

        private void buttonItemCopy_Click(object sender, System.EventArgs e)
        {
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                ctrlToolBar.menuItemCopy_Click(null, null);
            }
        }

        private void buttonItemPaste_Click(object sender, System.EventArgs e)
        {
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                ctrlToolBar.menuItemPaste_Click(null, null);
            }
        }

        private void buttonItemLock_Click(object sender, System.EventArgs e)
        {
            this.ExecuteLock();
        }

        private void buttonItemImport_Click(object sender, System.EventArgs e)
        {
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                // Import, export, print, history and properties all go to the tree in the selected
                // panel, and they run only if its first child is a tree control.
                ctrlToolBar.ImportTreeNode();
            }
        }

        private void buttonItemExport_Click(object sender, System.EventArgs e)
        {
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                ctrlToolBar.ExportTreeNode();
            }
        }

        private void buttonItemPrint_Click(object sender, System.EventArgs e)
        {
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                ctrlToolBar.PrintTreeNode();
            }
        }

        private void buttonItemHistory_Click(object sender, System.EventArgs e)
        {
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                ctrlToolBar.ShowHistoryOfDataItem();
            }
        }

        private void buttonItemRefresh_Click(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                // Updates the selected object through the tree's UpdateInstance while the wait
                // cursor shows. Like the other handlers, this needs a selected panel.
                ctrlToolBar.UpdateInstance();
            }

            this.Cursor = Cursors.Default;
        }

        private void buttonItemFind_Click(object sender, System.EventArgs e)
        {
            EnterDialogFind();
        }

        private void buttonItemProperties_Click(object sender, System.EventArgs e)
        {
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl)
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                ctrlToolBar.OpenPropertiesDialog();
            }
        }

        #region Toolbar
        /// <summary>
        /// Acts only when the selected panel hosts a tree and toolbarNew's tooltip differs from the
        /// generic New tooltip text from the resources. The current tooltip text is then passed to
        /// NewTreeNode. With the generic text, nothing is created.
        /// </summary>
        private void toolbarNew_Click(object sender, System.EventArgs e)
        {
            // If we are on Detail refresh view
            if (navigationPane1.SelectedPanel.Controls[0] is TopicTreeViewControl &&
                toolbarNew.Tooltip != GetResources.Res("Toolbar.New.ToolTipText"))
            {
                TopicTreeViewControl ctrlToolBar = ((TopicTreeViewControl)(((Control)navigationPane1.SelectedPanel).Controls[0]));
                ctrlToolBar.NewTreeNode(toolbarNew.Tooltip);
            }
        }

        private void toolbarSave_Click(object sender, System.EventArgs e)
        {
            // The toolbar handlers below call the matching menu handlers with null arguments,
            // which those handlers never read.
            buttonItemSave_Click(null, null);
        }

        private void toolbarDelete_Click(object sender, System.EventArgs e)
        {
            buttonItemDelete_Click(null, null);
        }

        private void toolbarLock_Click(object sender, System.EventArgs e)
        {
            buttonItemLock_Click(null, null);
        }

        private void toolbarFind_Click(object sender, System.EventArgs e)
        {
            buttonItemFind_Click(null, null);
        }

        private void toolbarRefreshView_Click(object sender, System.EventArgs e)
        {
            buttonItemRefreshView_Click(null, null);
        }

        private void toolbarRefreshObject_Click(object sender, System.EventArgs e)
        {
            buttonItemRefresh_Click(null, null);
        }

        private void toolbarPrint_Click(object sender, System.EventArgs e)
        {
            buttonItemPrint_Click(null, null);
        }

        private void toolbarImport_Click(object sender, System.EventArgs e)
        {
            buttonItemImport_Click(null, null);
        }

        private void toolbarExport_Click(object sender, System.EventArgs e)
        {
            buttonItemExport_Click(null, null);
        }

        private void toolbarExpertMode_Click(object sender, System.EventArgs e)
        {
            // The toolbar button passes the opposite of its Checked state, while the menu item
            // passes its Checked state unchanged to ExpertModeChanged.
            ExpertModeChanged(!toolbarExpertMode.Checked);
        }

        private void toolbarHelp_Click(object sender, System.EventArgs e)
        {
            buttonItemHelpHelp_Click(null, null);
        }

        private void toolbarNewsAndUpdates_Click(object sender, System.EventArgs e)
        {
            buttonItemNewsAndUpdates_Click(null, null);
        }

        private void buttonItemExpertMode_Click(object sender, System.EventArgs e)
        {
            ExpertModeChanged(buttonItemExpertMode.Checked);
        }
        #endregion

        private void buttonItemReleaseNotes_Click(object sender, System.EventArgs e)
        {
            String url = string.Empty;

            // The release notes path joins the process's current directory, not the startup
            // folder, with a relative path from the resources. So the result depends on the
            // current directory when the menu is clicked.
            url += Path.Combine(Directory.GetCurrentDirectory(), GetResources.Res("Menu.ReleaseNotes.vRD.Url"));

            StartAsConnection(url, buttonItemReleaseNotes.Text.Replace("&", ""));
        }
        #endregion

        /// <summary>
        /// Enables or disables the Toolbar Buttons if you are in offline mode.
        /// </summary>
        /// <param name="on">True if in offline mode, false otherwise.</param>
        private void CustomizeToolbarOfflineMode(bool on)
        {
            // Only administration submenu items and admin toolbar items whose Tag is an
            // AdministrationMenuItem with DisableOffline set are changed. They are disabled in
            // offline mode, and all other items keep their state. The Logs button always follows
            // offline mode.
            foreach (DevComponents.DotNetBar.BaseItem subItem in this.buttonItemAdministration.SubItems)
                if (subItem.Tag is prileno.vCCCommonLib.Factory.AdministrationMenuItem && ((prileno.vCCCommonLib.Factory.AdministrationMenuItem)subItem.Tag).DisableOffline)
                    subItem.Enabled = !prileno.vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode;

            foreach (DevComponents.DotNetBar.BaseItem adminTool in this.barAdminToolbar.Items)
                if (adminTool.Tag is prileno.vCCCommonLib.Factory.AdministrationMenuItem && ((prileno.vCCCommonLib.Factory.AdministrationMenuItem)adminTool.Tag).DisableOffline)
                    adminTool.Enabled = !prileno.vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode;

            buttonItemLogs.Enabled = !prileno.vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode;
        }
	}
}
