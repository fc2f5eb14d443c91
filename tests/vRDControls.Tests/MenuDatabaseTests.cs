/*
 * Runs the Remote Desktop module against SQL Server. The constructor installs the common and
 * module schemas and stored procedures, loads the configuration in database mode, loads and
 * initialises the module, and checks that the store provider is a SQLStoreProvider. Dispose clears
 * the configuration and the provider. xUnit builds a new instance for each test, so this setup
 * runs before every test. The tests cover backup and restore, analyse and repair, the permission
 * page, multi-edit under authorization, the history window, and offline close and restart through
 * Desktop.Main called by reflection. They share the static StoreManager, configuration and
 * preferences, and two of them restore settings in finally blocks.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using prileno.CommonLib.Helper;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCDesktopFrontend.Dialogs;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vRDControls.Dialogs;
using prileno.vRDControls.DockControls;
using prileno.vRDControls.SettingsTabs;
using prileno.vRDControls.TabPages;
using prileno.vRDResources;
using prileno.vSIT2;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The module in database mode on the database vrd_h9b of the server PRILENO_TEST_DB names,
    /// installed the way the silent install does it.
    /// </summary>
    public class MenuDatabaseTests : IDisposable
    {
        public MenuDatabaseTests()
        {
            // The tree is opened before the configuration is switched to the database.
            MenuTree.Open();
            string server = Environment.GetEnvironmentVariable("PRILENO_TEST_DB");
            // Fails at once with a clear message when the variable is missing or empty.
            Assert.False(string.IsNullOrEmpty(server), "PRILENO_TEST_DB is not set");
            // Parses the variable as a connection string and replaces only its Database key,
            // keeping the server and login parts.
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder { ConnectionString = server };
            builder["Database"] = "vrd_h9b";
            // The common schema and stored procedures come from vCCCommonLib.dll resources under
            // the prefix "prileno.vCCCommonLib.sql.".
            InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, string.Empty, builder.ConnectionString)
                .ExecuteDbScripts(new[] { "Schema.sql", "StoredProc.sql" }, true);
            // vRDInstall.dll is loaded from the test assembly's folder before the install helper
            // is asked for its scripts by that file name.
            Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(typeof(MenuDatabaseTests).Assembly.Location), "vRDInstall.dll"));
            InstallDb.GetStandardInstallHelper("vRDInstall.dll", "prileno.vRDInstall.", true, string.Empty, builder.ConnectionString)
                .ExecuteDbScripts(new[] { "Schema.dbSchema.sql", "StoredProc.dbStoredProc.sql" }, true);
            // Loads the configuration from the database named in the built connection string, with
            // the mode "Database".
            GetXmlConfiguration.LoadConfiguration(builder.ConnectionString, "Database");
            // as the program's start (Desktop.Main) sets it
            GetXmlConfiguration.RemoteDesktop = true;
            vSecureIT2.InitializeWithStandardPwd();
            Assert.True(RemoteDesktopModule.Load(false));
            // Cleared so that the provider checked below is the one the module's initialisation
            // sets.
            StoreManager.StoreProvider = null;
            Assert.True(((ModuleStructure)ModuleAccessor.GetModule(prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop).ModuleData.ModuleOriginal).InitializeModule());
            Assert.IsType<SQLStoreProvider>(StoreManager.StoreProvider);
        }

        /// <summary>
        /// Resets the configuration and the store provider that the constructor set.
        /// </summary>
        public void Dispose()
        {
            GetXmlConfiguration.LoadConfiguration(string.Empty);
            StoreManager.StoreProvider = null;
        }

        /// <summary>
        /// Adds a connection named name with server name + ".lan" under parentId, bracketed by Open
        /// and CloseConnection, and returns its new id.
        /// </summary>
        private static int AddConnection(int parentId, string name)
        {
            ConnectionParams connection = new ConnectionParams();
            connection.GeneralParams.ConnectionName = name;
            connection.GeneralParams.ServerName = name + ".lan";
            StoreManager.StoreProvider.OpenConnection();
            int id = StoreManager.StoreProvider.AddNewConnection(parentId, connection);
            StoreManager.StoreProvider.CloseConnection();
            return id;
        }

        [Fact]
        public void SqlBackupAndRestore_BringBackTheStoreOfTheBackup()
        {
            // Eight hex characters of a new Guid keep names from colliding across runs on the same
            // database.
            string name = "kept" + Guid.NewGuid().ToString("N").Substring(0, 8);
            AddConnection(0, name);
            // The backup file name is fixed, so any earlier file is deleted first; File.Exists
            // then proves this backup wrote it. File.Delete does not throw when the file is
            // missing.
            string file = Path.Combine(Path.GetTempPath(), "vrd-h9b.vrsb");
            File.Delete(file);
            // The backup reports exactly one message.
            Assert.Single(MenuTree.Messages(() => MenuHandler.OnBackup(file, true)));
            Assert.True(File.Exists(file));

            // Added after the backup, so the restore must remove it.
            AddConnection(0, "after" + name);
            // the warning is answered Yes, then the restore reports its success
            Assert.Equal(2, MenuTree.Messages(() => MenuHandler.OnRestore(file, true)).Count);
            // Lists the connections at the top level, under parent 0, after the restore.
            string[] names = StoreManager.GetSubConnectionsSorted(0).Select(c => c.GeneralParams.ConnectionName).ToArray();
            Assert.Contains(name, names);
            Assert.DoesNotContain("after" + name, names);
        }

        [Fact]
        public void AnalyseAndRepair_ShowsTheHiddenConnectionAndRepairsIt()
        {
            SQLStoreProvider store = (SQLStoreProvider)StoreManager.StoreProvider;
            // Repairs first so the counts below show only the connection hidden here.
            store.RepairConsistency();
            int id = AddConnection(0, "lost");
            store.OpenConnection();
            // Moves the connection under parent id 999999. The repair is expected to set its
            // ParentId back to 0.
            store.MoveItem(id, 999999, ObjectTypes.vRDConnection, ObjectTypes.vRDFolderConn);
            store.CloseConnection();

            MenuTree.Answer<DialogAnalyseAndRepair>(() => new MenuHandler().AnalyseAndRepair(null), dialog =>
            {
                ListView list = DialogTests.All(dialog).OfType<ListView>().Single();
                // Six rows, of which only the fourth counts one item.
                Assert.Equal(new[] { "0", "0", "0", "1", "0", "0" }, list.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text).ToArray());
                // The dialog's only button runs the repair, after which every count is "0".
                DialogTests.All(dialog).OfType<Button>().Single().PerformClick();
                Assert.All(list.Items.Cast<ListViewItem>(), i => Assert.Equal("0", i.SubItems[1].Text));
            });
            // The cache is cleared before the read, so the ParentId asserted comes from the
            // database after the repair.
            StoreManager.ClearCache();
            store.OpenConnection();
            Assert.Equal(0, store.GetConnection(id).ParentId);
            store.CloseConnection();
        }

        [Fact]
        public void PermissionPage_SavesItsSettingInTheDatabase()
        {
            // Stores false first, so a true value afterwards can only come from the dialog.
            ConfigDb.SaveConfigurationValue(PreferencesTypes.AllowParsePublicPwd, false.ToString(), PreferencesPageTypes.CommonPreferences);
            MenuTree.Answer<DialogPreferences>(() => new DialogPreferences().ShowDialog(), dialog =>
            {
                ((CheckBox)DialogTests.All(dialog).OfType<PermissionSettings>().Single().Controls.Find("checkBoxParsePublicPwd", true).Single()).Checked = true;
                ((Button)dialog.AcceptButton).PerformClick();
            });
            Assert.True(GetPreferences.GetValueAsBoolean(PreferencesTypes.AllowParsePublicPwd, false));
            // A new dialog, disposed without being shown, must read the saved setting back into
            // its check box.
            using (DialogPreferences again = new DialogPreferences())
                Assert.True(((CheckBox)DialogTests.All(again).OfType<PermissionSettings>().Single().Controls.Find("checkBoxParsePublicPwd", true).Single()).Checked);
        }

        [Fact]
        public void PermissionPage_KeepsTheStoredUpgradePasswordWhenSaved()
        {
            // Stores the encrypted password, then only presses OK. The decrypted value must still
            // be "upgrade".
            ConfigDb.SaveConfigurationValue(PreferencesTypes.UpgradeDbPassword, SecretKey.EncryptData("upgrade"), PreferencesPageTypes.CommonPreferences);
            MenuTree.Answer<DialogPreferences>(() => new DialogPreferences().ShowDialog(), dialog => ((Button)dialog.AcceptButton).PerformClick());
            Assert.Equal("upgrade", SecretKey.DecryptData(GetPreferences.GetValueAsString(PreferencesTypes.UpgradeDbPassword, false)));
        }

        /// <summary>
        /// A user who may change only the default credentials of two connections multi-edits
        /// their server name: each connection keeps its own stored settings.
        /// </summary>
        [Fact]
        public void MultiEdit_WithoutTheEditRight_KeepsEachConnectionsOwnSettings()
        {
            // A new group that is given no right beyond those listed on the two connections.
            int groupId = SecurityDb.AddSecurityGroup(new SecurityGroup { Groupname = "Helpdesk" });
            string name = "cred" + Guid.NewGuid().ToString("N").Substring(0, 8);
            int[] ids = new int[2];
            for (int i = 0; i < 2; i++)
            {
                ConnectionParams connection = new ConnectionParams();
                connection.GeneralParams.ConnectionName = connection.GeneralParams.ServerName = name + i;
                // Each connection's DefaultCredId, 7, is what the final assertion expects to find
                // unchanged.
                connection.CredentialsParams.DefaultCredId = 7;
                // The group may only read each connection and change its default credentials.
                connection.SecurityParams = new List<SecurityGroupAssignments> { new SecurityGroupAssignments { GroupId = groupId, ObjectType = ObjectTypes.vRDConnection, SecurityIdents = new List<string> { "_Read_", "ChangeOfDefaultCreds" } } };
                StoreManager.StoreProvider.OpenConnection();
                ids[i] = StoreManager.StoreProvider.AddNewConnection(0, connection);
                StoreManager.StoreProvider.CloseConnection();
            }
            // a new start, whose tree the connection tab page joins
            typeof(Connection).GetField("m_ConnectionUserControl", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
            // The tree is shown again, so the connection tab page joins it.
            TopicTreeViewControl tree = MenuTree.Show();
            MenuTree.Select(tree, ids);
            tree.SwitchMultiSelectMode(true);
            // Both new connections are selected; multi-select mode is switched on first.
            tree.SelectedNodes = new System.Collections.ArrayList(ids.Select(id => ((prileno.vCCCommonLib.Factory.TreeNodeItem)tree.GetTreeNodeItem(id)).TreeNode).ToList());
            // Authorization is switched on and the user is given only the new group, so the dialog
            // runs with the group's restricted rights.
            ConfigDb.SaveConfigurationValue(PreferencesTypes.UseAuthorization, true.ToString(), PreferencesPageTypes.CommonPreferences);
            SecurityAccessor.AssignedGroups = new List<int> { groupId };
            // The finally block puts the groups and the authorization setting back even when the
            // dialog fails.
            try
            {
                ITreeNodeItem item = tree.GetTreeNodeItem(ids[0]);
                MenuTree.Answer<ConnectionDialog>(() => MenuHandler.OnShowProperties(item, new List<ITreeNodeItem> { item }, item.Id), dialog =>
                {
                    // The server name field is ticked for all, then OK is pressed with no text
                    // typed.
                    DialogTests.All(dialog).OfType<CheckBox>().Single(c => "MultiEdit:ServerName".Equals(c.Tag)).Checked = true;
                    ((Button)dialog.AcceptButton).PerformClick();
                    MenuTree.WaitForWorker(dialog, "bgMultiEdit");
                });
            }
            finally
            {
                SecurityAccessor.AssignedGroups = null;
                ConfigDb.SaveConfigurationValue(PreferencesTypes.UseAuthorization, false.ToString(), PreferencesPageTypes.CommonPreferences);
            }
            StoreManager.ClearCache();
            StoreManager.StoreProvider.OpenConnection();
            // Each connection must still have its own name and server name, name + i, and
            // DefaultCredId 7.
            Assert.Equal(new[] { name + "0|" + name + "0|7", name + "1|" + name + "1|7" }, ids.Select(id => StoreManager.StoreProvider.GetConnection(id))
                .Select(c => c.GeneralParams.ConnectionName + "|" + c.GeneralParams.ServerName + "|" + c.CredentialsParams.DefaultCredId).ToArray());
            StoreManager.StoreProvider.CloseConnection();
        }

        /// <summary>
        /// Two connections of the database store, connected from the tree, are both listed in the
        /// history window that the administration menu opens.
        /// </summary>
        [Fact]
        public void History_ListsTheConnectionsConnectedFromTheTree()
        {
            // A unique prefix keeps these rows apart from earlier history in the same database.
            string name = "hist" + Guid.NewGuid().ToString("N").Substring(0, 8);
            int[] ids = { AddConnection(0, name + "a"), AddConnection(0, name + "b") };
            TopicTreeViewControl tree = MenuTree.Show();
            foreach (int id in ids)
            {
                MenuTree.Select(tree, id);
                // Clicks through the Connect menu to its tab view item, then disconnects at once,
                // so each connection leaves a history entry.
                ConnectionMenu.Click(tree, "Connection_MenuExtension_Connect_Root", "Connection_MenuExtension_ConnectInTabView");
                MenuHandler.OnDisconnectFromServer(id);
            }
            ToolWindowTests.Menu("ShowHistory");
            // The history window must hold exactly one ListView; SubItems[1] holds the connection
            // name.
            ListView list = DialogTests.All(ToolWindowTests.Window<HistoryControl>()).OfType<ListView>().Single();
            string[] names = list.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text).ToArray();
            Assert.Contains(name + "a", names);
            Assert.Contains(name + "b", names);
        }

        /// <summary>
        /// Offline, the program's close saves the data of the store and the licence in force; the
        /// next start (Desktop.Main) asks once whether to start offline: Yes starts on that data
        /// with that licence, not on what the database has been changed to since, and No after
        /// another offline close starts on the database.
        /// </summary>
        [Fact]
        public void OfflineStart_ShowsTheDataSavedWhenGoingOffline()
        {
            string name = "offline" + Guid.NewGuid().ToString("N").Substring(0, 8);
            int id = AddConnection(0, name);
            // the tree shows it, read into the store's cache
            MenuTree.Show();
            // Main is a static non-public method of prileno.vCCDesktop.Desktop in vCCDesktop.exe,
            // found by reflection and invoked twice below.
            MethodInfo main = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(typeof(MenuDatabaseTests).Assembly.Location), "vCCDesktop.exe"))
                .GetType("prileno.vCCDesktop.Desktop").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic);
            // Passes the database connection string to Main the way the program is started with
            // /dcs:.
            string[] args = { "/dcs:" + GetXmlConfiguration.GetValueAsString("vCCDbConnection") };
            try
            {
                // the desktop's Offline item, then the program's close
                GetPreferences.UpdateConfigValue(PreferencesTypes.LICENSE_KEY.ToString(), "licence " + name);
                // The offline flag, the module switch and ExitModules stand in for the Offline
                // item and the close; the close must report success.
                GetXmlConfiguration.OfflineMode = true;
                ModuleAccessor.SwitchOfflineMode(true);
                Assert.True(ModuleAccessor.ExitModules());

                // With the flag off, the rename goes to the database while the offline copy keeps
                // the old name.
                GetXmlConfiguration.OfflineMode = false;
                StoreManager.StoreProvider.OpenConnection();
                ConnectionParams connection = StoreManager.StoreProvider.GetConnection(id);
                connection.GeneralParams.ConnectionName = "renamed" + name;
                StoreManager.StoreProvider.SetConnection(id, connection);
                StoreManager.StoreProvider.CloseConnection();

                // the next start (a new process: no preferences loaded), answered Yes, ends at the
                // licence check of the offline licence
                GetPreferences.ConfigValues = new System.Collections.Hashtable();
                // Messages collects each text shown during Main. The first is the offline-start
                // question; the second and last contains the licence read error.
                List<string> texts = MenuTree.Messages(() => main.Invoke(null, new object[] { args }));
                Assert.Equal(GetResources.Res("OfflineStart_Continue"), texts[0]);
                Assert.Contains("Error reading license file", Assert.Single(texts.Skip(1)));
                Assert.True(GetXmlConfiguration.OfflineMode);
                Assert.Equal("licence " + name, GetPreferences.GetValueAsString(PreferencesTypes.LICENSE_KEY));
                // After the Yes answer the profile's offlineStart flag is false.
                Assert.False(ProfileData.GetValueAsBoolean(ProfileKeys.offlineStart));
                // behind the check
                Assert.Equal(name, Start(id).Text);

                // closed offline again, the next start answered No is on the database
                Assert.True(ModuleAccessor.ExitModules());
                // The flag is cleared before the second start, whose question is answered "No".
                // The start shows two messages.
                GetXmlConfiguration.OfflineMode = false;
                Assert.Equal(2, MenuTree.Messages(() => main.Invoke(null, new object[] { args }), "No").Count);
                Assert.False(GetXmlConfiguration.OfflineMode);
                // The database's new name shows, so the No start did not use the offline copy.
                Assert.Equal("renamed" + name, Start(id).Text);
            }
            finally
            {
                // Cleared even when an assertion fails, so later tests do not start offline.
                GetXmlConfiguration.OfflineMode = false;
            }
        }

        /// <summary>
        /// The modules loaded and the tree of the store shown, as the start goes on behind the
        /// licence check; gives the node of the connection.
        /// </summary>
        private ITreeNodeItem Start(int id)
        {
            // Loads the module, clears the provider and initialises the module again. The
            // initialisation must show no message.
            Assert.True(RemoteDesktopModule.Load(false));
            StoreManager.StoreProvider = null;
            Assert.Empty(MenuTree.Messages(() => ((ModuleStructure)ModuleAccessor.GetModule(prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop).ModuleData.ModuleOriginal).InitializeModule()));
            // Shows the tree and returns the node of the connection with the given id.
            return MenuTree.Select(MenuTree.Show(), id);
        }
    }
}
