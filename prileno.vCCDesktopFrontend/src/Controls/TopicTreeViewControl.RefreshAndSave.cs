using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms; 

using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.User;

using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.User;

using prileno.WinCommonLibC.Helper;

using Resources = prileno.vCCAPI.Resources.ResourcesAccessor;

namespace prileno.vCCDesktopFrontend.Controls
{
    public partial class TopicTreeViewControl : UserControl, ITopicTreeView
    {
        #region Context Menu

        /// <summary>
        /// Setzt die Context Images in das Menu
        /// </summary>
        private void SetContextMenuImages()
        {
            toolStripMenuItemDelete.Image = Resources.StandardImages.GetStandardImage16(StandardImageTypes.Delete);
            toolStripMenuItemSave.Image = Resources.StandardImages.GetStandardImage16(StandardImageTypes.Save);
            toolStripMenuItemLock.Image = Resources.StandardImages.GetStandardImage16(StandardImageTypes.Lock);
            toolStripMenuItemUnlock.Image = Resources.StandardImages.GetStandardImage16(StandardImageTypes.Unlock);
            toolStripMenuItemPrint.Image = Resources.StandardImages.GetStandardImage16(StandardImageTypes.Print);
            toolStripMenuItemExport.Image = Resources.StandardImages.GetStandardImage16(StandardImageTypes.Export);
            toolStripMenuItemImport.Image = Resources.StandardImages.GetStandardImage16(StandardImageTypes.Import);
            toolStripMenuItemHistory.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.Core, "prileno.vCCResources.Icons.scroll_information.ico");
        }

        #endregion

        #region Methods

        #region ChangeCurrentImageId

        /// <summary>
        /// Change the images id of the given item
        /// </summary>
        /// <param name="imageId"></param>
        private void ChangeCurrentImageId(TreeNodeItem item, int imageId)
        {
            NodeObjectType nodeType = m_NodeObjectTypes.GetItem(item.ObjectType);
            // Id 0 means the type's default image; any other id must be a key in
            // ExtendedImageIndex, otherwise nothing changes, not even ExtendedImageId.
            if ((imageId == 0) || ((nodeType.ExtendedImageIndex != null) && (nodeType.ExtendedImageIndex.ContainsKey(imageId.ToString()))))
            {
                int imageIndex;

                if (imageId == 0)
                {
                    imageIndex = nodeType.ImageIndex;
                }
                else
                {
                    imageIndex = nodeType.ExtendedImageIndex[imageId.ToString()];
                }

                // The id is stored before the node is updated, so it stays set even if setting the
                // index throws and only the error is logged.
                item.ExtendedImageId = imageId;
                try
				{
                    item.TreeNode.ImageIndex = imageIndex;
                    item.TreeNode.SelectedImageIndex = imageIndex;
				}
				catch(Exception exc)
				{
                    vCCException.LogError(vCCExceptionType.Error, exc, vCCExceptionSource.PresentationFrontend, "Could not set extended image index on tree node item", false);
				}
            }
        }

        /// <summary>
        /// Refresh the image for the selected item
        /// </summary>
        /// <param name="id"></param>
        public void RefreshImageOfItem(int id)
        {
            TreeNode node = TreeNodeHelper.FindTreeNodeItem(m_treeViewDataItems.Nodes, id);
            if (node != null)
            {
                RefreshImageOfItem((TreeNodeItem)node.Tag);
            }

        }

