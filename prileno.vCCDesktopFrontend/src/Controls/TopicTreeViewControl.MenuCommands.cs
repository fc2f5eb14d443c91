using System;
using System.Timers;
using System.Windows.Forms;
using System.Threading;
using System.Collections.Generic;
using System.Xml.XPath;
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCAPI.NewDialog;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.ExceptionHandler;

namespace prileno.vCCDesktopFrontend.Controls
{
    /// <summary>
    /// The control used to show the actual list of refernced modules as well as the current details to all selected
    /// objects
    /// </summary>
	public partial class TopicTreeViewControl : System.Windows.Forms.UserControl, ITopicTreeView
	{
        #region context menu

        /// <summary>
        /// handle the creation of new nodes
        /// </summary>
        private void ContextMenuNew_Clicked(object sender, EventArgs e)
        {
            ToolStripMenuItem tempItem = (ToolStripMenuItem)sender;
            // Nothing is created when no node is selected; the menu item text names the type of
            // the new node.
            if (FirstSelectedNode == null)
                return;
            NewTreeNode(CurrentITreeNodeItem, tempItem.Text);
        }

        /// <summary>
        /// Sets a lock on the current treenode
        /// </summary>
        public void LockItem_MenuClick(LockAction action)
        {
            try
            {
                // In multi-select mode the action passed in is ignored and derived from the menu's
                // lock display type, so all selected nodes get the same action whatever the
                // clicked item said.
                if (m_MultiSelectActive)
                {
                    //all selected nodes are locked without any further verification
                    if (m_CurrentMenuData.LockInfoData.DisplayType == MenuDisplayType.Lock) // lock all 
                        action = LockAction.Lock;
                    else                                                   // unlock all
                        action = LockAction.Unlock;
                    foreach (System.Windows.Forms.TreeNode itemNode in m_coll)
                    {
                        // Each node in m_coll is handled on its own, so an exception on one node
                        // ends the loop and the remaining nodes keep their state.
                        LockTreeNode((TreeNodeItem)itemNode.Tag, true, false, action);
                    }
                }
                else
                {
                    //the current item is locked or unlocked
                    LockTreeNode((TreeNodeItem)FirstSelectedNode.Tag, false, false, action);
                }
            }
            catch (Exception ex)
            {
                // Errors are logged here and not rethrown, so a failed lock never leaves the menu
                // handler with an exception.
                vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.FrontEnd,
                                      "Error when executing the lock operation", true);
            }
        }


        private void menuItemLock_Click(object sender, EventArgs e)
        {
            LockItem_MenuClick(LockAction.Lock);
        }

        private void menuItemUnlock_Click(object sender, EventArgs e)
        {
            LockItem_MenuClick(LockAction.Unlock);
        }

        private void menuItemExport_Click(object sender, EventArgs e)
        {
            ExportTreeNode();
        }


        public void menuItemCut_Click(object sender, EventArgs e)
        {
            AddItemsToCutCopyList(false);
        }
       

		public void menuItemCopy_Click(object sender, EventArgs e)
		{
			AddItemsToCutCopyList(true);
		}

        private void AddItemsToCutCopyList(bool copy)
        {
            // In silent mode the node comes from m_LastSelectedTreeNode and not from the tree
            // selection, and the clipboard is never touched.
            if (CreateItemSilent)
            {
                m_LastSelectedTreeNode.InternalStateCopy = copy;
            }
            else
            {
                ((TreeNodeItem)FirstSelectedNode.Tag).InternalStateCopy = copy;
            }

            // save old format for cut and copy to setClipBoardDataObject because there are different formats, 
            // but the detection of data  is the same
            if (m_CopyAndPaste_TreeNodeItemFrom == null)
            {
                // The list is reused between operations, so a new cut or copy always replaces the
                // previous set and never adds to it.
                m_CopyAndPaste_TreeNodeItemFrom = new List<TreeNodeItem>();
            }
            else
            {
                m_CopyAndPaste_TreeNodeItemFrom.Clear();
            }

            if (m_MultiSelectActive)
            {
                foreach (System.Windows.Forms.TreeNode itemNode in m_coll)
                {
                    // Only the first item carries the copy flag set above, and the paste path
                    // reads only index 0 to decide between copy and move for the whole list.
                    m_CopyAndPaste_TreeNodeItemFrom.Add((TreeNodeItem)itemNode.Tag);
                }
            }
            else if (CreateItemSilent)
            {
                m_CopyAndPaste_TreeNodeItemFrom.Add(m_LastSelectedTreeNode);
            }
            else
            {
                m_CopyAndPaste_TreeNodeItemFrom.Add((TreeNodeItem)FirstSelectedNode.Tag);
            }

            if (!CreateItemSilent)
            {
                // The list is placed on the clipboard only as a marker that paste checks for;
                // paste then reads the same field list and not the clipboard contents.
                Clipboard.SetDataObject(new DataObject(m_CopyAndPaste_TreeNodeItemFrom), false);
            }
            CustomizeToolbar(false);
        }

