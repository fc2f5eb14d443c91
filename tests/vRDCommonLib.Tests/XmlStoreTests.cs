/*
 * Exercises the XML store in file mode through StoreManager and its provider. Items are added,
 * then a new provider is created over the same file, so later reads go through a fresh instance.
 * Tests cover changes, deletes, sorting, credential inheritance, export and import, re-encryption
 * under a new protection password, and history trimming. NewStore repoints the static StoreManager
 * and ConnectionParams at each new provider, and Call keeps the provider connection open only for
 * a single call. WithPasswords answers the password dialogs that export and import open.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vSIT2;
using Xunit;

namespace prileno.vRDCommonLib.Tests
{
    /// <summary>
    /// The jobs of the store on the file mode store, through StoreManager as the module uses it.
    /// </summary>
    public class XmlStoreTests : IDisposable
    {
        /// <summary>
        /// A new directory for each test instance, deleted with its contents in Dispose.
        /// </summary>
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "vRDStoreTests" + Guid.NewGuid().ToString("N"));

        public XmlStoreTests()
        {
            Directory.CreateDirectory(m_Dir);
            vSecureIT2.InitializeWithStandardPwd();
            NewStore("store.xml");
        }

        public void Dispose()
        {
            Directory.Delete(m_Dir, true);
        }

        private string FilePath(string name)
        {
            return Path.Combine(m_Dir, name);
        }

        /// <summary>
        /// Starts the store the way the module does in file mode.
        /// </summary>
        private XMLStoreProvider NewStore(string file)
        {
            // Each call creates a new provider and repoints both static owners at it. Reusing a
            // file name rereads what was written, and a new name starts a separate store.
            XMLStoreProvider store = new XMLStoreProvider(FilePath(file), false, true);
            ConnectionParams.Initialize(store);
            StoreManager.Initialize(store, "Connections", "Credentials", "Applications");
            return store;
        }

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

        /// <summary>
        /// By default the connection inherits its credentials and names credential id 0. The server
        /// name is the lower-cased name plus a domain, so Web01 gives web01.example.org.
        /// </summary>
        private static int AddConnection(int parentId, string name, CredentialsUsage usage = CredentialsUsage.Inherit, int credId = 0)
        {
            ConnectionParams c = new ConnectionParams();
            c.GeneralParams.ConnectionName = name;
            c.GeneralParams.ServerName = name.ToLower() + ".example.org";
            c.CredentialsParams.CredentialsUsage = usage;
            c.CredentialsParams.CredentialsId = credId;
            return Call(() => StoreManager.StoreProvider.AddNewConnection(parentId, c));
        }

        private static int AddCredentials(int parentId, string name, string password, bool isPrivate = false)
        {
            // The user name is the lower-cased name, and the password is kept in the protected
            // form.
            CredentialsParams c = new CredentialsParams { Name = name, UserName = name.ToLower(), PasswordPrompt = false, Private = isPrivate,
                                                          Password = vSecureIT2.SetClearTextPassword(password) };
            return Call(() => StoreManager.StoreProvider.AddNewCredential(parentId, c));
        }

        /// <summary>
        /// Answers each password dialog the call opens with the next of the passwords.
        /// </summary>
        private static T WithPasswords<T>(Func<T> call, params string[] passwords)
        {
            int answered = 0;
            // A Windows Forms timer ticks on this thread only while messages are pumped. That
            // happens inside the modal password dialog the call opens, so ticks find a dialog only
            // while one is showing.
            using (Timer timer = new Timer { Interval = 50 })
            {
                timer.Tick += delegate
                {
                    // The last visible open form with that type name is the most recently opened
                    // dialog.
                    Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.GetType().Name == "PasswordDialog" && f.Visible);
                    if (dialog == null)
                        return;
                    // Every text box placed directly on the dialog gets the same text. The n-th
                    // dialog gets passwords[n], and a dialog beyond the array makes the tick throw
                    // IndexOutOfRangeException.
                    foreach (TextBox box in dialog.Controls.OfType<TextBox>())
                        box.Text = passwords[answered];
                    answered++;
                    ((Button)dialog.AcceptButton).PerformClick();
                };
                timer.Start();
                return call();
            }
        }

        /// <summary>
        /// Sets the loaded preference under each name of the key.
        /// </summary>
        private static void SetPreference(PreferencesTypes key, string value)
        {
            // Every enum member whose value equals the key is matched, so each name sharing that
            // value is updated.
            foreach (System.Reflection.FieldInfo name in typeof(PreferencesTypes).GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
            {
                if (name.GetValue(null).Equals(key))
                    GetPreferences.UpdateConfigValue(name.Name, value);
            }
        }

        [Fact]
        public void ConnectionsAreCreatedReadChangedAndDeletedInTheFile()
        {
            int folderId = AddFolder(0, "Servers");
            int id = AddConnection(folderId, "Web01");

            // Rereading through a new provider shows that the connection and its parent folder id
            // were written.
            NewStore("store.xml");
            ConnectionParams read = Call(() => StoreManager.StoreProvider.GetConnection(id));
            Assert.Equal("web01.example.org", read.GeneralParams.ServerName);
            Assert.Equal(folderId, read.ParentId);

            read.GeneralParams.ServerName = "web02.example.org";
            read.RDPParams.Port = "3390";
            Call(() => { StoreManager.StoreProvider.SetConnection(id, read); return 0; });
            NewStore("store.xml");
            // Single also proves the folder holds exactly one connection after the change.
            ConnectionParams changed = StoreManager.GetSubConnectionsSorted(folderId).Single();
            Assert.Equal("web02.example.org", changed.GeneralParams.ServerName);
            Assert.Equal("3390", changed.RDPParams.Port);

            Call(() => { StoreManager.StoreProvider.DeleteConnection(id); return 0; });
            NewStore("store.xml");
            Assert.Empty(StoreManager.GetSubConnectionsSorted(folderId));
        }

        [Fact]
        public void CredentialsKeepTheirPasswordsInTheFile()
        {
            int shared = AddCredentials(-1, "Admin", "secret");
            int own = AddCredentials(-1, "Mine", "private", true);

            NewStore("store.xml");
            List<CredentialsParams> creds = StoreManager.GetSubCredentialsSorted(-1);
            // Names come back in name order. The private credential decrypts as well as the shared
            // one.
            Assert.Equal(new[] { "Admin", "Mine" }, creds.Select(c => c.Name));
            Assert.Equal("secret", vSecureIT2.GetClearTextPassword(creds[0].Password));
            Assert.Equal("private", vSecureIT2.GetClearTextPassword(creds[1].Password));
            // The file text must not contain the shared password in clear text.
            Assert.DoesNotContain("secret", File.ReadAllText(FilePath("store.xml")));

            creds[0].Domain = "CORP";
            // The update and the delete share one open connection. After the reread only Admin is
            // left, with its new domain.
            Call(() => { StoreManager.StoreProvider.SetCredentials(shared, creds[0]); StoreManager.StoreProvider.DeleteCredentials(own); return 0; });
            NewStore("store.xml");
            Assert.Equal("CORP", StoreManager.GetSubCredentialsSorted(-1).Single().Domain);
        }

        [Fact]
        public void FoldersSortByNameOrOrderAndDeleteWithTheirContent()
        {
            int b = AddFolder(0, "B");
            int a = AddFolder(0, "A");
            int sub = AddFolder(b, "Sub");
            AddConnection(sub, "Inner");
            // The default listing sorts by name, so A comes first although B was added first.
            Assert.Equal(new[] { "A", "B" }, StoreManager.GetSubFoldersSorted(0, FolderTypes.ConnectionFolder).Select(f => f.Name));

            // Turning off name sorting for the top level lists the folders in the order they were
            // added: B, then A.
            Call(() => { StoreManager.StoreProvider.SetIndexTableSort(0, false); return 0; });
            Assert.Equal(new[] { "B", "A" }, StoreManager.GetSubFoldersSorted(0, FolderTypes.ConnectionFolder).Select(f => f.Name));

            // Deleting B also removes its subfolder and the connection inside it. After the reread
            // only A remains, Sub is not found and no connection is counted.
            Call(() => { StoreManager.StoreProvider.DeleteFolder(b); return 0; });
            NewStore("store.xml");
            Assert.Equal(new[] { a }, StoreManager.GetSubFoldersSorted(0, FolderTypes.ConnectionFolder).Select(f => f.Id));
            Assert.Null(Call(() => StoreManager.StoreProvider.GetFolder(sub)));
            Assert.Equal(0, Call(() => StoreManager.StoreProvider.GetNumberOfObjects("Connection")));
        }

        [Fact]
        public void ExternalApplicationsAreCreatedChangedAndDeleted()
        {
            int folderId = AddFolder(-2, "Tools", FolderTypes.AppFolder);
            int id = Call(() => StoreManager.StoreProvider.AddNewExternalApplication(folderId, new ExternalAppParams { DisplayName = "Putty", FileName = "putty.exe" }));

            NewStore("store.xml");
            ExternalAppParams app = StoreManager.GetSubExternalAppsSorted(folderId).Single();
            app.Arguments = "-ssh %SERVER%";
            Call(() => { StoreManager.StoreProvider.SetExternalApplication(id, app); return 0; });
            Assert.Equal("-ssh %SERVER%", Call(() => StoreManager.StoreProvider.GetExternalApplication(id)).Arguments);

            Call(() => { StoreManager.StoreProvider.DeleteExternalApplication(id); return 0; });
            // Checked without a reread: the deleted application is already gone from the listing.
            Assert.Empty(StoreManager.GetSubExternalAppsSorted(folderId));
        }

        [Fact]
        public void CredentialsAreInheritedFromTheFolders()
        {
            int rootCred = AddCredentials(-1, "Root", "r");
            int folderCred = AddCredentials(-1, "Folder", "f");
            int ownCred = AddCredentials(-1, "Own", "o");
            // The root folder 0 gets a credential that inheriting folders and connections resolve
            // to.
            FolderParams root = Call(() => StoreManager.StoreProvider.GetFolder(0));
            root.CredentialsId = rootCred;
            Call(() => { StoreManager.StoreProvider.SetFolder(0, root); return 0; });
            int inheriting = AddFolder(0, "Inheriting");
            int personal = Call(() => StoreManager.StoreProvider.AddNewFolder(inheriting, new FolderParams { Name = "Personal", CredentialsUsage = CredentialsUsage.Personal, CredentialsId = folderCred }));

            // A, in a folder that inherits, gets the root credential. B inherits from the personal
            // folder and gets its credential. C's own personal credential wins over the folder's.
            Assert.Equal("Root", StoreManager.GetCredentialsFromHost(AddConnection(inheriting, "A"), true).Name);
            Assert.Equal("Folder", StoreManager.GetCredentialsFromHost(Call(() => StoreManager.StoreProvider.GetConnection(AddConnection(personal, "B")))).Name);
            Assert.Equal("Own", StoreManager.GetCredentialsFromHost(AddConnection(personal, "C", CredentialsUsage.Personal, ownCred), true).Name);
            // The personal folder itself resolves to its own credential.
            Assert.Equal("Folder", StoreManager.GetCredentialsFromHost(Call(() => StoreManager.StoreProvider.GetFolder(personal))).Name);
            // Personal usage with credential id 0 gives null rather than falling back to the
            // folder.
            Assert.Null(StoreManager.GetCredentialsFromHost(AddConnection(personal, "D", CredentialsUsage.Personal, 0), true));
        }

        [Fact]
        public void ASubtreeIsExportedAndImportedWithRenamedClashes()
        {
            int folderId = AddFolder(0, "Servers");
            int subId = AddFolder(folderId, "Linux");
            AddConnection(folderId, "Web01");
            AddConnection(subId, "Db01");
            string file = FilePath("export.xml");

            // The export asks for a password once; the import must be given the same one.
            Assert.Equal(SPResult.Ok, WithPasswords(() => StoreManager.Export(folderId, ObjectTypes.ConnectionFolder, file), "pw"));
            int target = AddFolder(0, "Target");
            // A Web01 already in the target makes the imported Web01 clash, so it is renamed Web01
            // (1). OrderBy makes the check independent of the store's sort.
            AddConnection(target, "Web01");
            Assert.Equal(SPResult.Ok, WithPasswords(() => StoreManager.Import(target, ObjectTypes.ConnectionFolder, file, false, false), "pw"));

            Assert.Equal(new[] { "Web01", "Web01 (1)" }, StoreManager.GetSubConnectionsSorted(target).Select(c => c.GeneralParams.ConnectionName).OrderBy(n => n));
            FolderParams linux = StoreManager.GetSubFoldersSorted(target, FolderTypes.ConnectionFolder).Single();
            Assert.Equal("Linux", linux.Name);
            Assert.Equal("Db01", StoreManager.GetSubConnectionsSorted(linux.Id).Single().GeneralParams.ConnectionName);

            // An import with a different password is refused with its own result code and not with
            // a general failure.
            Assert.Equal(SPResult.SPResult_ImportPassword, WithPasswords(() => StoreManager.Import(target, ObjectTypes.ConnectionFolder, file, false, false), "wrong"));
        }

        [Fact]
        public void TheWholeStoreIsExportedAndImportedInPlaceOfTheOld()
        {
            int credId = AddCredentials(-1, "Admin", "secret");
            int folderId = AddFolder(0, "Servers");
            AddConnection(folderId, "Web01", CredentialsUsage.Personal, credId);
            Call(() => StoreManager.StoreProvider.AddNewExternalApplication(-2, new ExternalAppParams { DisplayName = "Putty" }));
            string file = FilePath("backup.xml");
            // Parent -100 with UnknownObject exports the whole store, credentials and applications
            // included.
            Assert.Equal(SPResult.Ok, WithPasswords(() => StoreManager.Export(-100, ObjectTypes.UnknownObject, file), "pw"));

            // A second store file with its own connection stands for the store about to be
            // replaced.
            NewStore("other.xml");
            AddConnection(0, "Old");
            // With the first flag true the import replaces the store. Old is gone, and the
            // imported connection still resolves to its credential with the password intact.
            Assert.Equal(SPResult.Ok, WithPasswords(() => StoreManager.Import(-100, ObjectTypes.UnknownObject, file, true, false), "pw"));

            Assert.Empty(StoreManager.GetSubConnectionsSorted(0));
            FolderParams servers = StoreManager.GetSubFoldersSorted(0, FolderTypes.ConnectionFolder).Single();
            ConnectionParams web = StoreManager.GetSubConnectionsSorted(servers.Id).Single();
            CredentialsParams creds = StoreManager.GetCredentialsFromHost(web);
            Assert.Equal("Admin", creds.Name);
            Assert.Equal("secret", vSecureIT2.GetClearTextPassword(creds.Password));
            Assert.Equal("Putty", StoreManager.GetSubExternalAppsSorted(-2).Single().DisplayName);
        }

        [Fact]
        public void AFileOfAnotherVersionIsNotImported()
        {
            string file = FilePath("old.xml");
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml("<vRDStore Version=\"7.0\" NextId=\"1\" />");
            // Writes an encrypted file whose version attribute the import does not accept. With
            // the right password, the import reports Fail_WrongVersion and not a password error.
            WithPasswords(() => prileno.vRDCommonLib.Helper.CryptoHelper.EncryptWithPassword(doc, file), "pw");

            Assert.Equal(SPResult.Fail_WrongVersion, WithPasswords(() => StoreManager.Import(0, ObjectTypes.ConnectionFolder, file, false, false), "pw"));
        }

        [Fact]
        public void ChangingThePasswordProtectionReEncryptsThePrivateCredentials()
        {
            int folderId = AddFolder(-1, "Mine", FolderTypes.CredFolder);
            int own = AddCredentials(folderId, "Own", "private", true);
            AddCredentials(-1, "Shared", "shared");

            // what the module does when the protection changes
            StoreManager.StoreProvider.OpenConnection();
            // With the flag set, listing from -2 returns every credential: the private one in its
            // subfolder and the shared one, two in all. The flag is cleared again before the
            // connection closes.
            StoreManager.StoreProvider.GetAllCredentialsForPwdChange = true;
            List<CredentialsParams> all = StoreManager.StoreProvider.GetSubCredentials(-2);
            StoreManager.StoreProvider.GetAllCredentialsForPwdChange = false;
            StoreManager.StoreProvider.CloseConnection();
            Assert.Equal(2, all.Count);
            // Private passwords are decrypted under the old protection before InitializeWithPwd
            // switches it. Afterwards they would be read with the new key.
            Dictionary<int, string> clear = all.Where(c => c.Private).ToDictionary(c => c.Id, c => vSecureIT2.GetClearTextPassword(c.Password));
            vSecureIT2.InitializeWithPwd("new protection");
            foreach (CredentialsParams c in all.Where(c => c.Private))
                c.Password = vSecureIT2.SetClearTextPassword(clear[c.Id]);
            // All credentials are written back in one call. The reread shows the private one
            // decrypts under the new protection.
            Call(() => { StoreManager.StoreProvider.SetAllCredentials(all); return 0; });

            NewStore("store.xml");
            Assert.Equal("private", vSecureIT2.GetClearTextPassword(Call(() => StoreManager.StoreProvider.GetCredentials(own)).Password));
        }

        [Fact]
        public void TheHistoryIsCutToTheConfiguredSize()
        {
            // Five history entries, C1 one day old through C5 five days old. The store's own
            // version constant lets the file load.
            File.WriteAllText(FilePath("history.xml"), "<vRDStore Version=\"" + XMLStoreProvider.StoreVersion + "\" NextId=\"1\">" +
                string.Concat(Enumerable.Range(1, 5).Select(i => "<History><Id>" + i + "</Id><ConnectionName>C" + i + "</ConnectionName><ConnectionDate>" +
                                                                System.Xml.XmlConvert.ToString(DateTime.Now.AddDays(-i), System.Xml.XmlDateTimeSerializationMode.RoundtripKind) +
                                                                "</ConnectionDate></History>")) + "</vRDStore>");
            NewStore("history.xml");
            // With at most two entries and at most four days, only the two newest entries, C1 and
            // C2, may remain.
            SetPreference(PreferencesTypes.ConnHistorySize_MaxCount, "2");
            SetPreference(PreferencesTypes.ConnHistorySize_MaxAge, "4");

            StoreManager.AdjustConnectionHistorySize();

            string file = File.ReadAllText(FilePath("history.xml"));
            // The file text itself is checked. The trailing < in the search keeps C1 from matching
            // a longer name such as C10.
            Assert.Equal(new[] { true, true, false, false, false }, Enumerable.Range(1, 5).Select(i => file.Contains("<ConnectionName>C" + i + "<")));
        }
    }
}