        /// <summary>
        /// Aktualisiert das Node Image
        /// </summary>
        /// <param name="iitem"></param>
        public void RefreshImageOfItem(ITreeNodeItem iitem)
        {
            TreeNodeItem item = (TreeNodeItem)iitem;
            NodeObjectType nodeType = m_NodeObjectTypes.GetItem(item.ObjectType);
            // Both must be unset to use the default image; a positive ExtendedImageId takes
            // priority over ExtendedImageString.
            if ((item.ExtendedImageId == 0) && (item.ExtendedImageString == string.Empty))
            {
                item.ImageIndex = nodeType.ImageIndex;
            }
            else
            {
                string key = string.Empty;

                if (item.ExtendedImageId > 0)
                {
                    key = item.ExtendedImageId.ToString();
                }
                else
                {
                    key = item.ExtendedImageString;
                }

                // A key that the type does not know falls back to the default image rather than
                // failing.
                if ((nodeType.ExtendedImageIndex != null) && (nodeType.ExtendedImageIndex.ContainsKey(key)))
                {
                    item.ImageIndex = nodeType.ExtendedImageIndex[key];
                }
                else
                {
                    item.ImageIndex = nodeType.ImageIndex;
                }
            }

            // The item's own ImageIndex is also set, so it stays equal to what the node shows.
            item.TreeNode.ImageIndex = item.ImageIndex;
            item.TreeNode.SelectedImageIndex = item.ImageIndex;
        }

        /// <summary>
        /// Change the images id of the current item
        /// </summary>
        /// <param name="imageId"></param>
        public void ChangeCurrentImageId(int imageId)
        {
            TreeNodeItem item = (TreeNodeItem)this.FirstSelectedNode.Tag;
            ChangeCurrentImageId(item, imageId);
        }

        /// <summary>
        /// Change the images id of the item with the specified id
        /// </summary>
        /// <param name="treeNodeItemId"></param>
        /// <param name="imageId"></param>
        public void ChangeCurrentImageId(int treeNodeItemId, int imageId)
        {
            TreeNode node = FindTreeNodeItem(treeNodeItemId);
            if (node != null)
            {
                ChangeCurrentImageId((TreeNodeItem)node.Tag, imageId);
            }
        }

        #endregion

        #region Update Icon Size
        /// <summary>
        /// Method to update the icon size after the configuration of the user has changed
        /// </summary>
        private void UpdateIconSize()
        {
            // Setup the image size
            IconSize iconSize = (IconSize)ProfileData.GetValueAsInt32(ProfileKeys.IconSize, (int)IconSize.Size16x16);
            // Any size other than 24x24, and a missing profile value (which defaults to 16x16),
            // use the 16 pixel list.
            switch (iconSize)
            {
                case IconSize.Size16x16:
                    m_treeViewDataItems.ImageList = m_NodeObjectTypes.Images;
                    break;
                case IconSize.Size24x24:
                    m_treeViewDataItems.ImageList = m_NodeObjectTypes.Images24;
                    break;
                default:
                    m_treeViewDataItems.ImageList = m_NodeObjectTypes.Images;
                    break;
            }
        }
        #endregion

        #region Refresh Tree
        
        public void RefreshTreeViewData()
        {
            try
            {
                // Save the collapsed items
                List<TreeNodeItem> collapsedItems = TreeNodeHelper.GetCollapsedTreeNodeItemsWithLoadChildsOnSelect(m_TreeNodeItems, null);

                // Now load everything
                // the LoadTreeView method will open all sub nodes, which are expanded now
                LoadTreeView(collapsedItems);
            }
            catch (Exception exc)
            {
                vCCException.LogError(vCCExceptionType.Warning, exc, vCCExceptionSource.PresentationFrontend, GetResources.ResError("TopicTreeView.RefreshTreeView.Text"), true);
            }
            finally
            {
                // Both flags are reset on every path, including after an exception, so a failed
                // refresh does not leave leaving the active item blocked.
                m_LeaveActiveItemPossibleOverride = false;
                m_RefreshAction = false;
            }


        }