        public void menuItemPaste_Click(object sender, EventArgs e)
        {
            PasteTreeNodes();
        }

        private void menuItemPrint_Click(object sender, EventArgs e)
        {
            PrintTreeNode();
        }

        private void menuItemPermissions_Click(object sender, EventArgs e)
        {
        }

        #endregion

        #region Keyhandling

        /// <summary>
        /// handling of keydown, checks for ctrl+c, ctrl+v, del and ctrl+x to start the wished actions
        /// </summary>
        private void m_treeViewDataItems_KeyDown(object sender, KeyEventArgs e)
        {
            // The menu state is refreshed first because every key branch below reads the flags of
            // m_CurrentMenuData.
            RefreshObjectMenuState();

            // check del key
            if (e.KeyCode == Keys.Delete)
            {
                // While a label is being edited the key is left unhandled so the edit box deletes
                // text instead of the tree deleting the node.
                if (FirstSelectedNode.IsEditing)
                {
                    e.Handled = false; 
                    return;
                }
                else
                {
                    e.Handled = true;
                    e.SuppressKeyPress = true;
                    // The key press is consumed even when deleting is not allowed, so it never
                    // reaches the tree.
                    if (m_CurrentMenuData.MenuDelete)
                        DeleteTreeNode();
                    return;
                }
            }

            // check exctrl+c
            if (e.KeyCode == Keys.C && m_CurrentMenuData.MenuCopy)
            {
                e.Handled = true;
                e.SuppressKeyPress = true;
                menuItemCopy_Click(null, null);
                return;
            }

            // check exctrl+v
            if (e.KeyCode == Keys.V && m_CurrentMenuData.MenuPaste)
            {
                e.Handled = true;
                e.SuppressKeyPress = true;
                menuItemPaste_Click(null, null);
                return;
            }

            // check exctrl+x
            if (e.KeyCode == Keys.X && m_CurrentMenuData.MenuCut)
            {
                e.Handled = true;
                e.SuppressKeyPress = true;
                menuItemCut_Click(null, null);
                return;
            }

            // This must come before the plain value check below, because both match the same key
            // value and the plain check would otherwise take the Alt combination as well.
            if (e.Modifiers == Keys.Alt && e.KeyCode == Keys.Enter)
            {
                e.Handled = true;
                e.SuppressKeyPress = true;
                propertiesToolStripMenuItem_Click(null, null);
                return;
            }

            if (e.KeyCode == Keys.Enter)
            {
                e.Handled = true;
                e.SuppressKeyPress = true;
                this.m_treeViewDataItems_DoubleClick(null, null);
                return;
            }

            //set focus on the first input field
            if (e.KeyCode == Keys.Tab)
            {
                // The focus moves to the detail form, and the key is suppressed so the tree does
                // not move focus again after that.
                m_DetailFormTemplate.SetFocus();
                e.Handled = true;
                e.SuppressKeyPress = true;
            }
        }

		#endregion

        #region menucommands

        /// <summary>
        ///  handles the save command
        /// </summary>
        private void saveToolStripMenuItem_Click(object sender, EventArgs e)
        {
          SaveTreeNode();
        }

