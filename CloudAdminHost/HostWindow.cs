using System;
using System.Drawing;
using System.Windows.Forms;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CloudAdminCommon.Interfaces;
using CloudAdminUI.Dialogs;
using CloudAdminUI.DockControls;
using CommonHelper.Helper;
using DevComponents.AdvTree;
using PlugInRDP.Controls;
using PlugInRDP.DataObjects;
using PlugInSync.Controls;
using PlugInSync.DataObjects;
using PlugInVMware.Controls;
using PlugInVMware.DataObjects;
using static CloudAdminAPI.Access.DesktopAccessor;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminHost
{
    /// <summary>
    /// The host's window once a login has succeeded: 002's navigation panel over the store's tree, 002's
    /// administration dialogs in the menu, the plug-in pages of the selected item (005's local resources of a
    /// connection, 007's AD sync of a folder), which Save writes back, 008's sync of a folder that has VMware or
    /// Hyper-V sync settings, and 008's console of a machine synced from VMware.
    /// </summary>
    public class HostWindow : Form, ICustomPropertiesDialogSave
    {
        #region Plug-in pages

        /// <summary>
        /// The role under which the host keeps a connection's RDP local resources: the store has no field for them.
        /// </summary>
        public static readonly Guid RdpLocalResourcesRole = new Guid("6a1c0002-0000-4000-8000-00000000000b");

        /// <summary>
        /// A plug-in page: the node type it is shown for, its control, and the properties it edits under their role.
        /// </summary>
        private class PageType
        {
            public string Text;
            public Guid NodeTypeId;
            public Type Control;
            public Type Properties;
            public Guid Role;
        }

        private static readonly PageType[] PageTypes =
        {
            new PageType { Text = "Local resources", NodeTypeId = NodeTypeIds.Connection, Control = typeof(LocalResourcesPropertiesControl),
                Properties = typeof(RDPLocalResourcesProperties), Role = RdpLocalResourcesRole },
            new PageType { Text = "Active Directory sync", NodeTypeId = NodeTypeIds.FolderConnections, Control = typeof(ActiveDirectorySync),
                Properties = typeof(ActiveDirectoryProperties), Role = NodeRolePropertyIds.Sync_Folder_ActiveDirectory }
        };

        #endregion

        #region Members

        private readonly AdvTree m_Tree = new AdvTree { Dock = DockStyle.Fill };
        private readonly NavigationControl m_Navigation = new NavigationControl { Dock = DockStyle.Left, Width = 280 };
        private readonly TabControl m_Pages = new TabControl { Dock = DockStyle.Fill };
        private readonly ToolStripItem m_Save;
        private readonly ToolStripItem m_Sync;
        private readonly ToolStripItem m_Console;
        private IBaseItem m_Item;

        #endregion

        public HostWindow()
        {
            Text = ProgramName.Fullname + " - " + EnvironmentAccessor.CurrentEnvironment.EnvironmentName;
            Size = new Size(960, 640);

            var administration = new ToolStripMenuItem("Administration");
            administration.DropDownItems.Add("Security groups...", null, (sender, e) => Open(new SecurityGroupsAdministration()));
            administration.DropDownItems.Add("User accounts...", null, (sender, e) => Open(new UsersAdministrationDialog()));
            administration.DropDownItems.Add("Views...", null, (sender, e) => Open(new ViewAdministration()));
            var item = new ToolStripMenuItem("Item");
            m_Save = item.DropDownItems.Add("Save", null, (sender, e) => Save(false, true));
            m_Sync = item.DropDownItems.Add("Sync", null, (sender, e) => Sync());
            m_Console = item.DropDownItems.Add("Console", null, (sender, e) => OpenConsole());
            MainMenuStrip = new MenuStrip();
            MainMenuStrip.Items.AddRange(new ToolStripItem[] { administration, item });

            Controls.Add(m_Pages);
            Controls.Add(new Splitter { Dock = DockStyle.Left });
            Controls.Add(m_Navigation);
            Controls.Add(MainMenuStrip);

            m_Navigation.AdvTree = m_Tree;
            AddChilds(m_Tree.Nodes, Guid.Empty);
            m_Tree.SelectionChanged += (sender, e) => ShowItem(m_Tree.SelectedNode == null ? null : (IBaseItem)m_Tree.SelectedNode.Tag);
            DesktopInterface.NodeChildsRefreshing += RefreshNodeChilds;
            ShowItem(null);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            DesktopInterface.NodeChildsRefreshing -= RefreshNodeChilds;
            base.OnFormClosed(e);
        }

        #region Tree

        private static void AddChilds(NodeCollection nodes, Guid parentId)
        {
            foreach (IBaseItem item in DataAccessor.BaseItemGetChilds(parentId) ?? new System.Collections.Generic.List<IBaseItem>())
            {
                var node = new Node(item.Text) { Tag = item };
                nodes.Add(node);
                AddChilds(node.Nodes, item.ItemId);
            }
        }

        private static Node Find(NodeCollection nodes, Guid itemId)
        {
            foreach (Node node in nodes)
            {
                Node found = ((IBaseItem)node.Tag).ItemId == itemId ? node : Find(node.Nodes, itemId);
                if (found != null)
                    return found;
            }
            return null;
        }

        /// <summary>
        /// Reloads the children of the item's node, as a plug-in asks after a sync.
        /// </summary>
        private void RefreshNodeChilds(IBaseItem item)
        {
            Node node = Find(m_Tree.Nodes, item.ItemId);
            if (node == null)
                return;
            node.Nodes.Clear();
            AddChilds(node.Nodes, item.ItemId);
            m_Navigation.CheckFilterAfterRefresh();
        }

        #endregion

        #region Pages and commands

        private string PropertiesOf(Guid role)
        {
            return m_Item == null ? null : DataAccessor.PropertiesGet(m_Item.ItemId, m_Item.NodeTypeId, role);
        }

        /// <summary>
        /// Shows the plug-in pages of the item's node type with its stored properties, as a properties dialog does.
        /// </summary>
        private void ShowItem(IBaseItem item)
        {
            m_Item = item;
            foreach (TabPage page in m_Pages.TabPages)
                page.Dispose();
            m_Pages.TabPages.Clear();
            foreach (PageType type in PageTypes)
            {
                if (item == null || item.NodeTypeId != type.NodeTypeId)
                    continue;
                var control = (Control)Activator.CreateInstance(type.Control);
                control.Dock = DockStyle.Fill;
                // BaseItem first: the pages read it when the others are set.
                if (control is INodeRolePropertiesBaseItemAccess baseItemAccess)
                    baseItemAccess.BaseItem = item;
                if (control is IPropertiesItemCreate itemCreate)
                    itemCreate.CreateItem = false;
                if (control is IPropertiesItemAccessSave accessSave)
                    accessSave.SaveOperator = this;
                string xml = PropertiesOf(type.Role);
                ((IPropertiesControl)control).Properties = string.IsNullOrEmpty(xml) ? Activator.CreateInstance(type.Properties)
                    : SerializerFunctions.GetObjectFromXmlString(type.Properties, xml);
                ((IPropertiesControl)control).ReadOnly = false;
                var tabPage = new TabPage(type.Text) { Tag = type };
                tabPage.Controls.Add(control);
                m_Pages.TabPages.Add(tabPage);
            }
            m_Save.Enabled = m_Pages.TabPages.Count > 0;
            m_Sync.Enabled = !string.IsNullOrEmpty(PropertiesOf(NodeRolePropertyIds.VMware_Folder_Sync)) || !string.IsNullOrEmpty(PropertiesOf(NodeRolePropertyIds.HyperV_Folder_Sync));
            m_Console.Enabled = !string.IsNullOrEmpty(PropertiesOf(NodeRolePropertyIds.VMware_Connection));
        }

        /// <summary>
        /// Writes the properties of the pages shown back to the item.
        /// </summary>
        public bool Save(bool close, bool showMessages)
        {
            bool saved = true;
            foreach (TabPage page in m_Pages.TabPages)
            {
                var type = (PageType)page.Tag;
                saved &= DataAccessor.PropertiesSet(new PropertiesItemData
                {
                    ItemId = m_Item.ItemId, PropertiesId = type.Role,
                    XmlData = SerializerFunctions.GetXmlStringForObject(type.Properties, ((IPropertiesControl)page.Controls[0]).Properties)
                });
            }
            if (!saved && showMessages)
                MessageBox.Show(this, string.Join(Environment.NewLine, MessagesAccessor.Messages.Messages), ProgramName.Fullname);
            return saved;
        }

        private void Open(Form dialog)
        {
            using (dialog)
                dialog.ShowDialog(this);
        }

        /// <summary>
        /// Syncs the folder with the VMware or Hyper-V host of its sync settings.
        /// </summary>
        private void Sync()
        {
            string esx = PropertiesOf(NodeRolePropertyIds.VMware_Folder_Sync);
            if (!string.IsNullOrEmpty(esx))
                PlugInVMware.Helper.SyncHelper.StartSyncVMware(this, m_Item, (EsxSyncProperties)SerializerFunctions.GetObjectFromXmlString(typeof(EsxSyncProperties), esx), false);
            else
                PlugInVMware.Helper.SyncHelper.StartSyncHyperV(this, m_Item, (HyperVSyncProperties)SerializerFunctions.GetObjectFromXmlString(typeof(HyperVSyncProperties),
                    PropertiesOf(NodeRolePropertyIds.HyperV_Folder_Sync)), false);
        }

        /// <summary>
        /// Opens the console of the machine in a window of its own, with the console's menu.
        /// </summary>
        private void OpenConsole()
        {
            var console = new EsxConsoleControl { Dock = DockStyle.Fill };
            var window = new Form { Text = m_Item.Text, Size = new Size(800, 600), MainMenuStrip = new MenuStrip() };
            window.MainMenuStrip.Items.AddRange(console.AdministrationToolbarMenuItems.ToArray());
            window.Controls.Add(console);
            window.Controls.Add(window.MainMenuStrip);
            window.FormClosed += (sender, e) => console.Disconnect();
            window.Show(this);
            if (!console.Connect(new ConnectionParameter { BaseItem = m_Item }, null))
                window.Close();
        }

        #endregion
    }
}