        //Refresh a tree without updating its own tree states (SaveTreeViewStateForUser) or tree configuration (SaveTreeConfig()). Likes in case the tree is refreshed before closing it.
        public void RefreshTree(TreeNode startNode)
        {
            TreeNode temp = this.FirstSelectedNode;

            if (startNode != null)
            {
                // Copy and Paste stuff
                if (m_CopyAndPaste_TreeNodeItemFrom != null)
                {
                    // Clearing the copy source and putting an empty list on the clipboard drops
                    // references to items that the rebuild replaces.
                    m_CopyAndPaste_TreeNodeItemFrom.Clear();
                    Clipboard.SetDataObject(new DataObject(new List<TreeNodeItem>()), false);
                }

                // The UI nodes and the child item list are both cleared, so the two stay in step
                // before they are rebuilt from the category.
                startNode.Nodes.Clear();
                ((TreeNodeItem)startNode.Tag).ChildTreeNodeItems.Clear();

                m_TreeNodeHelper.CreateChildTreeNodeItemsForCategory(m_NodeObjectTypes.GetItem(((TreeNodeItem)startNode.Tag).ObjectType), (TreeNodeItem)startNode.Tag, false, false);

                foreach (TreeNodeItem t in ((TreeNodeItem)startNode.Tag).ChildTreeNodeItems)
                {
                    startNode.Nodes.Add(TreeNodeHelper.CreateTreeNode(t));
                }

                // Rebuilding the nodes can move the selection; the selection handler only runs
                // when the selected node actually changed.
                if (FirstSelectedNode != temp)
                {
                    TreeViewItemSelected((TreeNodeItem)FirstSelectedNode.Tag);
                }
            }
        }

        //Refreshes the whole tree
        public void RedrawTree()
        {
            m_treeViewDataItems.Refresh();
        }

        public void RefreshTree(int startItemId)
        {
            TreeNode startNode = FindTreeNodeItem(startItemId);

            RefreshTree(startNode);
        }

        /// <summary>
        /// Check if the item is identical to the current item in the UI
        /// </summary>
        /// <param name="source"></param>
        /// <param name="dest"></param>
        /// <returns></returns>
        private bool CheckTreeNodeItemIdentical(TreeNodeItem source, TreeNodeItem dest)
        {
            // Children are compared by position, so the same children in another order count as a
            // difference and cause a rebuild.
            if ((source.Id == dest.Id) && (source.ParentId == dest.ParentId) && (source.Text == dest.Text))
            {
                if (source.ChildTreeNodeItems.Count != dest.ChildTreeNodeItems.Count)
                {
                    return false;
                }

                for (int i = 0; i < source.ChildTreeNodeItems.Count; i++)
                {
                    bool subResult = CheckTreeNodeItemIdentical(source.ChildTreeNodeItems[i], dest.ChildTreeNodeItems[i]);
                    if (!subResult)
                    {
                        return false;
                    }
                }
                return true;
            }
            return false;
        }

        public void RefreshTree(ITreeNodeItem startItem)
        {
            TreeNodeItem search = (TreeNodeItem)(((TreeNodeItem)startItem).Clone());

            // Copy and Paste stuff
            if (m_CopyAndPaste_TreeNodeItemFrom != null)
            {
                m_CopyAndPaste_TreeNodeItemFrom.Clear();
                Clipboard.SetDataObject(new DataObject(new List<TreeNodeItem>()), false);
            }

            NodeObjectType searchType = m_NodeObjectTypes.GetItem(search.ObjectType);
            if (searchType.Category)
            {
                m_TreeNodeHelper.CreateChildTreeNodeItemsForCategory(searchType, search, false, false);
            }
            else if (!searchType.LoadChildsOnSelect || ((TreeNodeItem)startItem).Initialized)
            {
                m_TreeNodeHelper.CreateChildTreeNodeItemsForDataItem(searchType, search, false, false);
            }

            // The compare runs against a clone, so when nothing differs the visible nodes, the
            // selection and the layout are never touched.
            bool identicalResult = CheckTreeNodeItemIdentical((TreeNodeItem)startItem, search);
            if (identicalResult == true)
            {
                // all items are identical, no need to refresh
                return;
            }

            // Read before the nodes are cleared, so the same item can be selected again among the
            // rebuilt nodes; FirstSelectedNode must not be null here.
            TreeNodeItem temp = (TreeNodeItem)FirstSelectedNode.Tag;

            // begin update the user interface
            this.m_treeViewDataItems.SuspendLayout();

            ((TreeNodeItem)startItem).ChildTreeNodeItems.Clear();
            ((TreeNodeItem)startItem).TreeNode.Nodes.Clear();

            if (searchType.Category)
            {
                m_TreeNodeHelper.CreateChildTreeNodeItemsForCategory(searchType, (TreeNodeItem)startItem, false, false);
            }
            else
            {
                m_TreeNodeHelper.CreateChildTreeNodeItemsForDataItem(searchType, (TreeNodeItem)startItem, false, false);
            }

            foreach (TreeNodeItem t in ((TreeNodeItem)startItem).ChildTreeNodeItems)
            {
                ((TreeNodeItem)startItem).TreeNode.Nodes.Add(TreeNodeHelper.CreateTreeNode(t));
            }

            // Matching uses Equals on the items, not node references, because every TreeNode below
            // startItem has just been recreated.
            SelectOldTreeNodeItem(((TreeNodeItem)startItem).TreeNode, temp);

            this.m_treeViewDataItems.ResumeLayout();
        }

