/*
 * Tests folder synchronisation against an XML store in a fresh temporary folder. Each test adds a
 * connection folder with sync settings and runs the sync for a CSV file, an LDIF directory or a
 * registered vSphere server. The sync runs either through FolderSyncHelper directly or through the
 * folder properties page, and the test then reads the resulting folders and connections back from
 * the store. The constructor points ConnectionParams and StoreManager at the same store, which
 * every helper here needs. Dialogs and message boxes that block the UI thread are answered from
 * Windows Forms timer ticks.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Threading;
using prileno.vCCAPI.Helper;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Helper;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vSIT2;
using Xunit;

namespace prileno.vRDCommonLib.Tests
{
    /// <summary>
    /// The synchronisation of a connection folder with a CSV file, the directory and a VMware
    /// server, the way the folder's sync page runs it.
    /// </summary>
    public class FolderSyncTests : IDisposable
    {
        /// <summary>
        /// A GUID suffix gives each test instance its own folder for the store and its input files.
        /// </summary>
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "vRDSyncTests" + Guid.NewGuid().ToString("N"));

        public FolderSyncTests()
        {
            Directory.CreateDirectory(m_Dir);
            RemoteDesktopModule.Load();
            ChangeLogAccessor.ChangeLog = new ChangeLogHelper();
            vSecureIT2.InitializeWithStandardPwd();
            // The store file lives inside the test folder, so Dispose removes it along with
            // everything else.
            XMLStoreProvider store = new XMLStoreProvider(Path.Combine(m_Dir, "store.xml"), false, true);
            ConnectionParams.Initialize(store);
            StoreManager.Initialize(store, "Connections", "Credentials", "Applications");
        }

        /// <summary>
        /// PRILENO_DIRECTORY is cleared here because the directory test sets it.
        /// </summary>
        public void Dispose()
        {
            Environment.SetEnvironmentVariable("PRILENO_DIRECTORY", null);
            Directory.Delete(m_Dir, true);
        }

        /// <summary>
        /// Opens the provider's connection around a single call and closes it in finally, so a call
        /// that throws leaves no connection open. The call's result is passed back.
        /// </summary>
        private static T Call<T>(Func<T> call)
        {
            StoreManager.StoreProvider.OpenConnection();
            try { return call(); }
            finally { StoreManager.StoreProvider.CloseConnection(); }
        }

        /// <summary>
        /// Creates a connection folder under parent 0, named after its sync type, with folder
        /// structure and item deletion turned on. It then reads the folder back by the new id, so
        /// the returned params carry that id.
        /// </summary>
        private static FolderParams AddSyncFolder(FolderSyncType type, string source, string field)
        {
            FolderParams folder = new FolderParams { Name = type.ToString(), FolderType = FolderTypes.ConnectionFolder };
            folder.SyncParams.Type = type;
            folder.SyncParams.Source = source;
            folder.SyncParams.Field = field;
            folder.SyncParams.FolderStructure = true;
            folder.SyncParams.DeleteOption = FolderSyncDeleteOptions.DeleteItems;
            int id = Call(() => StoreManager.StoreProvider.AddNewFolder(0, folder));
            return Call(() => StoreManager.StoreProvider.GetFolder(id));
        }

        /// <summary>
        /// Gives each connection in the folder as "name=server", in the store's sorted order, for
        /// easy comparison.
        /// </summary>
        private static string[] Connections(int folderId)
        {
            return StoreManager.GetSubConnectionsSorted(folderId).Select(c => c.GeneralParams.ConnectionName + "=" + c.GeneralParams.ServerName).ToArray();
        }

        /// <summary>
        /// Single throws unless exactly one subfolder has that name.
        /// </summary>
        private static FolderParams SubFolder(int folderId, string name)
        {
            return StoreManager.GetSubFoldersSorted(folderId, FolderTypes.ConnectionFolder).Single(f => f.Name == name);
        }

        [Fact]
        public void ACsvFileCreatesItsFoldersAndConnectionsAndReportsItsBadLines()
        {
            string file = Path.Combine(m_Dir, "servers.csv");
            File.WriteAllLines(file, new[]
            {
                "Web01;web01.example.org;;;RDP;3390;Web",
                "Db01;db01.example.org;00-1a-2b-3c-4d-5e;;SSH;;Data\\Sql",
                "\"Mail;01\";mail01.example.org;;;VNC;;",
                "Bad01;bad host;;;RDP;;",
                "Bad02;bad02.example.org;;;Gopher;;"
            });
            FolderParams folder = AddSyncFolder(FolderSyncType.CSV, file, FolderCSVSyncField.ConnectionName.ToString());
            // This connection is not in the file, so with DeleteItems the sync removes it from the
            // folder.
            Call(() => StoreManager.StoreProvider.AddNewConnection(folder.Id, new ConnectionParams { GeneralParams = { ConnectionName = "Gone" } }));

            // the two steps of the sync page, each on its background worker
            FolderSyncHelper helper = new FolderSyncHelper();
            // The page's background-worker handlers are called directly with a null sender, so
            // both steps run synchronously on the test thread.
            FolderSyncHelper.CSVImportParameter csv = new FolderSyncHelper.CSVImportParameter
            {
                StartFolderId = folder.Id, Culture = Thread.CurrentThread.CurrentUICulture, Filename = file, bgCSV = new BackgroundWorker(), SyncParams = folder.SyncParams
            };
            DoWorkEventArgs read = new DoWorkEventArgs(csv);
            helper.backgroundWorkerReadCsv_DoWork(null, read);
            Assert.True(csv.Succeeded);
            // ErrorLine names the bad lines by their one-based numbers in the file.
            Assert.Contains(" 4", csv.ErrorLine);
            Assert.Contains(" 5", csv.ErrorLine);
            csv.SourceParams = new ConnectionParams();
            // The create step gets whatever the read step left in its Result, as the page chains
            // them.
            helper.bgCreateFromCSV_DoWork(null, new DoWorkEventArgs(read.Result));
            Assert.True(csv.Succeeded);

            // Only the quoted row has no folder column, so it stays at the top with its semicolon
            // kept. "Gone" has been removed.
            Assert.Equal(new[] { "Mail;01=mail01.example.org" }, Connections(folder.Id));
            // A "Web" folder column yields a subfolder of that name, and the port column lands in
            // the RDP parameters.
            ConnectionParams web = StoreManager.GetSubConnectionsSorted(SubFolder(folder.Id, "Web").Id).Single();
            Assert.Equal("3390", web.RDPParams.Port);
            // "Data\Sql" becomes nested folders Data then Sql. The MAC "00-1a-2b-3c-4d-5e" is
            // stored without dashes and in upper case.
            ConnectionParams db = StoreManager.GetSubConnectionsSorted(SubFolder(SubFolder(folder.Id, "Data").Id, "Sql").Id).Single();
            Assert.Equal(ConnectionProtocol.SSH, db.GeneralParams.DefaultProtocol);
            Assert.Equal("001A2B3C4D5E", db.GeneralParams.MACAddress);
        }
    
        [Fact]
        public void ACsvRowWithAnEmptyFolderNameIsReportedAndNotImported()
        {
            string file = Path.Combine(m_Dir, "servers.csv");
            // In the file this reads Web\\Linux, so the folder path has an empty segment between
            // the two backslashes.
            File.WriteAllLines(file, new[] { "Web01;web01.example.org;;;RDP;;Web\\\\Linux" });
            // No SyncParams or worker is set here; this step only parses and reports.
            FolderSyncHelper.CSVImportParameter csv = new FolderSyncHelper.CSVImportParameter { Culture = Thread.CurrentThread.CurrentUICulture, Filename = file };

            new FolderSyncHelper().backgroundWorkerReadCsv_DoWork(null, new DoWorkEventArgs(csv));

            Assert.Contains(" 1", csv.ErrorLine);
            Assert.Empty(csv.ImportList);
        }

        [Fact]
        public void TheSyncPageKeepsTheStoredDirectoryField()
        {
            // The folder is stored with the directory field Name, which the page must not
            // overwrite when it loads.
            FolderParams folder = AddSyncFolder(FolderSyncType.ADSync, "OU=Servers,DC=corp,DC=example,DC=org", FolderADSyncField.Name.ToString());
            using (System.Windows.Forms.Form form = new System.Windows.Forms.Form())
            {
                prileno.vRDCommonLib.Controls.FolderPropertiesControl control = new prileno.vRDCommonLib.Controls.FolderPropertiesControl();
                form.Controls.Add(control);
                form.Show();
                control.CreateItem = false;
                // CreateItem is turned off before FolderParams is set, so the page loads the
                // folder as an existing one.
                control.FolderParams = folder;
                Assert.Equal(FolderADSyncField.Name.ToString(), control.FolderParams.SyncParams.Field);
            }
        }

        [Fact]
        public void TheDirectorySyncMirrorsTheComputersAndOrganizationalUnits()
        {
            // Writes OU Servers holding SRV01, OU Web under it holding WEB01, and an empty OU Lab.
            File.WriteAllText(Path.Combine(m_Dir, "corp.example.org.ldif"),
                "dn: OU=Servers,DC=corp,DC=example,DC=org\nobjectClass: organizationalUnit\nname: Servers\n\n" +
                "dn: CN=SRV01,OU=Servers,DC=corp,DC=example,DC=org\nobjectClass: computer\nobjectCategory: computer\nname: SRV01\ndNSHostName: srv01.corp.example.org\n" +
                "objectSid:: AQUAAAAAAAUVAAAAVwQAAK4IAAAFDQAATQQAAA==\n\n" +
                "dn: OU=Web,OU=Servers,DC=corp,DC=example,DC=org\nobjectClass: organizationalUnit\nname: Web\nobjectGUID:: AAAAAAAAAAAAAAAAAAAAAg==\n\n" +
                "dn: CN=WEB01,OU=Web,OU=Servers,DC=corp,DC=example,DC=org\nobjectClass: computer\nobjectCategory: computer\nname: WEB01\ndNSHostName: web01.corp.example.org\n" +
                "objectSid:: AQUAAAAAAAUVAAAAVwQAAK4IAAAFDQAATwQAAA==\n\n" +
                "dn: OU=Lab,OU=Servers,DC=corp,DC=example,DC=org\nobjectClass: organizationalUnit\nname: Lab\nobjectGUID:: AAAAAAAAAAAAAAAAAAAAAw==\n");
            // Points the directory lookup at the LDIF file just written; Dispose clears it.
            Environment.SetEnvironmentVariable("PRILENO_DIRECTORY", m_Dir);
            FolderParams folder = AddSyncFolder(FolderSyncType.ADSync, "OU=Servers,DC=corp,DC=example,DC=org", FolderADSyncField.objectSid.ToString());
            // These settings are set only on the object handed to SyncADFolder, not stored again.
            folder.SyncParams.NameMapping = FolderADSyncNameMapping.NameFQDN;
            folder.SyncParams.Excludes = "OU=Lab,OU=Servers,DC=corp,DC=example,DC=org";

            Assert.True(FolderSyncHelper.SyncADFolder(folder));

            // NameFQDN takes the connection name from name and the server from dNSHostName, for
            // example SRV01 and srv01.corp.example.org.
            Assert.Equal(new[] { "SRV01=srv01.corp.example.org" }, Connections(folder.Id));
            // Lab is excluded, so Web is the only subfolder created.
            Assert.Equal(new[] { "Web" }, StoreManager.GetSubFoldersSorted(folder.Id, FolderTypes.ConnectionFolder).Select(f => f.Name));
            Assert.Equal(new[] { "WEB01=web01.corp.example.org" }, Connections(SubFolder(folder.Id, "Web").Id));
        }

        [Fact]
        public void TheVMwareSyncMakesAFolderOfEachHostWithItsMachines()
        {
            // Eight hex characters of a GUID give each test its own server name, so its
            // registration does not clash with others.
            string server = "esx" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Vim25Api.StandIn.VSphereServers.Register(server, "root", "Pa55word");
            // A parent id of -1 puts the credential at the top; the password is stored through
            // vSecureIT2.
            int credId = Call(() => StoreManager.StoreProvider.AddNewCredential(-1, new CredentialsParams { Name = "esx", UserName = "root", PasswordPrompt = false, Password = vSecureIT2.SetClearTextPassword("Pa55word") }));
            FolderParams folder = AddSyncFolder(FolderSyncType.ESXSync, server, FolderVMSyncField.moID.ToString());

            Assert.True(FolderSyncHelper.SyncVMWareFolder(folder, Call(() => StoreManager.StoreProvider.GetCredentials(credId))));

            // Assert.Single both checks that exactly one host folder exists and returns it.
            FolderParams host = Assert.Single(StoreManager.GetSubFoldersSorted(folder.Id, FolderTypes.ConnectionFolder));
            Assert.Equal("esx01.contoso.local", host.Name);
            // The names are sorted so the comparison does not depend on store order.
            Assert.Equal(new[] { "db01", "web01" }, StoreManager.GetSubConnectionsSorted(host.Id).Select(c => c.GeneralParams.ConnectionName).OrderBy(n => n));
        }
    
        [Fact]
        public void AfterTheLoginPasswordChangesThePrivateAndSharedCredentialsStillServe()
        {
            string server = "esx" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Vim25Api.StandIn.VSphereServers.Register(server, "root", "Pa55word");
            // The private credential sits in its own credentials folder, and the shared one sits
            // at the top.
            int mine = Call(() => StoreManager.StoreProvider.AddNewFolder(-1, new FolderParams { Name = "Mine", FolderType = FolderTypes.CredFolder }));
            int own = Call(() => StoreManager.StoreProvider.AddNewCredential(mine, new CredentialsParams { Name = "own", UserName = "me", PasswordPrompt = false, Private = true, Password = vSecureIT2.SetClearTextPassword("private") }));
            int shared = Call(() => StoreManager.StoreProvider.AddNewCredential(-1, new CredentialsParams { Name = "esx", UserName = "root", PasswordPrompt = false, Private = false, Password = vSecureIT2.SetClearTextPassword("Pa55word") }));
            FolderParams folder = AddSyncFolder(FolderSyncType.ESXSync, server, FolderVMSyncField.moID.ToString());

            // the change of the logon password, its dialog answered as the user would; a message
            // box (a failed login of the sync) is closed
            GetXmlConfiguration.CustomizedSettingsFilePath = Path.Combine(m_Dir, "settings.xml");
            File.WriteAllText(GetXmlConfiguration.CustomizedSettingsFilePath, "<vCCSettings />");
            using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 })
            {
                timer.Tick += delegate
                {
                    // Each tick first closes any visible message box. ToList takes a copy, because
                    // closing forms changes OpenForms while it is being enumerated.
                    foreach (System.Windows.Forms.Form box in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                        box.Close();
                    System.Windows.Forms.Form dialog = System.Windows.Forms.Application.OpenForms.OfType<prileno.vCCCommonLib.Dialogs.DialogChangePwd>().FirstOrDefault(f => f.Visible);
                    if (dialog == null)
                        return;
                    // Every text box of the dialog gets the same text, which fills each password
                    // field it shows.
                    foreach (System.Windows.Forms.TextBox box in dialog.Controls.OfType<System.Windows.Forms.TextBox>())
                        box.Text = "new password";
                    ((System.Windows.Forms.Button)dialog.AcceptButton).PerformClick();
                };
                timer.Start();
                // This blocks until the dialog is accepted. The timer keeps running, so message
                // boxes raised later are also closed.
                try { prileno.vCCCommonLib.User.UserLogin.ChangePasswordLocal(null, string.Empty); }
                finally { GetXmlConfiguration.CustomizedSettingsFilePath = string.Empty; }

                // The private credential must still decrypt to its old clear text after the
                // change.
                Assert.Equal("private", vSecureIT2.GetClearTextPassword(Call(() => StoreManager.StoreProvider.GetCredentials(own)).Password));
                // The shared credential must still log the sync in to the server.
                Assert.True(FolderSyncHelper.SyncVMWareFolder(folder, Call(() => StoreManager.StoreProvider.GetCredentials(shared))));
            }
        }

        [Fact]
        public void AFreeLicenceRunsNoSync()
        {
            string file = Path.Combine(m_Dir, "servers.csv");
            File.WriteAllLines(file, new[] { "Web01;web01.example.org;;;RDP;;" });
            FolderParams folder = AddSyncFolder(FolderSyncType.CSV, file, FolderCSVSyncField.ConnectionName.ToString());
            // The licence is lowered only after the folder exists, so only running the sync is
            // affected.
            RemoteDesktopModule.SetLicense(prileno.CommonLib.License.ProductType.Freeware);

            int messages = 0;
            using (System.Windows.Forms.Form form = new System.Windows.Forms.Form())
            using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 })
            {
                prileno.vRDCommonLib.Controls.FolderPropertiesControl control = new prileno.vRDCommonLib.Controls.FolderPropertiesControl();
                form.Controls.Add(control);
                form.Show();
                control.CreateItem = false;
                control.FolderParams = folder;
                System.Windows.Forms.TabControl tabs = control.Controls.OfType<System.Windows.Forms.TabControl>().Single();
                // The second tab holds the sync page with its sync-now button.
                tabs.SelectedIndex = 1;
                timer.Tick += delegate
                {
                    // Each tick closes the most recently opened visible message box and counts it.
                    System.Windows.Forms.Form box = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().LastOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                    if (box == null)
                        return;
                    messages++;
                    box.Close();
                };
                timer.Start();
                ((System.Windows.Forms.Button)control.Controls.Find("buttonXSynchNow", true).Single()).PerformClick();
            }

            // Exactly one message appears, and no connection is created in the folder.
            Assert.Equal(1, messages);
            Assert.Empty(StoreManager.GetSubConnectionsSorted(folder.Id));
        }
    }
}
