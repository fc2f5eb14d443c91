/*
 * Tests for the remote desktop module as ModuleAccessor loads it. The first test checks the
 * structure the module registers: its name, its single topic, and its node object types with their
 * root categories and allowed children. It also checks that every tab page, new-item dialog,
 * preference page and menu function can be resolved by reflection from the assembly it names. The
 * second test stores a folder, a connection, a credential and an external app through the dynamic
 * data item calls of a module initialized in file mode, then lists and deletes them.
 * RemoteDesktopModule.Load and Initialize reset the static module state each test starts from.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using prileno.vCCAPI;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vRDCommonLib.Params;
using prileno.vRDResources;
using Xunit;

namespace prileno.vRDControls.Tests
{
    public class ModuleStructureTests
    {
        [Fact]
        public void LoadModules_ReadsTheStructureOfTheRemoteDesktopModule()
        {
            // database mode reads both structure files
            Assert.True(RemoteDesktopModule.Load(false));
            Assert.Equal("Remote Desktop", ModuleAccessor.GetModule(ModuleTypes.RemoteDesktop).ModuleName);
            // Assert.Single fails unless exactly one topic comes back from the loaded modules, and
            // that topic must be the remote desktop one.
            Assert.Equal(TopicTypes.RemoteDesktop, ((Topic)Assert.Single(ModuleAccessor.GetTopics(new TopicCollection()))).TopicType);

            NodeObjectTypeCollection types = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.RemoteDesktop);
            Assert.NotNull(types.GetItem(ObjectTypes.ConnectionHistory));
            // Assert.Equal on arrays compares position by position, so the virtual root must list
            // the connections, credentials and external apps roots in exactly this order.
            Assert.Equal(new[] { ObjectTypes.ConnectionsRoot, ObjectTypes.CredentialsRoot, ObjectTypes.ExternalAppsRoot },
                types.GetVirtualRootItem().RequiredCategories.Select(c => c.ChildObjectType).ToArray());
            Assert.Contains(types.GetItem(ObjectTypes.Folder).AllowedDataItems, c => c.ChildObjectType == ObjectTypes.Connection);

            // the tab page, the new-item dialogs, the preference pages and the menu functions are
            // found in the assembly each names
            string folder = Path.GetDirectoryName(typeof(ModuleStructure).Assembly.Location);
            // Each assembly name is resolved in the folder of the resources assembly, not in the
            // test runner's working directory.
            Func<string, Assembly> load = name => Assembly.LoadFrom(Path.Combine(folder, name));
            TabPageType tabPage = (TabPageType)Assert.Single(ModuleAccessor.GetObjectTypeTabPages(ObjectTypes.Connection));
            // GetType with throwOnError true throws when the type is missing, so a wrong class
            // name fails here with that exception rather than with a null.
            Assert.NotNull(load(tabPage.AssemblyName).GetType(tabPage.ControlFullName, true));
            Assert.NotNull(load(types.GetItem(ObjectTypes.Connection).CustomNewDialogAssembly).GetType(types.GetItem(ObjectTypes.Connection).CustomNewDialogClass, true));
            List<PreferencesTabPage> pages = ModuleAccessor.GetPreferencesTabPages().Cast<PreferencesTabPage>().Where(p => p.FromModule == ModuleTypes.RemoteDesktop).ToList();
            // The remote desktop module must contribute exactly three preference pages; pages from
            // the core module are filtered out by FromModule.
            Assert.Equal(3, pages.Count);
            foreach (PreferencesTabPage page in pages)
                Assert.NotNull(load(page.AssemblyName).GetType(page.ControlFullName, true));
            // GetMethod(string) only finds public methods and returns null when the StartFunction
            // name has no match, which is what the NotNull catches for each menu item.
            foreach (AdministrationMenuItem item in ModuleAccessor.GetAdministrationMenuItems(TopicTypes.RemoteDesktop).Cast<AdministrationMenuItem>().Where(i => i.FromModule == ModuleTypes.RemoteDesktop))
                Assert.NotNull(load(item.AssemblyName).GetType(item.ClassFullName, true).GetMethod(item.StartFunction));
        }

        [Fact]
        public void DynamicDataItems_StoreAndListFoldersConnectionsCredentialsAndApps()
        {
            ModuleStructure module = RemoteDesktopModule.Initialize();
            // The ids start at 0 and are filled in through ref by each insert; one externalId
            // variable is passed to all four inserts.
            int folderId = 0, connectionId = 0, credentialId = 0, appId = 0;
            string externalId = string.Empty;
            // The parent ids used in these tests are 0 for the connections root, -1 for the
            // credentials root and -2 for the external apps root, and listing passes a node with
            // the same id.
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.Folder, ParentId = 0 }, new FolderParams { Name = "Servers" }, ref folderId, ref externalId);
            ConnectionParams connection = new ConnectionParams();
            connection.GeneralParams.ConnectionName = "srv1";
            connection.GeneralParams.ServerName = "srv1";
            // The connection's parent is the id the folder insert wrote back, so the folder must
            // be inserted first.
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.Connection, ParentId = folderId }, connection, ref connectionId, ref externalId);
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.TN_Credential, ParentId = -1 }, new CredentialsParams { Name = "admin", UserName = "admin" }, ref credentialId, ref externalId);
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.ExternalApp, ParentId = -2 }, new ExternalAppParams { DisplayName = "editor", FileName = "true" }, ref appId, ref externalId);

            ITreeNodeItem folder = Assert.Single(module.GetDynamicDataItems(ObjectTypes.Folder, new TreeNodeItem { Id = 0 }));
            Assert.Equal("Servers", folder.Text);
            ITreeNodeItem item = Assert.Single(module.GetDynamicDataItems(ObjectTypes.Connection, folder));
            // ConnectionName and ServerName are both srv1, so the text check holds whichever of
            // the two the node shows; the id must equal the one the insert returned.
            Assert.Equal(new object[] { "srv1", connectionId, ObjectTypes.Connection }, new object[] { item.Text, item.Id, item.ObjectType });
            Assert.Equal("admin", Assert.Single(module.GetDynamicDataItems(ObjectTypes.TN_Credential, new TreeNodeItem { Id = -1 })).Text);
            Assert.Equal("editor", Assert.Single(module.GetDynamicDataItems(ObjectTypes.ExternalApp, new TreeNodeItem { Id = -2 })).Text);
            // Exactly one connection is counted, the one just inserted into the new, empty store.
            Assert.Equal(1, module.GetObjectTypeAmount(ObjectTypes.Connection));

            Assert.True(module.DeleteDynamicDataItem(ObjectTypes.Connection, connectionId, string.Empty));
            // After a successful delete, the folder lists no connections.
            Assert.Empty(module.GetDynamicDataItems(ObjectTypes.Connection, folder));
        }
    }
}