        private void SelectOldTreeNodeItem(TreeNode startItem, TreeNodeItem selected)
        {
            foreach (TreeNode t in startItem.Nodes)
            {
                // The first match ends the loop at this level, but a match made inside a deeper
                // recursive call does not stop the outer loop.
                if (((TreeNodeItem)t.Tag).Equals(selected))
                {
                    FirstSelectedNode = t;
                    break;
                }
                else if (t.Nodes != null && t.Nodes.Count > 0)
                {
                    SelectOldTreeNodeItem(t, selected);
                }
            }
        }


        /// <summary>
        /// Unload all TreeNodes und Create them again
        /// </summary>
        public void RefreshTree()
        {
            try
            {
                m_RefreshAction = true;
                if (this.FirstSelectedNode != null)
                {
                    if (this.FirstSelectedNode.IsEditing)
                    {
                        // Ends the label edit and cancels it before the reload, so no pending
                        // label text is applied to a node that is about to be discarded.
                        this.FirstSelectedNode.EndEdit(true);
                    }
                }
                // Returning here still runs the finally block, so m_RefreshAction and the override
                // flag are reset even when the user declines to leave the item.
                if (LeaveActiveItemPossible() == false)
                {
                    return;
                }

                // Passing true keeps the states in memory when offline, so
                // LoadTreeViewStateForUser below can reapply them without writing the local file.
                SaveTreeViewStateForUser(true);

                // Save the collapsed items
                List<TreeNodeItem> collapsedItems = TreeNodeHelper.GetCollapsedTreeNodeItemsWithLoadChildsOnSelect(m_TreeNodeItems, null);

                // now block the leave active item
                m_LeaveActiveItemPossibleOverride = true;

                // Clear the current data
                m_TreeNodeItems.Clear();

                // Now load everything
                // the LoadTreeView method will open all sub nodes, which are expanded now
                LoadTreeView(collapsedItems);

                // Show the tree with the completly loaded items
                ShowTreeView();

                // Set to null, because otherwise the old item is highlighted
                this.FirstSelectedNode = null;

                // Reset the tree state sign                
                m_TreeExpanded = false;

                // m_TreeExpanded was reset just above, so this call always reapplies the saved
                // states; with it still true the call would do nothing.
                LoadTreeViewStateForUser(true);

                // When refreshing the tree, reload the tab pages of the selected item so they refer to the new TreeNodeItems
                if (m_DetailFormTemplate != null && FirstSelectedNode != null)
                {
                    ((TreeNodeItem)FirstSelectedNode.Tag).LoadTabPages((TreeNodeItem)FirstSelectedNode.Tag, m_NodeObjectTypes, m_DetailFormTemplate.TabPageTypes, GetXmlConfiguration.FileMode);
                }
            }
            catch (Exception exc)
            {
                vCCException.LogError(vCCExceptionType.Warning, exc, vCCExceptionSource.PresentationFrontend, GetResources.ResError("TopicTreeView.RefreshTreeView.Text"), true);
            }
            finally
            {
                m_LeaveActiveItemPossibleOverride = false;
                m_RefreshAction = false;
            }
        }

        #endregion

        #region Save and Load Tree State

