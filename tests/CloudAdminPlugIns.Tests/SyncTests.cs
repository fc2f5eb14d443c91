/*
 * Runs SyncHelper.SyncCsv and SyncHelper.SyncAD directly on a fresh file environment, passing
 * null, the target folder's id and the sync properties. It then reads the created tree back
 * through DataAccessor and TestEnvironment.Child. CSV tests write a temporary file per run and
 * sync it more than once to see what is updated, kept, marked or deleted. The AD tests write an
 * LDIF file named after the domain into a folder named by the PRILENO_DIRECTORY environment
 * variable. SyncAD then reads its directory from there.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CloudAdminCommon.Helper;
using CommonHelper.Helper;
using CommonHelper.License;
using PlugInSync.Controls;
using PlugInSync.DataObjects;
using PlugInSync.Helper;
using Xunit;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminPlugIns.Tests
{
    /// <summary>
    /// The folder syncs of the sync plug-in (007) on a file environment.
    /// </summary>
    [Collection("Environment")]
    public class SyncTests
    {
        /// <summary>
        /// Deserializes the connection-properties XML stored for the item's id and node type, which
        /// holds destination, protocol and port.
        /// </summary>
        private static ConnectionProperties ConnectionOf(IBaseItem item)
        {
            return (ConnectionProperties)SerializerFunctions.GetObjectFromXmlString(typeof(ConnectionProperties),
                DataAccessor.PropertiesGet(item.ItemId, item.NodeTypeId, NodeRolePropertyIds.ConnectionProperties));
        }

        [Fact]
        public void CsvSyncCreatesFoldersAndConnectionsAndDeletesWhatTheFileDropped()
        {
            TestEnvironment.Open();
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "Imported");
            string file = Path.GetTempFileName();
            // The header maps columns by name and carries an unknown column. "Site\Rack" builds
            // nested folders, an empty FolderName puts the connection directly in the target, and
            // "broken;row" has too few fields.
            File.WriteAllLines(file, new[]
            {
                "ConnectionName;ConnectionDestination;FolderName;ConnectionProtocol;Unknown",
                "srv1;srv1.lab;Site\\Rack;SSH;x",
                "srv2;10.0.0.2;;RDP;x",
                "broken;row"
            });
            var props = new CsvProperties { SourceFile = file, DeleteOption = SyncOptions.SyncDeleteOptions.Delete };

            // The sync reports success although one row is skipped.
            Assert.True(SyncHelper.SyncCsv(null, target.ItemId, props));

            IBaseItem rack = TestEnvironment.Child(TestEnvironment.Child(target.ItemId, "Site").ItemId, "Rack");
            IBaseItem srv1 = TestEnvironment.Child(rack.ItemId, "srv1");
            Assert.Equal(NodeTypeIds.FolderConnections, rack.NodeTypeId);
            Assert.Equal("srv1.lab", ConnectionOf(srv1).Destination);
            Assert.Equal(ConnectionProtocols.SSH, ConnectionOf(srv1).Protocol);
            Assert.Equal(ConnectionProtocols.RDP, ConnectionOf(TestEnvironment.Child(target.ItemId, "srv2")).Protocol);
            Assert.Null(TestEnvironment.Child(target.ItemId, "broken"));
            // The skipped row is logged as an information message ending in 3 for this file, where
            // the broken row follows the header and two valid rows.
            Assert.Contains("Information: " + PlugInSync.Properties.Resources.Error_CSV_Import + " 3", MessagesAccessor.Messages.Messages);
            var stored = (CsvProperties)SerializerFunctions.GetObjectFromXmlString(typeof(CsvProperties),
                DataAccessor.PropertiesGet(target.ItemId, target.NodeTypeId, NodeRolePropertyIds.Sync_Folder_Csv));
            // The run writes LastSync into the CsvProperties stored on the target folder under the
            // CSV sync role.
            Assert.NotEqual(DateTime.MinValue, stored.LastSync);

            // The next run without srv2 deletes it, and keeps srv1 as the same item.
            File.WriteAllLines(file, new[] { "ConnectionName;ConnectionDestination;FolderName", "srv1;srv1.new;Site\\Rack" });
            Assert.True(SyncHelper.SyncCsv(null, target.ItemId, props));
            Assert.Null(TestEnvironment.Child(target.ItemId, "srv2"));
            Assert.Equal(srv1.ItemId, TestEnvironment.Child(rack.ItemId, "srv1").ItemId);
            Assert.Equal("srv1.new", ConnectionOf(TestEnvironment.Child(rack.ItemId, "srv1")).Destination);
        }

        [Fact]
        public void CsvSyncKeepsDroppedItemsWhenImportOnlyOrIgnoredAndMarksThemOtherwise()
        {
            TestEnvironment.Open();
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "Imported");
            string file = Path.GetTempFileName();
            File.WriteAllLines(file, new[] { "ConnectionName;ConnectionDestination", "a;a.lab", "b;b.lab" });
            // The first run creates a and b; the second file changes a and drops b.
            SyncHelper.SyncCsv(null, target.ItemId, new CsvProperties { SourceFile = file });
            File.WriteAllLines(file, new[] { "ConnectionName;ConnectionDestination", "a;changed" });

            // ImportOnly leaves existing items untouched, so a keeps its old destination.
            SyncHelper.SyncCsv(null, target.ItemId, new CsvProperties { SourceFile = file, ImportOnly = true });
            Assert.Equal("a.lab", ConnectionOf(TestEnvironment.Child(target.ItemId, "a")).Destination);
            SyncHelper.SyncCsv(null, target.ItemId, new CsvProperties { SourceFile = file, DeleteOption = SyncOptions.SyncDeleteOptions.Ignore });
            // Ignore keeps the dropped item b with its normal image; ShowDeleteIcon keeps it too
            // but switches its image to Deleted.
            Assert.Equal(ImageIds.Connection, TestEnvironment.Child(target.ItemId, "b").ImageId);
            SyncHelper.SyncCsv(null, target.ItemId, new CsvProperties { SourceFile = file, DeleteOption = SyncOptions.SyncDeleteOptions.ShowDeleteIcon });
            Assert.Equal(ImageIds.Deleted, TestEnvironment.Child(target.ItemId, "b").ImageId);
        }

        [Fact]
        public void CsvSyncGivesTheProgramsConnectionsTheProtocolAndPortOfTheFile()
        {
            TestEnvironment.Open();
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "Imported");
            string file = Path.GetTempFileName();
            File.WriteAllLines(file, new[] { "ConnectionName;ConnectionDestination;ConnectionProtocol;ConnectionPort", "switch;10.0.0.9;Telnet;2323",
                "srv;10.0.0.1;RDP;3390", "nas;10.0.0.2;SSH;2222" });

            // Each row's protocol and port columns are applied as written, for Telnet, RDP and SSH
            // alike.
            Assert.True(SyncHelper.SyncCsv(null, target.ItemId, new CsvProperties { SourceFile = file }));

            IBaseItem item = TestEnvironment.Child(target.ItemId, "switch");
            Assert.Equal(ConnectionProtocols.Telnet, ConnectionOf(item).Protocol);
            Assert.Equal(2323, ConnectionOf(item).Port);
            Assert.Equal(3390, ConnectionOf(TestEnvironment.Child(target.ItemId, "srv")).Port);
            Assert.Equal(2222, ConnectionOf(TestEnvironment.Child(target.ItemId, "nas")).Port);
        }

        [Fact]
        public void CsvSyncOfAMissingFileChangesNothing()
        {
            TestEnvironment.Open();
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "Imported");
            // A missing source file makes the sync return false before anything is created under
            // the target.
            Assert.False(SyncHelper.SyncCsv(null, target.ItemId, new CsvProperties { SourceFile = "/nonexistent.csv" }));
            Assert.Empty(DataAccessor.BaseItemGetChilds(target.ItemId));
        }

        /// <summary>
        /// LDIF text for one domain: OU Servers holds SRV01 and OLD01 and a nested OU Web holding
        /// WEB01. OLD01 is the only computer with a different userAccountControl value and is the
        /// one expected to stay out. This constant hides System.IO.Directory inside the class,
        /// hence the full name below.
        /// </summary>
        private const string Directory =
            "dn: DC=lab,DC=test\nobjectClass: domain\nname: lab\n\n" +
            "dn: OU=Servers,DC=lab,DC=test\nobjectClass: organizationalUnit\nname: Servers\nobjectGUID:: AAAAAAAAAAAAAAAAAAAAAQ==\n\n" +
            "dn: CN=SRV01,OU=Servers,DC=lab,DC=test\nobjectClass: computer\nobjectCategory: computer\nname: SRV01\ndNSHostName: srv01.lab.test\n" +
            "description: File server\nuserAccountControl: 4096\nobjectSid:: AQUAAAAAAAUVAAAAVwQAAK4IAAAFDQAATQQAAA==\n\n" +
            "dn: CN=OLD01,OU=Servers,DC=lab,DC=test\nobjectClass: computer\nobjectCategory: computer\nname: OLD01\ndNSHostName: old01.lab.test\n" +
            "userAccountControl: 4098\nobjectSid:: AQUAAAAAAAUVAAAAVwQAAK4IAAAFDQAATgQAAA==\n\n" +
            "dn: OU=Web,OU=Servers,DC=lab,DC=test\nobjectClass: organizationalUnit\nname: Web\nobjectGUID:: AAAAAAAAAAAAAAAAAAAAAg==\n\n" +
            "dn: CN=WEB01,OU=Web,OU=Servers,DC=lab,DC=test\nobjectClass: computer\nobjectCategory: computer\nname: WEB01\ndNSHostName: web01.lab.test\n" +
            "userAccountControl: 4096\nobjectSid:: AQUAAAAAAAUVAAAAVwQAAK4IAAAFDQAATwQAAA==\n";

        [Fact]
        public void AdSyncCreatesTheOUsAndEnabledComputersOfTheDirectory()
        {
            TestEnvironment.Open();
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            System.IO.Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, "lab.test.ldif"), Directory);
            // A process-wide setting; it stays set for later tests in the run.
            Environment.SetEnvironmentVariable("PRILENO_DIRECTORY", folder);
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "AD");
            // NameDescName names an item as "name (description)" while the destination is the bare
            // name, not the dNSHostName.
            var props = new ActiveDirectoryProperties
            {
                OU = "OU=Servers,DC=lab,DC=test", SyncDeactivatedObjects = false, NameMapping = ActiveDirectoryProperties.SyncNameMapping.NameDescName,
                Protocol = ConnectionProtocols.RDP
            };

            Assert.True(SyncHelper.SyncAD(null, target.ItemId, props));

            IBaseItem srv = TestEnvironment.Child(target.ItemId, "SRV01 (File server)");
            Assert.Equal("SRV01", ConnectionOf(srv).Destination);
            Assert.Equal(ConnectionProtocols.RDP, ConnectionOf(srv).Protocol);
            // OLD01 is not created because SyncDeactivatedObjects is false.
            Assert.Null(TestEnvironment.Child(target.ItemId, "OLD01"));
            Assert.NotNull(TestEnvironment.Child(TestEnvironment.Child(target.ItemId, "Web").ItemId, "WEB01"));
            // SyncAD writes LastSync into the properties object passed to it.
            Assert.NotEqual(DateTime.MinValue, props.LastSync);

            // Each OU once, with the computers of its own level; an excluded OU is left out with its computers.
            Func<Guid, string> names = id => string.Join(",", DataAccessor.BaseItemGetChilds(id).ConvertAll(i => i.Text).OrderBy(n => n));
            // The synced OU itself adds no folder: its computers and its sub-OU Web sit directly
            // under the target, each once.
            Assert.Equal("SRV01 (File server),Web", names(target.ItemId));
            Assert.Equal("WEB01", names(TestEnvironment.Child(target.ItemId, "Web").ItemId));
            IBaseItem excluded = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "AD without Web");
            // Excluding OU Web drops that folder and WEB01 with it, leaving only SRV01.
            props.ExcludeOU = "OU=Web,OU=Servers,DC=lab,DC=test";
            Assert.True(SyncHelper.SyncAD(null, excluded.ItemId, props));
            Assert.Equal("SRV01 (File server)", names(excluded.ItemId));
        }

        [Fact]
        public void AdSyncWithoutOUOrReachableDomainFails()
        {
            TestEnvironment.Open();
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "AD");
            // An empty OU fails at once; an OU in a domain with no LDIF file also fails, and
            // neither run creates anything.
            Assert.False(SyncHelper.SyncAD(null, target.ItemId, new ActiveDirectoryProperties()));
            Assert.False(SyncHelper.SyncAD(null, target.ItemId, new ActiveDirectoryProperties { OU = "OU=X,DC=unknown,DC=domain" }));
            Assert.Empty(DataAccessor.BaseItemGetChilds(target.ItemId));
        }

        [Fact]
        public void AdSyncPageRefusesToSyncUnderAFreeLicence()
        {
            TestEnvironment.Open();
            IBaseItem target = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "AD");
            // The licence is static shared state and is reset to null in finally so later tests
            // run without it.
            ConfigDataAccessor.License = new LicenseClass { ProdLicType = ProductType.Free };
            var page = new ActiveDirectorySync { Dock = DockStyle.Fill };
            var host = new Form();
            host.Controls.Add(page);
            // BaseItem is set before Properties and ReadOnly is cleared before Show, so the Sync
            // button acts on this folder.
            page.BaseItem = target;
            page.Properties = new ActiveDirectoryProperties { OU = "OU=Servers,DC=lab,DC=test" };
            page.ReadOnly = false;
            host.Show();
            try
            {
                // Under a Free licence the click only shows one box captioned with the program's
                // full name. Nothing is synced and LastSync stays DateTime.MinValue.
                Assert.Equal(new[] { ProgramName.Fullname }, TestEnvironment.CloseModals(() => TestEnvironment.Click(page, "buttonXSync")));
                Assert.Empty(DataAccessor.BaseItemGetChilds(target.ItemId));
                Assert.Equal(DateTime.MinValue, ((ActiveDirectoryProperties)page.Properties).LastSync);
            }
            finally
            {
                host.Close();
                ConfigDataAccessor.License = null;
            }
        }
    }
}
