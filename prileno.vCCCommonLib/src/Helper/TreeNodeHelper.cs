/*
 * Builds, searches and validates trees of TreeNodeItem objects for one topic type, and turns them
 * into WinForms TreeNodes. Tree building is mutually recursive: CreateTreeNodeItemCategory fills a
 * category through CreateChildTreeNodeItemsForCategory, which creates data items through
 * CreateTreeNodeItemDataItem, which fills each data item through
 * CreateChildTreeNodeItemsForDataItem. CreateTreeNode then mirrors the finished item tree as
 * TreeNodes styled by lock state. The static search and path helpers walk ParentTreeNodeItem links
 * upward or ChildTreeNodeItems downward, and CheckItemTextRules uses them to reject names that
 * break length, character or uniqueness rules. CollapsedItems must be set before a build for
 * lazily loaded types to keep their children, and an InitializeTreeForCopy overload must run
 * before GetTreeNodeCopyFromInternalTree.
 */
namespace prileno.vCCCommonLib.Helper;

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.WinCommonLibC.Controls;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory.Security;

/// <summary>
/// Most members are static and need no instance; the tree-building and copy methods depend on the
/// type collection and collapsed list held per instance.
/// </summary>
public class TreeNodeHelper : ITreeNodeHelper
{

    #region Members

    /// <summary>
    /// These public static switches are shared by every instance and every thread of the process,
    /// so a value set by one caller stays in force for all later callers until it is reset.
    /// </summary>
    public static bool SupressWarningAfterDeleteAborted = false;
    public static bool SupressWarningAfterCopyAborted = false;
    public static string DeleteErrorDetailString = string.Empty;

    public static bool DeleteItemSilent = false;
    /// <summary>
    /// When true, CheckItemTextRules skips its direct-sibling scan for types whose ObjectType
    /// equals their UniqueObjectType, and duplicates are then only found through the root-item or
    /// parent-subtree lookups.
    /// </summary>
    public static bool CreateItemSilent = false;