        /// <summary>
        /// Save the currently expanded items for the current user and topic type
        /// </summary>
        public void SaveTreeViewStateForUser(bool refreshTreeView)
        {
            try
            {
                List<TreeStateItem> states = m_TreeNodeHelper.GetTreeStatesFromNodes(this.TreeViewDataItems.Nodes, null, refreshTreeView);

                // File mode is treated like offline mode: states go to memory during a refresh,
                // and to the local database file otherwise.
                if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
                {
                    if (refreshTreeView)
                    {
                        // if we are offline then save the tree states temporarily in memory
                        this.offline_State = states;
                    }
                    else
                    {
                        // if we are offline then save the tree states to our database file
                        UserSettingsDb.SaveUserTreeStateOffline(states);
                    }
                }
                else
                {
                    // if we are online then save the tree states for the user and the topic in the database
                    UserSettingsDb.SaveUserTreeState(vCCUser.GetUserIdentity().FullName, m_Topic.TopicType, states);
                }
            }
            catch (Exception exc)
            {
                vCCException.LogError(vCCExceptionType.Error, exc, vCCExceptionSource.PresentationFrontend, GetResources.ResError("TopicTreeView.SaveTreeViewState.Text"));
            }
        }



        /// <summary>
        /// Loads the state of the Treeview for the user
        /// </summary>
        public void LoadTreeViewStateForUser(bool selectNode)
        {
            try
            {
                // Once the states have been applied they are not applied again until
                // m_TreeExpanded is reset, as RefreshTree does.
                if (!m_TreeExpanded)
                {
                    List<TreeStateItem> states;

                    // load the tree states from the database
                    if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
                    {
                        // until now the in-memory tree states are null, because we are offline
                        if (this.offline_State == null)
                        {
                            // load the tree states directly from the database
                            this.offline_State = UserSettingsDb.GetUserTreeStateItemsOffline();
                            // No saved states yet: returning early leaves m_TreeExpanded false, so
                            // a later call tries again.
                            if (this.offline_State == null)
                            {
                                // there are no tree states yet in the database
                                return;
                            }
                        }
                        states = this.offline_State;
                    }
                    else
                    {
                        states = UserSettingsDb.GetUserTreeStateItems(vCCUser.GetUserIdentity().FullName, m_Topic.TopicType);
                    }

                    // set the tree states for each tree view node
                    m_TreeNodeHelper.SetTreeStatesForNodes(this.TreeViewDataItems.Nodes, states, selectNode);

                    if (FirstSelectedNode != null)
                    {
                        // ensure that the selected item is visible
                        FirstSelectedNode.EnsureVisible();
                    }

                    m_TreeExpanded = true;

                    // clear main-memory storage
                    this.offline_State = null;
                }
            }
            catch (Exception exc)
            {
                vCCException.LogError(vCCExceptionType.Error, exc, vCCExceptionSource.PresentationFrontend, GetResources.ResError("TopicTreeView.LoadTreeViewState.Text"));
            }
        }

        #endregion

        #region LoadTree

        /// <summary>
        /// Displays the current tree view
        /// </summary>
        private void ShowTreeView()
        {
            this.TreeViewDataItems.Nodes.Clear();

            // The single root item is virtual; only its children become top-level nodes.
            if (m_TreeNodeItems.Count <= 0)
            {
                return;
            }
            for (int i = 0; i < m_TreeNodeItems[0].ChildTreeNodeItems.Count; i++)
            {
                m_treeViewDataItems.Nodes.Add(TreeNodeHelper.CreateTreeNode(m_TreeNodeItems[0].ChildTreeNodeItems[i]));
            }
        }

