using System;
using System.Collections.Generic;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// One data item of a topic tree: its identity, its place in the tree, its lock state and the
    /// attributes the tab pages load for it.
    /// </summary>
    [Serializable]
    public class TreeNodeItem : ITreeNodeItem, ICloneable
    {
        #region Constructor

        public TreeNodeItem()
        {
        }

        public TreeNodeItem(string extraTag)
        {
            ExtraTag = extraTag;
        }

        #endregion

        #region ITreeNodeItem Members

        public int Id { get; set; }
        public int ParentId { get; set; }
        public string ExternalIdentifier { get; set; } = string.Empty;
        public ObjectTypes ObjectType { get; set; }
        public string Text { get; set; } = string.Empty;
        public string Description { get; set; } = string.Empty;
        public string ExtraTag { get; set; } = string.Empty;
        public int TemplateId { get; set; }
        public bool LockedByCurrentUser { get; set; }
        public TabPageSecurityTypes TabPageSecurityType { get; set; } = TabPageSecurityTypes.All;

        /// <summary>
        /// Value of the attribute with the given name, or null when the item has none.
        /// </summary>
        public object GetAttribute(string name)
        {
            foreach (TreeNodeItemAttribute attribute in Attributes)
            {
                if (attribute.Name == name)
                {
                    return attribute.Parameter;
                }
            }
            return null;
        }

        #endregion

        #region Properties

        public string Tooltip { get; set; } = string.Empty;
        public int ImageIndex { get; set; }
        public int ExtendedImageId { get; set; }
        public string ExtendedImageString { get; set; } = string.Empty;
        public TreeNodeItem ParentTreeNodeItem { get; set; }
        public List<TreeNodeItem> ChildTreeNodeItems { get; set; } = new List<TreeNodeItem>();
        [NonSerialized]
        private TreeNode m_TreeNode;
        public TreeNode TreeNode
        {
            get { return m_TreeNode; }
            set { m_TreeNode = value; }
        }
        /// <summary>
        /// False while the children of an item that loads them on select are not loaded yet.
        /// </summary>
        public bool Initialized { get; set; } = true;
        public bool Locked { get; set; }
        public string LockedBy { get; set; } = string.Empty;
        public DateTime LockedDateTime { get; set; }
        public DateTime LastUpdate { get; set; }
        public string LastUpdateBy { get; set; } = string.Empty;
        public List<TreeNodeItemAttribute> Attributes { get; set; } = new List<TreeNodeItemAttribute>();
        /// <summary>The item is cut to the clipboard (pasted by moving, not copying).</summary>
        public bool InternalStateCopy { get; set; }
        public bool CanRename { get; set; } = true;

        /// <summary>
        /// Text colour of the item's node (lock state).
        /// </summary>
        public System.Drawing.Color ForeColor
        {
            get { return TreeNode == null ? System.Drawing.Color.Empty : TreeNode.ForeColor; }
            set
            {
                if (TreeNode != null)
                {
                    TreeNode.ForeColor = value;
                }
            }
        }

        /// <summary>ArrayList of the TabPageType the item has (see LoadTabPages).</summary>
        public System.Collections.ArrayList TabPages { get; set; }

        public int TabPageCount
        {
            get { return TabPages == null ? 0 : TabPages.Count; }
        }

        #endregion

        /// <summary>
        /// Takes those of the given tab pages the item has assigned; a category, or file mode,
        /// has them all.
        /// </summary>
        public void LoadTabPages(TreeNodeItem item, NodeObjectTypeCollection nodeObjectTypes, System.Collections.ArrayList tabPageTypes, bool fileMode)
        {
            NodeObjectType type = nodeObjectTypes.GetItem(item.ObjectType);
            if (fileMode || (type != null && type.Category))
            {
                item.TabPages = new System.Collections.ArrayList(tabPageTypes);
            }
            else
            {
                item.TabPages = Database.DataItemsDb.SelectDataItemTabPages(tabPageTypes, item.Id);
            }
        }

        /// <summary>
        /// A copy of the item sharing its node, parent and children.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }

        public override string ToString()
        {
            return Text;
        }
    }
}
