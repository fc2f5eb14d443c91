/*
 * This partial class part drives the tree view's export and import wizards, its lock and unlock
 * handling, several ITopicTreeView commands, and the completion and progress handlers of the
 * background delete worker. Export and import both ask the detail form's tab pages for their
 * features. Each feature becomes a page in a DialogWizardTemplate, and the chosen feature is then
 * dispatched back to the matching tab pages. Locking works on the nearest node of the type's
 * LockObjectType. It writes the lock state through LockDb and mirrors it onto the child nodes in
 * memory, with colours and fonts. The delete handlers share m_ProgressInfo, m_DeleteItemList and
 * m_MultiSelectActive with the code that starts backgroundWorkerDeleteItems.
 */
#region using

using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Controls.ImportExport;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ExceptionHandler;
using Configuration = prileno.vCCCommonLib.Configuration;
using User = prileno.vCCAPI.User;

using prileno.vCCDesktopFrontend.Dialogs;

#endregion

namespace prileno.vCCDesktopFrontend.Controls
{
    /// <summary>
    /// UserControl for the Treeview.
    /// </summary>
    public partial class TopicTreeViewControl : System.Windows.Forms.UserControl, prileno.vCCAPI.ITopicTreeView
    {
        /// <summary>
        /// Starts export of the selected treenodeitem.
        /// </summary>
        public void ExportTreeNode()
        {
            // Export only goes ahead when SaveTreeNodeItem(true, false) returns true; on false no
            // wizard is built and nothing is shown.
            if (SaveTreeNodeItem(true, false) == false)
                return;

            DialogWizardTemplate dlg;
            SelectFeature siFeature;
            List<ImportExportDataExtended> features;
            int controlIndex;
            List<object> tabpages;
            ImportExportDataExtended feature;
            DialogResult result;

            try
            {
                // Wizard page 0 is always the SelectFeature chooser. Feature pages are added from
                // index 1 onward, which is why controlIndex starts at 1.
                dlg = new DialogWizardTemplate();
                siFeature = new SelectFeature();

                dlg.AddDetailUserControl(siFeature, 0);

                features = new List<ImportExportDataExtended>();
                controlIndex = 1;

                // Every feature that an ITabPageExport page publishes gets one wizard page, plus
                // one more page for each of its extended user controls, numbered in sequence.
                // Example: page A publishes X with two extended controls and page B publishes Y
                // with none; X gets Page 1 and ExtendedPages [2, 3], and Y gets Page 4.
                tabpages = m_DetailFormTemplate.GetTabPagesOfType(typeof(ITabPageExport));
                foreach (object page in tabpages)
                {
                    foreach (ImportExportData item in ((ITabPageExport)page).ExportFeatures())
                    {
                        feature = new ImportExportDataExtended(item.FeatureName, item.FeatureUserControl, item.ExecuteOnAllTabPages);
                        feature.FeatureExtendedUserControls = item.FeatureExtendedUserControls;

                        // Page stores the wizard index of the feature's main control.
                        // PublishedByTabPage stores the source tab page type, which is used to
                        // dispatch the feature after the wizard closes.
                        feature.Page = controlIndex;
                        feature.Enabled = item.Enabled;
                        feature.PublishedByTabPage = (((ITabPageBase)page).TabPageData).TabPageType;

                        features.Add(feature);

                        // The standard file and folder picker controls get ExportConfiguration set
                        // to true here; ImportTreeNode sets the same flag to false on them.
                        if (typeof(SelectStandardFileControl).IsInstanceOfType(item.FeatureUserControl))
                            ((SelectStandardFileControl)item.FeatureUserControl).ExportConfiguration = true;
                        if (typeof(SelectStandardFolderControl).IsInstanceOfType(item.FeatureUserControl))
                            ((SelectStandardFolderControl)item.FeatureUserControl).ExportConfiguration = true;

                        dlg.AddDetailUserControl(item.FeatureUserControl, controlIndex);
                        // Every feature page is added hidden; only the single-feature case below
                        // makes one visible directly.
                        dlg.SetPageVisibleState(controlIndex, false);
                        controlIndex++;

                        if (item.FeatureExtendedUserControls != null)
                        {
                            foreach (UserControl control in item.FeatureExtendedUserControls)
                            {
                                dlg.AddDetailUserControl(control, controlIndex);
                                dlg.SetPageVisibleState(controlIndex, false);

                                // ExtendedPages is created on first use, so it stays null for
                                // features that have no extended controls.
                                if (feature.ExtendedPages == null)
                                    feature.ExtendedPages = new List<int>();

                                feature.ExtendedPages.Add(controlIndex);

                                controlIndex++;
                            }
                        }
                    }
                }

                // With no features nothing is shown, and the method returns without logging
                // anything.
                if (features.Count == 0)
                    return;

                siFeature.ImportExportFeatures = features;
                // With exactly one feature, the chooser page is hidden and the wizard starts at
                // index 1, that feature's main control. SetFirstFeature preselects it, so the user
                // goes straight to its settings.
                if (features.Count == 1)
                {
                    dlg.SetPageVisibleState(0, false);
                    dlg.SetPageVisibleState(1, true);
                    dlg.StartControlIndex = 1;
                    siFeature.SetFirstFeature();
                }
                dlg.Image = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardImage48(prileno.vCCAPI.Resources.StandardImageTypes.Export16);
                dlg.Text = Configuration.GetResources.Res("General.Wizard.ExportTitle.Text");
                dlg.HelpTopicId = 1018;

                // After OK, the chosen feature runs on every collected tab page when
                // ExecuteOnAllTabPages is set; otherwise it runs only on the tab page type that
                // published it. For each such page, SetTabPageStatus is called before ExportStart.
                result = dlg.ShowWizard();
                if (result == DialogResult.OK && siFeature.SelectedFeature != null)
                {
                    feature = siFeature.SelectedFeature;
                    foreach (object page in tabpages)
                    {
                        if (feature.ExecuteOnAllTabPages == true || (((ITabPageBase)page).TabPageData).TabPageType == feature.PublishedByTabPage)
                        {
                            m_DetailFormTemplate.SetTabPageStatus(((ITabPageBase)page).TabPageData.TabPageType, true, false);
                            ((ITabPageExport)page).ExportStart(feature.FeatureName, feature.FeatureUserControl);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception raised while building the wizard, showing it or running
                // ExportStart ends up here and is logged with the export wizard error text.
                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.BusinessLogicException, ex, prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCCFrontend, Configuration.GetResources.ResError("DialogExportWizard.Error.Text"), true);
            }
        }

        /// <summary>
        /// Imports items in current tabpages.
        /// </summary>
        public void ImportTreeNode()
        {
            // Same precondition as export: a false result from SaveTreeNodeItem(true, false)
            // cancels the import before any wizard is built.
            if (SaveTreeNodeItem(true, false) == false)
                return;

            DialogWizardTemplate dlg;
            SelectFeature siFeature;
            List<ImportExportDataExtended> features;
            int controlIndex;
            List<object> tabpages;
            ImportExportDataExtended feature;
            DialogResult result;

            try
            {
                dlg = new DialogWizardTemplate();
                siFeature = new SelectFeature();

                dlg.AddDetailUserControl(siFeature, 0);

                features = new List<ImportExportDataExtended>();
                controlIndex = 1;

                // Import mirrors ExportTreeNode's page numbering, but it collects ITabPageImport
                // pages and their ImportFeatures.
                tabpages = m_DetailFormTemplate.GetTabPagesOfType(typeof(ITabPageImport));
                foreach (object page in tabpages)
                {
                    foreach (ImportExportData item in ((ITabPageImport)page).ImportFeatures())
                    {
                        feature = new ImportExportDataExtended(item.FeatureName, item.FeatureUserControl, item.ExecuteOnAllTabPages);
                        feature.FeatureExtendedUserControls = item.FeatureExtendedUserControls;

                        feature.Page = controlIndex;
                        feature.Enabled = item.Enabled;
                        feature.PublishedByTabPage = (((ITabPageBase)page).TabPageData).TabPageType;

                        features.Add(feature);

                        // ExportConfiguration is cleared on the shared file and folder picker
                        // controls, the opposite of the export wizard.
                        if (typeof(SelectStandardFileControl).IsInstanceOfType(item.FeatureUserControl))
                            ((SelectStandardFileControl)item.FeatureUserControl).ExportConfiguration = false;
                        if (typeof(SelectStandardFolderControl).IsInstanceOfType(item.FeatureUserControl))
                            ((SelectStandardFolderControl)item.FeatureUserControl).ExportConfiguration = false;

                        dlg.AddDetailUserControl(item.FeatureUserControl, controlIndex);
                        dlg.SetPageVisibleState(controlIndex, false);
                        controlIndex++;

                        if (item.FeatureExtendedUserControls != null)
                        {
                            foreach (UserControl control in item.FeatureExtendedUserControls)
                            {
                                dlg.AddDetailUserControl(control, controlIndex);
                                dlg.SetPageVisibleState(controlIndex, false);

                                if (feature.ExtendedPages == null)
                                    feature.ExtendedPages = new List<int>();

                                feature.ExtendedPages.Add(controlIndex);

                                controlIndex++;
                            }
                        }
                    }
                }

                // No importable features means no wizard is shown.
                if (features.Count == 0)
                    return;

                siFeature.ImportExportFeatures = features;
                // A single feature skips the chooser page and starts the wizard on that feature's
                // page, exactly as in export.
                if (features.Count == 1)
                {
                    dlg.SetPageVisibleState(0, false);
                    dlg.SetPageVisibleState(1, true);
                    dlg.StartControlIndex = 1;
                    siFeature.SetFirstFeature();
                }
                dlg.Image = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardImage48(prileno.vCCAPI.Resources.StandardImageTypes.Import16);
                dlg.Text = Configuration.GetResources.Res("General.Wizard.ImportTitle.Text");
                dlg.HelpTopicId = 1018;

                result = dlg.ShowWizard();
                // Unlike export, the OK branch checks for a null SelectedFeature itself and
                // returns early.
                if (result == DialogResult.OK)
                {
                    feature = siFeature.SelectedFeature;
                    if (feature == null)
                        return;

                    foreach (object page in tabpages)
                    {
                        if (feature.ExecuteOnAllTabPages == true || (((ITabPageBase)page).TabPageData).TabPageType == feature.PublishedByTabPage)
                        {
                            // Matching tab pages are handled one at a time: status set,
                            // ImportStart, then SetTabPageStatusAfterImport for the same tab page
                            // type, before the next page is touched.
                            m_DetailFormTemplate.SetTabPageStatus(((ITabPageBase)page).TabPageData.TabPageType, true, false);
                            ((ITabPageImport)page).ImportStart(feature.FeatureName, feature.FeatureUserControl);
                            // set tabpage status after import
                            m_DetailFormTemplate.SetTabPageStatusAfterImport(((ITabPageBase)page).TabPageData.TabPageType);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions from building the wizard or from any ImportStart are logged with the
                // import wizard error text.
                prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.BusinessLogicException, ex, prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCCFrontend, Configuration.GetResources.ResError("DialogImportWizard.Error.Text"), true);
            }
        }

        //-----------------------------------------
        // ITopicTreeView
        //-----------------------------------------
        #region ITopicTreeView Members

        /// <summary>
        /// Triggered if expertmode changed.
        /// </summary>
        /// <returns></returns>
        public bool ExpertModeChanged()
        {
            // In multi-select mode the detail form is not notified; the method returns true on
            // every path.
            if (m_MultiSelectActive == true)
                return true;

            if (m_DetailFormTemplate != null)
                m_DetailFormTemplate.ExpertModeChanged();

            return true;
        }
        /// <summary>
        /// Shows the history information of the current tag.
        /// </summary>
        public void ShowHistoryOfDataItem()
        {
            // FirstSelectedNode and its Tag must be set; the Tag is cast to TreeNodeItem and its
            // type is looked up in m_NodeObjectTypes.
            TreeNodeItem tagItem = (TreeNodeItem)FirstSelectedNode.Tag;
            NodeObjectType itemType = m_NodeObjectTypes.GetItem(tagItem.ObjectType);

            int externalObjectType = 0;
            string externalIdentifier = string.Empty;

            // Only types with DynamicDataItems pass their object type and external identifier to
            // the change log. All other types pass 0 and an empty string.
            if (itemType.DynamicDataItems)
            {
                externalObjectType = (int)tagItem.ObjectType;
                externalIdentifier = tagItem.ExternalIdentifier;
            }

            DialogChangeLog dlg = new DialogChangeLog(tagItem.Id, tagItem.Text, externalObjectType, externalIdentifier);
            dlg.ShowDialog();
        }
        /// <summary>
        /// Print the contents from the detailview usercontrols.
        /// </summary>
        public void PrintTreeNode()
        {
            m_DetailFormTemplate.PrintTreeNode();
        }
        /// <summary>
        /// Saves the current tree node.
        /// </summary>
        public bool SaveTreeNode()
        {
            // EndEdit(false) finishes an active label edit without cancelling it, before saving.
            // After the save, the tree node text is copied from the detail form's item, so a name
            // changed by the save shows in the tree.
            if (FirstSelectedNode.IsEditing == true)
                FirstSelectedNode.EndEdit(false);

            bool rc = m_DetailFormTemplate.TreeNodeItemSave();
            if (FirstSelectedNode.Text != m_DetailFormTemplate.TreeNodeItem.Text)
                FirstSelectedNode.Text = m_DetailFormTemplate.TreeNodeItem.Text;

            return rc;
        }
        /// <summary>
        /// Delete the selected treenode.
        /// </summary>
        /// <returns></returns>
        public void DeleteSelectedTreeNode()
        {
            // delete node only if it is not being renamed
            if (FirstSelectedNode.IsEditing == false)
                DeleteTreeNode();
        }
        /// <summary>
        /// Renames the selected TreeNode on via the details usercontrol.
        /// </summary>
        public void RenameOnDetailForm()
        {
            // Does nothing when no detail form is loaded.
            if (m_DetailFormTemplate != null)
                m_DetailFormTemplate.RenameOnDetailForm();
        }
        /// <summary>
        /// Call online help.
        /// </summary>
        /// <param name="nav"></param>
        public void EnterHelp(HelpNavigator nav)
        {
            // While multi-select is active, a fixed help topic opens instead of the detail form's
            // context help.
            if (m_MultiSelectActive == true)
            {
                prileno.vCCCommonLib.Helper.HelpFileCaller.OpenHelpTopic(1022);
                return;
            }

            if (m_DetailFormTemplate != null)
                m_DetailFormTemplate.EnterHelp();
        }
        /// <summary>
        /// Create a new TreeNode of type.
        /// </summary>
        /// <param name="type"></param>
        public void NewTreeNode(string type)
        {
            // Without a selection nothing is created; otherwise CurrentITreeNodeItem and the type
            // are passed to the NewTreeNode overload.
            if (FirstSelectedNode == null)
                return;

            NewTreeNode(CurrentITreeNodeItem, type);
        }
        #endregion 
        /// <summary>
        /// Enable TreeNode editing.
        /// </summary>
        public void RenameTreeNode()
        {
            // m_LabelEdit is set before BeginEdit, so it is already true when the label edit
            // starts on the first selected node.
            this.m_LabelEdit = true;
            this.FirstSelectedNode.BeginEdit();
        }

        /// <summary>
        /// Locks or unlocks the given tree node item.
        /// </summary>
        private void LockTreeNode(TreeNodeItem lockItem, bool lockNewItem, bool lockOnCreateItem, LockAction action)
        {
            // Focus is recorded up front so the tree can be reselected at the end, after the
            // toolbar, detail form and context menu have been updated.
            bool treeViewIsFocused = m_treeViewDataItems.Focused;

            TreeNodeItem currNode = lockItem;
            NodeObjectType nodetype = this.m_NodeObjectTypes.GetItem(currNode.ObjectType);

            // The node that is actually locked is the item itself when its type is its own
            // LockObjectType. Otherwise it is the ancestor of that type, found by
            // GetParentTreeNodeItemByType.
            if (currNode.ObjectType == nodetype.LockObjectType)
            {
                lockItem = currNode;
            }
            else
            {
                lockItem = (TreeNodeItem)TreeNodeHelper.GetParentTreeNodeItemByType(nodetype.LockObjectType, lockItem);
            }

            NodeObjectType lockItemType = this.m_NodeObjectTypes.GetItem(lockItem.ObjectType);

            // optimization for multiselect
            if (m_MultiSelectActive == true)
            {
                // Whether to lock or unlock is decided by currNode.Locked, not by action. In
                // multi-select, action is only used to skip nodes that are already in the
                // requested state, so a mixed selection is not toggled back.
                if (currNode.Locked == true && action == LockAction.Lock)
                    return;

                if (currNode.Locked == false && action == LockAction.Unlock)
                    return;
            }

            // A locked current item takes the unlock path; an unlocked one takes the lock path.
            if (currNode.Locked)
            {
                // unlock
                if (lockOnCreateItem)
                    return;

                // End edit
                this.FirstSelectedNode.EndEdit(false);

                // For existing items, SaveTreeNodeItem(false, true) must succeed before unlocking;
                // if it fails, the item stays locked. New items (lockNewItem) skip the save.
                if (lockNewItem == false && SaveTreeNodeItem(false, true) == false)
                    return;

                // The loop walks every ancestor up to the root. A later match overwrites an
                // earlier one, so foundParent ends up as the topmost locked ancestor that locks
                // itself together with its children. If such an ancestor exists, it is unlocked
                // instead of the current item.
                TreeNodeItem foundParent = null;
                TreeNodeItem parentNode = currNode.ParentTreeNodeItem;

                NodeObjectType parentType = null;
                while (parentNode != null)
                {
                    parentType = m_NodeObjectTypes.GetItem(parentNode.ObjectType);
                    if (parentType.LockObjectType != ObjectTypes.None && parentType.LockWithoutChilds == false && parentType.LockObjectType == parentType.ObjectType && parentNode.Locked)
                    {
                        foundParent = parentNode;
                    }
                    parentNode = parentNode.ParentTreeNodeItem;
                }
                if (foundParent == null)
                {
                    parentType = null;
                    lockItem = currNode;
                }
                else
                {
                    lockItem = foundParent;
                    lockItemType = m_NodeObjectTypes.GetItem(foundParent.ObjectType);
                }

                // Only lockItem is written to the database here; the child nodes below are changed
                // in memory only.
                lockItem.ForeColor = TreeNodeHelper.COLOR_NOT_LOCKED;
                lockItem.TreeNode.NodeFont = TreeNodeHelper.FONT_LOCKEDBY_NOBODY;
                lockItem.Locked = false;
                LockDb.UpdateItemLockStatus(lockItem, lockItemType);

                // Update lock-information in the toolbar.
                this.m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Lock, true, this.m_CurrentMenuData.LockInfoData);

                // When the type locks with its children, every node returned by GetTreeNodeChilds
                // gets the unlocked colour, font and flags.
                if (nodetype.LockWithoutChilds == false)
                {
                    List<ITreeNodeItem> rmchilds = TreeNodeHelper.GetTreeNodeChilds(null, lockItem);

                    foreach (TreeNodeItem current in rmchilds)
                    {
                        current.ForeColor = TreeNodeHelper.COLOR_NOT_LOCKED;
                        current.TreeNode.NodeFont = TreeNodeHelper.FONT_LOCKEDBY_NOBODY;
                        current.Locked = false;
                        current.LockedByCurrentUser = false;
                    }
                }
                else
                {
                    // When the type locks without children, only nodes locked by the current user
                    // are unlocked. Each of them is written to LockDb with its own type, and the
                    // nodes below it are reset in memory.
                    List<ITreeNodeItem> rmchilds = TreeNodeHelper.GetTreeNodeChilds(null, lockItem);
                    foreach (TreeNodeItem current in rmchilds)
                    {
                        if (current.LockedByCurrentUser)
                        {
                            current.ForeColor = System.Drawing.SystemColors.WindowText;
                            current.Locked = false;
                            current.LockedByCurrentUser = false;

                            LockDb.UpdateItemLockStatus(current, this.m_NodeObjectTypes.GetItem(current.ObjectType));

                            List<ITreeNodeItem> rmchilds2 = TreeNodeHelper.GetTreeNodeChilds(null, current);
                            foreach (TreeNodeItem current2 in rmchilds2)
                            {
                                current2.ForeColor = TreeNodeHelper.COLOR_NOT_LOCKED;
                                current2.TreeNode.NodeFont = TreeNodeHelper.FONT_LOCKEDBY_NOBODY;
                                current2.Locked = false;
                                current2.LockedByCurrentUser = false;
                            }
                        }
                    }
                }
            }
            else
            {
                // lock
                // Temporary fix for dynamic data-items
                if (nodetype.DynamicDataItems == false)
                    RefreshTree(lockItem);

                // lockedByUser collects lock ids reported by LockDb.GetLockItemsForParent during
                // the child check. They are deleted only after the item's own lock has been
                // written.
                List<int> lockedByUser = new List<int>();

                // The child check runs only when the type allows child data items, locks with its
                // children, and the lock item is not a category. Any blocking child lock shows an
                // information box and leaves everything unlocked.
                if (nodetype.AllowedDataItems != null && nodetype.AllowedDataItems.Count > 0 && nodetype.LockWithoutChilds == false && lockItemType.Category == false)
                {
                    if (this.CheckLockForChilds(lockedByUser, lockItem, nodetype, User.vCCUser.GetUserIdentity().FullName) == false)
                    {
                        MessageBox.Show(this, Configuration.GetResources.Res("TreeView.ChildAlreadyLocked.Information.Text"), Configuration.GetResources.Res("General.MessageBox.Information.Title"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                }

                // The lock is set in memory first and then written. If UpdateItemLockStatus
                // returns false, Locked and LockedBy are reverted and the user is told the item is
                // already locked.
                lockItem.Locked = true;
                lockItem.LockedBy = User.vCCUser.GetUserIdentity().FullName;
                lockItem.LockedByCurrentUser = true;
                if (LockDb.UpdateItemLockStatus(lockItem, lockItemType) == false)
                {
                    lockItem.Locked = false;
                    lockItem.LockedBy = "";
                    MessageBox.Show(this, Configuration.GetResources.Res("TreeView.ItemAlreadyLocked.Information.Text"), Configuration.GetResources.Res("General.MessageBox.Information.Title"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                    return;
                }
                // Runs only after the item's own lock succeeded: each collected lock record is
                // removed by id.
                foreach (int current in lockedByUser)
                {
                    LockDb.DeleteLockById(current);
                }
                lockedByUser.Clear();
                lockedByUser = null;

                lockItem.ForeColor = TreeNodeHelper.COLOR_LOCKED_ITEMS_MYSELF;
                lockItem.TreeNode.NodeFont = TreeNodeHelper.FONT_LOCKEDBY_MYSELF;

                // Update lock-information in the toolbar.
                this.m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Unlock, true, this.m_CurrentMenuData.LockInfoData);


                // With child locking, every node returned by GetTreeNodeChilds is marked locked by
                // the current user in memory; no database write is made for these nodes.
                if (nodetype.LockWithoutChilds == false)
                {
                    List<ITreeNodeItem> rmchilds = TreeNodeHelper.GetTreeNodeChilds(null, lockItem);

                    foreach (TreeNodeItem current in rmchilds)
                    {
                        current.ForeColor = TreeNodeHelper.COLOR_LOCKED_ITEMS_MYSELF;
                        current.TreeNode.NodeFont = TreeNodeHelper.FONT_LOCKEDBY_MYSELF;
                        current.Locked = true;
                        current.LockedByCurrentUser = true;
                    }
                }
                else
                {
                    // For types that lock without children, child locks are taken only on
                    // creation. Each child whose type is its own lock object type gets its own
                    // database lock. A failed write resets that child's flags; a successful one
                    // marks the nodes below it as locked.
                    if (lockOnCreateItem)
                    {
                        List<ITreeNodeItem> childNodes = TreeNodeHelper.GetTreeNodeChilds(null, lockItem);

                        foreach (TreeNodeItem currentChild in childNodes)
                        {
                            NodeObjectType nodetype2 = this.m_NodeObjectTypes.GetItem(currentChild.ObjectType);
                            if (nodetype2.LockObjectType > 0 && nodetype2.LockObjectType == currentChild.ObjectType)
                            {
                                currentChild.ForeColor = TreeNodeHelper.COLOR_LOCKED_ITEMS_MYSELF;
                                currentChild.TreeNode.NodeFont = TreeNodeHelper.FONT_LOCKEDBY_MYSELF;
                                currentChild.Locked = true;
                                currentChild.LockedByCurrentUser = true;
                                currentChild.LockedBy = User.vCCUser.GetUserIdentity().FullName;
                                if (LockDb.UpdateItemLockStatus(currentChild, nodetype2) == false)
                                {
                                    currentChild.Locked = false;
                                    currentChild.LockedByCurrentUser = false;
                                    currentChild.LockedBy = "";
                                }
                                else
                                {
                                    currentChild.ForeColor = TreeNodeHelper.COLOR_LOCKED_ITEMS_MYSELF;
                                    currentChild.TreeNode.NodeFont = TreeNodeHelper.FONT_LOCKEDBY_MYSELF;

                                    List<ITreeNodeItem> rmchilds = TreeNodeHelper.GetTreeNodeChilds(null, currentChild);
                                    foreach (TreeNodeItem current in rmchilds)
                                    {
                                        current.ForeColor = TreeNodeHelper.COLOR_LOCKED_ITEMS_MYSELF;
                                        current.TreeNode.NodeFont = TreeNodeHelper.FONT_LOCKEDBY_MYSELF;
                                        current.Locked = true;
                                        current.LockedByCurrentUser = true;
                                    }
                                }
                            }


                        }
                    }
                }
            }
            // Both the lock and unlock paths end here unless they returned early. The detail form
            // is updated with FirstSelectedNode's item, which is not necessarily lockItem.
            this.CustomizeToolbar(true);

            // TreeNode changed =>
            // start update the instance
            if (m_DetailFormTemplate != null)
                m_DetailFormTemplate.UpdateInstance((TreeNodeItem)this.FirstSelectedNode.Tag, true);

            if (treeViewIsFocused == true)
                TreeViewDataItems.Select();

            // set lock/unlock-menu entries
            CustomizeContextMenu();
        }

        /// <summary>
        /// Check all childs for lock
        /// </summary>
        /// <param name="lockedByUser"></param>
        /// <param name="startItem"></param>
        /// <param name="type"></param>
        /// <param name="userLoggedOn"></param>
        /// <returns></returns>
        private bool CheckLockForChilds(List<int> lockedByUser, TreeNodeItem startItem, NodeObjectType type, string userLoggedOn)
        {
            try
            {
                // Returns true when no blocking child lock is found. For each allowed child type
                // that has a LockObjectType, the database is asked about locks of that type under
                // startItem.Id; a true answer means blocked.
                foreach (ChildNodeObjectType current in type.AllowedDataItems)
                {
                    NodeObjectType childtype = m_NodeObjectTypes.GetItem(current.ChildObjectType);
                    if (childtype.LockObjectType != ObjectTypes.None)
                    {
                        // check database for lock
                        if (LockDb.GetLockItemsForParent(lockedByUser, startItem.Id, childtype.LockObjectType, userLoggedOn))
                            return false;

                        // check tree if child are already loaded
                        foreach (TreeNodeItem child in startItem.ChildTreeNodeItems)
                        {
                            // After the database check, children already loaded in the tree are
                            // checked recursively with the child's type, and any false result ends
                            // the whole check.
                            bool rc = CheckLockForChilds(lockedByUser, child, childtype, userLoggedOn);
                            if (rc == false)
                                return false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged and treated the same as a blocking lock.
                vCCException.LogError(vCCExceptionType.BusinessLogicException, ex, vCCExceptionSource.vCCFrontend, "Error while checking the lock status", true);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Sets strings for contextmenu entries.
        /// </summary>
        private void SetContextMenuStrings()
        {
            // Each context menu item's caption is read from resources by its key.
            this.toolStripMenuItemCut.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Cut.Text");
            this.toolStripMenuItemCopy.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Copy.Text");
            this.toolStripMenuItemPaste.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Paste.Text");
            this.toolStripMenuItemDelete.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Delete.Text");
            this.toolStripMenuItemPrint.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Print.Text");
            this.newToolStripMenuItem.Text = Configuration.GetResources.Res("Desktop.ContextMenu.New.Text");
            this.toolStripMenuItemRename.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Rename.Text");
            this.toolStripMenuItemSave.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Save.Text");
            this.toolStripMenuItemLock.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Lock.Text");
            this.toolStripMenuItemUnlock.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Unlock.Text");
            this.toolStripMenuItemExport.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Export.Text");
            this.toolStripMenuItemImport.Text = Configuration.GetResources.Res("Desktop.ContextMenu.Import.Text");
            this.toolStripMenuItemHistory.Text = Configuration.GetResources.Res("Desktop.ContextMenu.History.Text");
        }


        /// <summary>
        /// Delete object worker completion.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void backgroundWorkerDeleteItems_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Runs when the delete worker finishes. The tree is re-enabled and any pending cut or
            // copy source is dropped.
            this.TreeViewDataItems.Enabled = true;

            this.m_CopyAndPaste_TreeNodeItemFrom = null;

            // Delete name of cut and paste data item from the Clipboard
            Clipboard.SetDataObject(new DataObject(new List<TreeNodeItem>()), false);

            // e.Result is cast to bool; true means the worker reported success.
            if ((bool)e.Result)
            {
                this.m_ProgressInfo.Close();

                // With SupressWarningAfterDeleteAborted set, a successful run only closes the
                // progress dialog; no nodes are removed and DeleteComplete is not called.
                if (TreeNodeHelper.SupressWarningAfterDeleteAborted == false)
                {
                    // remove the first selected node
                    if (this.m_MultiSelectActive || m_DeleteItemList != null)
                    {
                        // Nodes come from m_DeleteItemList when it is set, otherwise from
                        // SelectedNodes in multi-select. They are gathered into a separate list
                        // first, then each is removed from m_coll if present and from the tree.
                        List<TreeNode> nodesToDelete = new List<TreeNode>();

                        if (m_DeleteItemList != null)
                        {
                            foreach (TreeNodeItem currentNode in m_DeleteItemList)
                            {
                                nodesToDelete.Add(currentNode.TreeNode);
                            }
                        }
                        else if (m_MultiSelectActive)
                        {
                            foreach (TreeNode currentNode in this.SelectedNodes)
                            {
                                nodesToDelete.Add(currentNode);
                            }
                        }

                        foreach (TreeNode node in nodesToDelete)
                        {
                            if (this.m_coll.Contains(node))
                            {
                                this.m_coll.Remove(node);
                            }

                            node.Remove();
                        }

                        // Multi-select mode is switched off once its nodes are gone.
                        if (this.m_MultiSelectActive)
                        {
                            this.SwitchMultiSelectMode(false);
                        }
                    }
                    else
                    {
                        // In single selection only FirstSelectedNode is removed.
                        this.FirstSelectedNode.Remove();
                    }

                    if (m_DetailFormTemplate != null)
                        m_DetailFormTemplate.DeleteComplete();
                }
            }
            else
            {
                // On failure, the progress dialog shows its details unless warnings are
                // suppressed, in which case it is closed. Either way the tree is refreshed
                // afterwards.
                if (TreeNodeHelper.SupressWarningAfterDeleteAborted == false)
                {
                    this.m_ProgressInfo.Cursor = Cursors.Default;
                    this.m_ProgressInfo.ShowDetails();
                }
                else
                    this.m_ProgressInfo.Close();

                // refresh current subtree, because some nodes has been deleted (partly deleted subtree)
                RefreshTree();
            }

            // This reset runs on every path: cursor, the active-delete flag and the pending delete
            // list.
            this.Cursor = Cursors.Default;
            this.m_DeleteNodesActive = false;
            m_DeleteItemList = null;
        }
        /// <summary>
        /// Displays the progress bar.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void backgroundWorkerDeleteItems_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // The first progress report creates the dialog, attaches it to the worker, sets the
            // title and initial percentage, and opens it with ShowDialog. ShowDialog is modal, so
            // this call blocks until the dialog closes and skips the Refresh below.
            if (this.m_ProgressInfo == null)
            {
                Cursor.Current = Cursors.WaitCursor;
                this.m_ProgressInfo = new DialogProgessInfo();
                this.m_ProgressInfo.AssignedBackgroundWorker = backgroundWorkerDeleteItems;
                this.m_ProgressInfo.Title = Configuration.GetResources.Res("TopicTreeViewControl.DeleteItems.Title");

                this.m_ProgressInfo.UpdateProgess(deleteProgressText, e.ProgressPercentage);

                this.m_ProgressInfo.Cursor = Cursors.WaitCursor;
                this.m_ProgressInfo.ShowDialog();
                return;
            }
            else
            {
                // Later reports that carry a StatusItem add a line to the dialog; reports without
                // UserState only update the percentage.
                if (e.UserState != null)
                {
                    StatusItem item = null;
                    item = (StatusItem)e.UserState;
                    m_ProgressInfo.AddProgessItem(item.ItemText, item.ItemStatus);
                }
                else
                    m_ProgressInfo.UpdateProgess(deleteProgressText, e.ProgressPercentage);
            }

            this.m_ProgressInfo.Refresh();
        }
    }
}