        /// <summary>
        /// Load the objecttypes of the topic
        /// </summary>
        /// <param name="collapsedItems"></param>
        private void LoadTreeView(List<TreeNodeItem> collapsedItems)
        {
            NodeObjectType rootItem = this.m_NodeObjectTypes.GetVirtualRootItem();

            if (rootItem == null)
            {
                vCCException.LogError(vCCExceptionType.None, vCCExceptionSource.PresentationFrontend,
                    GetResources.ResError("TopicTreeView.NoRootItem.Text"), string.Empty);
                return;
            }

            // Create a new List if not exists
            if (m_TreeNodeItems == null)
            {
                m_TreeNodeItems = new List<TreeNodeItem>();
            }
            // The list is reused, not replaced, so anything holding a reference to m_TreeNodeItems
            // sees the new content.
            m_TreeNodeItems.Clear();

            // To make performance better save the CurrentRole
            m_CurrentRole = ((vCCPrincipal)Thread.CurrentPrincipal).CurrentRole;

            // Die Collapsed Items in den Helper weitergeben
            if ((collapsedItems != null) && collapsedItems.Count == 0)
            {
                collapsedItems = null;
            }

            m_TreeNodeHelper.CollapsedItems = collapsedItems;

            // Create the Category
            bool sql = false;
            m_TreeNodeItems.Add(m_TreeNodeHelper.CreateTreeNodeItemCategory(rootItem, null, sql, false));

            // Nach Gebrauch noch einmal die Collapsed Items loeschen
            m_TreeNodeHelper.CollapsedItems = null;
        }
        #endregion

        #region GetCurrentTreeNode
        /// <summary>
        /// Identifies the current treenode
        /// </summary>
        /// <returns></returns>
        private NodeObjectType GetSelectedTreeNodeType()
        {
            if (CreateItemSilent)
            {
                return m_NodeObjectTypes.GetItem(m_CopySilentTo.ObjectType);
            }
            return m_NodeObjectTypes.GetItem(((TreeNodeItem)FirstSelectedNode.Tag).ObjectType);
        }

        private NodeObjectType GetTreeNodeType(TreeNode node)
        {
            NodeObjectType nodeType = this.m_NodeObjectTypes.GetItem(((TreeNodeItem)node.Tag).ObjectType);
            return nodeType;
        }

        private NodeObjectType GetTreeNodeType(ITreeNodeItem treeNodeItem)
        {
            NodeObjectType nodeType = this.m_NodeObjectTypes.GetItem(treeNodeItem.ObjectType);
            return nodeType;
        }
        #endregion

        #region CheckUniqueName
        /// <summary>
        /// Does this text already used?, Check in SQLDb and NodeList
        /// </summary>
        /// <param name="newText"></param>
        /// <param name="startItem"></param>
        /// <returns></returns>
        public ValidateResults CheckItemTextRules(ITreeNodeItem item, string newText, ITreeNodeItem startItem, bool showMessage, bool directEdit, bool showCancelButton)
        {
            if (startItem == null)
            {
                // With no start item given, the last selected node is used as the scope for the
                // name check.
                startItem = m_LastSelectedTreeNode;
            }
            return TreeNodeHelper.CheckItemTextRules(this, m_Topic.TopicType, item, newText, startItem, showMessage, directEdit, false, showCancelButton);

        }
        #endregion

        #region SaveTreeNodeLabel