    private prileno.vCCAPI.TopicTypes m_TopicType;
    /// <summary>
    /// Captured once in the constructor; later changes to the thread principal are not seen by this
    /// instance.
    /// </summary>
    private prileno.vCCCommonLib.Factory.Security.SecurityRole m_CurrentRole;
    /// <summary>
    /// Type definitions for m_TopicType; every GetItem lookup made while building trees goes
    /// through this collection.
    /// </summary>
    private prileno.vCCCommonLib.Factory.NodeObjectTypeCollection m_NodeObjectTypes;
    /// <summary>
    /// Prebuilt tree searched by GetTreeNodeCopyFromInternalTree; it is null until an
    /// InitializeTreeForCopy overload runs or CopyTreeView is set.
    /// </summary>
    private TreeView m_CopyTreeView;
    /// <summary>
    /// Items whose lazily loaded children should be built anyway, matched in
    /// CreateTreeNodeItemDataItem by Id, ObjectType and ExternalIdentifier; null means no such
    /// item.
    /// </summary>
    private List<prileno.vCCCommonLib.Factory.TreeNodeItem> m_CollapsedItems;
    /// <summary>
    /// Lock styling applied by CreateTreeNode: red for items locked by the current user, gray for
    /// items locked by another user, and the system window text colour otherwise.
    /// </summary>
    public static Color COLOR_LOCKED_ITEMS_MYSELF = Color.Red;
    public static Color COLOR_LOCKED_ITEMS_OTHERUSER = Color.Gray;
    public static Color COLOR_NOT_LOCKED = SystemColors.WindowText;
    /// <summary>
    /// The three fonts are identical (same face, 8.25 point, regular), so lock states differ only
    /// by colour unless a caller replaces one of these static fonts.
    /// </summary>
    public static Font FONT_LOCKEDBY_MYSELF = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular);
    public static Font FONT_LOCKEDBY_OTHERUSER = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular);
    public static Font FONT_LOCKEDBY_NOBODY = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular);

    #endregion

    /// <summary>
    /// Setting this replaces the tree searched by GetTreeNodeCopyFromInternalTree, so a caller can
    /// supply a tree built elsewhere.
    /// </summary>
    public TreeView CopyTreeView
    {
        get { return m_CopyTreeView; }
        set { m_CopyTreeView = value; }
    }

    // constructor and init
    public TreeNodeHelper(prileno.vCCAPI.TopicTypes topicType)
    {
        m_TopicType = topicType;
        // The topic type fixes which NodeObjectTypeCollection all instance methods use.
        m_NodeObjectTypes =
            prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetNodeObjectTypeCollection(topicType);
        // The explicit cast throws InvalidCastException if the current thread principal is not a
        // vCCPrincipal.
        m_CurrentRole = ((prileno.vCCCommonLib.User.vCCPrincipal)System.Threading.Thread.CurrentPrincipal).CurrentRole;
    }

    /// <summary>
    /// Write-only. GetCollapsedTreeNodeItemsWithLoadChildsOnSelect produces a list of this kind
    /// from an existing item tree; setting it before a rebuild keeps the already loaded children of
    /// LoadChildsOnSelect items.
    /// </summary>
    public List<prileno.vCCCommonLib.Factory.TreeNodeItem> CollapsedItems
    {
        set { m_CollapsedItems = value; }
    }

    public NodeObjectTypeCollection NodeObjectTypes
    {
        get { return m_NodeObjectTypes; }
    }

    #region check name rules...

    /// <summary>
    /// Checks newText for item against its NodeObjectType in a fixed order: minimum length, maximum
    /// length, forbidden characters, required characters, then uniqueness, returning at the first
    /// failure. With showMessage false no box appears and the failure code itself is returned. With
    /// a box and showCancelButton, pressing Cancel turns the failure into NoCheck. With directEdit
    /// the search treats _startItem's parent as the direct parent; otherwise _startItem itself
    /// serves as that parent.
    /// </summary>
    public static ValidateResults CheckItemTextRules(Control parentControl, TopicTypes topicType, ITreeNodeItem item, String newText, ITreeNodeItem _startItem, bool showMessage, bool directEdit, bool dragAndDrop, bool showCancelButton)
    {
        TreeNodeItem startItem = (TreeNodeItem)_startItem;
        List<ITreeNodeItem> nodeItems = null;
        NodeObjectTypeCollection objectTypes = ModuleAccessor.GetNodeObjectTypeCollection(topicType);
        NodeObjectType objectType = objectTypes.GetItem(item.ObjectType);
        MessageBoxButtons buttons = MessageBoxButtons.OK;
        if (showCancelButton)
        {
            buttons = MessageBoxButtons.OKCancel;
        }
        DialogResult result = DialogResult.OK;

        // Bounds are inclusive: with MinSize 3, "ab" (length 2) fails as InvalidLength_TooShort
        // while "abc" passes.
        if (objectType.MinSize > newText.Length)
        {
            if (showMessage)
            {
                result = MessageBox.Show(parentControl, String.Format(prileno.vCCCommonLib.Configuration.
                    GetResources.ResError("NodeNameValidation.Min.Text"), newText, objectType.MinSize.ToString()),
                    prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(
                    prileno.vCCAPI.Resources.StandardStringTypes.CommCenterErrorStringName),
                    buttons, MessageBoxIcon.Exclamation);
            }
            if (result == DialogResult.Cancel)
            {
                return ValidateResults.NoCheck;
            }
            else
            {
                return ValidateResults.InvalidLength_TooShort;
            }
        }
        // With MaxSize 5, "abcdef" (length 6) is rejected as InvalidLength_TooLong, while a
        // five-character name passes.
        if (objectType.MaxSize < newText.Length)
        {
            if (showMessage)
            {
                result = MessageBox.Show(parentControl, String.Format(prileno.vCCCommonLib.Configuration.
                    GetResources.ResError("NodeNameValidation.Max.Text"), newText, objectType.MaxSize.ToString()),
                    prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(
                    prileno.vCCAPI.Resources.StandardStringTypes.CommCenterErrorStringName),
                    buttons, MessageBoxIcon.Exclamation);
            }
            if (result == DialogResult.Cancel)
            {
                return ValidateResults.NoCheck;
            }
            else
            {
                return ValidateResults.InvalidLength_TooLong;
            }
        }
        // A single forbidden character anywhere in the text fails; a null or empty ForbiddenChars
        // array turns this check off.
        if (objectType.ForbiddenChars != null && objectType.ForbiddenChars.Length > 0 && newText.IndexOfAny(objectType.ForbiddenChars) >= 0)
        {
            if (showMessage)
            {
                // The characters are joined without separators, and only for the message text.
                String forbiddenChars = string.Empty;
                foreach (char c in objectType.ForbiddenChars)
                {
                    forbiddenChars += c;
                }
                result = MessageBox.Show(parentControl, String.Format(prileno.vCCCommonLib.Configuration.
                    GetResources.ResError("NodeNameValidation.ForbiddenChar.Text"), newText, forbiddenChars),
                    prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(
                    prileno.vCCAPI.Resources.StandardStringTypes.CommCenterErrorStringName),
                    buttons, MessageBoxIcon.Exclamation);
            }
            if (result == DialogResult.Cancel)
            {
                return ValidateResults.NoCheck;
            }
            else
            {
                return ValidateResults.ForbiddenCharacter;
            }
        }
        // Only one of the required characters has to appear, and the text is upper-cased first:
        // with RequiredChars 'A' and 'B', "xa1" passes because it becomes "XA1".
        if (objectType.RequiredChars != null && objectType.RequiredChars.Length > 0 && (newText.ToUpper().IndexOfAny(objectType.RequiredChars) < 0))
        {
            if (showMessage)
            {
                String requiredChars = "";
                foreach (char c in objectType.RequiredChars)
                {
                    requiredChars += c;
                }
                result = MessageBox.Show(parentControl, String.Format(prileno.vCCCommonLib.Configuration.
                    GetResources.ResError("NodeNameValidation.RequiredChar.Text"), newText, requiredChars),
                    prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(
                    prileno.vCCAPI.Resources.StandardStringTypes.CommCenterErrorStringName),
                    buttons, MessageBoxIcon.Exclamation);
            }
            if (result == DialogResult.Cancel)
            {
                return ValidateResults.NoCheck;
            }
            else
            {
                return ValidateResults.RequiredCharacterMissing;
            }
        }
        // Uniqueness runs in up to two passes: pass 1 uses UniqueObjectType as its scope type,
        // pass 2 uses UniqueObjectType2. The loop has no increment clause; each pass ends with i++
        // or, when the scope type is not positive, with i = 3, which also skips pass 2.
        for (int i = 1; i <= 2;)
        {
            nodeItems = null;

            bool checkItem = false;
            bool checkOnlyCurrentDataItem = false;

            ObjectTypes objectType4Loop = 0;

            if (i == 1)
            {
                objectType4Loop = objectType.UniqueObjectType;
            }
            else
            {
                objectType4Loop = objectType.UniqueObjectType2;
                // Pass 2 applies only when the direct parent (the start item's parent on a rename,
                // the start item otherwise) has exactly the type UniqueObjectType2; otherwise the
                // loop stops and the result is OK.
                TreeNodeItem parentDataItem = null;
                if (directEdit)
                {
                    parentDataItem = startItem.ParentTreeNodeItem;
                }
                else
                {
                    parentDataItem = startItem;
                }
                if (parentDataItem.ObjectType != objectType4Loop)
                {
                    break;
                }
            }

            if ((int)objectType4Loop > 0)
            {
                // On a rename the upward search starts above the item, so the item itself cannot
                // be taken as its own scope; for other calls the start item may itself be the
                // scope.
                bool includeSelected = true;
                if (directEdit) { includeSelected = false; }
                TreeNodeItem parentByType = (TreeNodeItem)GetParentTreeNodeItemByType(objectType4Loop, startItem, includeSelected);

                // This branch handles types that are unique by their own type. Only the direct
                // children of the scope, or of the direct parent when no scope ancestor exists,
                // are compared, and any equal name among them counts as a duplicate.
                if (objectType.ObjectType == objectType.UniqueObjectType && !CreateItemSilent)
                {
                    TreeNodeItem startNode = null;
                    if (parentByType == null)
                    {
                        if (directEdit)
                        {
                            startNode = startItem.ParentTreeNodeItem;
                        }
                        else
                        {
                            startNode = startItem;
                        }
                    }
                    else if (parentByType != null)
                    {
                        startNode = parentByType;
                    }
                    if (startNode != null)
                    {
                        foreach (TreeNodeItem childNode in startNode.ChildTreeNodeItems)
                        {
                            if (childNode.ObjectType == objectType.ObjectType)
                            {
                                if (nodeItems == null)
                                {
                                    nodeItems = new List<ITreeNodeItem>();
                                }
                                nodeItems.Add(childNode);
                                checkItem = true;
                            }
                        }
                    }
                }
                else if (parentByType != null && objectTypes.GetItem(parentByType.ObjectType).RootItem)
                {
                    // When the scope ancestor is a root item, names must be unique across all
                    // items of the type. In file mode the candidates are the in-memory descendants
                    // of the nearest UniqueObjectType ancestor-or-self; otherwise they are every
                    // item of the type from the database.
                    if (GetXmlConfiguration.FileMode)
                    {
                        nodeItems = GetTreeNodeChildsByType(null, objectType.ObjectType, (TreeNodeItem)GetParentTreeNodeItemByType(objectType.UniqueObjectType, _startItem, true));
                    }
                    else
                    {
                        nodeItems = DataItemsDb.GetDataItemsByType(objectType.ObjectType);
                    }
                    checkOnlyCurrentDataItem = true;
                    checkItem = true;
                }
                else if (parentByType != null)
                {
                    // Otherwise every descendant of the scope with the same type is a candidate,
                    // at any depth. checkItem stays false, so each match is confirmed below by
                    // comparing its own scope ancestor.
                    nodeItems = GetTreeNodeChildsByType(null, objectType.ObjectType, parentByType);
                }

                // Items of UniqueNameAdditionalObjectType share the same name space; outside file
                // mode they are added to the candidates from the database.
                if (checkItem && objectType.UniqueNameAdditionalObjectType != ObjectTypes.None)
                {
                    List<ITreeNodeItem> nodeItems2 = null;

                    if (!GetXmlConfiguration.FileMode)
                    {
                        nodeItems2 = DataItemsDb.GetDataItemsByType(objectType.UniqueNameAdditionalObjectType);
                    }

                    if (nodeItems2 != null)
                    {
                        foreach (ITreeNodeItem nodeItem2 in nodeItems2)
                        {
                            nodeItems.Add(nodeItem2);
                        }
                    }
                }

                if (nodeItems != null)
                {
                    foreach (TreeNodeItem item2 in nodeItems)
                    {
                        // Names are compared case-insensitively, and the item itself is skipped
                        // through Equals, so a new "Foo" collides with an existing "FOO".
                        if (!item2.Equals(item) && item2.Text.ToUpper() == newText.ToUpper())
                        {
                            bool isAlreadyExist = false;
                            TreeNodeItem itemParent = null;
                            if (!checkOnlyCurrentDataItem)
                            {
                                // This is reached only in the parent-subtree case. The match's own
                                // scope ancestor counts as the same scope when it has the same
                                // type and the same Text as parentByType, and that Text comparison
                                // is case-sensitive.
                                itemParent = (TreeNodeItem)GetParentTreeNodeItemByType(objectType.UniqueObjectType, item2, includeSelected);
                            }
                            if (checkItem)
                            {
                                isAlreadyExist = true;
                            }
                            if (itemParent != null && !isAlreadyExist)
                            {
                                if (parentByType == null || (itemParent.ObjectType == parentByType.ObjectType && itemParent.Text == parentByType.Text))
                                {
                                    isAlreadyExist = true;
                                }
                            }
                            else if (i == 2 && !isAlreadyExist)
                            {
                                // In pass 2, a matching name without a scope ancestor is still a
                                // duplicate.
                                isAlreadyExist = true;
                            }
                            if (isAlreadyExist)
                            {
                                if (showMessage)
                                {
                                    // Only the message text differs for drag and drop; the
                                    // returned code is the same.
                                    if (dragAndDrop)
                                    {
                                        result = MessageBox.Show(parentControl, String.Format(prileno.vCCCommonLib.Configuration.
                                            GetResources.ResError("NodeNameValidation.AlreadyExistOnDragDrop.Text"), newText),
                                            prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(
                                            prileno.vCCAPI.Resources.StandardStringTypes.CommCenterErrorStringName),
                                            buttons, MessageBoxIcon.Exclamation);
                                    }
                                    else
                                    {
                                        result = MessageBox.Show(parentControl, String.Format(prileno.vCCCommonLib.Configuration.
                                            GetResources.ResError("NodeNameValidation.AlreadyExist.Text"), newText),
                                            prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(
                                            prileno.vCCAPI.Resources.StandardStringTypes.CommCenterErrorStringName),
                                            buttons, MessageBoxIcon.Exclamation);
                                    }
                                }
                                if (result == DialogResult.Cancel)
                                {
                                    return ValidateResults.NoCheck;
                                }
                                else
                                {
                                    return ValidateResults.AlreadyExists;
                                }
                            }
                        }
                    }
                }
                // Ends pass i; the loop condition then stops after pass 2.
                i++;
            }
            else
            {
                i = 3;
            }
        }

        // Reached when no rule failed, or when pass 2 did not apply.
        return ValidateResults.OK;
    }

    /// <summary>
    /// These overloads default includeSelected to false, so the start item itself is never
    /// returned.
    /// </summary>
    public static ITreeNodeItem GetParentTreeNodeItemByType(ObjectTypes objectType, ITreeNodeItem startTreeNodeItem)
    {
        return GetParentTreeNodeItemByType(objectType, startTreeNodeItem, false);
    }

    public static ITreeNodeItem GetParentTreeNodeItemByType(List<ObjectTypes> objectTypes, ITreeNodeItem startTreeNodeItem)
    {
        return GetParentTreeNodeItemByType(objectTypes, startTreeNodeItem, false);
    }

    public static ITreeNodeItem GetParentTreeNodeItemByType(ObjectTypes objectType, ITreeNodeItem startTreeNodeItem, bool includeSelected)
    {
        List<ObjectTypes> objectTypes = new List<ObjectTypes> { objectType };
        return GetParentTreeNodeItemByType(objectTypes, startTreeNodeItem, includeSelected);
    }

    /// <summary>
    /// Walks ParentTreeNodeItem links upward and returns the nearest item whose type is in the
    /// list, or null past the top. With includeSelected true, the start item is tested first. The
    /// order of the list does not matter; nearness decides. startTreeNodeItem must be a
    /// TreeNodeItem.
    /// </summary>
    public static ITreeNodeItem GetParentTreeNodeItemByType(List<ObjectTypes> objectTypes, ITreeNodeItem startTreeNodeItem, bool includeSelected)
    {
        TreeNodeItem currentItem = (TreeNodeItem)startTreeNodeItem;

        if (!includeSelected)
        {
            currentItem = ((TreeNodeItem)startTreeNodeItem).ParentTreeNodeItem;
        }

        while (currentItem != null)
        {
            foreach (ObjectTypes type in objectTypes)
            {
                if (currentItem.ObjectType == type)
                {
                    return currentItem;
                }
            }
            currentItem = currentItem.ParentTreeNodeItem;
        }
        return null;
    }

    /// <summary>
    /// Builds a backslash path from the ancestor of objectType, or from the top item if none has
    /// it, down to startItem. Example: start "C" under "B" under root "A" of objectType gives
    /// "A\B\C"; without the start item, "A\B"; without the root, "B\C". lengthCutRoot ends as the
    /// topmost segment's length plus one for its separator.
    /// </summary>
    public static string GetPathOfTreeNodeItem(ObjectTypes objectType, ITreeNodeItem startItem, bool includeStartItem, bool includeRootItem)
    {
        List<ITreeNodeItem> parents = GetParentTreeNodes(objectType, startItem, true);
        string result = "";
        int lengthCutRoot = 0;
        foreach (ITreeNodeItem item in parents)
        {
            // The first entry of parents is startItem itself, because GetParentTreeNodes is called
            // with includeSelected true.
            if (!includeStartItem)
            {
                includeStartItem = true;
                continue;
            }
            lengthCutRoot = item.Text.Length + 1;
            if (!string.IsNullOrEmpty(result))
            {
                result = "\\" + result;
            }
            result = item.Text + result;
        }

        if (!includeRootItem)
        {
            // The clamp covers a one-segment path, where no separator follows: "A" with a cut of 2
            // becomes "".
            if (lengthCutRoot > result.Length)
            {
                lengthCutRoot = result.Length;
            }
            result = result.Remove(0, lengthCutRoot);
        }

        return result;
    }

    /// <summary>
    /// Like GetPathOfTreeNodeItem, but stops before the first item of rootObjectType, so the root
    /// is never part of the path. Example: "C" under "B" under root "A" gives "B\C". If startItem
    /// is itself of that type, the result is empty; if no ancestor has the type, the path runs to
    /// the top item.
    /// </summary>
    public static string GetPathOfTreeNodeItemToSpecificRootItem(ObjectTypes rootObjectType, ITreeNodeItem startItem, bool includeStartItem)
    {
        List<ITreeNodeItem> parents = GetParentTreeNodes(rootObjectType, startItem, true);
        string result = "";
        foreach (ITreeNodeItem item in parents)
        {
            if (item.ObjectType == rootObjectType)
            {
                break;
            }

            if (!includeStartItem)
            {
                includeStartItem = true;
                continue;
            }
            if (!string.IsNullOrEmpty(result))
            {
                result = "\\" + result;
            }
            result = item.Text + result;
        }

        return result;
    }

    /// <summary>
    /// This overload leaves the start item out of the list.
    /// </summary>
    public static List<ITreeNodeItem> GetParentTreeNodes(ObjectTypes objectType, ITreeNodeItem startItem)
    {
        return GetParentTreeNodes(objectType, startItem, false);
    }

    /// <summary>
    /// Collects the chain nearest-first and stops after adding the first item of objectType; if
    /// none has it, the chain runs to the top item. includeSelected makes the start item the first
    /// entry by skipping the first step upward. Example: for "C" under "B" under "A" of objectType,
    /// includeSelected true gives C, B, A.
    /// </summary>
    public static List<ITreeNodeItem> GetParentTreeNodes(ObjectTypes objectType, ITreeNodeItem startItem, bool includeSelected)
    {
        List<ITreeNodeItem> parents = new List<ITreeNodeItem>();
        TreeNodeItem current = (TreeNodeItem)startItem;
        while (current != null)
        {
            if (includeSelected)
            {
                includeSelected = false;
            }
            else
            {
                current = current.ParentTreeNodeItem;
            }

            if (current != null)
            {
                parents.Add(current);
                if (current.ObjectType == objectType)
                {
                    break;
                }
            }
        }
        return parents;
    }

    /// <summary>
    /// Unlike GetParentTreeNodes, this never stops early: it walks to the top and keeps every
    /// ancestor whose type is objectType or None, nearest first.
    /// </summary>
    public static List<ITreeNodeItem> GetParentTreeNodesOfType(ObjectTypes objectType, ITreeNodeItem startItem, bool includeSelected)
    {
        List<ITreeNodeItem> parents = new List<ITreeNodeItem>();
        TreeNodeItem current = (TreeNodeItem)startItem;
        while (current != null)
        {
            if (includeSelected)
            {
                includeSelected = false;
            }
            else
            {
                current = current.ParentTreeNodeItem;
            }

            if (current != null)
            {
                if (current.ObjectType == objectType || current.ObjectType == ObjectTypes.None)
                {
                    parents.Add(current);
                }
            }
        }
        return parents;
    }
    #endregion

    #region TreeView get copy methods

    /// <summary>
    /// Searches depth-first through the TreeNodes below startItem, or below tree.Nodes[0] when
    /// startItem is null; the start node itself is never tested. With itemId 0 the first node of
    /// objectType wins; otherwise both Id and type must match. The hit is returned through
    /// TreeNode.Clone, a detached copy with its subtree, so changes to it do not reach the searched
    /// tree. Every Tag must be a TreeNodeItem.
    /// </summary>
    private TreeNode _GetTreeNodeCopy(int itemId, ObjectTypes objectType, TreeNode startItem, TreeView tree, bool disableSecurity)
    {
        TreeNode startNode = null;

        if (tree == null)
        {
            tree = CreateTree(disableSecurity, true);
        }

        if (startItem != null)
        {
            startNode = startItem;
        }
        if (startNode == null)
        {
            startNode = tree.Nodes[0];
        }
        foreach (TreeNode node in startNode.Nodes)
        {
            TreeNodeItem item = (TreeNodeItem)node.Tag;
            if (itemId != 0 && item.Id == itemId && item.ObjectType == objectType)
            {
                return (TreeNode)node.Clone();
            }
            if (itemId == 0 && item.ObjectType == objectType)
            {
                return (TreeNode)node.Clone();
            }
            else
            {
                TreeNode result = _GetTreeNodeCopy(itemId, objectType, node, tree, disableSecurity);
                if (result != null)
                {
                    return result;
                }
            }
        }
        return null;
    }

    /// <summary>
    /// Builds the internal copy tree from the virtual root with the read check on and without lock
    /// lookups.
    /// </summary>
    public void InitializeTreeForCopy()
    {
        m_CopyTreeView = CreateTree(false, true);
    }

    /// <summary>
    /// Each start category becomes a top-level node created without a parent, so it gets Id 0
    /// unless it is one of the roots given -1 or -2.
    /// </summary>
    public void InitializeTreeForCopy(ObjectTypes startCategory)
    {
        m_CopyTreeView = CreateTree(false, true, new List<ObjectTypes> { startCategory });
    }

    public void InitializeTreeForCopy(List<ObjectTypes> startCategories)
    {
        m_CopyTreeView = CreateTree(false, true, startCategories);
    }

    /// <summary>
    /// The whole item tree under every category is loaded before any TreeNode is made, and
    /// CreateTreeNode then mirrors each category as one top-level node.
    /// </summary>
    private TreeView CreateTree(bool disableSecurity, bool withoutLockInfo, List<ObjectTypes> startCategories)
    {
        List<TreeNodeItem> rootCategories = new List<TreeNodeItem>();
        foreach (var startCategory in startCategories)
        {
            rootCategories.Add(CreateTreeNodeItemCategory(m_NodeObjectTypes.GetItem(startCategory), null, disableSecurity, withoutLockInfo));
        }

        TreeView tree = new TreeView();
        foreach (TreeNodeItem item in rootCategories)
        {
            tree.Nodes.Add(CreateTreeNode(item));
        }
        return tree;
    }

    /// <summary>
    /// Uses a single root built from the collection's virtual root item; tree.Nodes[0] is therefore
    /// that root.
    /// </summary>
    private TreeView CreateTree(bool disableSecurity, bool withoutLockInfo)
    {
        List<TreeNodeItem> rootCategories = new List<TreeNodeItem>();
        rootCategories.Add(CreateTreeNodeItemCategory(m_NodeObjectTypes.GetVirtualRootItem(), null, disableSecurity, withoutLockInfo));

        TreeView tree = new TreeView();
        foreach (TreeNodeItem item in rootCategories)
        {
            tree.Nodes.Add(CreateTreeNode(item));
        }
        return tree;
    }

    /// <summary>
    /// Root nodes are matched by type alone and returned as clones with their subtree. Otherwise
    /// only the subtree of the first root is searched, so items under later roots of a
    /// multi-category copy tree are not found here. m_CopyTreeView must already be set.
    /// </summary>
    public TreeNode GetTreeNodeCopyFromInternalTree(int itemId, ObjectTypes objectType)
    {
        foreach (TreeNode rootNode in m_CopyTreeView.Nodes)
        {
            if (((TreeNodeItem)rootNode.Tag).ObjectType == objectType)
            {
                return (TreeNode)rootNode.Clone();
            }
        }
        return _GetTreeNodeCopy(itemId, objectType, m_CopyTreeView.Nodes[0], m_CopyTreeView, false);
    }

    /// <summary>
    /// Rebuilds the whole tree from the data source on every call with the read check on;
    /// InitializeTreeForCopy plus GetTreeNodeCopyFromInternalTree reuse one tree for repeated
    /// lookups.
    /// </summary>
    public TreeNode GetTreeNodeCopy(int itemId, ObjectTypes objectType)
    {
        TreeView tree = CreateTree(false, true);
        return _GetTreeNodeCopy(itemId, objectType, tree.Nodes[0], tree, false);
    }

    /// <summary>
    /// disableSecurity also turns off the _Read_ check during the rebuild, so items the current
    /// user may not read can be returned.
    /// </summary>
    public TreeNode GetTreeNodeCopy(int itemId, ObjectTypes objectType, bool disableSecurity)
    {
        TreeView tree = CreateTree(disableSecurity, true);
        return _GetTreeNodeCopy(itemId, objectType, tree.Nodes[0], tree, disableSecurity);
    }

    #endregion

    #region TreeView find methods

    /// <summary>
    /// With ObjectTypes.None, every descendant is returned and itemName is ignored; otherwise only
    /// descendants of the type whose Text equals itemName exactly, with case mattering.
    /// </summary>
    public List<ITreeNodeItem> GetTreeNodeChildsByType(ObjectTypes objectType, ITreeNodeItem startItem, string itemName)
    {
        if (objectType == ObjectTypes.None)
        {
            return GetTreeNodeChilds(null, (TreeNodeItem)startItem);
        }
        else
        {
            List<ObjectTypes> objectTypes = new List<ObjectTypes> { objectType };
            List<ITreeNodeItem> foundItems = GetTreeNodeChildsByType(null, objectTypes, (TreeNodeItem)startItem);
            List<ITreeNodeItem> result = new List<ITreeNodeItem>();

            foreach (ITreeNodeItem item in foundItems)
            {
                if (item.Text == itemName)
                {
                    result.Add(item);
                }
            }
            return result;
        }
    }

    public List<ITreeNodeItem> GetTreeNodeChildsByType(ObjectTypes objectType, ITreeNodeItem startItem)
    {
        if (objectType == ObjectTypes.None)
        {
            return GetTreeNodeChilds(null, (TreeNodeItem)startItem);
        }
        else
        {
            List<ObjectTypes> objectTypes = new List<ObjectTypes> { objectType };
            return GetTreeNodeChildsByType(null, objectTypes, (TreeNodeItem)startItem);
        }
    }

    public List<ITreeNodeItem> GetTreeNodeChildsByType(List<ObjectTypes> objectTypes, ITreeNodeItem startItem)
    {
        return GetTreeNodeChildsByType(null, objectTypes, (TreeNodeItem)startItem);
    }

    public static List<ITreeNodeItem> GetTreeNodeChildsByType(List<ITreeNodeItem> prevChilds, ObjectTypes objectType, TreeNodeItem startItem)
    {
        List<ObjectTypes> objectTypes = new List<ObjectTypes> { objectType };
        return GetTreeNodeChildsByType(prevChilds, objectTypes, startItem);
    }

    /// <summary>
    /// Walks in pre-order: each matching child is added before its own descendants are searched, at
    /// any depth. When prevChilds is given, results are appended to it, so the caller's list is
    /// changed and returned. A list holding only None returns every descendant, while None inside a
    /// longer list only matches items of type None. startItem.ChildTreeNodeItems must not be null.
    /// </summary>
    public static List<ITreeNodeItem> GetTreeNodeChildsByType(List<ITreeNodeItem> prevChilds, List<ObjectTypes> objectTypes, TreeNodeItem startItem)
    {
        if (objectTypes.Count == 1)
        {
            if (objectTypes[0] == ObjectTypes.None)
            {
                return GetTreeNodeChilds(prevChilds, startItem);
            }
        }

        List<ITreeNodeItem> childs;
        if (prevChilds == null)
        {
            childs = new List<ITreeNodeItem>();
        }
        else
        {
            childs = prevChilds;
        }
        foreach (TreeNodeItem child in startItem.ChildTreeNodeItems)
        {
            foreach (var objectType in objectTypes)
            {
                if (child.ObjectType == objectType)
                {
                    childs.Add(child);
                    break;
                }
            }
            if (child.ChildTreeNodeItems != null)
            {
                childs = GetTreeNodeChildsByType(childs, objectTypes, child);
            }
        }
        if (childs != null)
        {
            return childs;
        }
        return null;
    }

    /// <summary>
    /// Returns every descendant in post-order: a child's descendants are added before the child
    /// itself, unlike the pre-order GetTreeNodeChildsByType.
    /// </summary>
    public static List<ITreeNodeItem> GetTreeNodeChilds(List<ITreeNodeItem> prevChilds, TreeNodeItem startItem)
    {
        List<ITreeNodeItem> childs;
        if (prevChilds == null)
        {
            childs = new List<ITreeNodeItem>();
        }
        else
        {
            childs = prevChilds;
        }
        foreach (TreeNodeItem child in startItem.ChildTreeNodeItems)
        {
            if (child.ChildTreeNodeItems != null)
            {

                childs = GetTreeNodeChilds(childs, child);
            }
            childs.Add(child);
        }
        if (childs != null)
        {
            return childs;
        }
        return null;
    }

    public List<ITreeNodeItem> GetTreeNodeChildsById(int dataItemId, ObjectTypes objectType)
    {
        // Loads the data item by Id and builds its subtree afresh with the read check and lock
        // lookups on, then searches that subtree rather than any displayed tree; CollapsedItems
        // decides which lazily loaded children exist.
        ITreeNodeItem item = DataItemsDb.GetDataItemById(dataItemId);
        item = CreateTreeNodeItemDataItem(m_NodeObjectTypes.GetItem(item.ObjectType), (TreeNodeItem)item, false, false);
        return GetTreeNodeChildsByType(null, objectType, (TreeNodeItem)item);
    }

    public List<ITreeNodeItem> GetTreeNodeChildsById(int dataItemId, List<ObjectTypes> objectTypes)
    {
        ITreeNodeItem item = DataItemsDb.GetDataItemById(dataItemId);
        item = CreateTreeNodeItemDataItem(m_NodeObjectTypes.GetItem(item.ObjectType), (TreeNodeItem)item, false, false);
        return GetTreeNodeChildsByType(null, objectTypes, (TreeNodeItem)item);
    }

    /// <summary>
    /// Searches the TreeNodes below startNode, or below the view's first root when startNode is
    /// null, by Id only and depth-first, and returns a clone rather than the node inside treeView.
    /// The start node itself is not tested, so when it is a data item, its first category child,
    /// which carries the same Id, is what matches.
    /// </summary>
    public static TreeNode GetTreeNodeChildsById(TreeView treeView, int dataItemId, TreeNode startNode, ObjectTypes objectType)
    {
        TreeNode startNodes = startNode;
        if (startNodes == null)
        {
            startNodes = treeView.Nodes[0];
        }
        foreach (TreeNode snode in startNodes.Nodes)
        {
            TreeNodeItem item = (TreeNodeItem)snode.Tag;
            if (item.Id == dataItemId)
            {
                return (TreeNode)snode.Clone();
            }
            else
            {
                TreeNode result = null;
                if (snode.Nodes != null)
                {
                    result = GetTreeNodeChildsById(treeView, dataItemId, snode, objectType);
                }
                if (result != null)
                {
                    return (TreeNode)result.Clone();
                }
            }
        }
        return null;
    }

    #endregion

    #region TreeviewCreate methods

    /// <summary>
    /// Fills parentItem.ChildTreeNodeItems in the order of type.AllChilds. Entries listed in
    /// RequiredCategories become category nodes, with enterprise-only ones created only under an
    /// Enterprise licence. Entries in AllowedDataItems become data items loaded by GetDataItems.
    /// Each data item must pass the _Read_ check unless disableSecurity is set, and is expanded
    /// recursively through CreateTreeNodeItemDataItem.
    /// </summary>
    public void CreateChildTreeNodeItemsForDataItem(NodeObjectType type, TreeNodeItem parentItem, bool disableSecurity = false, bool withoutLockInfo = false)
    {
        NodeObjectType parentType = m_NodeObjectTypes.GetItem(parentItem.ObjectType);
        foreach (ChildNodeObjectType childNode in type.AllChilds)
        {
            if (type.RequiredCategories.Contains(childNode)) // Category type
            {
                NodeObjectType childType = m_NodeObjectTypes.GetItem(childNode.ChildObjectType);
                if (!childType.OnlyEnterprise || ModuleAccessor.License.ProdLicType == CommonLib.License.ProductType.Enterprise)
                {
                    parentItem.ChildTreeNodeItems.Add(
                        CreateTreeNodeItemCategory(childType, parentItem, disableSecurity, withoutLockInfo));
                }
            }
            else if (type.AllowedDataItems.Contains(childNode))
            {
                List<ITreeNodeItem> childItems =
                  GetDataItems(m_NodeObjectTypes.GetItem(childNode.ChildObjectType), parentItem);
                foreach (TreeNodeItem childItem in childItems)
                {
                    // The parent link is set before the read check, so even items that are then
                    // left out point back to parentItem.
                    childItem.ParentTreeNodeItem = parentItem;
                    if (disableSecurity
                      || SecurityAccessor.IsAllowedForSecurityIdent((childItem.Id), childItem.ObjectType, "_Read_"))
                    {
                        // A locked parent passes its four lock fields on unless its type has
                        // LockWithoutChilds; copying them first means CreateTreeNodeItemDataItem
                        // sees Locked true and skips its own lock lookup.
                        if (!withoutLockInfo && parentItem.Locked && !parentType.LockWithoutChilds)
                        {
                            childItem.Locked = parentItem.Locked;
                            childItem.LockedBy = parentItem.LockedBy;
                            childItem.LockedByCurrentUser = parentItem.LockedByCurrentUser;
                            childItem.LockedDateTime = parentItem.LockedDateTime;
                        }
                        NodeObjectType childType = m_NodeObjectTypes.GetItem(childItem.ObjectType);
                        if (childType != null)
                        {
                            parentItem.ChildTreeNodeItems.Add(
                              CreateTreeNodeItemDataItem(childType, childItem, disableSecurity, withoutLockInfo));
                        }
                        else
                        {
                            // An item whose type is unknown to the collection is logged and left
                            // out, while the remaining items are still processed.
                            prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(
                              prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.Error,
                              prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                              prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(
                              prileno.vCCAPI.Resources.StandardStringTypes.CommCenterName),
                              "DataItem with ObjectType '" + childNode.ChildObjectType.ToString() + "' could not be created, because the type is invalid!");
                        }
                    }
                }
            }
        }
    }

    /// <summary>
    /// Completes a loaded item in place and returns the same object: it picks the image, loads the
    /// lock state, and builds the children unless the type loads them on selection.
    /// </summary>
    public TreeNodeItem CreateTreeNodeItemDataItem(NodeObjectType type, TreeNodeItem item, bool disableSecurity = false, bool withoutLockInfo = false)
    {
        bool connectChilds = true;

        // Image choice: with no extended image the type's image is used; otherwise the key is
        // ExtendedImageId as text when positive, else ExtendedImageString. Example:
        // ExtendedImageId 7 looks up key "7" in ExtendedImageIndex, and a missing key falls back
        // to the type image.
        if (item.ExtendedImageId == 0 && item.ExtendedImageString == string.Empty)
        {
            item.ImageIndex = type.ImageIndex;
        }
        else
        {
            string extendedImageString = string.Empty;
            if (item.ExtendedImageId > 0)
            {
                extendedImageString = item.ExtendedImageId.ToString();
            }
            else
            {
                extendedImageString = item.ExtendedImageString;
            }
            if (type.ExtendedImageIndex != null && type.ExtendedImageIndex.ContainsKey(extendedImageString))
            {
                item.ImageIndex = type.ExtendedImageIndex[extendedImageString];
            }
            else
            {
                item.ImageIndex = type.ImageIndex;
            }
        }

        if (!withoutLockInfo)
        {
            // Lock state is read only for unlocked items of category or dynamic types with a
            // positive LockObjectType; an inherited lock already counts as locked and prevents the
            // lookup.
            if (!item.Locked && type.LockObjectType > 0)
            {
                if (type.Category || type.DynamicDataItems)
                {
                    LockDb.LoadItemLockStatus(ref item, type);
                }
            }
        }

        // For lazy types, children are built only if the item appears in CollapsedItems with the
        // same Id, ObjectType and ExternalIdentifier. Initialized records the outcome, and
        // CreateTreeNode appends a resource marker to nodes whose Initialized is false.
        if (type.LoadChildsOnSelect)
        {
            connectChilds = false;
            if (m_CollapsedItems != null)
            {

                foreach (TreeNodeItem childItem in m_CollapsedItems)
                {
                    if (childItem.Id == item.Id
                      && childItem.ObjectType == item.ObjectType
                      && childItem.ExternalIdentifier == item.ExternalIdentifier)
                    {
                        connectChilds = true;
                        break;
                    }
                }
            }
            item.Initialized = connectChilds;
        }

        // Calls CreateChildTreeNodeItemsForDataItem, which calls back here for each child; the
        // recursion ends at types without children or at lazy types.
        if (connectChilds)
        {
            CreateChildTreeNodeItemsForDataItem(type, item, disableSecurity, withoutLockInfo);
        }
        return item;
    }
    /// <summary>
    /// Same as CreateChildTreeNodeItemsForDataItem, except that items of type vRD_Session bypass the read
    /// check.
    /// </summary>
    public void CreateChildTreeNodeItemsForCategory(NodeObjectType type, TreeNodeItem parentItem, bool disableSecurity, bool withoutLockInfo)
    {
        foreach (ChildNodeObjectType childNode in type.AllChilds)
        {
            if (type.RequiredCategories.Contains(childNode)) // Category type
            {
                NodeObjectType childType = m_NodeObjectTypes.GetItem(childNode.ChildObjectType);
                if (!childType.OnlyEnterprise || ModuleAccessor.License.ProdLicType == CommonLib.License.ProductType.Enterprise)
                {
                    parentItem.ChildTreeNodeItems.Add(
                        CreateTreeNodeItemCategory(childType, parentItem, disableSecurity, withoutLockInfo));
                }
            }
            else if (type.AllowedDataItems.Contains(childNode)) // DataItem under Category
            {
                // Data items under a category are loaded with the category's Id, which
                // CreateTreeNodeItemCategory copied from the data item above it: 0 at the top, -1
                // or -2 under the credentials and external applications roots.
                List<ITreeNodeItem> childItems =
                  GetDataItems(m_NodeObjectTypes.GetItem(childNode.ChildObjectType), parentItem);

                foreach (TreeNodeItem childItem in childItems)
                {
                    childItem.ParentTreeNodeItem = parentItem;
                    if (disableSecurity || childItem.ObjectType == ObjectTypes.vRD_Session || SecurityAccessor.IsAllowedForSecurityIdent(childItem.Id, childItem.ObjectType, "_Read_"))
                    {
                        if (!withoutLockInfo && parentItem != null)
                        {
                            NodeObjectType parentType = m_NodeObjectTypes.GetItem(parentItem.ObjectType);
                            if (!parentType.LockWithoutChilds && parentItem.Locked)
                            {
                                childItem.Locked = parentItem.Locked;
                                childItem.LockedBy = parentItem.LockedBy;
                                childItem.LockedByCurrentUser = parentItem.LockedByCurrentUser;
                                childItem.LockedDateTime = parentItem.LockedDateTime;
                            }
                        }
                        NodeObjectType childType = m_NodeObjectTypes.GetItem(childItem.ObjectType);
                        if (childType != null)
                        {
                            parentItem.ChildTreeNodeItems.Add(
                              CreateTreeNodeItemDataItem(childType, childItem, disableSecurity, withoutLockInfo));
                        }
                        else
                        {
                            prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(
                              ExceptionHandler.vCCExceptionType.Error, null,
                              prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCC,
                              "DataItem with ObjectType '" + childNode.ChildObjectType.ToString() + "' could not be created, because the type is invalid!");
                        }
                    }
                }
            }
        }
    }

    /// <summary>
    /// Dynamic types are asked of ModuleAccessor, and each result gets ParentId set to the parent's
    /// Id; a null result becomes an empty list so callers can always iterate. Other types come from
    /// DataItemsDb by type and parent Id.
    /// </summary>
    private List<ITreeNodeItem> GetDataItems(NodeObjectType childNodeObjectType, TreeNodeItem parentItem)
    {
        if (childNodeObjectType.DynamicDataItems)
        {
            List<ITreeNodeItem> dynamicNodes = ModuleAccessor.GetDynamicDataItems(childNodeObjectType, parentItem);
            if (dynamicNodes == null)
            {
                return new List<ITreeNodeItem>();
            }
            foreach (TreeNodeItem itemNode in dynamicNodes)
            {
                itemNode.ParentId = parentItem.Id;
            }
            return dynamicNodes;
        }
        else
        {
            return DataItemsDb.GetDataItems(childNodeObjectType.ObjectType, parentItem.Id);
        }
    }

    /// <summary>
    /// A category is a virtual node: it uses its parent's Id (0 at the root), so lookups by Id can
    /// match it. The vRD credentials and external applications roots get Ids of -1 and -2
    /// instead. The three vRD roots are marked "NODELETE, NORENAME" in ExtraTag.
    /// </summary>
    public TreeNodeItem CreateTreeNodeItemCategory(NodeObjectType type, TreeNodeItem parentItem, bool disableSecurity, bool withoutLockInfo)
    {
        int parentId = 0;
        if (parentItem != null)
        {
            parentId = parentItem.Id;
        }
        TreeNodeItem item = new TreeNodeItem();
        item.ObjectType = type.ObjectType;
        item.Text = type.CategoryName;
        item.Id = parentId;
        item.ParentId = parentId;
        item.ImageIndex = type.ImageIndex;
        item.ParentTreeNodeItem = parentItem;
        if (type.ObjectType == ObjectTypes.vRD_Connections_Root)
        {
            item.ExtraTag = "NODELETE, NORENAME";
        }
        if (type.ObjectType == ObjectTypes.vRD_Credentials_Root)
        {
            item.Id = -1;
            item.ExtraTag = "NODELETE, NORENAME";
        }

        if (type.ObjectType == ObjectTypes.vRD_ExternalApplications_Root)
        {
            item.Id = -2;
            item.ExtraTag = "NODELETE, NORENAME";
        }       

        // Locks are handled in two steps. First, the category's own lock is loaded, but only when
        // the parent is not locked or its type has LockWithoutChilds. Then, if the category is
        // still unlocked, the parent's four lock fields are copied unless the parent type has
        // LockWithoutChilds. Example: a parent locked by another user without LockWithoutChilds
        // means no lookup, and the category takes that lock. A category without a parent gets no
        // lock data at all.
        if (!withoutLockInfo)
        {
            NodeObjectType parentType = null;
            if (parentItem != null)
            {
                parentType = m_NodeObjectTypes.GetItem(parentItem.ObjectType);
            }
            if (parentItem != null)
            {
                if (!parentItem.Locked || parentType.LockWithoutChilds) // Parent not have a lock or parent don't want the lock
                {
                    if (type.LockObjectType > 0)
                    {
                        if (type.Category || type.DynamicDataItems)
                        {
                            LockDb.LoadItemLockStatus(ref item, type);
                        }
                    }
                }
            }

            if (parentItem != null)
            {
                if (!item.Locked && !parentType.LockWithoutChilds)
                {
                    item.Locked = parentItem.Locked;
                    item.LockedBy = parentItem.LockedBy;
                    item.LockedByCurrentUser = parentItem.LockedByCurrentUser;
                    item.LockedDateTime = parentItem.LockedDateTime;
                }
            }
        }
        // Children are built last, after the lock fields are settled, so data items below can
        // inherit this category's lock.
        CreateChildTreeNodeItemsForCategory(type, item, disableSecurity, withoutLockInfo);
        return item;
    }



    #endregion

    #region TriStateTreeView methods

    /// <summary>
    /// Builds a permission tree of object types rather than data items. Each top-level category
    /// starts with a fresh authItems list, so the repeat filter in CreateAuthTreeNode works only
    /// within one top-level branch. The view's Tag holds the type collection with an empty second
    /// slot.
    /// </summary>
    public static TriStateTreeView CreateAuthTriStateTreeView(prileno.vCCAPI.TopicTypes topicType)
    {
        NodeObjectTypeCollection typeCollection = ModuleAccessor.GetNodeObjectTypeCollection(topicType);
        NodeObjectType rootType = typeCollection.GetVirtualRootItem();

        TriStateTreeView tree = new TriStateTreeView(typeCollection.Images);
        tree.Tag = new object[] { typeCollection, null };
        foreach (ChildNodeObjectType child in rootType.RequiredCategories)
        {
            NodeObjectType childType = typeCollection.GetItem(child.ChildObjectType);
            tree.Nodes.Add(CreateAuthTreeNode(true, new List<ObjectTypes>(), typeCollection, childType, 0));
        }
        return tree;
    }

    /// <summary>
    /// This is the plain TreeView version: top-level types are kept only if they are categories or
    /// have TextForNewItem, and the type images are used as they are.
    /// </summary>
    public static TreeView CreateAuthModeTreeView(prileno.vCCAPI.TopicTypes topicType)
    {
        TreeView tree = new TreeView();
        NodeObjectTypeCollection typeCollection = ModuleAccessor.GetNodeObjectTypeCollection(topicType);
        NodeObjectType rootType = typeCollection.GetVirtualRootItem();

        tree.ImageList = typeCollection.Images;
        foreach (ChildNodeObjectType child in rootType.RequiredCategories)
        {
            NodeObjectType childType = typeCollection.GetItem(child.ObjectType);

            if (childType.Category || !string.IsNullOrEmpty(childType.TextForNewItem))
            {
                tree.Nodes.Add(CreateAuthTreeNode(false, new List<ObjectTypes>(), typeCollection, childType, 0));
            }
        }
        return tree;
    }

    /// <summary>
    /// Each node stands for an object type: Id is the numeric ObjectTypes value, so
    /// SearchAndSetObjectType can find a node by type id. Tag is an object array of the item and,
    /// for SinglePermission types with at least one data item, the list of those items, else null.
    /// parentId is passed down unchanged, so every node gets the caller's value.
    /// </summary>
    private static TreeNode CreateAuthTreeNode(bool forTriState, List<ObjectTypes> authItems, NodeObjectTypeCollection typeCollection, NodeObjectType type, int parentId)
    {
        TreeNodeItem item = new TreeNodeItem();
        item.ObjectType = type.ObjectType;
        if (type.Category)
        {
            item.Text = type.CategoryName;
        }
        else
        {
            item.Text = type.TextForNewItem;
        }
        item.Id = (int)type.ObjectType;
        item.ParentId = parentId;

        int imageIndex = 0;
        if (forTriState)
        {
            // Example: ImageIndex 4 gives image 13 in the tri-state view's image list.
            imageIndex = type.ImageIndex * 3 + 1;
        }
        else
        {
            imageIndex = type.ImageIndex;
        }
        TreeNode node = new TreeNode(item.Text, imageIndex, imageIndex);
        node.NodeFont = FONT_LOCKEDBY_NOBODY;
        if (type.SinglePermission)
        {
            List<ITreeNodeItem> dataItems = null;
            // Dynamic types without a SinglePermissionByParentObject are read through
            // ModuleAccessor; all others come from the database by type.
            if (type.DynamicDataItems && type.SinglePermissionByParentObject == ObjectTypes.None)
            {
                dataItems = ModuleAccessor.GetDynamicDataItemsOfType(type);
            }
            else
            {
                dataItems = DataItemsDb.GetDataItemsByType(item.ObjectType);
            }
            if (dataItems.Count > 0)
            {
                node.Tag = new object[] { item, dataItems };
            }
            else
            {
                node.Tag = new object[] { item, null };
            }
        }
        else
        {
            node.Tag = new object[] { item, null };
        }
        item.TreeNode = node;

        // authItems is shared across the whole recursion and records every type placed so far.
        // Required categories are always added, but an allowed data item type already recorded is
        // skipped, which keeps a type from repeating and ends the recursion where types refer to
        // each other.
        authItems.Add(type.ObjectType);
        foreach (ChildNodeObjectType child in type.RequiredCategories)
        {
            NodeObjectType childType = typeCollection.GetItem(child.ChildObjectType);

            if (childType.Category || !string.IsNullOrEmpty(childType.TextForNewItem))
            {
                node.Nodes.Add(CreateAuthTreeNode(forTriState, authItems, typeCollection, childType, parentId));
            }
        }
        foreach (ChildNodeObjectType child in type.AllowedDataItems)
        {
            bool add = true;
            foreach (ObjectTypes authItem in authItems)
            {
                if (authItem == child.ChildObjectType)
                {
                    add = false;
                    break;
                }
            }
            if (add)
            {
                NodeObjectType childType = typeCollection.GetItem(child.ChildObjectType);
                if (childType.Category || !string.IsNullOrEmpty(childType.TextForNewItem))
                {
                    node.Nodes.Add(CreateAuthTreeNode(forTriState, authItems, typeCollection, childType, parentId));
                }
            }
        }
        return node;
    }

    /// <summary>
    /// Searches depth-first by type id, the Id set in CreateAuthTreeNode. Only a Checked match is
    /// raised to CheckedAndLocked and ends the search with true. A match in any other state is
    /// skipped together with its subtree, and the search goes on with its siblings. Every Tag must
    /// be an object array whose first slot is a TreeNodeItem.
    /// </summary>
    public static bool SearchAndSetObjectType(TreeNodeCollection nodes, int typeId)
    {
        foreach (TreeNode node in nodes)
        {
            if (((TreeNodeItem)((object[])node.Tag)[0]).Id == typeId)
            {
                if (TriStateTreeView.GetChecked(node) != TriCheckState.Checked)
                {
                    continue;
                }
                ((TriStateTreeView)node.TreeView).SetChecked(node, TriCheckState.CheckedAndLocked);
                return true;
            }
            if (node.Nodes != null && SearchAndSetObjectType(node.Nodes, typeId))
            {
                return true;
            }
        }
        return false;
    }

    /// <summary>
    /// Walks the tri-state tree top-down; fully Checked nodes and their subtrees are left alone.
    /// For other nodes whose type has no entry in role, a top-level node gets allow and a lower
    /// node copies its parent's restriction. Because parents are handled first, a value set here
    /// flows down: a parent given allow passes allow to a child without an entry.
    /// </summary>
    public static void SetSecurityForChildItems(TreeNodeCollection nodes, SecurityRole role)
    {
        foreach (TreeNode node in nodes)
        {
            if (TriStateTreeView.GetChecked(node) != TriCheckState.Checked)
            {
                TreeNodeItem item = (TreeNodeItem)((object[])node.Tag)[0];
                if (!role.ContainsObjectType((int)item.ObjectType))
                {
                    TreeNodeItem parent = null;
                    if (node.Parent != null)
                    {
                        parent = (TreeNodeItem)((object[])(node.Parent).Tag)[0];
                    }
                    if (parent == null)
                    {
                        role.SetTabPageRestrictionForObjectType(item, prileno.vCCAPI.TabPage.TabPageSecurityTypes.allow);
                    }
                    else
                    {
                        role.SetTabPageRestrictionForObjectType(item, role.GetTabPageRestrictionForObjectType(parent));
                    }
                }
                else
                {
                    // When the node's type already has an entry, every ancestor without one is
                    // given allow, so no entry exists below an ancestor that lacks one.
                    TreeNode current = node.Parent;
                    while (current != null)
                    {
                        TreeNodeItem currentItem =
                          (TreeNodeItem)((object[])current.Tag)[0];
                        if (!role.ContainsObjectType((int)currentItem.ObjectType))
                        {
                            role.SetTabPageRestrictionForObjectType(currentItem, prileno.vCCAPI.TabPage.TabPageSecurityTypes.allow);
                        }
                        current = current.Parent;
                    }
                }
                SetSecurityForChildItems(node.Nodes, role);
            }
        }
    }
    #endregion

    #region save and restore functions...

    /// <summary>
    /// Compares one item with every saved state entry. Expansion needs the SaveTree profile setting
    /// and a matching non-selection entry; selection needs selectNode or the SaveLastSelected
    /// setting and a matching selection entry. Matching uses DataItemId and ObjectType together,
    /// because categories share Ids with their parent. For selection the node must already belong
    /// to a TreeView.
    /// </summary>
    public void SetNodeState(TreeNodeItem item, List<TreeStateItem> arr, TreeNode node, bool selectNode)
    {
        foreach (TreeStateItem state in arr)
        {
            if (ProfileData.GetValueAsBoolean(ProfileKeys.SaveTree, false) && state.DataItemId == item.Id && state.ObjectType == item.ObjectType && !state.Selected)
            {
                node.Expand();
            }
            if (selectNode || ProfileData.GetValueAsBoolean(ProfileKeys.SaveLastSelected, false))
            {
                if (state.DataItemId == item.Id && state.ObjectType == item.ObjectType && state.Selected)
                {
                    node.TreeView.SelectedNode = node;
                    node.EnsureVisible();
                }
            }
        }
    }

    /// <summary>
    /// Applies SetNodeState to every node at every depth, comparing each node with the whole list;
    /// a null list leaves the view unchanged.
    /// </summary>
    public void SetTreeStatesForNodes(TreeNodeCollection nodes, List<TreeStateItem> arr, bool selectNode)
    {
        if (arr == null) { return; }

        foreach (TreeNode node in nodes)
        {
            TreeNodeItem item = (TreeNodeItem)node.Tag;

            SetNodeState(item, arr, node, selectNode);

            if (node.Nodes != null)
            {
                SetTreeStatesForNodes(node.Nodes, arr, selectNode);
            }
        }
    }

    public List<TreeStateItem> GetTreeStatesFromNodes(TreeNodeCollection nodes)
    {
        return GetTreeStatesFromNodes(nodes, null, false);
    }

    /// <summary>
    /// Records one entry per expanded node and a separate Selected entry for the selected node, so
    /// a node that is both expanded and selected yields two entries. When arr is given, results are
    /// appended to it.
    /// </summary>
    public List<TreeStateItem> GetTreeStatesFromNodes(TreeNodeCollection nodes, List<TreeStateItem> arr, bool refreshTreeView)
    {
        if (arr == null)
        {
            arr = new List<TreeStateItem>();
        }
        foreach (TreeNode node in nodes)
        {
            if (node.IsExpanded)
            {
                TreeNodeItem item = (TreeNodeItem)node.Tag;
                TreeStateItem expandItem = new TreeStateItem(item);
                arr.Add(expandItem);
            }
            if (node.IsSelected)
            {
                TreeNodeItem item = (TreeNodeItem)node.Tag;
                if (!refreshTreeView)
                {
                    // Without refreshTreeView, the selection is moved to the topmost ancestor
                    // whose type loads children on select: the loop overwrites item with each
                    // match going upward, so the highest one wins. That ancestor has no lazy
                    // ancestors, so a rebuild creates it whatever CollapsedItems holds, while
                    // nodes below it may be missing.
                    List<ITreeNodeItem> items = GetParentTreeNodes(ObjectTypes.None, item);
                    foreach (ITreeNodeItem parent in items)
                    {
                        if (m_NodeObjectTypes.GetItem(parent.ObjectType).LoadChildsOnSelect)
                        {
                            item = (TreeNodeItem)parent;
                        }
                    }
                }
                TreeStateItem selectItem = new TreeStateItem(item);
                selectItem.Selected = true;
                arr.Add(selectItem);
            }
            if (node.Nodes != null)
            {
                arr = GetTreeStatesFromNodes(node.Nodes, arr, refreshTreeView);
            }
        }
        return arr;
    }

    /// <summary>
    /// Collects every item whose Initialized flag is set, at any depth and in pre-order, without
    /// checking LoadChildsOnSelect; the result is the kind of list CollapsedItems takes. When
    /// listToAdd is given, results are appended to it.
    /// </summary>
    public static List<TreeNodeItem> GetCollapsedTreeNodeItemsWithLoadChildsOnSelect(List<TreeNodeItem> items, List<TreeNodeItem> listToAdd)
    {
        if (listToAdd == null)
        {
            listToAdd = new List<TreeNodeItem>();
        }

        foreach (TreeNodeItem item in items)
        {
            if (item.Initialized)
            {
                listToAdd.Add(item);
            }
            if (item.ChildTreeNodeItems != null)
            {
                listToAdd = GetCollapsedTreeNodeItemsWithLoadChildsOnSelect(item.ChildTreeNodeItems, listToAdd);
            }
        }
        return listToAdd;
    }
    #endregion

    #region other...

    /// <summary>
    /// Mirrors an item and all its ChildTreeNodeItems as a new TreeNode subtree and links each pair
    /// both ways through item.TreeNode and node.Tag. Tooltip wins over Description. Both are
    /// trimmed before the emptiness test, so Tooltip, and Description when Tooltip is blank, must
    /// not be null.
    /// </summary>
    public static TreeNode CreateTreeNode(TreeNodeItem item)
    {
        TreeNode node = new TreeNode();
        node.Text = item.Text;
        if (!string.IsNullOrEmpty(item.Tooltip.Trim()))
        {
            node.ToolTipText = item.Tooltip;

        }
        else if (!string.IsNullOrEmpty(item.Description.Trim()))
        {
            node.ToolTipText = item.Description;
        }

        // The not-initialized marker is skipped when item.Text already contains it, so it never
        // appears twice.
        if (!item.Initialized)
        {
            string str = prileno.vCCCommonLib.Configuration.GetResources.Res("TreeNodeHelper.TreeNode.NotInitialized.Text");
            if (node.Text.IndexOf(str) < 0)
            {
                node.Text = node.Text + str;
            }
        }

        node.ImageIndex = item.ImageIndex;
        node.SelectedImageIndex = item.ImageIndex;

        // Defaults are applied first and then overridden for locked items: a lock held by the
        // current user uses FONT_LOCKEDBY_MYSELF and red, and a lock held by another user uses
        // FONT_LOCKEDBY_OTHERUSER and gray.
        node.NodeFont = FONT_LOCKEDBY_NOBODY;
        node.ForeColor = COLOR_NOT_LOCKED;
        item.TreeNode = node;
        node.Tag = item;
        if (item.Locked)
        {
            if (item.LockedByCurrentUser)
            {
                node.NodeFont = FONT_LOCKEDBY_MYSELF;
                node.ForeColor = COLOR_LOCKED_ITEMS_MYSELF;
            }
            else
            {
                node.NodeFont = FONT_LOCKEDBY_OTHERUSER;
                node.ForeColor = COLOR_LOCKED_ITEMS_OTHERUSER;
            }
        }
        if (item.ChildTreeNodeItems != null)
        {
            foreach (TreeNodeItem child in item.ChildTreeNodeItems)
            {
                node.Nodes.Add(CreateTreeNode(child));
            }
        }
        return node;
    }

    /// <summary>
    /// Tests tNode itself, then its descendants depth-first, by Id only, and returns the node in
    /// place, not a copy. Since a category carries its parent's Id, a data item is always tested
    /// before its own categories.
    /// </summary>
    public static TreeNode GetTreeNodeChild(TreeNode tNode, int id)
    {
        ITreeNodeItem item = (ITreeNodeItem)tNode.Tag;

        if (item.Id == id)
        {
            return tNode;
        }
        foreach (TreeNode cNode in tNode.Nodes)
        {
            TreeNode result = GetTreeNodeChild(cNode, id);

            if (result != null)
            {
                return result;
            }
        }

        return null;
    }

    /// <summary>
    /// Searches the collection depth-first by Id and returns the node in place; a null collection
    /// gives null. Tags are expected to be TreeNodeItem objects.
    /// </summary>
    public static TreeNode FindTreeNodeItem(TreeNodeCollection items, int idToFind)
    {
        TreeNodeItem item = null;
        if (items != null)
        {
            foreach (TreeNode current in items)
            {
                if (current.Tag is TreeNodeItem)
                {
                    item = (TreeNodeItem)current.Tag;
                }
                if (item.Id == idToFind)
                {
                    return current;
                }
                if (current.Nodes != null)
                {
                    TreeNode result = FindTreeNodeItem(current.Nodes, idToFind);
                    if (result != null)
                    {
                        return result;
                    }
                }
            }
        }
        return null;
    }
    #endregion
}
