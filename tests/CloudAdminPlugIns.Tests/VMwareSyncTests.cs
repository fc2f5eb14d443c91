/*
 * Runs the VMware and Hyper-V folder syncs of SyncHelper end to end. Each test registers a server
 * under a random name, adds a target folder below the connections root and a credential item, runs
 * the sync inside Licensed, and then reads the created children and their stored XML properties
 * back through DataAccessor. AddCredentials and PropertiesOf are the write and read halves of that
 * property storage: one serializes a CredentialsProperties object, the other deserializes whatever
 * is stored under a given properties id. The licence is global, so every sync call sits inside
 * Licensed, and the Environment collection keeps these tests from running in parallel with others
 * in that collection.
 */
using System;
using System.Linq;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CommonHelper.Helper;
using CommonHelper.License;
using PlugInVMware.DataObjects;
using PlugInVMware.Helper;
using prileno.vSIT2;
using Xunit;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminPlugIns.Tests
{
    /// <summary>
    /// The VMware and Hyper-V folder syncs of the VMware plug-in (008) against the vSphere and SCVMM stand-ins.
    /// </summary>
    [Collection("Environment")]
    public class VMwareSyncTests
    {
        /// <summary>
        /// User name the ESX servers are registered with, and the one AddCredentials stores when no
        /// domain is given.
        /// </summary>
        private const string User = "root";
        /// <summary>
        /// Password used both to register every server and to fill every credential, so a sync can
        /// log in only because both sides share this value.
        /// </summary>
        private const string Password = "Pa55word";

        /// <summary>
        /// Runs once before the first test of the class; TaskSeconds and JobSeconds are static, so
        /// the one-second values apply to every server the tests register.
        /// </summary>
        static VMwareSyncTests()
        {
            Vim25Api.StandIn.VSphereServer.TaskSeconds = 1;
            ScvmmStandIn.ScvmmServer.JobSeconds = 1;
        }

        /// <summary>
        /// Creates a credential node under the credentials root, then stores its
        /// CredentialsProperties as XML under the item's ItemId. With a null domain it stores root
        /// with an empty domain, which suits the ESX servers. With a domain it stores vmmadmin in
        /// that domain, matching the CONTOSO\vmmadmin account of the Hyper-V test. alwaysPrompt
        /// true gives a credential that the refusal test expects the sync to reject.
        /// </summary>
        internal static IBaseItem AddCredentials(string domain, bool alwaysPrompt)
        {
            var item = new BaseItem { ItemId = Guid.NewGuid(), ParentItemId = ConnectionManager.ID_CREDENTIALS_ROOT, NodeTypeId = NodeTypeIds.Credential, Text = "sync account" };
            DataAccessor.BaseItemSet(item);
            var props = new CredentialsProperties { Username = domain == null ? User : "vmmadmin", Domain = domain ?? string.Empty, AlwaysPromptForPassword = alwaysPrompt,
                Password = vSecureIT2.SetClearTextPassword(Password) };
            DataAccessor.PropertiesSet(new PropertiesItemData { ItemId = item.ItemId, PropertiesId = NodeRolePropertyIds.CredentialProperties,
                XmlData = SerializerFunctions.GetXmlStringForObject(typeof(CredentialsProperties), props) });
            return item;
        }

        /// <summary>
        /// Fetches the XML stored for the item under propertiesId, passing both its ItemId and
        /// NodeTypeId, and deserializes it as T. The tests call it only after a sync they asserted
        /// to have succeeded.
        /// </summary>
        private static T PropertiesOf<T>(IBaseItem item, Guid propertiesId)
        {
            return (T)SerializerFunctions.GetObjectFromXmlString(typeof(T), DataAccessor.PropertiesGet(item.ItemId, item.NodeTypeId, propertiesId));
        }

        /// <summary>
        /// Installs a licence of the given product type, runs the action, and resets the licence to
        /// null in finally. A failing assertion inside the action therefore does not leave the
        /// licence set for the next test.
        /// </summary>
        private static void Licensed(ProductType type, Action action)
        {
            ConfigDataAccessor.License = new LicenseClass { ProdLicType = type };
            try
            {
                action();
            }
            finally
            {
                ConfigDataAccessor.License = null;
            }
        }

        /// <summary>
        /// A VM sync under a Free licence is expected to create one folder per host
        /// (esx01.contoso.local) below the target, holding that host's machines. Each machine gets
        /// the target as its EsxHostId and its DNS name as connection destination, and the sync
        /// time is written back to the target's folder-sync properties.
        /// </summary>
        [Fact]
        public void VMwareSyncCreatesHostFoldersWithTheirMachinesAndTagsThemWithTheSyncFolder()
        {
            TestEnvironment.Open();
            // A GUID in "N" format is 32 hex digits with no hyphens; taking the first 8 gives
            // names like "esx" plus eight hex digits, so servers registered by different tests do
            // not collide.
            string server = "esx" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Vim25Api.StandIn.VSphereServers.Register(server, User, Password);
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "ESX");
            var props = new EsxSyncProperties { EsxHost = server, CredId = AddCredentials(null, false).ItemId, SyncType = SyncType.VMs };

            // The assert runs inside the lambda so the licence is still in place while the sync
            // executes.
            Licensed(ProductType.Free, () => Assert.True(SyncHelper.StartSyncVMware(null, target, props, true)));

            IBaseItem host = TestEnvironment.Child(target.ItemId, "esx01.contoso.local");
            // OrderBy makes the comparison independent of the order in which the sync created the
            // children.
            Assert.Equal(new[] { "db01", "web01" }, DataAccessor.BaseItemGetChilds(host.ItemId).Select(i => i.Text).OrderBy(n => n));
            IBaseItem web = TestEnvironment.Child(host.ItemId, "web01");
            Assert.Equal(target.ItemId, PropertiesOf<EsxMachineProperties>(web, NodeRolePropertyIds.VMware_Connection).EsxHostId);
            Assert.Equal("web01.contoso.local", PropertiesOf<ConnectionProperties>(web, NodeRolePropertyIds.ConnectionProperties).Destination);
            // DateTime.MinValue is the default of an unset DateTime, so a different value shows
            // the sync stored its time on the target.
            Assert.NotEqual(DateTime.MinValue, PropertiesOf<EsxSyncProperties>(target, NodeRolePropertyIds.VMware_Folder_Sync).LastSync);
        }

        /// <summary>
        /// A HostAndClusters sync is expected to mirror the inventory as target/Datacenters/DC1
        /// with the machines below it. With the NameIPv4 mapping, the destination is the machine's
        /// IPv4 address, the same value is stored as IpAddress, and a MAC address beginning
        /// 00:50:56 is kept.
        /// </summary>
        [Fact]
        public void VMwareHostAndClusterSyncMirrorsTheInventoryTreeWithTheAddressesOfTheMachines()
        {
            TestEnvironment.Open();
            string server = "esx" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Vim25Api.StandIn.VSphereServers.Register(server, User, Password);
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "ESX");
            var props = new EsxSyncProperties { EsxHost = server, CredId = AddCredentials(null, false).ItemId, SyncType = SyncType.HostAndClusters, Mapping = SyncMapping.NameIPv4 };

            Licensed(ProductType.Free, () => Assert.True(SyncHelper.StartSyncVMware(null, target, props, true)));

            // The nested Child calls walk the mirrored path one level at a time.
            IBaseItem datacenter = TestEnvironment.Child(TestEnvironment.Child(target.ItemId, "Datacenters").ItemId, "DC1");
            Assert.Equal(new[] { "db01", "web01" }, DataAccessor.BaseItemGetChilds(datacenter.ItemId).Select(i => i.Text).OrderBy(n => n));
            var web = PropertiesOf<ConnectionProperties>(TestEnvironment.Child(datacenter.ItemId, "web01"), NodeRolePropertyIds.ConnectionProperties);
            Assert.StartsWith("10.0.0.", web.Destination);
            Assert.Equal(web.Destination, web.IpAddress);
            Assert.StartsWith("00:50:56:", web.MacAddress);
        }

        /// <summary>
        /// A sync against a server name that was never registered must return false and show
        /// exactly one error box. It must also record one message containing the NoValidEsxServer
        /// text and leave the target with no children and no stored sync properties.
        /// </summary>
        [Fact]
        public void VMwareSyncWithAnUnknownServerReportsItAndChangesNothing()
        {
            TestEnvironment.Open();
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "ESX");
            var props = new EsxSyncProperties { EsxHost = "unknown" + Guid.NewGuid().ToString("N"), CredId = AddCredentials(null, false).ItemId, SyncType = SyncType.VMs };
            // Cleared so that Single below sees only the message produced by this sync.
            MessagesAccessor.Messages.Messages.Clear();

            // the connector shows the program's error box for the failed connection; the test answers it
            Licensed(ProductType.Free, () => Assert.Single(TestEnvironment.CloseModals(() => Assert.False(SyncHelper.StartSyncVMware(null, target, props, true)), System.Windows.Forms.DialogResult.OK)));

            Assert.Contains(PlugInVMware.Properties.Resources.NoValidEsxServer, MessagesAccessor.Messages.Messages.Single());
            Assert.Empty(DataAccessor.BaseItemGetChilds(target.ItemId));
            // An empty result shows that no VMware folder-sync properties were stored for the
            // target.
            Assert.Empty(DataAccessor.PropertiesGet(target.ItemId, target.NodeTypeId, NodeRolePropertyIds.VMware_Folder_Sync));
        }

        /// <summary>
        /// After a VM sync, the console control must connect to the synced web01 item, raise
        /// OnConnected exactly once, and show a control whose text contains the machine name.
        /// Clicking Stop in its administration menu must then power off web01 on the server.
        /// </summary>
        [Fact]
        public void ConsoleClientOpensTheConsoleOfASyncedMachineAndItsMenuStopsTheMachine()
        {
            TestEnvironment.Open();
            string server = "esx" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Vim25Api.StandIn.VSphereServers.Register(server, User, Password);
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "ESX");
            var props = new EsxSyncProperties { EsxHost = server, CredId = AddCredentials(null, false).ItemId, SyncType = SyncType.VMs };
            Licensed(ProductType.Free, () => Assert.True(SyncHelper.StartSyncVMware(null, target, props, true)));
            IBaseItem web = TestEnvironment.Child(TestEnvironment.Child(target.ItemId, "esx01.contoso.local").ItemId, "web01");

            // The using block disposes the control before the power state is read.
            using (var client = new PlugInVMware.Controls.EsxConsoleControl())
            {
                int connected = 0;
                client.OnConnected += sender => connected++;
                Assert.True(client.Connect(new ConnectionParameter { BaseItem = web }, null));
                Assert.Equal(1, connected);
                // panel1 is private and read by reflection through TestEnvironment.Field; the
                // first child of its first child control is expected to carry the machine name.
                Assert.Contains("web01", TestEnvironment.Field<System.Windows.Forms.Panel>(client, "panel1").Controls[0].Controls[0].Text);

                ((System.Windows.Forms.ToolStripMenuItem)client.AdministrationToolbarMenuItems.Single()).DropDownItems["buttonItemEsxStop"].PerformClick();
            }
            // A separate ESXEnvironment session with the same credentials reads the power state
            // from the server itself rather than from the control.
            using (var esx = new prileno.vVE.vVM.ESXEnvironment(new prileno.vVE.VirtualEnvironment { ServerAddress = server, Username = User, Password = Password }))
                Assert.Equal(prileno.vVE.PowerState.PowerOff, esx.GetVirtualMachineOrTemplateByName("web01", false).PowerStatus);
        }

        /// <summary>
        /// A Hyper-V sync against a registered SCVMM server is expected to create host folders HV01
        /// and HV02 holding web01 and db01. On web01 it should store the target as HyperVHostId,
        /// HV01 as the real host and a non-empty console identifier, and it should write LastSync
        /// into the Hyper-V folder-sync properties.
        /// </summary>
        [Fact]
        public void HyperVSyncCreatesHostFoldersAndKeepsTheConsoleAndRealHostOfEachMachine()
        {
            TestEnvironment.Open();
            string server = "vmm" + Guid.NewGuid().ToString("N").Substring(0, 8);
            // The account is registered as CONTOSO\vmmadmin, which is exactly the domain and user
            // name that AddCredentials("CONTOSO", ...) stores.
            ScvmmStandIn.ScvmmServers.Register(server, "CONTOSO\\vmmadmin", Password);
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "Hyper-V");
            var props = new HyperVSyncProperties { HyperVHost = server, CredId = AddCredentials("CONTOSO", false).ItemId, SyncType = SyncType.VMs };

            Licensed(ProductType.Free, () => Assert.True(SyncHelper.StartSyncHyperV(null, target, props, true)));

            IBaseItem web = TestEnvironment.Child(TestEnvironment.Child(target.ItemId, "HV01").ItemId, "web01");
            Assert.NotNull(TestEnvironment.Child(TestEnvironment.Child(target.ItemId, "HV02").ItemId, "db01"));
            var machine = PropertiesOf<HyperVMachineProperties>(web, NodeRolePropertyIds.HyperV_Connection);
            Assert.Equal(target.ItemId, machine.HyperVHostId);
            Assert.Equal("HV01", machine.HyperVRealHost);
            Assert.NotEqual(string.Empty, machine.ConsoleIdentifier);
            Assert.NotEqual(DateTime.MinValue, PropertiesOf<HyperVSyncProperties>(target, NodeRolePropertyIds.HyperV_Folder_Sync).LastSync);
        }

        /// <summary>
        /// Every call here is expected to return false. PartialFree refuses both kinds of sync even
        /// with a valid host and credential. Under Free, the VMware sync refuses a missing host, a
        /// missing credential, and a credential marked to always prompt. Afterwards the target must
        /// have no children and no stored sync properties.
        /// </summary>
        [Fact]
        public void SyncIsRefusedUnderAPartialFreeLicenceAndWithoutHostOrStoredPassword()
        {
            TestEnvironment.Open();
            string server = "esx" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Vim25Api.StandIn.VSphereServers.Register(server, User, Password);
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "ESX");
            Guid creds = AddCredentials(null, false).ItemId;

            Licensed(ProductType.PartialFree, () =>
            {
                Assert.False(SyncHelper.StartSyncVMware(null, target, new EsxSyncProperties { EsxHost = server, CredId = creds, SyncType = SyncType.VMs }, true));
                Assert.False(SyncHelper.StartSyncHyperV(null, target, new HyperVSyncProperties { HyperVHost = server, CredId = creds, SyncType = SyncType.VMs }, true));
            });
            Licensed(ProductType.Free, () =>
            {
                Assert.False(SyncHelper.StartSyncVMware(null, target, new EsxSyncProperties { CredId = creds }, true));
                Assert.False(SyncHelper.StartSyncVMware(null, target, new EsxSyncProperties { EsxHost = server }, true));
                // This credential holds the correct password but is still expected to be refused,
                // because it asks to prompt every time.
                Assert.False(SyncHelper.StartSyncVMware(null, target, new EsxSyncProperties { EsxHost = server, CredId = AddCredentials(null, true).ItemId }, true));
            });
            Assert.Empty(DataAccessor.BaseItemGetChilds(target.ItemId));
            Assert.Empty(DataAccessor.PropertiesGet(target.ItemId, target.NodeTypeId, NodeRolePropertyIds.VMware_Folder_Sync));
        }
    }
}
