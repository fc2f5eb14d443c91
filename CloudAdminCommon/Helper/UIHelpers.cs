using System;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using DevComponents.AdvTree;
using DevComponents.DotNetBar.Controls;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminCommon.Helper
{
    /// <summary>
    /// Fills combo trees with items.
    /// </summary>
    public static class ComboTreeHelper
    {
        /// <summary>
        /// Fills the combo with the credential folders and credentials (Tag: item id), after an entry for no credentials (Tag: Guid.Empty).
        /// </summary>
        public static void FillWithCredentials(ComboTree comboTree)
        {
            comboTree.Nodes.Clear();
            var nodes = new System.Collections.Generic.List<Node> { new Node("-") { Tag = Guid.Empty } };
            AddChilds(nodes, ConnectionManager.ID_CREDENTIALS_ROOT, 0);
            comboTree.Nodes.AddRange(nodes.ToArray());
        }

        private static void AddChilds(System.Collections.Generic.List<Node> nodes, Guid parentId, int level)
        {
            foreach (IBaseItem item in DataAccessor.BaseItemGetChilds(parentId) ?? new System.Collections.Generic.List<IBaseItem>())
            {
                nodes.Add(new Node(new string(' ', level * 2) + item.Text) { Tag = item.ItemId });
                AddChilds(nodes, item.ItemId, level + 1);
            }
        }

        /// <summary>
        /// Selects the node of the item, or the first node when the item isn't listed.
        /// </summary>
        public static void SetItem(ComboTree comboTree, Guid itemId)
        {
            foreach (Node node in comboTree.Nodes)
                if (itemId.Equals(node.Tag))
                {
                    comboTree.SelectedNode = node;
                    return;
                }
            if (comboTree.Nodes.Count > 0)
                comboTree.SelectedNode = comboTree.Nodes[0];
        }
    }

    /// <summary>
    /// Topics of the help file.
    /// </summary>
    public static class HelpTopicIds
    {
        public const string main_menu_help_login = "main_menu_help_login";
        public const string DialogSecurityGroups = "DialogSecurityGroups";
        public const string JALVOTRO_UserAccountsAdmin = "JALVOTRO_UserAccountsAdmin";
        public const string JALVOTROAppsPuttyStore = "JALVOTROAppsPuttyStore";
        public const string WhatsThisNavigationPanel = "WhatsThisNavigationPanel";
    }

    /// <summary>
    /// Opens the help file beside the program at a topic.
    /// </summary>
    public static class HelpFileCaller
    {
        public static void OpenHelpTopic(string topic)
        {
            Help.ShowHelp(null, Path.Combine(Application.StartupPath, ProgramName.Name + ".chm"), HelpNavigator.Topic, topic + ".htm");
        }
    }

    /// <summary>
    /// Quick search in trees.
    /// </summary>
    public static class TreeHelper
    {
        /// <summary>
        /// True when the node's text (extended: any of its cells) holds the search text, or matches it as a regular expression,
        /// or when one of its children does; each child level is shown or hidden the same way.
        /// </summary>
        public static bool CheckNodeVisibleBySearch(Node node, string search, bool extendedSearch, bool useRegEx)
        {
            bool visible = string.IsNullOrEmpty(search);
            foreach (Cell cell in node.Cells)
            {
                if (visible)
                    break;
                string text = cell.Text ?? string.Empty;
                visible = useRegEx ? Regex.IsMatch(text, search, RegexOptions.IgnoreCase) : text.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0;
                if (!extendedSearch)
                    break;
            }
            foreach (Node child in node.Nodes)
            {
                child.Visible = CheckNodeVisibleBySearch(child, search, extendedSearch, useRegEx);
                visible |= child.Visible;
            }
            return visible;
        }
    }
}
