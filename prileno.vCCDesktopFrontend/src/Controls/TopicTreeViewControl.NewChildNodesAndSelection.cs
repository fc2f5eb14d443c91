/*
 * Creates new child items under the selected tree node on a background worker, then shows them in
 * the tree, and loads the detail form whenever a tree item is selected. DoWork copies the UI
 * culture and calls NewChildNodes. NewChildNodes validates names, stores each item and its tab
 * pages through DataItemsDb or ModuleAccessor, writes a change log entry and recurses into child
 * entries. The CreateItemsParameter that DoWork received is passed on as the worker result.
 * RunWorkerCompleted then builds TreeNodes under FirstSelectedNode, sets m_LoadDetailForm so that
 * TreeViewItemSelected will load the detail form, and applies lock and edit modes.
 * TreeViewItemSelected reuses m_DetailFormTemplate when the tab pages match the last selection,
 * rebuilds it otherwise, and then rebuilds the context menu from the form's tool strip items.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections.Generic;

using DevComponents.DotNetBar;

using prileno.vCCCommonLib;
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.Resources;

using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.ModuleAccess;

using Configuration = prileno.vCCCommonLib.Configuration;

namespace prileno.vCCDesktopFrontend.Controls
{
    /// <summary>
    /// TopicTreeViewControl
    /// </summary>
    public partial class TopicTreeViewControl : System.Windows.Forms.UserControl, ITopicTreeView
    {

        #region create new nodes of a list

        /// <summary>
        /// backgroundWorkerNewItems_RunWorkerCompleted
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void backgroundWorkerNewItems_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // SilentPasteFinished is set and the tree is re-enabled before anything else, so both
            // happen on every path, including the failure and silent returns below.
            SilentPasteFinished = true;

            if (TreeViewDataItems != null) TreeViewDataItems.Enabled = true;

            // DoWork stores its argument as e.Result before doing any work, so this cast gets the
            // same CreateItemsParameter. Its Successful flag is set by NewChildNodes, or left
            // false when that call threw and DoWork logged the exception.
            CreateItemsParameter createItemsParameter = (CreateItemsParameter)e.Result;

            // On failure no tree nodes are added. The progress dialog shows its details before it
            // closes. The generic error is logged only when NewChildNodes did not set
            // m_StopCreateBecauseOfLicenseViolation. That flag is set for a license failure after
            // an earlier entry, a failed dynamic insert, or an aborted copy with the warning
            // suppressed. This path returns before the try block, so the finally below does not
            // reset m_CreateNodesActive.
            if (!createItemsParameter.Successful)
            {
                if (m_ProgressInfo != null) m_ProgressInfo.ShowDetails();

                if (!m_StopCreateBecauseOfLicenseViolation)  // no error message when license violation
                    vCCException.LogError(vCCExceptionType.ERROR_USER_OPERATION, vCCExceptionSource.EXCEPTION_USERINTERFACE, Configuration.GetResources.ResError("TopicTreeViewControl.ErrorOnCreate.Text"));

                if (m_ProgressInfo != null) m_ProgressInfo.Close();

                Cursor = Cursors.Default;
                System.Windows.Forms.Cursor.Current = Cursors.Default;

                return;
            }

            // In silent mode no TreeNodes are built. The detail form is only told that the
            // structure is complete and receives the first entry's NewExtensionObject, which holds
            // the created TreeNodeItem for dynamic types. This path also returns before the
            // finally below.
            if (CreateItemSilent)
            {
                if (!createItemsParameter.CopyTreeNodeItem) m_DetailFormTemplate.TreeNodeItemCreateStructureComplete(createItemsParameter.NewItems[0].NewExtensionObject);

                return;
            }

            try
            {
                if (m_ProgressInfo != null) m_ProgressInfo.Close();

                Cursor = Cursors.WaitCursor;
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

                TreeNodeItem newTreeNodeItem;
                // The new items are attached to the item behind FirstSelectedNode, which is the
                // parent the creation started from.
                TreeNodeItem startTreeNodeItem = (TreeNodeItem)FirstSelectedNode.Tag;

                NodeObjectType startNodeObjectType = m_NodeObjectTypes.GetItem(startTreeNodeItem.ObjectType);

                TreeNode firstSelectedNewTreeNode = null; 

                // Only the top-level entries of NewItems are looped here. For each one the created
                // TreeNodeItem is fetched, attached to the parent item and shown as a TreeNode
                // under FirstSelectedNode.
                foreach (NewDialogData newDialogData in createItemsParameter.NewItems)
                {
                    NodeObjectType newNodeObjectType = m_NodeObjectTypes.GetItem(newDialogData.ObjectType);
                    NodeObjectType customerNodeObjectType =
                        m_NodeObjectTypes.GetItem(createItemsParameter.StartTreeNodeItem.ObjectType);

                    // Non-dynamic items are read back from the database by the DataItemId that
                    // NewChildNodes stored. Dynamic items come from NewExtensionObject, where
                    // NewChildNodes put the created TreeNodeItem. An entry that yields null is
                    // skipped.
                    if (!newNodeObjectType.DynamicDataItems) 
                        newTreeNodeItem = DataItemsDb.GetDataItemById(newDialogData.DataItemId);
                    else
                        newTreeNodeItem = (TreeNodeItem)newDialogData.NewExtensionObject;

                    if (newTreeNodeItem != null)
                    {
                        newTreeNodeItem.ParentTreeNodeItem = startTreeNodeItem;
                        startTreeNodeItem.ChildTreeNodeItems.Add(
                            m_TreeNodeHelper.CreateTreeNodeItemDataItem(newNodeObjectType, newTreeNodeItem));

                        if (startTreeNodeItem != null)
                        {
                            // Unless the parent's type locks without its children, the new item
                            // takes over the parent's lock state, lock owner, current-user flag
                            // and lock time, so it shows as locked together with the parent.
                            if (!startNodeObjectType.LockWithoutChilds)
                            {
                                newTreeNodeItem.Locked = startTreeNodeItem.Locked;
                                newTreeNodeItem.LockedBy = startTreeNodeItem.LockedBy;
                                newTreeNodeItem.LockedByCurrentUser = startTreeNodeItem.LockedByCurrentUser;
                                newTreeNodeItem.LockedDateTime = startTreeNodeItem.LockedDateTime;
                            }
                        }

                        TreeNode newTreeNode = TreeNodeHelper.CreateTreeNode(newTreeNodeItem);

                        // The first created TreeNode is remembered so it can be selected after the
                        // loop.
                        if (firstSelectedNewTreeNode == null) firstSelectedNewTreeNode = newTreeNode;
                        FirstSelectedNode.Nodes.Add(newTreeNode);

                        newTreeNode.EnsureVisible();
                        newTreeNode.ExpandAll();
                    }
                }

                // When no entry produced a TreeNodeItem there is nothing to select. The finally
                // still resets the cursor and m_CreateNodesActive.
                if (firstSelectedNewTreeNode == null) return;

                NodeObjectType newItemNodeObjectType = m_NodeObjectTypes.GetItem(((ITreeNodeItem)firstSelectedNewTreeNode.Tag).ObjectType);
                NodeObjectType selectedNodeObjectType = m_NodeObjectTypes.GetItem(CurrentITreeNodeItem.ObjectType);

                // TreeViewItemSelected returns at once while m_LoadDetailForm is false. It is
                // therefore set before FirstSelectedNode is assigned, so that this selection loads
                // the detail form.
                m_LoadDetailForm = true;		// Allow OnSelect to load the new DetailForm
                if (!createItemsParameter.DoNotSelectFirstNode) FirstSelectedNode = firstSelectedNewTreeNode;       // Pass along the first TreeNode to be 'selected' later

                // For created items, as opposed to copied ones, the current detail form is told
                // the structure is complete and receives the first entry's extension object.
                if (!createItemsParameter.CopyTreeNodeItem) m_DetailFormTemplate.TreeNodeItemCreateStructureComplete(createItemsParameter.NewItems[0].NewExtensionObject);

                // The detail form is refreshed for the new node only for a single selection, and
                // only when the new item's type equals the current item's type. In locked mode it
                // is refreshed here only when the current user already holds the lock.
                if (!m_MultiSelectActive && newItemNodeObjectType.ObjectType == selectedNodeObjectType.ObjectType)
                {
                    if (!createItemsParameter.StartInLockedMode || ((TreeNodeItem)FirstSelectedNode.Tag).LockedByCurrentUser)
                        m_DetailFormTemplate.UpdateInstance((TreeNodeItem)FirstSelectedNode.Tag, true);
                }

                // DoWork turns on StartInLockedMode whenever the node type's LockObjectType is
                // above zero. In that mode the selected new item is locked here unless the current
                // user already holds the lock.
                if (createItemsParameter.StartInLockedMode && !((TreeNodeItem)FirstSelectedNode.Tag).LockedByCurrentUser)
                    LockTreeNode((TreeNodeItem)FirstSelectedNode.Tag, false, true, LockAction.Lock);

                // In edit mode, label editing starts on FirstSelectedNode, which is the first new
                // node unless DoNotSelectFirstNode was set.
                if (createItemsParameter.StartInEditMode)
                {
                    m_LabelEdit = true;
                    FirstSelectedNode.BeginEdit();
                }
            }
            catch (Exception ex)
            {
                // Errors while building the nodes are logged, not rethrown. The finally resets the
                // cursor and clears m_CreateNodesActive for every run that reached the try.
                vCCException.LogError(vCCExceptionType.ERROR_USER_OPERATION, ex, vCCExceptionSource.EXCEPTION_USERINTERFACE,
                    Configuration.GetResources.ResError("TopicTreeView.CreateTreeNode.Text"));
            }
            finally
            {
                Cursor = Cursors.Default;
                System.Windows.Forms.Cursor.Current = Cursors.Default;

                m_CreateNodesActive = false;
            }
        }

        /// <summary>
        /// backgroundWorkerNewItems_DoWork
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void backgroundWorkerNewItems_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                CreateItemsParameter createItemsParameter = (CreateItemsParameter)e.Argument;
                // The caller's UI culture is copied to the worker thread first, so resource
                // strings fetched during creation use the same language as the UI.
                System.Threading.Thread.CurrentThread.CurrentUICulture = createItemsParameter.CurrentUICulture;

                // The parameter becomes the result before any work, so RunWorkerCompleted receives
                // it even when NewChildNodes throws and the exception is caught below.
                e.Result = createItemsParameter;

                // Locked mode depends only on the node type. Any LockObjectType above zero turns
                // it on, whatever the caller passed in.
                createItemsParameter.StartInLockedMode = false;
                if (createItemsParameter.NodeObjectType.LockObjectType > 0) createItemsParameter.StartInLockedMode = true;

                // Per-run state is reset before creation. This covers m_CreateLastObjectType,
                // which NewChildNodes compares before building a DetailFormObject, the
                // license-stop flag read by RunWorkerCompleted, and both success flags.
                m_CreateLastObjectType = ObjectTypes.OBJECT_UNKNOWN;
                m_StopCreateBecauseOfLicenseViolation = false;
                createItemsParameter.Successful = false;
                CreateItemSilentSuccessfull = false;
                
                createItemsParameter.Successful = NewChildNodes(createItemsParameter.StartTreeNodeItem, 
                                                                createItemsParameter.NewItems,
                                                                createItemsParameter.CopyTreeNodeItem, 
                                                                createItemsParameter.CopyTreeNodeItemSource,
                                                                createItemsParameter.GeneratedName,
                                                                createItemsParameter.StartInEditMode);
                // CreateItemSilentSuccessfull mirrors the outcome for silent callers and stays
                // false when an exception is caught.
                CreateItemSilentSuccessfull = createItemsParameter.Successful;
            }
            catch (Exception ex)
            {
                // Exceptions are logged here instead of reaching the worker, so an exception from
                // NewChildNodes leaves Successful false and RunWorkerCompleted takes its failure
                // path.
                vCCException.LogError(vCCExceptionType.ERROR_USER_OPERATION, ex, vCCExceptionSource.EXCEPTION_USERINTERFACE, 
                    Configuration.GetResources.ResError("TopicTreeView.CreateTreeNodeItems.Text"), ex.Message);
            }
            finally
            {
                // This resets the cursor from the worker thread whatever the outcome. The
                // control's own Cursor property is reset in RunWorkerCompleted.
                System.Windows.Forms.Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// GetNewChildCountFromList
        /// </summary>
        /// <param name="arr">List of NewDialogData</param>
        /// <returns>Returns the record count of an list of NewDialogData including the child records</returns>
        private int GetNewChildCountFromList(List<NewDialogData> arr)
        {
            // Counts each entry plus, recursively, every entry in its
            // NewDialogDataChildCollection; a null child collection adds nothing. For example, two
            // entries where the first has two children, one of which has a child of its own, give
            // 2 + 2 + 1 = 5. NewChildNodes uses this count as its progress maximum.
            int count = 0;
            foreach (NewDialogData newDialogData in arr)
            {
                count++;
                if (newDialogData.NewDialogDataChildCollection != null)
                {
                    count += GetNewChildCountFromList(newDialogData.NewDialogDataChildCollection);
                }
            }
            return count;
        }

        /// <summary>
        /// NewChildNodes
        /// remark 'copyNode' not actually used
        /// </summary>
        /// <param name="startNode">StartNode</param>
        /// <param name="arr">List of NewDialogData</param>
        /// <param name="copyNode">copyNode</param>
        /// <param name="copySource">copySource</param>
        /// <param name="generatedName">Is generated name</param>
        /// <param name="startInEditMode">startInEditMode</param>
        /// <returns></returns>
        private bool NewChildNodes(TreeNodeItem startNode, List<NewDialogData> arr, bool copyNode, ITreeNodeItem copySource, bool generatedName, bool startInEditMode)
        {
            // Creates every entry of arr under startNode, depth first. It returns false at the
            // first entry that fails its license check, name rules, insert, or detail-form create
            // or copy. It returns true when all entries are handled or cancellation is pending.
            // Each recursive call keeps its own progress counters.
            TreeNodeItem newTreeNodeItem;
            int progressCount = 0;
            // The maximum includes nested entries, while progressCount counts only this list. With
            // two top entries that each hold one child, the top level reports 25 and 50, and each
            // child call, counting out of 1, reports 100.
            int progressMaxCount = GetNewChildCountFromList(arr);
            String progressIconText = Configuration.GetResources.Res("TreeView.InsertProgress.Information.Text");
            // Progress goes out only outside edit mode and only when the worker reports progress.
            // Zero is sent before the first entry.
            if (!startInEditMode)
            {
                if (backgroundWorkerNewItems.WorkerReportsProgress) backgroundWorkerNewItems.ReportProgress(0);
            }

            foreach (NewDialogData newDialogData in arr)
            {
                bool checkValidLicense = true;
                // Managed server farm types skip the license check when ModuleAccessor says the
                // start node is not a farm-managed server farm.
                if (newDialogData.ObjectType == ObjectTypes.OBJECT_DP_SERVER_FARM_MGD || newDialogData.ObjectType == ObjectTypes.OBJECT_SP_SERVER_FARM_MGD)
                {
                    if (!ModuleAccessor.IsFarmManagedServerFarm(startNode.Id, startNode.ObjectType)) checkValidLicense = false;
                }

                if (checkValidLicense)
                {
                    // A license failure ends the whole run with false. The stop flag, which
                    // suppresses the generic error in RunWorkerCompleted, is set only when an
                    // entry of this list was already counted. A failure on the first entry leaves
                    // the flag as it was.
                    if (!CheckNewTreeNodeForValidLicense(newDialogData.ObjectType))
                    {
                        if (progressCount > 0) m_StopCreateBecauseOfLicenseViolation = true;
                        return false;
                    }
                }

                ++progressCount;
                int progressPerc;
                // The last entry is pinned to 100 so float rounding cannot leave it short.
                // Otherwise the value is truncated, for example 1 of 3 gives (int)(0.333 * 100) =
                // 33.
                if (progressMaxCount == progressCount)
                {
                    // when finish and 100 percent then get at least sometimes into if condition
                    progressPerc = 100;
                }
                else
                {
                    progressPerc = ((int)((float)progressCount / (float)progressMaxCount * (float)100));
                }
                // The progress text is formatted from the resource string with the current
                // position and the total, for example 2 and 5, and kept in insertProgressText.
                insertProgressText = String.Format(progressIconText, progressCount, progressMaxCount);
                if (!startInEditMode)
                {
                    if (backgroundWorkerNewItems.WorkerReportsProgress) backgroundWorkerNewItems.ReportProgress(progressPerc);
                    // When cancellation is pending the method returns true without creating the
                    // remaining entries, so the run still counts as successful.
                    if (backgroundWorkerNewItems.CancellationPending) return true;
                }

                // The new item takes its parent id, text, description, type and template from the
                // dialog entry. A non-empty CloneName replaces the text of each entry created
                // while it is set.
                TreeNodeItem parentNode = startNode;
                newTreeNodeItem = new TreeNodeItem(newDialogData.ExtraTag);
                newTreeNodeItem.ParentId = startNode.Id;
                newTreeNodeItem.Text = newDialogData.NewText;

                if (!string.IsNullOrEmpty(CloneName)) newTreeNodeItem.Text = CloneName;

                newTreeNodeItem.Description = newDialogData.NewDescription;
                newTreeNodeItem.ObjectType = newDialogData.ObjectType;
                newTreeNodeItem.ParentTreeNodeItem = startNode;
                newTreeNodeItem.TemplateId = newDialogData.TemplateId;

                // Without generatedName, any name rule violation fails the run. With it, numbers
                // from 2 upward are appended to the original text until CheckItemTextRules accepts
                // one, so Folder becomes Folder2, then Folder3. When cont reaches 5000 the loop
                // stops with the result still invalid. The block below is then skipped and the
                // next entry is processed without this one being created.
                int cont = 2;
                String tmpText = newTreeNodeItem.Text;
                bool whileContinue = true;
                ValidateResults validateResult = ValidateResults.VALIDATE_INVALID;

                while (whileContinue) 
                {
                    validateResult = CheckItemTextRules(newTreeNodeItem, newTreeNodeItem.Text, parentNode, false, false, false);

                    if (validateResult != ValidateResults.VALIDATE_OK)
                    {
                        if (!generatedName)
                        {
                            whileContinue = false;
                            return false;
                        }
                        else
                        {
                            newTreeNodeItem.Text = tmpText + cont.ToString();
                            cont = cont + 1;

                            // loop counter for the autogenerated names
                            if (cont == 5000) break;
                        }

                    }
                    else whileContinue = false;
                }

                if (validateResult == ValidateResults.VALIDATE_OK)
                {
                    // The accepted name, possibly numbered, is written back to the dialog entry.
                    newDialogData.NewText = newTreeNodeItem.Text;

                    NodeObjectType newDataItemNodeObjectType = m_NodeObjectTypes.GetItem(newTreeNodeItem.ObjectType);
                    // Dynamic items are stored by their module, which returns the id and external
                    // identifier. A failed insert clears NewExtensionObject, sets the stop flag so
                    // that RunWorkerCompleted shows no generic error, and ends the run. On success
                    // NewExtensionObject becomes the new TreeNodeItem, which RunWorkerCompleted
                    // reads back for dynamic types.
                    if (newDataItemNodeObjectType.DynamicDataItems)
                    {
                        int dataItemId = 0;
                        string externalIdentifier = string.Empty;
                        var result = ModuleAccessor.InsertDynamicDataItem(newDataItemNodeObjectType, newTreeNodeItem, newDialogData.NewExtensionObject, ref dataItemId, ref externalIdentifier);
                        if (!result)
                        {
                            newDialogData.NewExtensionObject = null;
                            m_StopCreateBecauseOfLicenseViolation = true;
                            return false;
                        }
                        newTreeNodeItem.Id = dataItemId;
                        newTreeNodeItem.ExternalIdentifier = externalIdentifier;
                        newTreeNodeItem.LastUpdate = DateTime.Now;
                        newTreeNodeItem.LastUpdateBy = vCCAPI.User.vCCUser.GetUserIdentity().FullName;

                        newDialogData.NewExtensionObject = newTreeNodeItem;
                    }
                    else
                    {
                        // Other items are inserted into DataItemsDb. Then come their dynamically
                        // hidden object types and, only for values above zero, an extended image
                        // id. Finally the item is reloaded by reference from the database.
                        newTreeNodeItem.Id = DataItemsDb.InsertDataItem(newTreeNodeItem);

                        if (newDialogData.DynamicHideObjectTypes != null)
                        {
                            foreach (ObjectTypes dynamicHideObjectType in newDialogData.DynamicHideObjectTypes)
                            {
                                DataItemsDb.InsertDynamicHideObjectTypes(newTreeNodeItem.Id, dynamicHideObjectType);
                            }
                        }

                        if (newDialogData.ExtendedImageId > 0)
                            DataItemsDb.UpdateDataItemImageId(newTreeNodeItem.Id, newDialogData.ExtendedImageId);

                        DataItemsDb.ReloadDataItem(ref newTreeNodeItem);
                    }
                    // The id is stored on the entry so RunWorkerCompleted can fetch non-dynamic
                    // items with GetDataItemById.
                    newDialogData.DataItemId = newTreeNodeItem.Id;

                    // When copying into a managed server farm or migration target folder type, the
                    // tab pages to insert are recomputed. The type's default tab pages are
                    // narrowed to those stored for copySource.Id, unless the type is a category or
                    // file mode is on. The id comes from the copySource argument, not from
                    // CopySourceItem.
                    if (newDialogData.CopySourceItem != null)
                    {
                        if ((newDialogData.ObjectType == ObjectTypes.OBJECT_DP_SERVER_FARM_MGD) ||
                            (newDialogData.ObjectType == ObjectTypes.OBJECT_SP_SERVER_FARM_MGD) ||
                            (newDialogData.ObjectType == ObjectTypes.OBJECT_DP_MIG_TARGET_FOLDER) ||
                            (newDialogData.ObjectType == ObjectTypes.OBJECT_SP_MIG_TARGET_FOLDER))
                        {
                            NodeObjectType newNodeObjectType = m_NodeObjectTypes.GetItem(newDialogData.ObjectType);
                            ArrayList objectTypeTabPages = ModuleAccessor.GetObjectTypeTabPages(newNodeObjectType.ObjectType);
                            if (!newNodeObjectType.Category && !Configuration.GetXmlConfiguration.FileMode)
                            {
                                objectTypeTabPages = DataItemsDb.SelectDataItemTabPages(objectTypeTabPages,
                                    copySource.Id);
                            }
                            newDialogData.TabPages = objectTypeTabPages;
                        }
                    }

                    // A tab page entry may be an ExtendedTabPageParameter or a TabPageType, both
                    // inserted with template, version and role. Anything else is cast to a
                    // TabPageTypes value and inserted by type only.
                    if (newDialogData.TabPages != null)
                    {
                        // Insert TabPages
                        foreach (object tp in newDialogData.TabPages)
                        {
                            if (typeof(ExtendedTabPageParameter).IsInstanceOfType(tp))
                            {
                                ExtendedTabPageParameter extTp = (ExtendedTabPageParameter)tp;
                                DataItemsDb.InsertDataItemTabPage(newTreeNodeItem.Id, extTp.TabPageType,
                                    extTp.TemplateId, extTp.VersionId, extTp.RoleId);
                            }
                            else if (typeof(TabPageType).IsInstanceOfType(tp))
                            {
                                TabPageType tabPageType = (TabPageType)tp;
                                DataItemsDb.InsertDataItemTabPage(newTreeNodeItem.Id, tabPageType.Id, 
                                    tabPageType.TemplateId, tabPageType.VersionId, tabPageType.RoleId);
                            }
                            else
                            {
                                DataItemsDb.InsertDataItemTabPage(newTreeNodeItem.Id, (TabPageTypes)tp);
                            }
                        }
                    }

                    // For new, non-copied items, tab pages of the object type are inherited from
                    // the parent when any page of the type is dynamic and has dynamic parents. A
                    // page is inserted for the new item when one of its DynamicParents is among
                    // the tab pages that startNode already has.
                    if (newDialogData.CopySourceItem == null)
                    {
                        ArrayList tabPages = ModuleAccessor.GetObjectTypeTabPages(newDialogData.ObjectType);
                        bool initCall = false;
                        foreach (TabPageType tp in tabPages)
                        {
                            if (tp.IsDynamic && tp.DynamicParents.Count > 0)
                            {
                                initCall = true;
                                break;
                            }
                        }
                        if (initCall)
                        {
                            List<TabPageTypes> parentTPs = DataItemsDb.SelectAllDataItemTabPages(startNode.Id);

                            foreach (TabPageType tp in tabPages)
                            {
                                foreach (TabPageTypes tpType in parentTPs)
                                {
                                    foreach (TabPageTypes pTp in tp.DynamicParents)
                                    {
                                        if (pTp == tpType)
                                        {
                                            DataItemsDb.InsertDataItemTabPage(newTreeNodeItem.Id, tp.Id);
                                            break;
                                        }
                                    }
                                }
                            }

                        }
                    }

                    // A DetailFormObject for the new item is built when its type differs from
                    // m_CreateLastObjectType, which DoWork resets to OBJECT_UNKNOWN.
                    // tempDetailFormObject is set to null again at the end of each entry.
                    if (m_CreateLastObjectType != newTreeNodeItem.ObjectType)
                        tempDetailFormObject = new DetailFormObject(m_NodeObjectTypes.GetItem(newTreeNodeItem.ObjectType), newTreeNodeItem, this, m_TreeNodeHelper, m_NodeObjectTypes, null, false);

                    // The detail form either initializes the new item or copies CopySourceItem
                    // into it. On failure the database row just inserted is deleted and the run
                    // fails. An aborted copy with SupressWarningAfterCopyAborted set also raises
                    // the stop flag, so no generic error follows. If the copy changed the item's
                    // text, the new text is saved.
                    if (newDialogData.CopySourceItem == null)
                    {
                        if (!tempDetailFormObject.TreeNodeItemCreate(newTreeNodeItem, newDialogData.NewExtensionObject))
                        {
                            DataItemsDb.DeleteDataItem(newTreeNodeItem.Id);
                            return false;
                        }
                    }
                    else
                    {
                        string newItemText = newTreeNodeItem.Text;
                        if (!tempDetailFormObject.TreeNodeItemCopy(newDialogData.CopySourceItem, this.CallFromCommandLine))
                        {
                            if (TreeNodeHelper.SupressWarningAfterCopyAborted) m_StopCreateBecauseOfLicenseViolation = true;
                            DataItemsDb.DeleteDataItem(newTreeNodeItem.Id);
                            return false;
                        }
                        if (newItemText != newTreeNodeItem.Text)
                            DataItemsDb.UpdateDataItem(newTreeNodeItem);
                    }

                    // The change log entry records the type number and the name, so type value 12
                    // and name Folder2 give @@@@12|Folder2. A non-empty ChangeLogExtension selects
                    // the NewWithExtension text and appends |extension. Dynamic items use the
                    // overload that also passes text, type and external identifier.
                    if (newDialogData.ChangeLogExtension == "")
                    {
                        if (!m_NodeObjectTypes.GetItem(newTreeNodeItem.ObjectType).DynamicDataItems)
                        {
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(newTreeNodeItem.Id,
                                m_Topic.TopicType, ModuleTypes.GLOBAL, ChangeLogActions.TREENODEITEMNEW,
                                "ChangeLogActions.TreeView.New", "@@@@" + ((int)newTreeNodeItem.ObjectType).ToString() + "|" + newTreeNodeItem.Text);
                        }
                        else
                        {
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(newTreeNodeItem.Id, newTreeNodeItem.Text,
                                (int)newTreeNodeItem.ObjectType, newTreeNodeItem.ExternalIdentifier,
                                m_Topic.TopicType, ModuleTypes.GLOBAL, ChangeLogActions.TREENODEITEMNEW,
                                "ChangeLogActions.TreeView.New", "@@@@" + ((int)newTreeNodeItem.ObjectType).ToString() + "|" + newTreeNodeItem.Text);
                        }
                    }
                    else
                    {
                        if (!m_NodeObjectTypes.GetItem(newTreeNodeItem.ObjectType).DynamicDataItems)
                        {
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(newTreeNodeItem.Id,
                                m_Topic.TopicType, ModuleTypes.GLOBAL, ChangeLogActions.TREENODEITEMNEW,
                                "ChangeLogActions.TreeView.NewWithExtension", "@@@@" + ((int)newTreeNodeItem.ObjectType).ToString() + 
                                "|" + newTreeNodeItem.Text + "|" + newDialogData.ChangeLogExtension);
                        }
                        else
                        {
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(newTreeNodeItem.Id, newTreeNodeItem.Text, (int)newTreeNodeItem.ObjectType,
                                newTreeNodeItem.ExternalIdentifier, m_Topic.TopicType, ModuleTypes.GLOBAL, ChangeLogActions.TREENODEITEMNEW,
                                "ChangeLogActions.TreeView.NewWithExtension", "@@@@" + ((int)newTreeNodeItem.ObjectType).ToString() + 
                                "|" + newTreeNodeItem.Text + "|" + newDialogData.ChangeLogExtension);
                        }
                    }

                    // Child entries are created under the item just made, with the same flags. A
                    // child failure fails the whole run, and the items created before it stay in
                    // place.
                    if (newDialogData.NewDialogDataChildCollection != null)
                    {
                        if (!NewChildNodes(newTreeNodeItem, newDialogData.NewDialogDataChildCollection, copyNode,
                            copySource, generatedName, startInEditMode))
                        {
                            return false;
                        }
                    }

                    tempDetailFormObject = null;
                }
            }
            // Reached when every entry was either created or skipped after generated names ran
            // out.
            return true;
        }

        #endregion

        #region control events - functions

        /// <summary>
        /// UpdateInstance
        /// </summary>
        public void UpdateInstance()
        {
            // The detail form is reloaded for the selected node only when a form exists and
            // LeaveActiveItemPossible allows leaving the current item. Otherwise nothing changes.
            if (m_DetailFormTemplate != null)
            {
                if (!LeaveActiveItemPossible()) return;
                m_DetailFormTemplate.UpdateInstance((TreeNodeItem)FirstSelectedNode.Tag, true);
            }
        }

        /// <summary>
        /// TreeViewItemSelected
        /// </summary>
        /// <param name="item"></param>
        public void TreeViewItemSelected(TreeNodeItem item)
        {
            // While m_LoadDetailForm is false, selections are ignored. RunWorkerCompleted sets it
            // before it selects a new node.
            if (!m_LoadDetailForm) return;

            if (TraceLogAccessor.TraceLog.TraceActivated)
            {
                TraceLogAccessor.TraceLog.LogTrace("TreeNodeItem '" + item.Text + "' selected - ObjectType " + item.ObjectType.ToString());
            }

            try
            {
                // DetailForm is still loaded for this selected TreeNodeItem, no need to re-load or update
                if (m_LastSelectedTreeNode != null && m_LastSelectedTreeNode.Equals(item))
                {
                    // Reselecting the item whose form is already shown only refreshes the menus:
                    // the toolbar when a refresh action is running, and the context menu always.
                    if (m_RefreshAction) CustomizeToolbar();
                    CustomizeContextMenu();
                    return;
                }

                Cursor.Current = Cursors.WaitCursor;

                // Customize the toolbar according to the Topics capabilities
                CustomizeToolbar();

                bool tempObjectTypeUpdate = false;
                NodeObjectType nodeObjectType = m_NodeObjectTypes.GetItem(item.ObjectType);

                // A stored data item that is neither a category nor dynamic and no longer exists
                // in the database triggers a warning. The selection state is reset, the tree is
                // rebuilt and the first root node is selected instead.
                if (!nodeObjectType.Category && !nodeObjectType.DynamicDataItems &&
                    !DataItemsDb.DataItemExist(item.Id))
                {
                    MessageBox.Show(this, Configuration.GetResources.Res
                        ("TreeView.ItemNotExist.Warning.Text"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.APPINFORMATION_2000017), MessageBoxButtons.OK, MessageBoxIcon.Warning);

                    m_LastSelectedObjectType = ObjectTypes.OBJECT_UNKNOWN;
                    FirstSelectedNode = null;
                    RefreshTree();
                    FirstSelectedNode = m_treeViewDataItems.Nodes[0];
                    return;
                }

                // Set the child nodeObjectType (probably a project) if the object tab pages of the object type could be displayed in the child
                if (m_DetailFormTemplate != null && nodeObjectType.UseDetailFormFromObject != ObjectTypes.OBJECT_UNKNOWN)
                {
                    // The item is shown with another type's detail form. When that type is already
                    // shown for a previous item, tempObjectTypeUpdate skips the tab comparison and
                    // the form is reused.
                    nodeObjectType = m_NodeObjectTypes.GetItem(nodeObjectType.UseDetailFormFromObject);
                    if (m_LastSelectedObjectType == nodeObjectType.ObjectType && m_LastSelectedTreeNode != null)
                    {
                        tempObjectTypeUpdate = true;
                    }
                }

                // The old form is told its item is being left only on a real switch, which
                // excludes a refresh and a reused form for a borrowed type.
                if (m_LastSelectedTreeNode != null && !m_RefreshAction && !tempObjectTypeUpdate && m_DetailFormTemplate != null)
                {
                    m_DetailFormTemplate.TreeNodeItemLeft();
                }

                // Categories and file mode keep the object type's default tab pages.
                ArrayList allTabPages = ModuleAccessor.GetObjectTypeTabPages(nodeObjectType.ObjectType);
                if (!nodeObjectType.Category && !Configuration.GetXmlConfiguration.FileMode)
                {
                    // Updating TabPages for this specific a DataItem
                    allTabPages = DataItemsDb.SelectDataItemTabPages(allTabPages, item.Id);
                }

                // containsTabChanged starts true, so the form is rebuilt unless the comparison
                // below finds the same set.
                bool containsTabChanged = true;
                if (!tempObjectTypeUpdate)
                {
                    // Check that TabPages have changed - no need to load all the TabPages again and again ...
                    bool tabChanged;
                    // Lists are compared only when their lengths are equal. Inside the loop,
                    // tabChanged means a match was found, either an old entry with the same quota
                    // type id or an equal entry. A new page without a match forces a rebuild and
                    // stops the loop; if every page matches, the form is reused. With three pages
                    // before and four now, no comparison runs and the form is rebuilt.
                    if (m_LastSelectedTabPageTypes != null && m_LastSelectedTabPageTypes.Count == allTabPages.Count)
                    {
                        tabChanged = false;
                        foreach (TabPageType tabPageType1 in allTabPages)
                        {
                            tabChanged = false;
                            foreach (ExtendedTabPageParameter tabPageType2 in m_LastSelectedTabPageTypes)
                            {
                                if (tabPageType1.Id == TabPageTypes.TABPAGE_DP_QUOTA &&
                                    tabPageType1.Id == tabPageType2.TabPageType)
                                {
                                    tabChanged = true;
                                    break;
                                }
                                if (tabPageType1.Id == TabPageTypes.TABPAGE_SP_QUOTA &&
                                    tabPageType1.Id == tabPageType2.TabPageType)
                                {
                                    tabChanged = true;
                                    break;
                                }
                                if (tabPageType1.Equals(tabPageType2))
                                {
                                    tabChanged = true;
                                    break;
                                }
                            }
                            if (!tabChanged)
                            {
                                containsTabChanged = true;
                                break;
                            }
                        }
                        if (tabChanged) containsTabChanged = false;
                    }
                    // A different object type from the last selected item always forces a rebuild,
                    // even when the pages match.
                    if (m_LastSelectedTabPageTypes != null && m_LastSelectedTreeNode.ObjectType != item.ObjectType)
                    {
                        containsTabChanged = true;
                    }

                    if (m_LastSelectedTabPageTypes != null && !containsTabChanged)
                    {
                        // selected TreeNodeItem has the same TabPages to display as the last selected item - just update instance
                        m_DetailFormTemplate.UpdateInstance(item);
                        m_DetailFormTemplate.AfterDock();
                    }
                    else
                    {
                        // Display new TabPages by loading a new TabControl instance in DetailFormObject
                        DetailFormObject oldDetailFormObject = m_DetailFormTemplate;
                        // In silent mode the new form skips loading tab page data, and it is
                        // neither docked into m_DetailPanel nor given a preselected tab.
                        bool loadTabPageData = true;
                        if (CreateItemSilent) loadTabPageData = false;

                        m_DetailFormTemplate = new DetailFormObject(nodeObjectType,
                            item, this, m_TreeNodeHelper, m_NodeObjectTypes, allTabPages, loadTabPageData);

                        if (!CreateItemSilent)
                        {
                            m_DetailFormTemplate.DetailUserControl.Dock = DockStyle.Fill;    // Enable resize
                            // the new form takes the place of the old one in the detail panel
                            m_DetailPanel.Controls.Clear();
                            m_DetailPanel.Controls.Add(m_DetailFormTemplate.DetailUserControl);
                            m_DetailPanel.Visible = true;
                        }

                        // The tab to open is m_PreSelectTabPage, copied into
                        // m_PreSelectTabPageType, which SelectTabPage takes.
                        m_PreSelectTabPageType.Id = m_PreSelectTabPage;
                        if (!CreateItemSilent)
                            m_DetailFormTemplate.SelectTabPage(m_PreSelectTabPageType);

                        // The old form is disposed only after the new one has replaced it in the
                        // panel.
                        if (oldDetailFormObject != null)
                        {
                            oldDetailFormObject.Dispose();
                            oldDetailFormObject = null;
                        }
                    }

                    // Save last TreeNodeItem and its TabPage - to prevent unneeded reloading of DetailForm
                    m_LastSelectedTreeNode = item;
                    // The shown pages are cached as ExtendedTabPageParameter copies holding id,
                    // template, version and role. The comparison above reads this cache on the
                    // next selection.
                    if (m_LastSelectedTabPageTypes == null) m_LastSelectedTabPageTypes = new List<ExtendedTabPageParameter>();
                    m_LastSelectedTabPageTypes.Clear();
                    foreach (TabPageType tabPageType in allTabPages)
                    {
                        ExtendedTabPageParameter newTabTage = new ExtendedTabPageParameter();
                        newTabTage.TabPageType = tabPageType.Id;
                        newTabTage.TemplateId = tabPageType.TemplateId;
                        newTabTage.VersionId = tabPageType.VersionId;
                        newTabTage.RoleId = tabPageType.RoleId;
                        m_LastSelectedTabPageTypes.Add(newTabTage);
                    }
                    m_LastSelectedObjectType = nodeObjectType.ObjectType;
                }
                else
                {
                    // Update TabPage - else relationsships (lookup etc.) will not be set properly
                    m_DetailFormTemplate.UpdateInstance(item);

                    // For a borrowed type already on screen, the form is only updated and the
                    // preselected tab applied. The cached tab page list is kept as it is.
                    m_PreSelectTabPageType.Id = m_PreSelectTabPage;
                    m_DetailFormTemplate.SelectTabPage(m_PreSelectTabPageType);

                    // Save last TreeNodeItem  - to prevent unneeded reloading of DetailForm
                    m_LastSelectedTreeNode = item;
                    m_LastSelectedObjectType = nodeObjectType.ObjectType;
                }

                // Customize the context menu according to the Form contents
                CustomizeContextMenu();

                // Customize the toolbar according to the Form and Topicscapabilities
                CustomizeToolbar();

                // Types flagged LoadChildsOnSelect load their children on selection through
                // LoadChildsForItem.
                if (nodeObjectType.LoadChildsOnSelect)
                {
                    LoadChildsForItem(item, nodeObjectType);
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        private void LoadChildsForItem(TreeNodeItem item, NodeObjectType nodeObjectType)
        {
            // Initialized is set only after ModuleAccessor initializes the item successfully, so a
            // failed initialization is tried again on the next selection. The node text is
            // refreshed from the item. The child items are then created and added under
            // FirstSelectedNode before the item's TreeNode is expanded.
            if (!item.Initialized)                   // Only normal items have children and because of this child nodes will be created
            { 
                if (ModuleAccessor.InitializeTreeNodeItem(nodeObjectType, item))
                {
                    item.Initialized = true;
                    if (m_DetailFormTemplate != null)
                    m_DetailFormTemplate.TreeNodeItemInitialized();

                    FirstSelectedNode.Text = item.Text;

                    m_TreeNodeHelper.CreateChildTreeNodeItemsForDataItem(nodeObjectType, item);

                    foreach (TreeNodeItem childItem in item.ChildTreeNodeItems)
                    {
                        FirstSelectedNode.Nodes.Add(TreeNodeHelper.CreateTreeNode(childItem));
                    }
                    item.TreeNode.Expand();
                }
            }
        }

        #endregion

        #region context menu functions

        private void CustomizeContextMenu()
        {
            // Silent creation builds no visible menu.
            if (CreateItemSilent) return;

            // ------------------------------------------
            // Remove old ToolBar from ContextMenu
            // All ToolStripItem inheretated Items have
            // the Tag = <Action> and East: Tag = <Position>
            // ------------------------------------------

            // Not possible to use contextMenuStrip1.Items.Clear();

            List<ToolStripItem> removeToolStripItems = null;
            // Items are collected first and removed after the loop, because changing Items during
            // the foreach would throw. A Tag that is not a string makes the cast throw; the empty
            // catch leaves addItem true, so such items are removed like untagged ones.
            foreach (ToolStripItem tsItem in contextMenuStrip1.Items)
            {
                bool addItem = true;
                try
                {
                    if ((String)tsItem.Tag == "Always") addItem = false;            // do not remove Create New Item - is always valid
                }
                catch (Exception)
                { }

                if (addItem) 
                {
                    if (removeToolStripItems == null) removeToolStripItems = new List<ToolStripItem>();
                    removeToolStripItems.Add(tsItem);
                }
            }

            if (removeToolStripItems != null)
            {
                foreach (ToolStripItem tsItem in removeToolStripItems)
                {
                    contextMenuStrip1.Items.Remove(tsItem);
                }
            }

                // Detail form items are placed by their Tag, compared case-insensitively. Enabled
                // PROPERTIES items go to the end after a new separator, enabled MULTIEDIT items go
                // to the end, and all others go to the top in their order. For two plain items A
                // and B, the separator is inserted at 0 first, then A at 0 and B at 1, giving A,
                // B, separator, then the kept Always items.
                if (m_DetailFormTemplate != null)
                {
                    List<ToolStripItem> toolStripItems = m_DetailFormTemplate.GetToolStripItemsFromTabPages();
                    if (toolStripItems != null)
                    {
                        int skipCount = 0;
                        foreach (ToolStripItem tsToolStripItem in toolStripItems)
                        {
                            if (tsToolStripItem.Tag != null && tsToolStripItem.Tag.ToString().ToUpper() == "PROPERTIES")
                            {
                                if (tsToolStripItem.Enabled)      // nur moeglich, wenn DataItem im Lock-Mode ist.
                                {
                                    // Show Properties at under the normal options at the bottom.
                                    contextMenuStrip1.Items.Add(new ToolStripSeparator());
                                    contextMenuStrip1.Items.Add(tsToolStripItem);
                                }
                            }
                            else if (tsToolStripItem.Tag != null && tsToolStripItem.Tag.ToString().ToUpper() == "MULTIEDIT")
                            {
                                if (tsToolStripItem.Enabled)      // nur moeglich, wenn DataItem im Lock-Mode ist.
                                {
                                    contextMenuStrip1.Items.Add(tsToolStripItem);
                                }
                            }
                            else
                            {
                                if (skipCount == 0) contextMenuStrip1.Items.Insert(0, new ToolStripSeparator());
                                contextMenuStrip1.Items.Insert(skipCount, tsToolStripItem);
                                skipCount = skipCount + 1;
                            }
                        }
                    }
                }
        }

        #endregion
    }
}