        /// <summary>
        /// Saves a new treenode label into the database
        /// </summary>
        /// <param name="newText"></param>
        public bool SaveTreeNodeLabel(string newText)
        {
            TreeNodeItem item;
            NodeObjectType itemType;
            string sOldText;
            bool changeLog = false;

            try
            {
                this.Cursor = Cursors.WaitCursor;

                // Get Current Selected TreeNode
                item = (TreeNodeItem)this.FirstSelectedNode.Tag;

                sOldText = item.Text;
                // The change log entry is only written when the text actually changed; an
                // unchanged name still runs the rules and saves.
                if (item.Text != newText)
                {
                    changeLog = true;
                }

                // Check Rights and Rules for editing labelname
                if (CheckItemTextRules(item, newText, null, true, true, false) !=
                     ValidateResults.DataOk)
                {
                    return false;
                }

                // Items that cannot be renamed skip the save and end with false at the end of the
                // method.
                if (item.CanRename)
                {
                    // The detail form decides first; when it declines, neither the item nor the
                    // database is changed.
                    if (m_DetailFormTemplate.TreeNodeItemRename(newText))
                    {
                        item.Text = newText;

                        // update description as well
                        item.Description = m_DetailFormTemplate.Description;

                        // and save the datatem
                        itemType = m_NodeObjectTypes.GetItem(item.ObjectType);
                        if (!itemType.DynamicDataItems)
                        {
                            DataItemsDb.UpdateDataItem(item);
                            // Reloaded after the update so the item holds what the database
                            // stored, before the change log and the detail form use it.
                            DataItemsDb.ReloadDataItem(ref item);
                        }
                        else
                        {
                            ModuleAccessor.UpdateDynamicDataItem(itemType, item);
                        }

                        /*Datenkonsistenz mit Datenbank gefordert, muss nach dem Update noch einmal gelesen werden*/
                        if (changeLog)
                        {
                            if (!itemType.DynamicDataItems)
                            {
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(
                                    item.Id,
                                    m_Topic.TopicType,
                                    ModuleTypes.Core,
                                    ChangeLogActions.Rename,
                                    "ChangeLogActions.TreeView.Rename",
                                    "@@@@" + (int)item.ObjectType + "|" + sOldText + "|" + newText
                                    );
                            }
                            else
                            {
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(
                                    item.Id,
                                    item.Text,
                                    (int)item.ObjectType,
                                    item.ExternalIdentifier,
                                    m_Topic.TopicType,
                                    ModuleTypes.Core,
                                    ChangeLogActions.Rename,
                                    "ChangeLogActions.TreeView.Rename",
                                    "@@@@" + (int)item.ObjectType + "|" + sOldText + "|" + newText
                                    );
                            }
                        }

                        m_DetailFormTemplate.UpdateInstance(item, false);

                        return true;
                    }

                    return false;
                }
            }
            catch (Exception exc)
            {
                vCCException.LogError(vCCExceptionType.Warning, exc, vCCExceptionSource.PresentationFrontend, "Error when renaming the item", true);
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }

            return false;
        }
        #endregion

        #region SaveTreeNodeItem
        /// <summary>
        /// Asks whether pending changes of the selected item are saved
        /// </summary>
        private bool SaveTreeNodeItem(bool exportImport, bool locking)
        {
            NodeObjectType currentTreeType = null;

            TreeNodeItem nodeitem = (TreeNodeItem)this.FirstSelectedNode.Tag;
            currentTreeType = m_NodeObjectTypes.GetItem(nodeitem.ObjectType);
            // Check for changes
            bool result = m_DetailFormTemplate.TreeNodeItemChanged(true);
            if (result == true)
            {
                // Only asks when the detail form reports changes; with no changes the method
                // returns true without a prompt.
                DialogResult dialogResult = MessageBox.Show(string.Format(Resources.StandardStrings.GetString(StandardStringTypes.SaveChanges), nodeitem.Text), Resources.StandardStrings.GetString(StandardStringTypes.Question), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning);
                if (dialogResult == DialogResult.Yes)
                {
                    // nach der Abfrage wird weitergemacht als wuerde ein Button aus der TabPage gedrueckt, um Konsistenz zu schaffen
                    if (!m_DetailFormTemplate.TreeNodeItemSave())
                    {
                        return false;
                    }
                }
                else if (dialogResult == DialogResult.No)
                {
                    // Declining to save only blocks leaving for tab control views; other view
                    // types continue and the changes are not saved.
                    if (currentTreeType.ViewType == DetailFormViewTypes.TabControl)
                    {
                        return false;
                    }
                }
                else if (dialogResult == DialogResult.Cancel)
                {
                    return false;
                }
            }
            return true;
        }
        #endregion
        #endregion


        #region IDesktopWndProc Members

        public void _WndProc(ref Message m)
        {
            if (this.m_DetailFormTemplate != null)
            {
                // Every tab page that takes window messages gets the same message in turn, so one
                // page can change it before the next.
                List<object> tab_pages = m_DetailFormTemplate.GetTabPagesOfType(typeof(IDesktopWndProc));
                foreach (object obj in tab_pages)
                {
                    ((IDesktopWndProc)obj)._WndProc(ref m);
                }
            }
        }

        #endregion
    }
}
