/*
 * Handles the topic tree's selection model, subtype changes, the "new item" menu and node copying.
 * BeforeSelect decides whether a click may change the selection, and AfterSelect then updates the
 * shared collection m_coll, the anchor m_firstNode and the highlight colours. Ctrl and Shift are
 * ignored while a create, delete, move or refresh action is running. ChangeCurrentSubType saves
 * the current item first, runs a custom dialog loaded by reflection, and works out which tab pages
 * to add, remove or compare. It also stores the dynamic hidden child types that
 * CreateNewContextMenu reads back later. CopyTreeNode collects all copy requests into one
 * parameter object and creates them in a single run.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections;
using System.Reflection;
using System.Security;
using System.Security.Permissions;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.Security;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCDesktopFrontend.Controls
{
    /// <summary>
    /// The user control is to show treeview
    /// </summary>
    public partial class TopicTreeViewControl : System.Windows.Forms.UserControl, ITopicTreeView
    {
        /// <summary>
        /// Change the current Subtype. This is only possible if the object has a custom dialog attached
        /// Example Server object, can be changed to RDSH or VDI
        /// </summary>
        public void ChangeCurrentSubType()
        {
            // Read before the try block so the catch handler can put the node's name into the
            // error text.
            string currentName = FirstSelectedNode.Text;
            try
            {
                TreeNodeItem tni = (TreeNodeItem)FirstSelectedNode.Tag;
                NodeObjectType node = m_NodeObjectTypes.GetItem(tni.ObjectType);

                // Pending edits on the current item must be saved first; if saving returns false,
                // the method leaves without changing anything.
                if (!SaveTreeNodeItem(false, false))
                {
                    return;
                }

                NewDialogData newData = null;
                ArrayList currentTabPages = null;

                // Only object types that have a custom new-dialog class can change subtype; every
                // other type reaches the final else and returns unchanged.
                if (!String.IsNullOrEmpty(node.CustomNewDialogClass))
                {
                    // The assembly is loaded from the configured path and the class is created by
                    // name with ignoreCase true. An instance that is not an ICustomNewDialog makes
                    // the cast throw, and the catch block logs it.
                    Assembly assemb = Assembly.LoadFrom(node.CustomNewDialogAssembly);
                    object o = assemb.CreateInstance(node.CustomNewDialogClass, true);

                    ICustomNewDialog ci = (ICustomNewDialog)o;
                    ci.NodeObjectType = (INodeObjectType)node;
                    ci.ValidateNewData = new ValidateNewData(PreValidateNewData);
                    ci.CurrentTreeNodeItem = (ITreeNodeItem)tni;
                    // The dialog must also implement ICustomNewDialogChangeSubType. Setting
                    // ChangeSubType puts it in change mode; a dialog without that interface ends
                    // the method with nothing changed.
                    if (typeof(ICustomNewDialogChangeSubType).IsInstanceOfType(o))
                    {
                        (((ICustomNewDialogChangeSubType)o)).ChangeSubType = true;
                    }
                    else
                    {
                        return;
                    }

                    assemb.GetType(node.CustomNewDialogClass, true);
                    // Only OK continues. The new data and the tab page list both come from the
                    // dialog's NewData, and any other result returns.
                    DialogResult dlgResult = ci.StartDialog();
                    if (dlgResult == DialogResult.OK)
                    {
                        newData = ci.NewData;
                        currentTabPages = ci.NewData.TabPages;
                    }
                    else
                    {
                        return;
                    }
                }
                else
                {
                    return;
                }

                SetExtendedImageId(tni, node, newData.ExtendedImageId);
                // save all data itmes which are deeper - childs
                List<TreeNodeItem> deeperDetails = new List<TreeNodeItem>();
                // The list starts with the selected item. For a Citrix Server, its NetScaler
                // Server children are appended, so the same tab page changes are written for each
                // of them.
                deeperDetails.Add(tni);
                // Citrix Server can have multiple controlling cards, only one of the type NetScaler Server is allowed
                if (tni.ObjectType == ObjectTypes.CitrixServer)
                {
                    List<ITreeNodeItem> tniChilds = TreeNodeHelper.GetTreeNodeChilds(null, tni);
                    foreach (ITreeNodeItem i in tniChilds)
                    {
                        if (i.ObjectType == ObjectTypes.NetScalerServer)
                        {
                            deeperDetails.Add((TreeNodeItem)i);
                        }
                    }

                    // The stored hidden child types for this item are fully replaced: all rows are
                    // deleted, then one is inserted per type in newData. A null list leaves none.
                    // CreateNewContextMenu reads these rows to leave types out of the new-item
                    // menu.
                    DataItemsDb.DeleteDynamicHideObjectTypes(tni.Id);

                    if (newData.DynamicHideObjectTypes != null)
                    {
                        foreach (ObjectTypes ot in newData.DynamicHideObjectTypes)
                        {
                            DataItemsDb.InsertDynamicHideObjectTypes(tni.Id, ot);
                        }

                    }
                }

                // Starts as the template's current tab pages. These are compared with the dialog's
                // pages to fill toAdd, toRemove and toCompare.
                ArrayList tabPages = m_DetailFormTemplate.TabPageTypes;
                List<ExtendedTabPageParameter> toRemove = new List<ExtendedTabPageParameter>();
                List<ExtendedTabPageParameter> toAdd = new List<ExtendedTabPageParameter>();
                List<ExtendedTabPageParameter> toCompare = new List<ExtendedTabPageParameter>();

                //First loop for saving every data tree node
                bool firstTreeNode = true;
                bool singleSelectionMixedTypes = false;
                foreach (TreeNodeItem item in deeperDetails)
                {
                    singleSelectionMixedTypes = false;

                    // A ManagementGroup item inside a multi-item list gets empty lists and its own
                    // tab pages from a temporary DetailFormObject. firstTreeNode is reset, so the
                    // lists are worked out again for that item.
                    if (item.ObjectType== ObjectTypes.ManagementGroup && deeperDetails.Count > 1)
                    {
                        toAdd.Clear();
                        toRemove.Clear();
                        toCompare.Clear();
                        tempDetailFormObject = new DetailFormObject(m_NodeObjectTypes.GetItem(item.ObjectType), item, this, m_TreeNodeHelper,
                            m_NodeObjectTypes, null, true);
                        tabPages = tempDetailFormObject.TabPageTypes;
                        firstTreeNode = true;
                        singleSelectionMixedTypes = true;
                    }

                    if (currentTabPages != null)
                    {

                        // The three lists are built only for the first item and then reused for
                        // the later items in deeperDetails. For example, a Citrix Server with two
                        // NetScaler children gets lists derived from the server's tab pages, which
                        // are then applied to all three Ids.
                        if (firstTreeNode)
                        {
                            firstTreeNode = false;

                            //TabPages to add? (if the custom dialog is not adding them, we will add them to avoid orphan objects in table
                            //ext_data_items_tab_app
                            bool addResult = false;
                            // Entries from the dialog can be ExtendedTabPageParameter objects or
                            // bare TabPageTypes values. Bare values are wrapped with default
                            // template, version and role. A page goes to toAdd only if no existing
                            // page matches it on all four keys: type, template, version and role.
                            foreach (object o in currentTabPages)
                            {
                                ExtendedTabPageParameter p = null;
                                if (typeof(ExtendedTabPageParameter).IsInstanceOfType(o))
                                {
                                    p = (ExtendedTabPageParameter)o;
                                }
                                else
                                {
                                    p = new ExtendedTabPageParameter();
                                    p.TabPageType = (TabPageTypes)o;
                                }

                                addResult = true;
                                foreach (TabPageType tpt in tabPages)
                                {
                                    if (p.TabPageType == tpt.Id &&
                                        p.TemplateId == tpt.TemplateId &&
                                        p.VersionId == tpt.VersionId &&
                                        p.RoleId == tpt.RoleId)
                                    {
                                        addResult = false;
                                        break;
                                    }
                                }

                                if (addResult)
                                {
                                    toAdd.Add(p);
                                }
                            }

                            //TabPages to remove? (if the custom dialog is not deleting them, we will remove them to avoid orphan objects in table
                            //ext_data_items_tab_app
                            bool removeResult;
                            // An existing page is kept in two cases: it belongs to the CommonTabs
                            // group and is not the Template or Version tab, or it matches a dialog
                            // entry on all four keys. Every other existing page goes to toRemove.
                            // Example: existing {common X, A, B}, dialog {A, C} gives toAdd {C}
                            // and toRemove {B}; X is kept.
                            foreach (TabPageType tpt in tabPages)
                            {
                                removeResult = false;
                                addResult = true;

                                if (tpt.AssignedGroupId == (int)DataItemGroup.CommonTabs &&
                                    tpt.Id != TabPageTypes.TemplateTab &&
                                    tpt.Id != TabPageTypes.VersionTab)
                                { 
                                        removeResult = true;
                                }
                                else
                                {
                                    ExtendedTabPageParameter etpp;
                                    foreach (object o in currentTabPages)
                                    {
                                        if (typeof(ExtendedTabPageParameter).IsInstanceOfType(o))
                                        {
                                            etpp = (ExtendedTabPageParameter)o;
                                        }
                                        else
                                        {
                                            etpp = new ExtendedTabPageParameter();
                                            etpp.TabPageType = (TabPageTypes)o;
                                        }

                                        if (tpt.Id == etpp.TabPageType &&
                                            tpt.TemplateId == etpp.TemplateId &&
                                            tpt.VersionId == etpp.VersionId &&
                                            tpt.RoleId == etpp.RoleId)
                                        {
                                            removeResult = true;
                                            break;
                                        }
                                    }
                                }

                                if (addResult && !removeResult)
                                {
                                    toRemove.Add(new ExtendedTabPageParameter(tpt.Id, tpt.TemplateId, tpt.VersionId, tpt.RoleId));
                                }
                            }

                            //Templates,version,roles to compare?
                            foreach (TabPageType tpt in tabPages)
                            {
                                // Existing pages that are in neither toAdd nor toRemove go to
                                // toCompare. The Contains checks use whatever equality
                                // ExtendedTabPageParameter defines.
                                ExtendedTabPageParameter item2 = new ExtendedTabPageParameter(tpt.Id, tpt.TemplateId, tpt.VersionId,
                                    tpt.RoleId);

                                if (!toAdd.Contains(item2) && !toRemove.Contains(item2))
                                {
                                    toCompare.Add(item2);
                                }
                            }
                        }
                    }
                    // Normal items get a database row per added page. An item flagged as a
                    // ManagementGroup in a multi-item list instead has toAdd and toCompare
                    // cleared, so only removals apply to it.
                    if (!singleSelectionMixedTypes)
                    {
                        foreach (ExtendedTabPageParameter item2 in toAdd)
                        {
                            DataItemsDb.InsertDataItemTabPage(item.Id, item2.TabPageType, item2.TemplateId, item2.VersionId, item2.RoleId);
                        }
                    }
                    else
                    {
                        toAdd.Clear(); 
                        toCompare.Clear();
                    }

                    // A temporary detail form applies the dialog's NewExtensionObject to the item.
                    // It does this only when there is something to add or compare.
                    if (toAdd.Count > 0 || toCompare.Count > 0)
                    {
                        tempDetailFormObject = new DetailFormObject(m_NodeObjectTypes.GetItem(item.ObjectType), item, this, m_TreeNodeHelper,
                        m_NodeObjectTypes, null, true);

                        tempDetailFormObject.TreeNodeItemUpdateSubType(item, newData.NewExtensionObject, toCompare, toAdd);
                    }

                    // Removed pages are deleted from the database for this item's Id. The template
                    // is then told to drop them as well, once per item whose toRemove list is not
                    // empty.
                    foreach (ExtendedTabPageParameter item2 in toRemove)
                    {
                        DataItemsDb.RemoveDataItemTabPage(item.Id, item2.TabPageType, item2.TemplateId, item2.VersionId, item2.RoleId);
                    }

                    if (toRemove.Count > 0)
                    {
                        m_DetailFormTemplate.TreeNodeItemDeleteTabPages(toRemove, true);
                    }

                    // One change-log entry is written per item. Its text is "@@@@" followed by the
                    // numeric object type, a "|" and the item text.
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(item.Id, m_Topic.TopicType, ModuleTypes.Unknown,
                        ChangeLogActions.ChangeSubType, "ChangeLogActions.TreeView.ChangeSubType", "@@@@" + ((int)item.ObjectType).ToString() + "|" + item.Text);

                    tempDetailFormObject = null;
                }
                // The remembered selection state is cleared only after every item has been
                // written, and then tni is selected again through TreeViewItemSelected.
                m_LastSelectedTreeNode = null;
                m_LastSelectedTabPageTypes = null;
                TreeViewItemSelected(tni);
            }
            catch (Exception ex)
            {

                // Any failure, from loading the dialog to the database calls, lands here and is
                // logged with the node name from before the change. Writes made before the failure
                // are not undone by this method.
                vCCException.LogError(vCCExceptionType.GetData, ex, vCCExceptionSource.TreeView,
                    string.Format(GetResources.ResError("TopicTreeViewControl.ChangeCurrentSubType.Text"), currentName), true);
            }
        }

        /// <summary>
        /// Builds the entries for the "new" menu. Each entry holds a running number, the child
        /// type's menu text, its Default flag as a string and its image. MenuNew is switched off
        /// when no entry has text.
        /// </summary>
        private List<CommonLib.Helper.ListOfValues> CreateNewContextMenu()
        {
            List<CommonLib.Helper.ListOfValues> values = new List<CommonLib.Helper.ListOfValues>();
            NodeObjectType currentNodeType = GetSelectedTreeNodeType();

            List<ObjectTypes> dynamicHideTypes = null;
            int treeNodeItemId = ((TreeNodeItem)FirstSelectedNode.Tag).Id;
            // The counter starts at 1 and is incremented before each add, so the first entry gets
            // the value 2.
            int c = 1;
            // An Id below 1 on a PlugInMng, HypervisorMng or SessionDirectorMng node is handled as
            // PlugIn, HypervisorPool or SessionDirector, so that type's allowed children are
            // offered.
            if (treeNodeItemId < 1)
            {
                if (currentNodeType.ObjectType == ObjectTypes.PlugInMng)
                {
                    currentNodeType = m_NodeObjectTypes.GetItem(ObjectTypes.PlugIn);
                }
                else if (currentNodeType.ObjectType == ObjectTypes.HypervisorMng)
                {
                    currentNodeType = m_NodeObjectTypes.GetItem(ObjectTypes.HypervisorPool);
                }
                else if (currentNodeType.ObjectType == ObjectTypes.SessionDirectorMng)
                {
                    currentNodeType = m_NodeObjectTypes.GetItem(ObjectTypes.SessionDirector);
                }
            }
            foreach (ChildNodeObjectType obj in currentNodeType.AllowedDataItems)
            {
                // Children marked DynamicHide are checked against the hidden types stored per
                // item. The list is loaded once, on the first such child. For a NetScaler Server
                // child, the Id of the ancestor Citrix Server is used, because that is where
                // ChangeCurrentSubType stores the types.
                if (obj.DynamicHide)
                {
                    if (dynamicHideTypes == null)
                    {
                        if (obj.ObjectType == ObjectTypes.NetScalerServer)
                        {
                            // Special handling for adding new NetScaler Server to a Citrix Server
                            treeNodeItemId = TreeNodeHelper.GetParentTreeNodeItemByType(ObjectTypes.CitrixServer, (ITreeNodeItem)(TreeNodeItem)FirstSelectedNode.Tag).Id;
                        }
                        // treeNodeItemId may have just been replaced by the Citrix Server's Id.
                        // That replaced Id is also the one passed to the security check for every
                        // later entry.
                        dynamicHideTypes = DataItemsDb.GetDynamicHideObjectTypes(treeNodeItemId);
                    }
                    if (dynamicHideTypes != null && dynamicHideTypes.Contains(obj.ChildObjectType))
                    {
                        //Do not add to list of options
                        continue;
                    }
                }

                // Children marked ShowItemsOnly are never offered. The others also need the
                // "_CreateSubItems_" permission for this Id and this pair of parent and child
                // types.
                if (!obj.ShowItemsOnly)
                {
                    NodeObjectType cchild = m_NodeObjectTypes.GetItem(obj.ChildObjectType);
                    if (SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItemId, obj.ObjectType, obj.ChildObjectType,
                        "_CreateSubItems_"))
                    {
                        c++;
                        CommonLib.Helper.ListOfValues lov1 =
                            new CommonLib.Helper.ListOfValues(c, cchild.MenuTextForNewItem, obj.Default.ToString());
                        // The menu image is taken from the shared image list at the child type's
                        // ImageIndex.
                        lov1.ExtensionObject = (object)m_NodeObjectTypes.Images.Images[cchild.ImageIndex];
                        values.Add(lov1);
                    }
                }
            }

            // MenuNew is only ever turned off here, never on: it stays true only if at least one
            // entry has non-empty text.
            if (m_CurrentMenuData.MenuNew)
            {
                bool isCreateAllowed = false;
                foreach (CommonLib.Helper.ListOfValues lov in values)
                {
                    //Is one of the items not empty?
                    if (!String.IsNullOrEmpty(lov.Text))
                    {
                        isCreateAllowed = true;
                    }
                }

                m_CurrentMenuData.MenuNew = isCreateAllowed;
            }

            return values;
        }

        /// <summary>
        /// handles the beforeselect event of the treeview
        /// </summary>
        public void m_treeViewDataItems_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            // Exact comparisons, so pressing Ctrl and Shift together counts as neither and gives a
            // plain single selection.
            bool ctrl = (ModifierKeys == Keys.Control);
            bool shift = (ModifierKeys == Keys.Shift);
            // for shift operation, set the beginning node
            if (m_firstNode == null) { m_firstNode = FirstSelectedNode; }
            // whenever new nodes are to be created, do not allow multiple select
            if (m_CreateNodesActive || m_DeleteNodesActive || m_MoveNodesActive || m_RefreshAction)
            {
                ctrl = false;
                shift = false;
            }
            // CTRL Operation
            if (ctrl)
            {
                // if node exists allow deselect
                if (m_coll.Contains(e.Node))
                {
                    // A Ctrl-click on a node that is already selected deselects it. The selection
                    // change is cancelled, and the other nodes are repainted without it.
                    e.Cancel = true;
                    removePaintFromNodes();
                    m_coll.Remove(e.Node);
                    paintSelectedNodes();
                    return;
                }
                else
                {
                    // Ctrl may only add a node whose object type matches the first selected node.
                    // GPOServerMng is treated as XenServer on both sides, so those nodes can be
                    // mixed with XenServer nodes.
                    NodeObjectType currentNodeType = m_NodeObjectTypes.GetItem(((TreeNodeItem)FirstSelectedNode.Tag).ObjectType);
                    NodeObjectType candidateNodeType = m_NodeObjectTypes.GetItem(((TreeNodeItem)e.Node.Tag).ObjectType);
                    if (currentNodeType.ObjectType == ObjectTypes.GPOServerMng)
                    {
                        // this virtual Menu is "XenServer" for new items, allow the flag MultiActionOnChildItems to handle these types            
                        currentNodeType = m_NodeObjectTypes.GetItem(ObjectTypes.XenServer);
                    }
                    if (candidateNodeType.ObjectType == ObjectTypes.GPOServerMng)
                    {
                        // this virtual Menu is "XenServer" for new items, allow the flag MultiActionOnChildItems to handle these types            
                        candidateNodeType = m_NodeObjectTypes.GetItem(ObjectTypes.XenServer);
                    }
                    // allow select if of similar object type
                    if (currentNodeType.ObjectType != candidateNodeType.ObjectType)
                    {
                        e.Cancel = true;
                        return;
                    }
                    // some accepted nodes like servers are a special case -> its childs must belong to the same office client
                    // validate this special case
                    if (currentNodeType.MultiSelectParent != ObjectTypes.Unknown)
                    {
                        // For types with a MultiSelectParent, both nodes must have the same
                        // ancestor item of that type. The two items are compared by reference.
                        ITreeNodeItem currentParent = TreeNodeHelper.GetParentTreeNodeItemByType(currentNodeType.MultiSelectParent, CurrentITreeNodeItem, false);
                        ITreeNodeItem candidateParent = TreeNodeHelper.GetParentTreeNodeItemByType(currentNodeType.MultiSelectParent, (ITreeNodeItem)e.Node.Tag, false);
                        if (currentParent != candidateParent)
                        {
                            e.Cancel = true;
                            return;
                        }
                    }
                }
            }
            // SHIFT Operation
            if (shift)
            {
                // Shift ranges are only allowed between siblings under the same non-null parent.
                // Two root nodes are refused, and so are nodes with different parents.
                if ((m_firstNode.Parent == null) && (e.Node.Parent == null))
                {
                    e.Cancel = true;
                    return;
                }
                if (!(m_firstNode.Parent != null && m_firstNode.Parent.Equals(e.Node.Parent)))
                {
                    e.Cancel = true;
                    return;
                }
            }
            // allow changing to a single select only if no other form actions are going on
            if (!ctrl && m_MultiSelectActive && m_coll.Contains(e.Node))
            {
                e.Cancel = true;
                return;
            }
            // A plain click, or a Ctrl-click before multi-select mode starts, first asks
            // LeaveActiveItemPossible. If leaving is refused, the click is cancelled and the
            // highlights stay.
            if (!ctrl || (ctrl && !m_MultiSelectActive))
            {
                e.Cancel = !LeaveActiveItemPossible();
                if (!e.Cancel)
                {
                    removePaintFromNodes();
                }
            }
            // These assignments also run when the click was cancelled through
            // LeaveActiveItemPossible. A Shift click keeps the old anchor.
            m_lastNode = e.Node;
            if (!shift)
            {
                m_firstNode = e.Node;
            }
        }
        /// <summary>
        /// handles the afterselect event of the treeview
        /// </summary>
        private void m_treeViewDataItems_AfterSelect(object sender, TreeViewEventArgs e)
        {
            bool ctrl = (ModifierKeys == Keys.Control);
            bool shift = (ModifierKeys == Keys.Shift);
            if (m_CreateNodesActive || m_DeleteNodesActive || m_MoveNodesActive || m_RefreshAction)
            {
                ctrl = false;
                shift = false;
            }
            // Ctrl toggles the clicked node: it is added if missing, otherwise removed. The
            // remaining nodes are then repainted.
            if (ctrl)
            {
                if (!m_coll.Contains(e.Node))
                {
                    m_coll.Add(e.Node);
                }
                else
                {
                    removePaintFromNodes();
                    m_coll.Remove(e.Node);
                }
                paintSelectedNodes();
            }
            else if (shift)
            {
                Queue addQueue = new Queue();
                TreeNode node = m_firstNode;
                if (node == null) return;
                TreeNode node2 = e.Node;
                // If one node is an ancestor of the other, they are swapped if needed so that node
                // is the ancestor. The walk then goes from the lower node up to and including the
                // ancestor. Example: anchor A, click on grandchild G adds G, G's parent and A.
                bool isInBetween = isParent(m_firstNode, e.Node);
                if (!isInBetween)
                {
                    isInBetween = isParent(node2, node);
                    if (isInBetween)
                    {
                        TreeNode temp = node; node = node2; node2 = temp;
                    }
                }
                if (isInBetween)
                {
                    for (TreeNode tmp = node2; tmp != node.Parent; tmp = tmp.Parent)
                    {
                        if (!m_coll.Contains(tmp)) addQueue.Enqueue(tmp);
                    }
                }
                else if (((node.Parent == null) && (node2.Parent == null)) || (node.Parent != null && node.Parent.Nodes.Contains(node2)))
                {
                    int index1 = node.Index;
                    int index2 = node2.Index;
                    if (index2 < index1)
                    {
                        TreeNode temp = node; node = node2; node2 = temp;
                        index1 = node.Index;
                        index2 = node2.Index;
                    }
                    TreeNode tmp = node;
                    for (; index1 <= index2; index1++)
                    {
                        if (!m_coll.Contains(tmp)) addQueue.Enqueue(tmp);
                        tmp = tmp.NextNode;
                    }
                }
                else
                {
                    // Nodes that are neither related nor siblings add only the two endpoints.
                    if (!m_coll.Contains(node)) addQueue.Enqueue(node);
                    if (!m_coll.Contains(node2)) addQueue.Enqueue(node2);
                }
                // Queued nodes are appended after the existing ones; nodes already selected were
                // skipped when queuing. The anchor then moves to the clicked node.
                m_coll.AddRange(addQueue);
                paintSelectedNodes();
                m_firstNode = e.Node;
            }
            else
            {
                // A plain click replaces the whole selection with the clicked node.
                if (m_coll != null && m_coll.Count > 0)
                {
                    removePaintFromNodes();
                    m_coll.Clear();
                }
                m_coll.Add(e.Node);
            }
            // Exactly one selected node leaves multi-select mode, shows the item, and focuses the
            // tree unless its type sets DoNotFocusAfterSelect. Any other count switches
            // multi-select mode on.
            if (m_coll.Count == 1)
            {
                if (m_MultiSelectActive)
                {
                    SwitchMultiSelectMode(false);
                }
                if (e.Node.Tag != null)
                {
                    TreeNodeItem item = (TreeNodeItem)e.Node.Tag;
                    NodeObjectType node = m_NodeObjectTypes.GetItem(item.ObjectType);

                    TreeViewItemSelected(item);

                    if (!node.DoNotFocusAfterSelect)
                    {
                        if (!TreeViewDataItems.Focused)
                        {
                            TreeViewDataItems.Focus();
                        }
                    }
                }
            }
            else
            {
                if (!m_MultiSelectActive)
                {
                    SwitchMultiSelectMode(true);
                }
            }
            // The toolbar is refreshed after every selection so its state matches the current
            // selection.
            CustomizeToolbar();
        }

        // Find whether the current node is a parent of the other one.
        protected bool isParent(TreeNode parentNode, TreeNode childNode)
        {
            /** if the select nodes are equal return true */
            if (parentNode == childNode) return (true);
            // Walks up from childNode one parent at a time. The result is true when parentNode is
            // an ancestor at any depth, or is the same node. Example: the root against its
            // grandchild returns true after two steps.
            TreeNode temp = childNode;
            bool status = false;
            while (status == false && temp != null)
            {
                if (temp.Parent == parentNode) { status = true; break; }
                temp = temp.Parent;
            }
            return (status);
        }
        // sets the selected colours for the nodes in the treeview
        protected void paintSelectedNodes()
        {
            foreach (TreeNode tn in m_coll)
            {
                // Selected nodes use the system highlight colours, which removePaintFromNodes
                // replaces later.
                tn.BackColor = System.Drawing.SystemColors.Highlight;
                tn.ForeColor = System.Drawing.SystemColors.HighlightText;
            }
        }
        // removes the selected colours for the nodes in the treeview
        protected void removePaintFromNodes()
        {
            // Restores each node's lock colour: locked by the current user, locked by another
            // user, or not locked. The background is set back to the tree's own colour. Each
            // node's Tag must be a TreeNodeItem.
            if (m_coll.Count == 0) return;
            TreeNodeItem tni;
            foreach (TreeNode tn in m_coll)
            {
                tni = (TreeNodeItem)tn.Tag;
                if (tni.Locked)
                {
                    if (tni.LockedByCurrentUser)
                    {
                        tn.ForeColor = TreeNodeHelper.COLOR_LOCKED_ITEMS_MYSELF;
                    }
                    else
                    {
                        tn.ForeColor = TreeNodeHelper.COLOR_LOCKED_ITEMS_OTHERUSER;
                    }
                }
                else
                {
                    tn.ForeColor = TreeNodeHelper.COLOR_NOT_LOCKED;
                }
                tn.BackColor = m_treeViewDataItems.BackColor;
            }
        }

        /// <summary>
        /// Turns each source item into a NewDialogData inside one shared CreateItemsParameter.
        /// Creation runs once at the end: synchronously in silent mode, otherwise on
        /// backgroundWorkerNewItems.
        /// </summary>
        private void CopyTreeNode(List<TreeNodeItem> nodesFrom, TreeNode nodeOver)
        {
            Cursor.Current = Cursors.WaitCursor;

            // The copy-aborted warning flag is reset before each copy run.
            TreeNodeHelper.SupressWarningAfterCopyAborted = false;

            CreateItemsParameter p = new CreateItemsParameter();
            foreach (TreeNodeItem n in nodesFrom)
            {
                TreeNodeItem tniNodeFrom = null;
                TreeNodeItem tniNodeTo = null;
                // In an interactive copy, the source parent and the target come from the tree. In
                // silent mode they come from the fields m_CopySilentFromParent and m_CopySilentTo.
                if (!CreateItemSilent)
                {
                    TreeNode nodeFrom = n.TreeNode.Parent;
                    tniNodeFrom = (TreeNodeItem)nodeFrom.Tag;
                    tniNodeTo = (TreeNodeItem)nodeOver.Tag;
                }
                else
                {
                    tniNodeFrom = m_CopySilentFromParent;
                    tniNodeTo = m_CopySilentTo;
                }
                NodeObjectType node = (NodeObjectType)m_NodeObjectTypes.GetItem((n).ObjectType);


                // For types limited to one ancestor type, the source and the target must have the
                // same ancestor of that type, compared by Id. Otherwise a message is shown and the
                // whole copy stops before anything is created. This check runs only in interactive
                // copies.
                if (node.CopyOnlyInsideObjectType != ObjectTypes.Unknown)
                {
                    if (!CreateItemSilent)
                    {
                        ITreeNodeItem parentItem = TreeNodeHelper.GetParentTreeNodeItemByType(node.CopyOnlyInsideObjectType, (ITreeNodeItem)n, true);
                        int compareSource = parentItem.Id;
                        int compareDest = TreeNodeHelper.GetParentTreeNodeItemByType(node.CopyOnlyInsideObjectType, (ITreeNodeItem)tniNodeTo, true).Id;

                        if (compareSource != compareDest)
                        {


                            MessageBox.Show(this, string.Format(GetResources.Res("TopicTreeViewControl.CopyOnlyInsideParent.Text"), parentItem.Text),
                                ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.WarningCaption),
                                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }
                    }
                }

                DetailFormObject detailForm;
                // Report-view types reuse the template detail form; every other type gets a
                // temporary form for this item.
                if (node.ViewType == DetailFormViewTypes.Report)
                {
                    detailForm = m_DetailFormTemplate;
                }
                else
                {
                    detailForm = new DetailFormObject(node, n, this, m_TreeNodeHelper, m_NodeObjectTypes, null, true);
                }

                // Items that IsCopyAllowed refuses are skipped without a message or a log entry.
                if (detailForm.IsCopyAllowed(tniNodeFrom))
                {
                    NewDialogData nItem = new NewDialogData();
                    nItem.ObjectType = n.ObjectType;
                    nItem.NewText = n.Text;
                    nItem.CopySourceItem = n;
                    // Start item, node type and copy source are overwritten for each allowed item,
                    // so the values of the last allowed item stay in p.
                    p.StartTreeNodeItem = tniNodeTo;
                    p.NodeObjectType = node;
                    if (p.NewItems == null) p.NewItems = new List<NewDialogData>();
                    p.NewItems.Add(nItem);
                    p.CopyTreeNodeItem = true;
                    p.CopyTreeNodeItemSource = n;
                    p.GeneratedName = true;
                    p.StartInEditMode = false;
                    // Dynamic data items are logged with their text, type and external identifier.
                    // Other items use the shorter log call. Both record the item, source parent
                    // and target names after "@@@@".
                    if (node.DynamicDataItems == false)
                    {
                        // This call did not log external identifier
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(n.Id, m_Topic.TopicType, ModuleTypes.Unknown,
                        ChangeLogActions.Copy, "ChangeLogActions.TreeView.Copy2", 
                        "@@@@" +((int)n.ObjectType).ToString() + "|" + n.Text + "|" + tniNodeFrom.Text + "|" + tniNodeTo.Text);
                    }
                    else
                    {
                        // This call does log external identifier
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(n.Id, n.Text, (int)n.ObjectType, n.ExternalIdentifier, m_Topic.TopicType, ModuleTypes.Unknown,
                        ChangeLogActions.Copy, "ChangeLogActions.TreeView.Copy2", 
                        "@@@@" + ((int)n.ObjectType).ToString() + "|" + n.Text + "|" + tniNodeFrom.Text + "|" + tniNodeTo.Text);
                    }
                }
            }

            // NewItems stays null when no item was allowed, and then no creation is started.
            if (p.NewItems != null)
            {
                if (CreateItemSilent)
                {
                    backgroundWorkerNewItems_DoWork(null, new System.ComponentModel.DoWorkEventArgs(p));
                }
                else
                {
                    // The UI culture is passed along because the creation work runs on the
                    // background worker's thread.
                    p.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
                    backgroundWorkerNewItems.RunWorkerAsync(p);
                }
            }
            Cursor.Current = Cursors.Default;
        }

        private TabPageTypes GetServerDeployTabByFarmTab(TabPageTypes farmTab)
        {
            // Maps a farm tab to its server deployment counterpart: ServerDeployment becomes
            // ServerDeploymentServers, Notifications becomes NotificationApp, and Variables
            // becomes VarsApp. Any other value is returned unchanged.
            TabPageTypes returnValue = farmTab;

            switch (farmTab)
            {
                case TabPageTypes.ServerDeployment:
                    returnValue = TabPageTypes.ServerDeploymentServers;
                    break;
                case TabPageTypes.Notifications:
                    returnValue = TabPageTypes.NotificationApp;
                    break;
                case TabPageTypes.Variables:
                    returnValue = TabPageTypes.VarsApp;
                    break;
            }
            return returnValue;
        }
    }
}
