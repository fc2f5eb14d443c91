/*
 * Drives HostWindow over the shared test environment. Helpers add items through DataAccessor, find
 * tree nodes by text, select a node to get the property pages shown, click menu items by field
 * name, and deserialise the stored XML to check what was saved. The tests cover quick search, the
 * administration menu, saving two property pages, and syncing a folder from a server before
 * opening a machine console. Names get a random suffix so they do not clash with items that other
 * tests add to the same environment.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminHost;
using CloudAdminUI.DockControls;
using CommonHelper.Helper;
using CommonHelper.License;
using DevComponents.AdvTree;
using PlugInRDP.Controls;
using PlugInRDP.DataObjects;
using PlugInSync.Controls;
using PlugInSync.DataObjects;
using PlugInVMware.Controls;
using PlugInVMware.DataObjects;
using Xunit;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminPlugIns.Tests
{
    /// <summary>
    /// The example host (CloudAdminHost) as it goes on once a login has succeeded: its window over a file environment.
    /// </summary>
    [Collection("Environment")]
    public class HostTests
    {
        private static string Unique(string text)
        {
            // Appends the first 8 hex digits of a new GUID, so "web" becomes something like
            // "web3f2a9c01".
            return text + Guid.NewGuid().ToString("N").Substring(0, 8);
        }

        private static IBaseItem AddConnection(Guid parentId, string text)
        {
            var item = new BaseItem { ItemId = Guid.NewGuid(), ParentItemId = parentId, NodeTypeId = NodeTypeIds.Connection, ImageId = ImageIds.Connection, Text = text };
            DataAccessor.BaseItemSet(item);
            // The item is read back by parent and text, so the caller gets it as stored.
            return TestEnvironment.Child(parentId, text);
        }

        private static Node NodeOf(NodeCollection nodes, string text)
        {
            // Searches depth-first: each node is checked, then its subtree, before the next
            // sibling. The first match wins, and null means no node in the tree has the text.
            foreach (Node node in nodes)
            {
                Node found = node.Text == text ? node : NodeOf(node.Nodes, text);
                if (found != null)
                    return found;
            }
            return null;
        }

        /// <summary>Selects the item's node in the host's tree and returns the controls of the pages shown.</summary>
        private static Control[] Select(HostWindow host, string text)
        {
            AdvTree tree = TestEnvironment.Field<AdvTree>(host, "m_Tree");
            tree.SelectedNode = NodeOf(tree.Nodes, text);
            // The first control of each tab page is returned, one per page, so a test that expects
            // one page can call Single on the result.
            return TestEnvironment.Field<TabControl>(host, "m_Pages").TabPages.Cast<TabPage>().Select(p => p.Controls[0]).ToArray();
        }

        private static void Click(HostWindow host, string menuItem)
        {
            TestEnvironment.Field<ToolStripItem>(host, menuItem).PerformClick();
        }

        private static T Stored<T>(IBaseItem item, Guid role)
        {
            // Reads the XML stored for the item under the role and turns it back into T, so
            // assertions check what was saved rather than what the page shows.
            return (T)SerializerFunctions.GetObjectFromXmlString(typeof(T), DataAccessor.PropertiesGet(item.ItemId, item.NodeTypeId, role));
        }

        [Fact]
        public void QuickSearchShowsAConnectionInsideAFolderWithItsFolders()
        {
            TestEnvironment.Open();
            string connection = Unique("web");
            string other = Unique("clients");
            AddConnection(TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, Unique("servers")).ItemId, connection);
            TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, other);
            using (var host = new HostWindow())
            {
                host.Show();
                var navigation = TestEnvironment.Field<NavigationControl>(host, "m_Navigation");
                TestEnvironment.Field<TextBox>(navigation, "textBoxXSearch").Text = connection;
                navigation.CheckFilterAfterRefresh();

                AdvTree tree = TestEnvironment.Field<AdvTree>(host, "m_Tree");
                // IsVisible also takes the node's parents into account, so the match keeps its
                // folder shown.
                Assert.True(NodeOf(tree.Nodes, connection).IsVisible);
                // The other folder holds no match and is hidden.
                Assert.False(NodeOf(tree.Nodes, other).Visible);
            }
        }

        [Fact]
        public void HostOpensTheAdministrationDialogsFromItsMenu()
        {
            TestEnvironment.Open();
            using (var host = new HostWindow())
            {
                host.Show();
                // The first top menu's first two entries each open one dialog, and the result of
                // CloseModals is compared with that dialog's title.
                var administration = (ToolStripMenuItem)host.MainMenuStrip.Items[0];
                Assert.Equal(new[] { CloudAdminUI.Properties.Resources.DialogSecurityGroups_Title },
                    TestEnvironment.CloseModals(() => administration.DropDownItems[0].PerformClick()));
                Assert.Equal(new[] { CloudAdminUI.Properties.Resources.UserAdministration_Title },
                    TestEnvironment.CloseModals(() => administration.DropDownItems[1].PerformClick()));
            }
        }

        [Fact]
        public void HostShowsTheLocalResourcesPageOfAConnectionAndSavesIt()
        {
            TestEnvironment.Open();
            string name = Unique("rdp");
            IBaseItem connection = AddConnection(ConnectionManager.ID_CONNECTIONS_ROOT, name);
            using (var host = new HostWindow())
            {
                host.Show();
                // A connection shows a single page, the local resources page.
                var page = (LocalResourcesPropertiesControl)Select(host, name).Single();
                TestEnvironment.Field<CheckBox>(page, "checkBoxSmartCards").Checked = true;
                Click(host, "m_Save");

                // SmartCard is read from what Save stored under HostWindow.RdpLocalResourcesRole.
                Assert.True(Stored<RDPLocalResourcesProperties>(connection, HostWindow.RdpLocalResourcesRole).SmartCard);
            }
        }

        [Fact]
        public void AdSyncPageSavesTheProtocolPicked()
        {
            TestEnvironment.Open();
            string name = Unique("ad");
            IBaseItem folder = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, name);
            using (var host = new HostWindow())
            {
                host.Show();
                var page = (ActiveDirectorySync)Select(host, name).Single();
                ComboBox protocol = TestEnvironment.Field<ComboBox>(page, "comboBoxExProtocol");
                // The first entry saves as RDP and the last as ExtApp, and the second save
                // replaces the first.
                protocol.SelectedIndex = 0;
                Click(host, "m_Save");
                Assert.Equal(ConnectionProtocols.RDP, Stored<ActiveDirectoryProperties>(folder, NodeRolePropertyIds.Sync_Folder_ActiveDirectory).Protocol);
                protocol.SelectedIndex = protocol.Items.Count - 1;
                Click(host, "m_Save");
                Assert.Equal(ConnectionProtocols.ExtApp, Stored<ActiveDirectoryProperties>(folder, NodeRolePropertyIds.Sync_Folder_ActiveDirectory).Protocol);
            }
        }

        [Fact]
        public void HostSyncsAVMwareFolderAndOpensTheConsoleOfASyncedMachine()
        {
            TestEnvironment.Open();
            string server = Unique("esx");
            // The server is registered under the same unique name that the folder's sync
            // properties name below.
            Vim25Api.StandIn.VSphereServers.Register(server, "root", "Pa55word");
            IBaseItem account = VMwareSyncTests.AddCredentials(null, false);
            string name = Unique("vmware");
            IBaseItem folder = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, name);
            // The folder's sync properties name the server, the credentials item and a sync of VMs
            // only, serialised to XML under the folder sync role.
            DataAccessor.PropertiesSet(new PropertiesItemData { ItemId = folder.ItemId, PropertiesId = NodeRolePropertyIds.VMware_Folder_Sync,
                XmlData = SerializerFunctions.GetXmlStringForObject(typeof(EsxSyncProperties), new EsxSyncProperties { EsxHost = server, CredId = account.ItemId, SyncType = SyncType.VMs }) });
            // A free licence is set for the test and reset to null in finally, even when an
            // assertion fails.
            ConfigDataAccessor.License = new LicenseClass { ProdLicType = ProductType.Free };
            try
            {
                using (var host = new HostWindow())
                {
                    host.Show();
                    Select(host, name);
                    Click(host, "m_Sync");
                    // The synced machine web01 is looked up among the folder node's children after
                    // the sync.
                    Node machine = NodeOf(NodeOf(TestEnvironment.Field<AdvTree>(host, "m_Tree").Nodes, name).Nodes, "web01");

                    TestEnvironment.Field<AdvTree>(host, "m_Tree").SelectedNode = machine;
                    Click(host, "m_Console");
                    // The console opens as the host's only owned form, titled with the machine
                    // name.
                    Form console = host.OwnedForms.Single();
                    Assert.Equal("web01", console.Text);
                    Assert.Contains("web01", TestEnvironment.Field<Panel>(console.Controls.OfType<EsxConsoleControl>().Single(), "panel1").Controls[0].Controls[0].Text);
                    console.Close();
                }
            }
            finally
            {
                ConfigDataAccessor.License = null;
            }
        }
    }
}
