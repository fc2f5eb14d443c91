/*
 * Deletes and creates items in the topic tree and searches the tree by text. DeleteTreeNode(list,
 * bool) checks delete permission and asks the user to confirm. It then expands each node into the
 * items to remove, gathers delete options and the caller's UI culture into a
 * DeleteItemsParameterList, and hands that list to backgroundWorkerDeleteItems_DoWork. Creation
 * follows the same pattern: NewTreeNode resolves the object type, checks license limits, runs an
 * optional plugin dialog and passes a CreateItemsParameter to PrePareNewChildThread. Both paths
 * run their worker synchronously when CreateItemSilent is set and on the BackgroundWorker
 * otherwise. They share fields such as m_ProgressInfo, tempDetailFormObject, the progress texts
 * and the static TreeNodeHelper flags.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Windows.Forms;
using prileno.vCCCommonLib.Configuration;
using Configuration = prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using vCCMessages = prileno.vCCAPI.Helper;
using System.Threading;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using MdApp = DevComponents.DotNetBar;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.Modules;
using System.Reflection;
using System.IO;
using System.Security.Principal;

namespace prileno.vCCDesktopFrontend.Controls
{
    #region TopicTreeViewControl
    /// <summary>
    /// Verwaltungsbereich für alle Topics
    /// <para>(TreeView, Contextmenüs)</para>
    /// </summary>
    public partial class TopicTreeViewControl : System.Windows.Forms.UserControl, prileno.vCCAPI.ITopicTreeView
    {
        #region BackGround Threads

        #region Delete Tree Nodes

        /// <summary>
        /// Async delete items from database with background worker
        /// </summary>
        private void backgroundWorkerDeleteItems_DoWork(object sender, DoWorkEventArgs e)
        {
            // The flag is set before the try block, so it is raised even if unpacking the argument
            // throws; nothing in this method sets it back.
            m_DeleteNodesActive = true;

            try
            {
                bool deleteResult = true;
                DeleteItemsParameterList bgParameter = (DeleteItemsParameterList)e.Argument;
                // A worker thread does not carry the caller's UI culture, so the culture captured
                // on the UI thread in DeleteTreeNode is applied here before any resource text is
                // loaded. Without it the progress text could come out in another language.
                System.Threading.Thread.CurrentThread.CurrentUICulture = bgParameter.CurrentUICulture;

                string text = Configuration.GetResources.Res("TreeView.DeleteProgress.Information.Text");
                // sourceIndex becomes the total number of items across all queued lists and is the
                // denominator of the progress; two lists of 3 and 5 items give 8.
                int sourceIndex = 0;
                foreach (DeleteItemsParameter bgItem in bgParameter.List)
                {
                    sourceIndex += bgItem.DeleteList.Count;
                }
                // accountIndex is the 1-based number of the item about to be processed; it is
                // advanced only after the cancel check, so the text shows the item being deleted.
                int accountIndex = 1;

                // True only until the first item deletes successfully; its value is handed to
                // TreeNodeItemDelete on every call.
                bool isFirstDialog = true;

                foreach (DeleteItemsParameter bgItem in bgParameter.List)
                {
                    List<ITreeNodeItem> deleteList = bgItem.DeleteList;
                    Hashtable deleteOptions = bgItem.DeleteOptions;

                    foreach (TreeNodeItem deleteItem in deleteList)
                    {
                        int percent;

                        // Percent is accountIndex / sourceIndex times 100, truncated to an int:
                        // item 3 of 8 gives 37, not 38. The last item is set to 100 directly.
                        if (sourceIndex == accountIndex)
                        {
                            percent = 100;
                        }
                        else
                        {
                            percent = (int)(((float)accountIndex / (float)sourceIndex) * 100);
                        }
                            

                        // Written on the worker thread into a field for the progress display; the
                        // resource text takes the current item number and the total, for example 3
                        // and 8.
                        deleteProgressText = string.Format(text, (object)accountIndex, (object)sourceIndex);

                        // In silent mode DeleteTreeNode turns reporting off and calls this method
                        // directly, and ReportProgress throws InvalidOperationException when
                        // WorkerReportsProgress is false, so every report is guarded.
                        if (backgroundWorkerDeleteItems.WorkerReportsProgress)
                        {
                            backgroundWorkerDeleteItems.ReportProgress(percent);
                        }
                        // Cancellation is checked before each item, so an item whose delete has
                        // started is always finished. On cancel the suppress flag is raised, and
                        // DeleteItemSilentSuccessfull keeps the false value set in DeleteTreeNode.
                        if (backgroundWorkerDeleteItems.CancellationPending)
                        {
                            TreeNodeHelper.SupressWarningAfterDeleteAborted = true;
                            e.Result = false;
                            return;
                        }

                        accountIndex++;

                        NodeObjectType thisObjectType = m_NodeObjectTypes.GetItem(deleteItem.ObjectType);
                        StatusItem statusItem = new StatusItem();
                        statusItem.ItemText = deleteItem.Text;

                        // Each item gets its own DetailFormObject for its object type. The delete
                        // options captured on the UI thread for its top-level node are applied to
                        // every item of that list.
                        tempDetailFormObject = new DetailFormObject(thisObjectType, deleteItem, this, m_TreeNodeHelper, m_NodeObjectTypes, null, false);

                        tempDetailFormObject.TreeNodeItemSetDeleteOptions(deleteOptions);

                        // The static flag is cleared before each delete so a value left from the
                        // previous item cannot hide a failure of this one; it is read right after
                        // the call to tell an abort from a failure.
                        TreeNodeHelper.SupressWarningAfterDeleteAborted = false;
                        if (!tempDetailFormObject.TreeNodeItemDelete(isFirstDialog))
                        {
                            // A failed item stops the whole run, and the remaining items of this
                            // and every later list are left untouched. deleteResult turns false
                            // only while the suppress flag is clear, so an abort signalled through
                            // that flag ends with a true result.
                            statusItem.ItemStatus = ProgressInfoType.Error;
                            if (!TreeNodeHelper.SupressWarningAfterDeleteAborted)
                            {
                                deleteResult = false;
                            }
                            if (backgroundWorkerDeleteItems.WorkerReportsProgress)
                            {
                               
                                backgroundWorkerDeleteItems.ReportProgress(percent, statusItem);
                            }

                            tempDetailFormObject = null;

                            e.Result = deleteResult;
                            return;
                        }
                        statusItem.ItemStatus = ProgressInfoType.Ok;
                        // Every later item calls TreeNodeItemDelete with false.
                        isFirstDialog = false;

                        // Only after a successful TreeNodeItemDelete are the module or data item
                        // records, the lock and the change log handled; category types skip that
                        // and are only detached from their parent.
                        if (deleteResult && !TreeNodeHelper.SupressWarningAfterDeleteAborted)
                        {

                            // clear module, data item tables
                            if (!thisObjectType.Category)
                            {
                                if (thisObjectType.DynamicDataItems)
                                {
                                    // Dynamic types keep their data in a module and are deleted
                                    // through ModuleAccessor by id and external identifier. On
                                    // failure the helper's error detail is appended to the status
                                    // text and that shared string is cleared for the next item;
                                    // the run then stops with a false result.
                                    if (!ModuleAccessor.DeleteDynamicDataItem(thisObjectType, deleteItem.Id, deleteItem.ExternalIdentifier))
                                    {
                                        statusItem.ItemStatus = ProgressInfoType.Error;
                                        statusItem.ItemText += TreeNodeHelper.DeleteErrorDetailString;
                                        TreeNodeHelper.DeleteErrorDetailString = string.Empty;
                                        deleteResult = false;
                                        e.Result = deleteResult;

                                        if (backgroundWorkerDeleteItems.WorkerReportsProgress)
                                        {
                                           
                                            backgroundWorkerDeleteItems.ReportProgress(percent, statusItem);
                                        }

                                        tempDetailFormObject = null;
                                        return;
                                    }
                                    // Obejtk-Sperrung aufheben
                                    if (thisObjectType.LockObjectType != ObjectTypes.None)
                                    {
                                        deleteItem.Locked = false;
                                        LockDb.UpdateItemLockStatus(deleteItem, thisObjectType);
                                    }
                                }
                                else
                                {
                                    // Non-dynamic types are removed from the data item table by
                                    // id, and the run goes on to unlocking and the change log
                                    // without a success test.
                                    DataItemsDb.DeleteDataItem(deleteItem.Id);
                                    // Obejtk-Sperrung aufheben
                                    if (thisObjectType.LockObjectType != ObjectTypes.None)
                                    {
                                        deleteItem.Locked = false;
                                        LockDb.UpdateItemLockStatus(deleteItem, thisObjectType);
                                    }
                                }

                                // One change-log entry is written per deleted non-category item,
                                // using this control's topic type. The last argument joins the
                                // numeric object type and the item text with a pipe after a fixed
                                // prefix: object type 7 and text Host give @@@@7|Host.
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(deleteItem.Text, m_Topic.TopicType, ModuleTypes.Core,
                                                                            ChangeLogActions.Delete, "ChangeLogActions.TreeView.Delete",
                                                                            "@@@@" + ((int)deleteItem.ObjectType).ToString() + "|" + deleteItem.Text);

                            }

                            try
                            {
                                // The item is detached from its parent's in-memory child list. Any
                                // exception, such as one from a missing parent, is swallowed, so a
                                // node without a parent does not end the run.
                                deleteItem.ParentTreeNodeItem.ChildTreeNodeItems.Remove(deleteItem);
                            }
                            catch (Exception)
                            {
                            }

                        }
                        if (backgroundWorkerDeleteItems.WorkerReportsProgress)
                        {
                           
                            // Each processed item sends a second report that carries its
                            // StatusItem marked Ok or Error.
                            backgroundWorkerDeleteItems.ReportProgress(percent, statusItem);
                        }

                        tempDetailFormObject = null;
                    }
                }

                // The silent-success flag, cleared when the delete starts, is set only on full
                // completion; early returns for failure or cancel leave it false.
                e.Result = deleteResult;
                DeleteItemSilentSuccessfull = deleteResult;
            }
            catch (System.Exception ex)
            {
                // An unexpected exception ends the run with a false result and is logged. The
                // finally block then resets the cursor that DeleteTreeNode set to wait.
                e.Result = false;
                DeleteItemSilentSuccessfull = false;
                vCCException.LogError(vCCExceptionType.Normal, ex, vCCExceptionSource.Database, Configuration.GetResources.ResError("TopicTreeView.DeleteDataItems.Text"), true);
            }
            finally
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
        }

        /// <summary>
        /// Delete the selected items
        /// </summary>
        private void DeleteTreeNode()
        {
            // With multi-select every node in m_coll is taken, otherwise only FirstSelectedNode,
            // which must not be null. Each Tag must hold a TreeNodeItem or the cast throws; the
            // user is asked to confirm.
            List<TreeNodeItem> deleteItems = new List<TreeNodeItem>();
            if (m_MultiSelectActive)
            {
                foreach (System.Windows.Forms.TreeNode trn in m_coll)
                {
                    deleteItems.Add((TreeNodeItem)trn.Tag);
                }
            }
            else
            {
                deleteItems.Add((TreeNodeItem)FirstSelectedNode.Tag);
            }
            DeleteTreeNode(deleteItems, true);

        }
        /// <summary>
        /// Delete this specific item
        /// </summary>
        public void DeleteTreeNodeItem(ITreeNodeItem deleteItem)
        {
            // prepare list
            List<TreeNodeItem> deleteItems = new List<TreeNodeItem>();
            // This is a programmatic delete: no confirmation dialog appears, but the _Delete_
            // permission check in DeleteTreeNode still applies.
            deleteItems.Add((TreeNodeItem)deleteItem);
            // delete
            DeleteTreeNode(deleteItems, false);
        }
        /// <summary>
        /// Delete the childs of this specific item
        /// </summary>
        public void DeleteTreeNodeItemChilds(ITreeNodeItem deleteItem)
        {
            List<TreeNodeItem> deleteItems = new List<TreeNodeItem>();
            // The children are copied so that the list handed on and kept in m_DeleteItemList is
            // not the ChildTreeNodeItems object itself, which the worker shrinks as it detaches
            // each deleted item.
            foreach(TreeNodeItem item in ((TreeNodeItem)deleteItem).ChildTreeNodeItems)
            {
                deleteItems.Add(item);
            }
            DeleteTreeNode(deleteItems, false);
            // This is stored after DeleteTreeNode returns; in async mode the delete may still be
            // running at this point.
            m_DeleteItemList = deleteItems;
        }
        /// <summary>
        /// Delete items in tree view control, including af childs
        /// </summary>
        private void DeleteTreeNode(List<TreeNodeItem> deleteItems, bool areYouSureQuestion)
        {
            // Gives the cursor the specified image.
            try
            {
                // Both the control cursor and the global cursor are set. The finally block resets
                // both, so the wait cursor lasts only while items are gathered, not while the
                // background delete runs.
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

                // This is reset before anything is queued. Only a complete worker run sets it true
                // again, so a denied, declined, cancelled or failed delete reads as false.
                DeleteItemSilentSuccessfull = false;
                DeleteItemsParameterList bgParameter = new DeleteItemsParameterList();
                // This is captured on the UI thread because the worker thread applies it before
                // loading resource texts.
                bgParameter.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                foreach (TreeNodeItem actNode in deleteItems)
                {
                    NodeObjectType thisObjectType = m_NodeObjectTypes.GetItem(actNode.ObjectType);

                    try
                    {
                        // security check
                        if (!SecurityAccessor.IsAllowedForSecurityIdent(actNode.Id, actNode.ObjectType, "_Delete_"))
                        {
                            // Nodes without the _Delete_ right are skipped with no message. If
                            // every node is skipped, nothing is queued and no worker starts.
                            continue;
                        }

                        List<ITreeNodeItem> dynItems = null;

                        DialogResult result;
                        // select dialog to get messages
                        if (!areYouSureQuestion)
                        {
                            // Without a question, every permitted node counts as confirmed.
                            result = DialogResult.Yes;
                        }
                        else if (deleteItems.Count == 1)
                        {
                            // For a single node, the warning text depends on whether it has
                            // children in memory. Answering No leaves result at No, so the node is
                            // not queued.
                            if (actNode.ChildTreeNodeItems != null && actNode.ChildTreeNodeItems.Count > 0)
                            {
                                result = MessageBox.Show(this, Configuration.GetResources.Res("TreeView.MessageBox.ItemDeleteWithChilds.Text"), 
                                    ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning),
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Warning);

                            }
                            else
                            {
                                result = MessageBox.Show(this, Configuration.GetResources.Res("TreeView.MessageBox.ItemDelete.Text"), 
                                    ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning),
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Warning);
                            }
                        }
                        else
                        {
                            // In a multi selection only the first permitted node asks, because Yes
                            // turns the question off for the rest. So No can only come on that
                            // first question, and break then leaves the list empty and nothing is
                            // deleted.
                            result = MessageBox.Show(this, Configuration.GetResources.Res("TreeView.MessageBox.MultiItemDelete.Text"), 
                                ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning),
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Warning);

                            // only one dialog
                            if (result == DialogResult.Yes)
                            {
                                areYouSureQuestion = false;
                            }
                            if (result == DialogResult.No)
                            {
                                break;
                            }
                        }

                        List<ITreeNodeItem> treeNodeChilds = null;

                        // hol clild nodes
                        if (result == DialogResult.Yes)
                        {
                            // Unless the type is deleted on its own, the node is expanded into
                            // every item to delete. The tree structure is read from the database
                            // first and the node is appended last, so in this list the worker
                            // reaches the children before the node.
                            if (!thisObjectType.DeleteWithoutChilds)
                            {
                                // first get from db tree node structure
                                treeNodeChilds = TreeNodeHelper.GetTreeNodeChilds(null, actNode);
                                treeNodeChilds.Add(actNode);

                                // then get from modules all items of dynamic object category
                                dynItems = ModuleAccessor.GetDynamicDataItemChildsWithoutSecurity(actNode);


                                // The module list is read without security filtering, so it can
                                // hold items the tree list lacks. A different count, or any module
                                // id missing from the tree list, counts as hidden children; a tree
                                // list of 3 and a module list of 4 is flagged by the count alone.
                                if (dynItems != null)
                                {
                                    // if equal - all items readed, otherwise inform user
                                    bool hiddenItemsFound = false;
                                    if (dynItems.Count != treeNodeChilds.Count)
                                    {
                                        hiddenItemsFound = true;
                                    }

                                    // Each module id is looked up linearly in the tree list, and
                                    // the first id not found is enough to stop the scan.
                                    foreach (ITreeNodeItem dynItem in dynItems)
                                    {
                                        bool dynItemIsInTreeNode = false;
                                        foreach (ITreeNodeItem treeNodeChild in treeNodeChilds)
                                        {
                                            if (dynItem.Id == treeNodeChild.Id)
                                            {
                                                dynItemIsInTreeNode = true;
                                                break;
                                            }
                                        }                                        

                                        if (!dynItemIsInTreeNode)
                                        {
                                            hiddenItemsFound = true;
                                            break;
                                        }
                                    }

                                    if (hiddenItemsFound)
                                    { 

                                        // The warning names the node. If the user declines, result
                                        // becomes No and the node is not queued. Either way the
                                        // module list then replaces the tree list with its first
                                        // entry swapped for actNode, so here the node comes first
                                        // in delete order.
                                        result = MessageBox.Show(this, String.Format(Configuration.GetResources.Res("TreeView.MessageBox.ItemDeleteWithHiddenChilds.Text"), actNode.Text), 
                                            ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning),
                                            MessageBoxButtons.YesNo,
                                            MessageBoxIcon.Warning);

                                        treeNodeChilds.Clear();

                                        // then get from modules all items of dynamic object category
                                        treeNodeChilds = dynItems;
                                        treeNodeChilds.RemoveAt(0);
                                        treeNodeChilds.Insert(0, actNode);
                                    }

                                }

                                
                               

                            }
                            else
                            {
                                // Types flagged DeleteWithoutChilds delete only the node itself.
                                treeNodeChilds = new List<ITreeNodeItem>();
                                treeNodeChilds.Add(actNode);

                            }
                        }

                        if (result == DialogResult.Yes)
                        {
                            // Delete options are collected once per top-level node on the UI
                            // thread and stored with its list; the worker applies them again to
                            // each item of that list.
                            tempDetailFormObject = new DetailFormObject(thisObjectType, actNode, this, m_TreeNodeHelper, m_NodeObjectTypes, null, false);
                            
                            Hashtable deleteOptions = tempDetailFormObject.TreeNodeItemSetDeleteOptions();

                            DeleteItemsParameter thisDelete = new DeleteItemsParameter();
                            thisDelete.DeleteList = treeNodeChilds;
                            thisDelete.DeleteOptions = deleteOptions;
                            bgParameter.List.Add(thisDelete);
                        }
                    }


                    catch (System.Exception ex)
                    {
                        // An exception for one node logs and returns at once. Nodes queued before
                        // it are dropped as well, because the worker is never started.
                        vCCException.LogError(vCCExceptionType.Normal, ex, vCCExceptionSource.Database, "Error deleting items", true);
                        return;
                    }
                }

                // Clearing m_ProgressInfo makes the next progress report build a fresh dialog
                // instead of reusing one from an earlier run.
                m_ProgressInfo = null;

                if (bgParameter.List.Count > 0)
                {
                    // In silent mode the worker method runs synchronously on this thread, with
                    // reporting off and wrapped in TreeNodeHelper.DeleteItemSilent. The outcome is
                    // read from DeleteItemSilentSuccessfull, and WorkerReportsProgress stays false
                    // afterwards.
                    if (CreateItemSilent)
                    {
                        backgroundWorkerDeleteItems.WorkerReportsProgress = false;
                        TreeNodeHelper.DeleteItemSilent = true;
                        backgroundWorkerDeleteItems_DoWork(null, new DoWorkEventArgs(bgParameter));
                        TreeNodeHelper.DeleteItemSilent = false;
                    }
                    else
                    {
                        // do async delete
                        TreeViewDataItems.Enabled = false;
                        // The tree is disabled while the async delete runs. RunWorkerAsync returns
                        // at once, which is why the finally below restores the cursor before the
                        // delete finishes; it throws InvalidOperationException if the worker is
                        // still busy.
                        backgroundWorkerDeleteItems.RunWorkerAsync(bgParameter);
                    }
                }
            }

            catch (System.Exception ex)
            {
                DeleteItemSilentSuccessfull = false;
                vCCException.LogError(vCCExceptionType.Normal, ex, vCCExceptionSource.Database, "Error deleting items", true);
            }
            finally
            {
                this.Cursor = System.Windows.Forms.Cursors.Default;
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }

        }

        #endregion

        #endregion

        #region Methods for TopicTreeViewControl

        /// <summary>
        /// Searches the node and its childs for the text
        /// </summary>
        public System.Windows.Forms.TreeNode FindInTreeView(System.Windows.Forms.TreeNode startNode, string text, bool caseSensitive, bool seachDownDirection, ref bool foundSelected)
        {
            // A case-insensitive search upper-cases both the search text and the node text with
            // the current culture. An empty search text matches every node, since IndexOf of an
            // empty string returns 0.
            if (!caseSensitive)
            {
                text = text.ToUpper();
            }
            string nodeText = startNode.Text;
            if (!caseSensitive)
            {
                nodeText = nodeText.ToUpper();
            }

            // A match is returned only once foundSelected is true, and the flag is set only after
            // the node's own test, so the selected node itself is never returned. The result is
            // the next match after the selection in pre-order: with roots A, B selected and C,
            // where A and C match, C is returned.
            if (nodeText.IndexOf(text) >= 0)
            {
                if (foundSelected)
                {
                    return startNode;
                }
            }

            if (startNode.IsSelected)
            {
                foundSelected = true;
            }

            // Children are searched depth first with the same ref flag, so a selection found deep
            // in one branch allows matches in every later branch.
            foreach (System.Windows.Forms.TreeNode childNode in startNode.Nodes)
            {
                System.Windows.Forms.TreeNode result = FindInTreeView(childNode, text, caseSensitive, seachDownDirection, ref foundSelected);
                if (result != null)
                {
                    if (foundSelected)
                    {
                        return result;
                    }
                    else
                    {
                        if (result.IsSelected)
                        {
                            foundSelected = true;
                        }
                    }
                }
            }

            return null;

        }
        /// <summary>
        /// Searches the tree view for the text and remembers the found node
        /// </summary>
        /// <param name="text"></param>
        /// <param name="caseSensitive"></param>
        /// <param name="searchDownDirection"></param>
        /// <param name="ignoreSelected"></param>
        /// <returns></returns>
        public System.Windows.Forms.TreeNode FindInTreeView(string text, bool caseSensitive, bool searchDownDirection, bool ignoreSelected)
        {
            // With ignoreSelected true the flag starts set, so the first match from the top wins,
            // the selected node included; otherwise the search starts after the selection. Nothing
            // wraps around: with no match after the selection, null is returned even when earlier
            // nodes match.
            bool foundSelection = ignoreSelected;
            foreach (System.Windows.Forms.TreeNode startNode in m_treeViewDataItems.Nodes)
            {
                System.Windows.Forms.TreeNode result = FindInTreeView(startNode, text, caseSensitive, searchDownDirection, ref foundSelection);
                if (result != null)
                {
                    FirstSelectedNode = result;
                    return result;
                }
            }
            return null;
        }
        /// <summary>
        /// Reset LastSelectedTreeNode and the loaded tabpages information
        /// </summary>
        public void ResetLastSelectedTreeNode()
        {
            // no treenode was selected befor, so reset
            m_LastSelectedTreeNode = null;
            // if load last selected tabpage and element was not selected befor
            m_LastSelectedTabPageTypes = null;
        }

        #region Left Event
        /// <summary>
        /// Clear selected items
        /// </summary>
        /// <param name="resetLastSelectedNode">wethre to reset the last selected node</param>
        public void LeaveSelectedTreeNode(bool resetLastSelectedNode)
        {
            // The selected node is forgotten only on request, but the current detail form
            // template, if one exists, is always told that its item was left.
            if (resetLastSelectedNode)
            {
                FirstSelectedNode = null;
            }
            if (m_DetailFormTemplate != null)
            {
                m_DetailFormTemplate.TreeNodeItemLeft();
            }
        }
        public void SetFocusOnTreeView()
        {
            // Focuses the tree control and, when a node is remembered, runs the selection handling
            // again for the TreeNodeItem in its Tag.
            m_treeViewDataItems.Select();
            if (FirstSelectedNode != null)
            {
                TreeViewItemSelected((TreeNodeItem)FirstSelectedNode.Tag);
            }
        }


        #endregion

        #region New Tree Node

        /// <summary>
        /// Prevalidate new data
        /// </summary>
        /// <param name="data"></param>
        /// <param name="showWarningMessage"></param>
        /// <returns></returns>
        public ValidateResults PreValidateNewData(NewDialogData data, bool showWarningMessage, bool showCancelButton)
        {

            // Only the object type is set on a throwaway TreeNodeItem before the text rules are
            // checked against data.NewText. This method is handed to custom new dialogs as their
            // ValidateNewData delegate.
            TreeNodeItem treeNodeItem = new TreeNodeItem();


            treeNodeItem.ObjectType = data.ObjectType;
            return CheckItemTextRules(treeNodeItem, data.NewText, null, showWarningMessage, false, showCancelButton);
        }

        
        /// <summary>
        /// Checks the license limits for a new item of this object type
        /// </summary>
        /// <param name="objectType"></param>
        private bool CheckNewTreeNodeForValidLicense(ObjectTypes objectType)
        {
            // check for valid license setting and valid max object value
            int maxValValueForObjectType = ModuleAccessor.License.GetMaxAmountForObjectType((int)objectType);
            // Server and Client replace the per-type limit with their own license fields.
            // Throughout this method, int.MaxValue means that no limit is set.
            if (objectType == ObjectTypes.Server)
            {
                maxValValueForObjectType = ModuleAccessor.License.MaxServers;
            }
            if (objectType == ObjectTypes.Client)
            {
                maxValValueForObjectType = ModuleAccessor.License.MaxClients;
            }

            // check for valid license setting and valid max object value
            int maxValValue = ModuleAccessor.License.MaxObjects;

            // The counting queries run only when at least one limit is set.
            if (maxValValue != int.MaxValue || maxValValueForObjectType != int.MaxValue)
            {
                NodeObjectType thisObjectType = m_NodeObjectTypes.GetItem(objectType);
                int objectValue;
                int maxValueToTest;
                // for management stations - count in server table
                if ((int)objectType == 2104)
                {
                    // For type 2104, the per-type count is ModuleAccessor's managed server amount,
                    // while the global test uses the total object count from the data item table.
                    objectValue = ModuleAccessor.GetManagedServerAmount();
                    maxValueToTest = DataItemsDb.GetObjectAmount();
                }
                else 
                {
                    if (thisObjectType.DynamicDataItems)
                    {
                        // Dynamic types are counted by their module, and maxValueToTest is fixed
                        // at 1, so the global limit blocks them only when MaxObjects is 1 or less.
                        objectValue = ModuleAccessor.GetDynamicDataItemAmount(thisObjectType);
                        maxValueToTest = 1;
                    }
                    else
                    {
                        // Other types count their own rows and the total rows in the data item
                        // table.
                        objectValue = DataItemsDb.GetObjectTypeAmount(objectType);
                        maxValueToTest = DataItemsDb.GetObjectAmount();
                    }
                }

                // A limit counts as reached when the count is already at or above it: with a
                // per-type limit of 10 and 10 existing items, the eleventh is refused with a
                // warning and false.
                if ((maxValValueForObjectType != int.MaxValue && objectValue >= maxValValueForObjectType) || (maxValValue != int.MaxValue && maxValueToTest >= maxValValue))
                {
                    MessageBox.Show(Configuration.GetResources.ResError("MessageBox.MaxObjectAmount.Text"),
                                    ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Warning);
                    return false;
                }
            }
            return true;
        }
        private void NewTreeNode(ITreeNodeItem activeTreeNodeItem, string text)
        {


            // identify object type
            ObjectTypes objectType = m_NodeObjectTypes.GetItemByNewText(text, GetTreeNodeType(activeTreeNodeItem).AllowedDataItems).ObjectType;

            // The object type is found from the menu text among the types allowed under the active
            // node, and its NodeObjectType is then fetched.
            NodeObjectType thisObjectType = m_NodeObjectTypes.GetItem(objectType);
            bool startInEdit = false;
            bool generatedName = false;
            bool copyNode = false;
            TreeNodeItem copyItem = null;

            // Server and Client skip the license check here; every other type must pass
            // CheckNewTreeNodeForValidLicense, or nothing is created.
            switch (objectType)
            {
                case ObjectTypes.Server:
                    break;
                case ObjectTypes.Client:
                    break;
                default:
                    if (!CheckNewTreeNodeForValidLicense(objectType))
                    {
                        return;
                    }
                    break;
            }


            NewDialogData newData;
            List<NewDialogData> newList = new List<NewDialogData>();

            
            // custom dialog
            if (!String.IsNullOrEmpty(thisObjectType.CustomNewDialogClass))
            {
                // The plugin assembly is loaded from the execution path and its class is created
                // by name, ignoring case. The cast throws InvalidCastException if the object is
                // not an ICustomNewDialog.
                Assembly pluginAssembly = Assembly.LoadFrom(Path.Combine(ModuleAccessor.CurrentExecutionPath, thisObjectType.CustomNewDialogAssembly));
                object pluginObject = pluginAssembly.CreateInstance(thisObjectType.CustomNewDialogClass, true);

                ICustomNewDialog dialog = (ICustomNewDialog)pluginObject;

                dialog.NodeObjectType = thisObjectType;
                // PreValidateNewData lets the plugin check a name against the text rules before it
                // returns.
                dialog.ValidateNewData = new ValidateNewData(PreValidateNewData);
                dialog.CurrentTreeNodeItem = activeTreeNodeItem;

                // execute silent
                if (CreateItemSilent)
                {
                    // Silent creation needs a plugin that implements ICustomNewDialogSilent, which
                    // receives the silent flag and object name. With any other plugin the silent
                    // request ends without creating anything.
                    if (typeof(ICustomNewDialogSilent).IsInstanceOfType(pluginObject))
                    {
                        ((ICustomNewDialogSilent)dialog).ExecuteSilent = CreateItemSilent;
                        ((ICustomNewDialogSilent)dialog).CreateObjectName = CreateItemSilentObjectName;
                    }
                    else
                    {
                        return;
                    }
                }




                pluginAssembly.GetType(thisObjectType.CustomNewDialogClass, true);
                // Anything but OK ends creation. The dialog data is then read in one of three
                // ways, in this priority: a list of items, a copy of an existing item, or the
                // single NewData.
                DialogResult dialogResult = dialog.StartDialog();
                if (dialogResult != DialogResult.OK)
                {
                    return;
                }

                bool createNewNodesSet = false;

                // create-by-list
                if (typeof(ICustomNewDialogList).IsInstanceOfType(pluginObject))
                {
                    ICustomNewDialogList dialogList = (ICustomNewDialogList)pluginObject;
                    if (dialogList.CreateByList)
                    {
                        // Create-by-list takes the plugin's list as it is; no object type is
                        // forced on its entries.
                        newList = dialogList.NewDialogDataList;
                        createNewNodesSet = true;
                    }
                }

                // create-copy
                if (!createNewNodesSet)
                {
                    if (typeof(ICustomNewDialogCopy).IsInstanceOfType(pluginObject))
                    {
                        ICustomNewDialogCopy dialogCopy = (ICustomNewDialogCopy)pluginObject;
                        if (dialogCopy.CreateOnCopyItem)
                        {
                            // Copy mode loads the source item by id and takes its object type,
                            // which may differ from the menu type, along with its tab pages. Name
                            // and description still come from the dialog.
                            copyItem = DataItemsDb.GetDataItemById(dialogCopy.IdToCopy);

                            newData = new NewDialogData();
                            newData.ObjectType = copyItem.ObjectType;
                            newData.NewText = dialog.NewData.NewText;
                            newData.NewDescription = dialog.NewData.NewDescription;
                            newData.TabPages = DataItemsDb.SelectDataItemTabPages(null, dialogCopy.IdToCopy);
                            newData.CopySourceItem = copyItem;
                            

                            newList.Add(newData);

                            copyNode = true;
                            createNewNodesSet = true;
                        }
                    }
                }

                if (!createNewNodesSet)
                {
                    // Single mode forces the menu's object type onto the dialog data, and in
                    // silent mode the given object name overrides the dialog text.
                    newData = dialog.NewData;
                    newData.ObjectType = objectType;
                    if (CreateItemSilent)
                    {
                        newData.NewText = CreateItemSilentObjectName;
                    }
                    newList.Add(newData);
                }


            }
            else
            {
                // Without a plugin, the menu text itself becomes the name. It is marked as
                // generated, and the new node is flagged to start in edit mode.
                newData = new NewDialogData();
                newData.ObjectType = objectType;
                newData.NewText = text;

                newList.Add(newData);

                generatedName = true;
                startInEdit = true;
            }

            CreateItemsParameter bgParameter = new CreateItemsParameter();

            bgParameter.StartTreeNodeItem = (TreeNodeItem)activeTreeNodeItem;
            bgParameter.NodeObjectType = thisObjectType;
            bgParameter.NewItems = newList;
            bgParameter.CopyTreeNodeItem = copyNode;
            bgParameter.CopyTreeNodeItemSource = copyItem;
            bgParameter.GeneratedName = generatedName;
            bgParameter.StartInEditMode = startInEdit;
            try
            {
                // The flag is taken from the first entry. An empty list throws here, is swallowed,
                // and leaves the default.
                bgParameter.DoNotSelectFirstNode = newList[0].DoNotSelectFirstNode;
            }
            catch (System.Exception) { }

            PrePareNewChildThread(bgParameter);
        }
        /// <summary>
        /// Genarete childs
        /// </summary>
        public void NewTreeNodeChilds(ITreeNodeItem startItem, List<NewDialogData> childs)
        {
            // Children are created with no dialog and no license check. The NodeObjectType comes
            // from the first child's type and is used for the whole list; a null or empty list
            // leaves it unset, and the try below swallows the failing childs[0].
            CreateItemsParameter bgParameter = new CreateItemsParameter();

            bgParameter.StartTreeNodeItem = (TreeNodeItem)startItem;
            if (childs != null && childs.Count > 0)
            {
                bgParameter.NodeObjectType = m_NodeObjectTypes.GetItem(childs[0].ObjectType);
            }
            bgParameter.NewItems = childs;
            bgParameter.CopyTreeNodeItem = false;
            bgParameter.CopyTreeNodeItemSource = null;
            bgParameter.GeneratedName = false;
            bgParameter.StartInEditMode = false;
            try
            {
                bgParameter.DoNotSelectFirstNode = childs[0].DoNotSelectFirstNode;
            }
            catch (System.Exception) { }

            PrePareNewChildThread(bgParameter);
        }

        private void PrePareNewChildThread(CreateItemsParameter param)
        {
            // A wait cursor and a disabled tree mark the run, and the tree view state is saved for
            // the user before new nodes are added.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            if (TreeViewDataItems != null)
            {
                TreeViewDataItems.Enabled = false;
                SaveTreeViewStateForUser(false);
            }

            // As in the delete path, the caller's UI culture travels with the parameter for the
            // worker thread to use.
            param.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

            m_ProgressInfo = null;

            m_CreateNodesActive = true;
            // Silent mode runs the create worker synchronously, with progress off and wrapped in
            // TreeNodeHelper.CreateItemSilent, so the items exist when this method returns.
            // Otherwise RunWorkerAsync returns at once, and it throws InvalidOperationException if
            // the worker is still busy.
            if (CreateItemSilent)
            {
                TreeNodeHelper.CreateItemSilent = true;
                backgroundWorkerNewItems.WorkerReportsProgress = false;
                backgroundWorkerNewItems_DoWork(null, new DoWorkEventArgs(param));
                TreeNodeHelper.CreateItemSilent = false;
            }
            else
            {
                backgroundWorkerNewItems.RunWorkerAsync(param);
            }

        }

        #endregion

        #endregion

        #region Progress Info

        /// <summary>
        /// Is called when the progress in percent changes
        /// </summary>
        private void backgroundWorkerNewItems_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // No progress dialog is shown for command line calls or silent creation.
            if (CallFromCommandLine || CreateItemSilent)
            {
                return;
            }

            // The field is assigned before ShowDialog because ShowDialog blocks in its own message
            // loop. Progress events handled during that loop find the field set and only update
            // the open dialog instead of opening a second one.
            if (m_ProgressInfo == null)
            {
                m_ProgressInfo = new DialogProgessInfo();
                m_ProgressInfo.AssignedBackgroundWorker = backgroundWorkerNewItems;


                m_ProgressInfo.Title = prileno.vCCCommonLib.Configuration.GetResources.Res("TopicTreeViewControl.NewItems.Title");
                // insertProgressText is the text shared with the create worker, shown together
                // with the reported percentage.
                m_ProgressInfo.UpdateProgess(insertProgressText, e.ProgressPercentage);
                m_ProgressInfo.ShowDialog();

            }
            else
            {
                m_ProgressInfo.UpdateProgess(insertProgressText, e.ProgressPercentage);
                m_ProgressInfo.Refresh();
            }
            
        }

        #endregion
    }
    #endregion
}
