using System.Windows.Forms;
using DevComponents.AdvTree;
using DevComponents.DotNetBar.Controls;
using prileno.vCCAPI;

namespace prileno.vCCCommonLib.Helper
{
    /// <summary>
    /// Puts data item trees (TreeNodes tagged with their ITreeNodeItem) into DotNetBar combo trees.
    /// </summary>
    public static class DotNetBarTreeNodeHelper
    {
        /// <summary>
        /// The nodes as DotNetBar nodes (text, image, tag, children), in a collection that does
        /// not own them, so they can be added to a tree.
        /// </summary>
        public static NodeCollection ConvertFromTreeNodeCollection(TreeNodeCollection treeNodes)
        {
            NodeCollection nodes = new NodeCollection();
            foreach (TreeNode treeNode in treeNodes)
            {
                nodes.Add(ConvertFromTreeNode(treeNode));
            }
            return nodes;
        }

        private static Node ConvertFromTreeNode(TreeNode treeNode)
        {
            Node node = new Node(treeNode.Text);
            node.Tag = treeNode.Tag;
            node.ImageIndex = treeNode.ImageIndex;
            foreach (TreeNode child in treeNode.Nodes)
            {
                node.Nodes.Add(ConvertFromTreeNode(child));
            }
            return node;
        }

        public static void SelectItemInComboTree(int itemId, ComboTree comboTree)
        {
            SelectItemInComboTree(itemId, comboTree, false);
        }

        /// <summary>
        /// Selects the node of the data item; when the item is not in the tree, selectFirst
        /// selects the first node (the pages' "none" entry), else the selection stays.
        /// </summary>
        public static void SelectItemInComboTree(int itemId, ComboTree comboTree, bool selectFirst)
        {
            Node node = FindNode(comboTree.Nodes, itemId);
            if (node == null && selectFirst && comboTree.Nodes.Count > 0)
            {
                node = comboTree.Nodes[0];
            }
            if (node != null)
            {
                comboTree.SelectedNode = node;
            }
        }

        private static Node FindNode(NodeCollection nodes, int itemId)
        {
            foreach (Node node in nodes)
            {
                ITreeNodeItem item = node.Tag as ITreeNodeItem;
                if (item != null && item.Id == itemId)
                {
                    return node;
                }
                Node found = FindNode(node.Nodes, itemId);
                if (found != null)
                {
                    return found;
                }
            }
            return null;
        }
    }
}