        /// <summary>
        /// handles the rename command
        /// </summary>
        private void renameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            m_LabelEdit = true;
            // The flag is set before editing begins so the label edit handlers can tell that this
            // edit was asked for.
            FirstSelectedNode.BeginEdit();
        }

        /// <summary>
        /// handles the delete command
        /// </summary>
        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DeleteTreeNode();
        }

		/// handle the cut command
		public void cutToolStripMenuItem_Click(object sender, EventArgs e)
		{
            AddItemsToCutCopyList(false);
		}

		/// handle the copy command
		public void copyToolStripMenuItem_Click(object sender, EventArgs e)
		{
            AddItemsToCutCopyList(true);
		}

        /// <summary>
        /// Aktuelle Nodes kopieren oder zu verschieben
        /// </summary>
        private void PasteTreeNodes()
		{
            List<TreeNodeItem> copyAndPasteFrom = new List<TreeNodeItem>();
            IDataObject dataObject = Clipboard.GetDataObject();

            // Clipboard access not allowed in silent mode
            if (CreateItemSilent ||
                // if the clipbarod data contians a correct list of TreeNodeItems
                dataObject.GetDataPresent(typeof(List<TreeNodeItem>)))
            {
                // The items always come from the field, so the clipboard check only decides
                // whether the paste runs at all.
                copyAndPasteFrom = m_CopyAndPaste_TreeNodeItemFrom;

                // Copy or move between multiple modules
                // Get the destination folder. This will be the TreeNode under which the objects are placed
                TreeNode moveTargetTN = null;

                // Determine the destination treenode
                if (CreateItemSilent)
                {
                    // In silent mode the target is the last selected item's node, matching the
                    // source used when the cut or copy list was filled.
                    moveTargetTN = m_LastSelectedTreeNode.TreeNode;
                }
                else
                {
                    moveTargetTN = FirstSelectedNode;
                }

                // Start progress counting (needed for very huge moving and copying operations)
                m_ProgressInfo = null;

                // Copy?
                if (copyAndPasteFrom[0].InternalStateCopy == true)
                {
                    // Index 0 assumes at least one item was collected by a cut or copy before this
                    // point.
                    CopyTreeNode(copyAndPasteFrom, moveTargetTN);
                }
                else // Cut?
                {
                    MoveTreeNode(copyAndPasteFrom, moveTargetTN);
                }

                // Redo proper highlighting
                CustomizeToolbar();
            }
        }

        public void pasteToolStripMenuItem_Click(object sender, EventArgs e)
		{
            PasteTreeNodes();
		}

        /// <summary>
        /// handles the unlock
        /// </summary>
		private void unlockToolStripMenuItem_Click(object sender, EventArgs e)
		{
			LockItem_MenuClick(LockAction.Unlock);
		}

        /// <summary>
        /// handle the lock on the component
        /// </summary>
		private void lockToolStripMenuItem_Click(object sender, EventArgs e)
		{
            LockItem_MenuClick(LockAction.Lock);
		}

        /// <summary>
        /// handle the print command
        /// </summary>
        private void printToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PrintTreeNode();
        }

        /// <summary>
        /// handle the export command
        /// </summary>
        private void exportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ExportTreeNode();
        }

        /// <summary>
        /// handle the import command
        /// </summary>
        private void importToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ImportTreeNode();
        }

        /// <summary>
        /// Find a specified TreeNodeItem.
        /// </summary>
        /// <param name="startNode">The Node to start the search.</param>
        /// <param name="treeNodeItemId">The Id of the TreeNodeItem to search for.</param>
        /// <returns>The TreeNode containing the TreeNodeItem or Null if not found.</returns>
        private TreeNode FindTreeNodeItem(TreeNode startNode, int treeNodeItemId)
        {
            // Is the Id of the current TreeNode what we are looking for?
            if (((TreeNodeItem)startNode.Tag).Id == treeNodeItemId)
            {
                // Every node visited must carry a TreeNodeItem in its Tag, or the cast above
                // throws.
                return startNode;
            }

            // Check the child nodes of the current TreeNode
            foreach (TreeNode currentNode in startNode.Nodes)
            {
                // Perform a recursive search on the current child TreeNode
                TreeNode returnNode = FindTreeNodeItem(currentNode, treeNodeItemId);
                
                // Only return once the entire set of child nodes have been checked
                if (returnNode != null)
                {
                    // A null result means "not in this subtree", so the search goes on with the
                    // next sibling.
                    return returnNode;
                }
            }

            // Return null if the TreeNodeItem was not found
            return null;
        }

        /// <summary>
        /// Find a specified TreeNodeItem in all TreeNodes.
        /// </summary>
        /// <param name="treeNodeItemId">The Id of the TreeNodeItem to search for.</param>
        /// <returns>The TreeNode containing the TreeNodeItem or Null if not found.</returns>
        private TreeNode FindTreeNodeItem(int treeNodeItemId)
        {
            // Check each of the TreeView's root nodes
            foreach (TreeNode currentNode in m_treeViewDataItems.Nodes)
            {
                // Find the TreeNodeItem beginning with the current TreeView root node
                TreeNode returnNode = FindTreeNodeItem(currentNode, treeNodeItemId);
                
                // Only return once all TreeView root nodes have been checked
                if (returnNode != null)
                {
                    return returnNode;
                }
            }

            // Return null if the TreeNodeItem was not found
            return null;
        }

		/// <summary>
		/// Marks the Treenodeitem as selected in the treeview if the Treenodeitem is already loaded in the treeview  
		/// </summary>
		/// <param name="treeNodeItem"></param>
        public void SelectTreeNodeItem(ITreeNodeItem treeNodeItem)
		{
            TreeNodeItem tni = (TreeNodeItem)treeNodeItem;
            FirstSelectedNode = tni.TreeNode;
		}

        /// <summary>
        /// Marks the Treenodeitem as selected in the treeview and switches to the given tab if the
        /// Treenodeitem is already loaded in the treeview  
        /// </summary>
        /// <param name="treeNodeItem"></param>
        /// <param name="tab"></param>
        public void SelectTreeNodeItem(ITreeNodeItem treeNodeItem, TabPageTypes tab)
        {
            TreeNodeItem tni = (TreeNodeItem)treeNodeItem;
            
            // setting this will cause the selectednode_afterselect event to switch to the given tab
            m_PreSelectTabPage = tab;

            // The tab hint is read only while this assignment raises the selection event, so it
            // must be set before and reset right after; otherwise any later selection would also
            // switch tabs.
            FirstSelectedNode = tni.TreeNode;
            
            //remove tab switch
            m_PreSelectTabPage = TabPageTypes.None;
        }

        /// <summary>
        /// Marks the Treenodeitem as selected in the treeview if the Treenodeitem is already loaded in the treeview  
        /// </summary>
        /// <param name="treeNodeItemId"></param>
        public void SelectTreeNodeItem(int treeNodeItemId)
        {
            // Only nodes already loaded in the tree can be found; unloaded items give null and the
            // selection stays as it is.
            TreeNode temp = FindTreeNodeItem(treeNodeItemId);
            if(temp != null)
                FirstSelectedNode = temp;
        }

        /// <summary>
        /// Marks the Treenodeitem as selected in the treeview and switches to the given tab if the
        /// Treenodeitem is already loaded in the treeview  
        /// </summary>
        /// <param name="treeNodeItemId"></param>
        /// <param name="tab"></param>
        public void SelectTreeNodeItem(int treeNodeItemId, TabPageTypes tab)
        {
            TreeNode temp = FindTreeNodeItem(treeNodeItemId);
            if(temp != null)
            {
                // setting this will cause the selectednode_afterselect event to switch to the given tab
                m_PreSelectTabPage = tab;

                // The hint is set and reset only when the node was found, so a failed lookup
                // leaves the next user selection unaffected.
                FirstSelectedNode = temp;
            
                //remove tab switch
                m_PreSelectTabPage = TabPageTypes.None;
            }
        }

        /// <summary>
        /// Returns the Treenodeitem with the given id if the Treenodeitem is already loaded in the treeview  
        /// </summary>
        /// <param name="treeNodeItemId"></param>
        /// <returns>the ITreeNodeItem with the given id 
        /// if the Treenodeitem is not yet loaded, null is returned</returns>
        public ITreeNodeItem GetTreeNodeItem(int treeNodeItemId)
        {
			TreeNode tn = FindTreeNodeItem(treeNodeItemId);
			if(tn != null)
                return (ITreeNodeItem)tn.Tag;
			else
                return null;
        }
		#endregion

        // history of the last selected dataitem
        private void toolStripMenuItemHistory_Click(object sender, EventArgs e)
	    {
            ShowHistoryOfDataItem();
	    }

        public void SwitchMultiSelectMode(bool multiSelect)
        {
            // Repeating the current mode returns early, so the detail panel is not cleared and the
            // selection is not restored twice.
            if (multiSelect == m_MultiSelectActive)
                return;
            
            m_MultiSelectActive = multiSelect;

            if (m_MultiSelectActive)
            {
                //remember the first selected node, 
                //so the detail panel can continue telling the correct info
                m_firstNode = m_treeViewDataItems.SelectedNode;

                //in remote desktop environment we need to be able to perform all actions that are
                //possible with a single item on multiple selected nodes as well!
                if (!GetXmlConfiguration.RemoteDesktop &&
                    GetSelectedTreeNodeType().ViewType != DetailFormViewTypes.RemoteDesktop)
                {
                    // Delete Panel, if a multi select mode was activated
                    m_DetailPanel.Controls.Clear();
                    // The template and last selection are reset together with the panel, so later
                    // commands see no detail form and ExecuteCommand returns false.
                    m_DetailFormTemplate = null;

                    m_LastSelectedTreeNode = null;
                    m_LastSelectedTabPageTypes = null;

                    CustomizeToolbar();
                }
            }
            else
            {
                // Remember current selection to restore it after leaving the multiselect mode
                TreeNode tn = FirstSelectedNode;

                // Remove highlight from all selected nodes
                removePaintFromNodes();
                m_coll.Clear();

                // Restore previous selection
                if (tn == null)
                {
                    // With nothing selected, the first root node is used; this assumes the tree
                    // has at least one root node.
                    tn = m_treeViewDataItems.Nodes[0];
                }
                m_treeViewDataItems.SelectedNode = tn;
                // The item is selected again by hand so the detail panel is rebuilt for the
                // restored node.
                TreeViewItemSelected((TreeNodeItem)tn.Tag);
            }
        }

        // display properties
        private void propertiesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            for (int lv1 = 0; lv1 < contextMenuStrip1.Items.Count; lv1++)
            {
                ToolStripItem tsItem = contextMenuStrip1.Items[lv1];
                // The match ignores case, and every context menu item tagged this way is clicked,
                // not only the first one.
                if (tsItem.Tag != null && tsItem.Tag.ToString().ToUpper().Equals("PROPERTIES"))
                {
                    tsItem.PerformClick();
                }
            }
        }

        public void OpenPropertiesDialog()
        {
            propertiesToolStripMenuItem_Click(null, null);
        }

        // Handles the tree node info
        private void treeNodeItemInfoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            TreeNodeItem CurrentTreeNodeItem = (TreeNodeItem)GetSelectedTreeNode().Tag;
            TabPageTypes activeTabId = TabPageTypes.None;
            // The active tab is shown as None when no detail form or no tab page is open.
            if (m_DetailFormTemplate != null && m_DetailFormTemplate.DetailUserControl.SelectedTabPage != null)
            {
                activeTabId = m_DetailFormTemplate.DetailUserControl.SelectedTabPage.TabPageData.TabPageType.Id;
            }
            // This assumes the object type is known to m_NodeObjectTypes, since the result is read
            // below without a null check.
            NodeObjectType nodeType = m_NodeObjectTypes.GetItem(CurrentTreeNodeItem.ObjectType);
            MessageBox.Show(this, "Id:\t\t" + CurrentTreeNodeItem.Id + Environment.NewLine +
                                  "ObjectType:\t" + (int)CurrentTreeNodeItem.ObjectType + " (" + CurrentTreeNodeItem.ObjectType + ")" + Environment.NewLine +
                                  "ActiveTabId:\t" + (int)activeTabId + " (" + activeTabId.ToString() + ")" + Environment.NewLine +
                                  "ExtraTag:\t\t" + CurrentTreeNodeItem.ExtraTag + Environment.NewLine +
                                  "ParentId:\t\t" + CurrentTreeNodeItem.ParentId + Environment.NewLine +
                                  "TemplateId:\t" + CurrentTreeNodeItem.TemplateId + Environment.NewLine +
                                  "Dynamic:\t\t" + nodeType.DynamicDataItems.ToString() + Environment.NewLine +
                                  "ExternalId:\t" + CurrentTreeNodeItem.ExternalIdentifier + Environment.NewLine,
                                  "TreeNodeItem - Info", 
                                  MessageBoxButtons.OK);
        }

        #region ITopicTreeView Members

        public TreeNodeCollection RootItems
        {
            get { return TreeViewDataItems.Nodes; }
        }

        /// <summary>
        /// Commands go only to the open detail form; with no form the result is false.
        /// </summary>
        public bool ExecuteCommand(ExecuteCommands command)
        {
            if (m_DetailFormTemplate != null)
                return m_DetailFormTemplate.ExecuteCommand(command);
            return false;
        }
        #endregion
    }
}
