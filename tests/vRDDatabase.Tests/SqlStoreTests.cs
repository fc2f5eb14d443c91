/*
 * Tests of the vRD store in database mode. They all share the one vrd_test database from the
 * collection fixture, so rows from earlier tests remain and each test only checks items it creates
 * itself. Each test instance gets its own temp folder and starts the store as alice. NewStore is
 * called again after writes so values are read back through a newly started provider, and it
 * switches users to test private credentials and per-user defaults. Call opens and closes the
 * provider's connection around each store call. WithDialogs answers the password dialogs and
 * counts the message boxes that the delete, backup and restore calls show.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.User;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vSIT2;
using Xunit;

namespace prileno.vRDDatabase.Tests
{
    /// <summary>
    /// The jobs of the vRD store in database mode, through SQLStoreProvider and StoreManager as
    /// the module uses them, against MariaDB.
    /// </summary>
    [Collection("vRDDatabase")]
    public class SqlStoreTests : IDisposable
    {
        /// <summary>
        /// A new Guid per test class instance gives every test its own folder for backup files.
        /// </summary>
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "vRDDatabaseTests" + Guid.NewGuid().ToString("N"));
        private readonly DatabaseFixture m_Database;

        /// <summary>
        /// xUnit passes in the collection's shared fixture.
        /// </summary>
        public SqlStoreTests(DatabaseFixture database)
        {
            m_Database = database;
            Directory.CreateDirectory(m_Dir);
            NewStore("alice");
        }

        public void Dispose()
        {
            // The recursive delete also removes the backup files a test wrote.
            Directory.Delete(m_Dir, true);
        }

        /// <summary>
        /// Logs the user on and starts the store the way the module does in database mode.
        /// </summary>
        private static SQLStoreProvider NewStore(string user)
        {
            // Both the thread principal and ConfigDb carry the user name, and private credentials
            // and defaults are looked up by that name.
            Thread.CurrentPrincipal = new vCCPrincipal(new vCCIdentity(vCCAuthType.StandaloneUsernamePassword, true, user, string.Empty, string.Empty));
            ConfigDb.CurrentUserName = user;
            SQLStoreProvider store = new SQLStoreProvider();
            ConnectionParams.Initialize(store);
            // The root folders are named here; GetFolder(0) later reads Connections back.
            StoreManager.Initialize(store, "Connections", "Credentials", "Applications");
            return store;
        }

        /// <summary>
        /// The connection is closed in finally even when the call throws. Calls without a result
        /// are passed as lambdas that return 0 so they fit Func&lt;T&gt;.
        /// </summary>
        private static T Call<T>(Func<T> call)
        {
            StoreManager.StoreProvider.OpenConnection();
            try
            {
                return call();
            }
            finally
            {
                StoreManager.StoreProvider.CloseConnection();
            }
        }

        private static int AddFolder(int parentId, string name, FolderTypes type = FolderTypes.ConnectionFolder)
        {
            return Call(() => StoreManager.StoreProvider.AddNewFolder(parentId, new FolderParams { Name = name, FolderType = type }));
        }

        private static int AddConnection(int parentId, string name, CredentialsUsage usage = CredentialsUsage.Inherit, int credId = 0)
        {
            ConnectionParams c = new ConnectionParams();
            c.GeneralParams.ConnectionName = name;
            // The server name is the lower-cased connection name followed by a fixed domain
            // suffix, so Web01 gives web01 plus that suffix.
            c.GeneralParams.ServerName = name.ToLower() + ".example.org";
            c.CredentialsParams.CredentialsUsage = usage;
            c.CredentialsParams.CredentialsId = credId;
            return Call(() => StoreManager.StoreProvider.AddNewConnection(parentId, c));
        }

        private static int AddCredentials(int parentId, string name, string password, bool isPrivate = false)
        {
            // The user name is the lower-cased name, and the password is stored through
            // SetClearTextPassword.
            CredentialsParams c = new CredentialsParams { Name = name, UserName = name.ToLower(), PasswordPrompt = false, Private = isPrivate,
                                                          Password = vSecureIT2.SetClearTextPassword(password) };
            return Call(() => StoreManager.StoreProvider.AddNewCredential(parentId, c));
        }

        /// <summary>
        /// Answers each password dialog the call opens with the next of the passwords and closes
        /// the message boxes it shows, counting them.
        /// </summary>
        private static T WithDialogs<T>(Func<T> call, out int messages, params string[] passwords)
        {
            // answered indexes the next password, and shown counts the closed message boxes.
            int answered = 0, shown = 0;
            // A Windows Forms timer raises Tick through the message loop, so it keeps firing while
            // a modal dialog opened by the call runs its own loop.
            using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 })
            {
                timer.Tick += delegate
                {
                    // Dialogs are matched by type name, taking the last visible one of the two
                    // kinds.
                    Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && (f.GetType().Name == "PasswordDialog" || f.GetType().Name == "MessageBoxForm"));
                    if (dialog == null)
                        return;
                    if (dialog.GetType().Name == "MessageBoxForm")
                    {
                        shown++;
                        dialog.Close();
                        return;
                    }
                    // Every text box of the dialog gets the same password, so a password and its
                    // confirmation match.
                    foreach (TextBox box in dialog.Controls.OfType<TextBox>())
                        box.Text = passwords[answered];
                    // More password dialogs than given passwords would index past the array and
                    // throw.
                    answered++;
                    ((Button)dialog.AcceptButton).PerformClick();
                };
                timer.Start();
                T result = call();
                // The count is read only after the call has returned, when no more dialogs are
                // open.
                messages = shown;
                return result;
            }
        }

        /// <summary>
        /// The modules as the program has them once the licence is verified, for the module's tab page.
        /// </summary>
        private static void LoadModules()
        {
            System.Collections.ArrayList list = new System.Collections.ArrayList();
            list.Add(new prileno.CommonLib.License.LicenseModule(typeof(prileno.vCCResources.ModuleStructure).Assembly.Location, "Core", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, prileno.CommonLib.License.ProductType.Enterprise));
            list.Add(new prileno.CommonLib.License.LicenseModule(typeof(prileno.vRDResources.ModuleStructure).Assembly.Location, "RemoteDesktop", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, prileno.CommonLib.License.ProductType.Enterprise));
            List<prileno.vCCCommonLib.Factory.IModuleComplete> modules = new List<prileno.vCCCommonLib.Factory.IModuleComplete>();
            // Both module lists are set to the same list instance that LoadModulesByList fills.
            foreach (string field in new[] { "m_Modules", "m_AllModules" })
                typeof(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor).GetField(field, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).SetValue(null, modules);
            typeof(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor).GetMethod("LoadModulesByList", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static)
                .Invoke(null, new object[] { list, true, modules, new List<prileno.vCCCommonLib.Factory.IModuleComplete>() });
        }

        /// <summary>
        /// A credentials folder whose inner folder holds alice's private credentials can't be
        /// deleted by bob, but alice can delete it.
        /// </summary>
        [Fact]
        public void ACredentialsFolderHoldingAnotherUsersPrivateCredentialsIsNotDeleted()
        {
            LoadModules();
            int team = AddFolder(-1, "Team", FolderTypes.CredFolder);
            AddCredentials(AddFolder(team, "Inner", FolderTypes.CredFolder), "Mine", "private", true);
            // The connection tab page is pointed at the Team folder as a credentials folder node.
            prileno.vRDControls.TabPages.Connection page = new prileno.vRDControls.TabPages.Connection
            {
                TabPageData = new prileno.vCCCommonLib.Factory.TabPageData(new prileno.vCCCommonLib.Factory.TreeNodeItem { Id = team, ObjectType = ObjectTypes.CredentialsFolder }, null, null)
            };

            NewStore("bob");
            int messages;
            // Bob's delete is refused, with exactly one message box shown.
            Assert.False(WithDialogs(() => page.TreeNodeItemDelete(true), out messages));
            Assert.Equal(1, messages);

            NewStore("alice");
            // No timer answers dialogs here, so alice's delete has to finish without showing one.
            Assert.True(page.TreeNodeItemDelete(true));
        }

        [Fact]
        public void InstallRunsAgainOnAnInstalledDatabase()
        {
            // The folder is written before the vRD install scripts run again on the installed
            // database.
            int folderId = AddFolder(0, "Kept");
            InstallDb.GetStandardInstallHelper("vRDInstall.dll", "prileno.vRDInstall.", true, string.Empty, m_Database.ConnectionString)
                .ExecuteDbScripts(DatabaseFixture.vRDScripts, true);

            NewStore("alice");
            Assert.Equal("Kept", Call(() => StoreManager.StoreProvider.GetFolder(folderId)).Name);
            // After the reinstall, the folder and the root name remain.
            Assert.Equal("Connections", Call(() => StoreManager.StoreProvider.GetFolder(0)).Name);
        }

        [Fact]
        public void ConnectionsAreCreatedReadChangedAndDeleted()
        {
            int folderId = AddFolder(0, "Servers");
            int id = AddConnection(folderId, "Web01");
            // The count is taken after the add, so the delete below must bring it down by exactly
            // one.
            int count = Call(() => StoreManager.StoreProvider.GetNumberOfObjects("Connection"));

            NewStore("alice");
            ConnectionParams read = Call(() => StoreManager.StoreProvider.GetConnection(id));
            Assert.Equal("web01.example.org", read.GeneralParams.ServerName);
            Assert.Equal(folderId, read.ParentId);
            Assert.Equal(CredentialsUsage.Inherit, read.CredentialsParams.CredentialsUsage);

            read.GeneralParams.ServerName = "web02.example.org";
            read.RDPParams.Port = "3390";
            read.VNCParams.ViewOnly = true;
            Call(() => { StoreManager.StoreProvider.SetConnection(id, read); return 0; });
            NewStore("alice");
            // The folder was created in this test, so it holds only this connection.
            ConnectionParams changed = StoreManager.GetSubConnectionsSorted(folderId).Single();
            Assert.Equal("web02.example.org", changed.GeneralParams.ServerName);
            Assert.Equal("3390", changed.RDPParams.Port);
            Assert.True(changed.VNCParams.ViewOnly);

            Call(() => { StoreManager.StoreProvider.DeleteConnection(id); return 0; });
            NewStore("alice");
            Assert.Empty(StoreManager.GetSubConnectionsSorted(folderId));
            // A deleted connection reads back as null.
            Assert.Null(Call(() => StoreManager.StoreProvider.GetConnection(id)));
            Assert.Equal(count - 1, Call(() => StoreManager.StoreProvider.GetNumberOfObjects("Connection")));
        }

        [Fact]
        public void EachUserHasHisOwnDefaultConnection()
        {
            ConnectionParams defaults = new ConnectionParams();
            defaults.RDPParams.Port = "3391";
            // Defaults are set twice; the later port replaces the earlier one for alice.
            ConnectionParams.SetDefaults(defaults);
            defaults.RDPParams.Port = "3392";
            ConnectionParams.SetDefaults(defaults);

            NewStore("bob");
            // Bob has no default connection of his own.
            Assert.Null(Call(() => StoreManager.StoreProvider.GetDefaultConnection()));
            NewStore("alice");
            // A new ConnectionParams takes alice's stored default, so its port is 3392.
            Assert.Equal("3392", new ConnectionParams().RDPParams.Port);
            // The default connection does not show up among the connections listed under -1.
            Assert.Empty(StoreManager.GetSubConnectionsSorted(-1));
        }

        [Fact]
        public void CredentialsKeepTheirPasswordsAndPrivateOnesTheirOwner()
        {
            int folderId = AddFolder(-1, "Team", FolderTypes.CredFolder);
            int shared = AddCredentials(folderId, "Admin", "secret");
            int own = AddCredentials(folderId, "Mine", "private", true);

            NewStore("alice");
            List<CredentialsParams> creds = StoreManager.GetSubCredentialsSorted(folderId);
            // Sub-credentials come back sorted by name.
            Assert.Equal(new[] { "Admin", "Mine" }, creds.Select(c => c.Name));
            Assert.Equal("secret", vSecureIT2.GetClearTextPassword(creds[0].Password));
            Assert.Equal("private", vSecureIT2.GetClearTextPassword(creds[1].Password));
            creds[0].Domain = "CORP";
            Call(() => { StoreManager.StoreProvider.SetCredentials(shared, creds[0]); return 0; });
            // Alice sees no private credentials of another user in the folder.
            Assert.False(Call(() => StoreManager.StoreProvider.HasFolderPrivateCredsFromOtherUser(folderId)));

            NewStore("bob");
            Assert.Equal("CORP", StoreManager.GetSubCredentialsSorted(folderId).Single().Domain);
            // Bob can't read alice's private credentials, and the folder now counts as holding
            // another user's private ones.
            Assert.Null(Call(() => StoreManager.StoreProvider.GetCredentials(own)));
            Assert.True(Call(() => StoreManager.StoreProvider.HasFolderPrivateCredsFromOtherUser(folderId)));

            // After bob deletes the shared entry, alice still has her private one.
            Call(() => { StoreManager.StoreProvider.DeleteCredentials(shared); return 0; });
            NewStore("alice");
            Assert.Equal("Mine", StoreManager.GetSubCredentialsSorted(folderId).Single().Name);
        }

        [Fact]
        public void FoldersSortByNameOrOrderAndDeleteWithTheirContent()
        {
            int top = AddFolder(0, "Top");
            int b = AddFolder(top, "B");
            int a = AddFolder(top, "A");
            int sub = AddFolder(b, "Sub");
            int inner = AddConnection(sub, "Inner");
            // Sorting is by name by default, so A comes before B although B was created first.
            Assert.Equal(new[] { "A", "B" }, StoreManager.GetSubFoldersSorted(top, FolderTypes.ConnectionFolder).Select(f => f.Name));

            // Turning name sort off for Top changes the listing to B, A.
            Call(() => { StoreManager.StoreProvider.SetIndexTableSort(top, false); return 0; });
            NewStore("alice");
            Assert.Equal(new[] { "B", "A" }, StoreManager.GetSubFoldersSorted(top, FolderTypes.ConnectionFolder).Select(f => f.Name));
            // Giving A order number 1 puts it back in front of B.
            Call(() => { StoreManager.StoreProvider.SetIndexTableOrderNum(a, 1, ObjectTypes.vRDFolderConn); return 0; });
            NewStore("alice");
            Assert.Equal(new[] { "A", "B" }, StoreManager.GetSubFoldersSorted(top, FolderTypes.ConnectionFolder).Select(f => f.Name));

            // Deleting B also removes its subfolder and the connection inside it.
            Call(() => { StoreManager.StoreProvider.DeleteFolder(b); return 0; });
            NewStore("alice");
            Assert.Equal(new[] { a }, StoreManager.GetSubFoldersSorted(top, FolderTypes.ConnectionFolder).Select(f => f.Id));
            Assert.Null(Call(() => StoreManager.StoreProvider.GetFolder(sub)));
            Assert.Null(Call(() => StoreManager.StoreProvider.GetConnection(inner)));
        }

        [Fact]
        public void ExternalApplicationsAreCreatedChangedAndDeleted()
        {
            int folderId = AddFolder(-2, "Tools", FolderTypes.AppFolder);
            int id = Call(() => StoreManager.StoreProvider.AddNewExternalApplication(folderId, new ExternalAppParams { DisplayName = "Putty", FileName = "putty.exe" }));

            NewStore("alice");
            ExternalAppParams app = StoreManager.GetSubExternalAppsSorted(folderId).Single();
            Assert.Equal("putty.exe", app.FileName);
            app.Arguments = "-ssh %SERVER%";
            Call(() => { StoreManager.StoreProvider.SetExternalApplication(id, app); return 0; });
            NewStore("alice");
            Assert.Equal("-ssh %SERVER%", Call(() => StoreManager.StoreProvider.GetExternalApplication(id)).Arguments);

            Call(() => { StoreManager.StoreProvider.DeleteExternalApplication(id); return 0; });
            // The deletion shows without starting a new store.
            Assert.Empty(StoreManager.GetSubExternalAppsSorted(folderId));
        }

        [Fact]
        public void CredentialsAreInheritedFromTheFoldersAndFoundFromThem()
        {
            int folderCred = AddCredentials(-1, "Folder", "f");
            int ownCred = AddCredentials(-1, "Own", "o", true);
            int top = AddFolder(0, "Inheriting");
            // The Personal folder carries the shared Folder credentials for the connections below
            // it.
            int personal = Call(() => StoreManager.StoreProvider.AddNewFolder(top, new FolderParams { Name = "Personal", CredentialsUsage = CredentialsUsage.Personal, CredentialsId = folderCred }));
            int inheriting = AddConnection(personal, "B");
            int deeper = AddConnection(AddFolder(personal, "Deeper"), "E");
            // C sets its own credentials, alice's private Own, instead of inheriting.
            int own = AddConnection(personal, "C", CredentialsUsage.Personal, ownCred);

            NewStore("alice");
            // B inherits Folder from its parent folder.
            Assert.Equal("Folder", StoreManager.GetCredentialsFromHost(inheriting, true).Name);
            Assert.Equal("Own", StoreManager.GetCredentialsFromHost(own, true).Name);
            // D sits in a folder without credentials, so none are found.
            Assert.Null(StoreManager.GetCredentialsFromHost(AddConnection(top, "D"), true));
            // Connections using Folder include E two levels down, but not C, which has its own.
            Assert.Equal(new[] { inheriting, deeper }, Call(() => StoreManager.StoreProvider.GetConnectionsOfCredentials(folderCred)).OrderBy(i => i));
            Assert.Equal(new[] { inheriting, deeper }, Call(() => StoreManager.StoreProvider.GetInheritedSubConnections(personal)).OrderBy(i => i));

            NewStore("bob");
            // Bob can't read alice's private Own, so C resolves to the folder's Folder.
            Assert.Equal("Folder", StoreManager.GetCredentialsFromHost(own, true).Name);
        }

        [Fact]
        public void ARenamedLoginUserKeepsHisPrivateCredentials()
        {
            int own = AddCredentials(-1, "Carol's", "c", true);
            SQLStoreProvider store = NewStore("bob");
            AddCredentials(-1, "Bob's", "b", true);
            // The check fails for alice and passes for carol.
            Assert.False(store.CheckUpdateLoginUser("alice", string.Empty, string.Empty, "alice"));

            Assert.True(store.CheckUpdateLoginUser("carol", string.Empty, string.Empty, "carol"));
            store = NewStore("alice");
            // Renames alice to carol, and the private credentials created as alice go with her.
            store.UpdateLoginUser("carol", string.Empty, string.Empty, "alice", string.Empty, string.Empty, "carol");
            NewStore("carol");
            Assert.Equal("Carol's", Call(() => StoreManager.StoreProvider.GetCredentials(own)).Name);
        }

        [Fact]
        public void TheHistoryIsKeptNewestFirstAndCut()
        {
            SQLStoreProvider store = (SQLStoreProvider)StoreManager.StoreProvider;
            // Clears all history dated before tomorrow, so the test starts from an empty history.
            Call(() => { store.ClearHistory(0, DateTime.Now.AddDays(1)); return 0; });
            foreach (string name in new[] { "One", "Two", "Three" })
            {
                ConnectionParams c = new ConnectionParams();
                c.GeneralParams.ConnectionName = name;
                Call(() => { store.AddNewHistoryItem(c, false, "client"); return 0; });
            }

            // History comes back newest first.
            Assert.Equal(new[] { "Three", "Two", "One" }, Call(() => store.GetHistory()).Select(h => h.ConnectionName));
            // The entry's date is the time of the add, within five minutes.
            Assert.True(Math.Abs((Call(() => store.GetHistory())[0].ConnectionDate - DateTime.Now).TotalMinutes) < 5);
            // A count of 2 keeps only the two newest entries.
            Call(() => { store.ClearHistory(2, DateTime.MinValue); return 0; });
            Assert.Equal(new[] { "Three", "Two" }, Call(() => store.GetHistory()).Select(h => h.ConnectionName));
            // Clears the entries dated before five minutes from now, which is all of them.
            Call(() => { store.ClearHistory(0, DateTime.Now.AddMinutes(5)); return 0; });
            Assert.Empty(Call(() => store.GetHistory()));
        }

        [Fact]
        public void TheServerLogBookKeepsItsEntries()
        {
            SQLStoreProvider store = (SQLStoreProvider)StoreManager.StoreProvider;
            int server = AddConnection(0, "Logged");
            store.SaveServerLogEntry(server, 0, "alice", "patched");
            store.SaveServerLogEntry(server, 0, "alice", "rebooted");

            List<ServerLogData> entries = store.GetServerLogEntries(server);
            // Log entries come back in the order they were saved, and one is deleted by its LogId.
            Assert.Equal(new[] { "patched", "rebooted" }, entries.Select(e => e.Details));
            store.DeleteServerLog(server, entries[0].LogId);
            Assert.Equal("rebooted", store.GetServerLogEntries(server).Single().Details);
        }

        [Fact]
        public void HiddenItemsAreFoundAndMovedToTheirRoot()
        {
            SQLStoreProvider store = (SQLStoreProvider)StoreManager.StoreProvider;
            int id = AddConnection(0, "Lost");
            // Moving the connection under a parent id with no folder hides it from the tree.
            Call(() => { store.MoveItem(id, 999999, ObjectTypes.vRDConnection, ObjectTypes.vRDFolderConn); return 0; });

            Assert.Equal(1, store.CheckConsistency().HiddenConnections);
            store.RepairConsistency();
            Assert.Equal(0, store.CheckConsistency().AllHiddenItemCount);
            NewStore("alice");
            // The repair moves the hidden connection to its root, parent 0.
            Assert.Equal(0, Call(() => StoreManager.StoreProvider.GetConnection(id)).ParentId);
        }

        [Fact]
        public void TheStoreIsBackedUpAndRestoredWithNewIds()
        {
            int credId = AddCredentials(-1, "Admin", "secret");
            int folderId = AddFolder(0, "Backed up");
            int connId = AddConnection(AddFolder(folderId, "Inner"), "Web01", CredentialsUsage.Personal, credId);
            Call(() => StoreManager.StoreProvider.AddNewExternalApplication(-2, new ExternalAppParams { DisplayName = "Putty" }));
            string file = Path.Combine(m_Dir, "backup.vrd");
            SQLStoreProvider store = (SQLStoreProvider)StoreManager.StoreProvider;
            int messages;
            // The backup asks for a password in a dialog, answered with pw.
            Assert.Equal(SPResult.Ok, WithDialogs(() => store.SQLDatabaseBackup(file), out messages, "pw"));

            Call(() => { StoreManager.StoreProvider.DeleteFolder(folderId); return 0; });
            AddFolder(0, "After the backup");
            // Restoring undoes the delete and the folder added after the backup.
            Assert.Equal(SPResult.Ok, WithDialogs(() => store.SQLDatabaseRestore(file), out messages, "pw"));

            NewStore("alice");
            Assert.DoesNotContain("After the backup", StoreManager.GetSubFoldersSorted(0, FolderTypes.ConnectionFolder).Select(f => f.Name));
            FolderParams backedUp = StoreManager.GetSubFoldersSorted(0, FolderTypes.ConnectionFolder).Single(f => f.Name == "Backed up");
            FolderParams inner = StoreManager.GetSubFoldersSorted(backedUp.Id, FolderTypes.ConnectionFolder).Single();
            ConnectionParams web = StoreManager.GetSubConnectionsSorted(inner.Id).Single();
            // Restored items get new ids.
            Assert.NotEqual(connId, web.Id);
            CredentialsParams creds = StoreManager.GetCredentialsFromHost(web);
            Assert.Equal("Admin", creds.Name);
            // The connection still finds its credentials after the restore, and the password
            // decrypts to the original.
            Assert.Equal("secret", vSecureIT2.GetClearTextPassword(creds.Password));
            Assert.Equal("Putty", StoreManager.GetSubExternalAppsSorted(-2).Single().DisplayName);
            Assert.Equal("Connections", Call(() => StoreManager.StoreProvider.GetFolder(0)).Name);
        }

        [Fact]
        public void AFailedRestoreIsRolledBackAndAnotherVersionRefused()
        {
            int folderId = AddFolder(0, "Before the restore");
            XmlDocument doc = new XmlDocument();
            // The same folder record is written twice, both with Id 5.
            string record = "<Record><Id type=\"int\">5</Id><ParentItemId type=\"int\">0</ParentItemId><Type type=\"string\">Folder</Type></Record>";
            doc.LoadXml("<vRDSQLBackup Version=\"7.6\"><Table Name=\"Table\">" + record + record + "</Table></vRDSQLBackup>");
            string file = Path.Combine(m_Dir, "broken.vrd");
            int messages;
            // Encrypting the backup asks for the password, answered through WithDialogs.
            WithDialogs(() => CryptoHelper.EncryptWithPassword(doc, file), out messages, "pw");
            SQLStoreProvider store = (SQLStoreProvider)StoreManager.StoreProvider;

            Assert.Equal(SPResult.Fail, WithDialogs(() => store.SQLDatabaseRestore(file), out messages, "pw"));
            // The failed restore shows one message box and leaves the earlier folder in place.
            Assert.Equal(1, messages);
            NewStore("alice");
            Assert.Equal("Before the restore", Call(() => StoreManager.StoreProvider.GetFolder(folderId)).Name);

            doc.DocumentElement.SetAttribute("Version", "7.0");
            WithDialogs(() => CryptoHelper.EncryptWithPassword(doc, file), out messages, "pw");
            // Version 7.0 is refused with Fail_WrongVersion.
            Assert.Equal(SPResult.Fail_WrongVersion, WithDialogs(() => store.SQLDatabaseRestore(file), out messages, "pw"));
        }
    }
}
