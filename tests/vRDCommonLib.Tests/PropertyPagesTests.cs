/*
 * Drives the connection, credentials, folder and application property controls the way a user
 * would. Each test stores items through the file-mode store and loads them into a control hosted
 * on a shown form. It changes values by setting text or check state and then raising the
 * lost-focus event, reads the edited parameters back from the control, saves them and rereads them
 * from the store. Private pages and boxes are reached by field name through Field, and every store
 * access goes through Call so the provider connection is open only around it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vSIT2;
using Xunit;

namespace prileno.vRDCommonLib.Tests
{
    /// <summary>
    /// The property pages in their containers, as the module's dialogs host them: an item is
    /// shown, edited and saved to the file mode store.
    /// </summary>
    public class PropertyPagesTests : IDisposable
    {
        /// <summary>
        /// A new directory name for each instance. xUnit builds a new instance for every test, so
        /// each test gets its own store file, and Dispose deletes the directory with its contents.
        /// </summary>
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "vRDPagesTests" + Guid.NewGuid().ToString("N"));

        public PropertyPagesTests()
        {
            Directory.CreateDirectory(m_Dir);
            // Loads the modules and the standard password protection, then hands one XML store to
            // both static owners, so ConnectionParams and StoreManager use the same file.
            RemoteDesktopModule.Load();
            vSecureIT2.InitializeWithStandardPwd();
            XMLStoreProvider store = new XMLStoreProvider(Path.Combine(m_Dir, "store.xml"), false, true);
            ConnectionParams.Initialize(store);
            StoreManager.Initialize(store, "Connections", "Credentials", "Applications");
        }

        public void Dispose()
        {
            Directory.Delete(m_Dir, true);
        }

        /// <summary>
        /// Reads a field by name, public or private, starting at the object's own type and walking
        /// up through base types until one declares it, so fields declared on a base class are
        /// found too. If no type in the chain declares the name, the loop passes System.Object and
        /// GetField on a null type throws NullReferenceException.
        /// </summary>
        private static T Field<T>(object owner, string name)
        {
            Type type = owner.GetType();
            while (type.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public) == null)
                type = type.BaseType;
            return (T)type.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).GetValue(owner);
        }

        /// <summary>
        /// Opens the provider connection for exactly one store call and closes it in finally, so it
        /// is closed even when the call throws. Calls without a result are written as lambdas
        /// returning 0 to fit the Func.
        /// </summary>
        private static T Call<T>(Func<T> call)
        {
            StoreManager.StoreProvider.OpenConnection();
            try { return call(); }
            finally { StoreManager.StoreProvider.CloseConnection(); }
        }

        /// <summary>
        /// Types into a control and leaves it, as the user does.
        /// </summary>
        private static void Enter(Control control, Action edit)
        {
            edit();
            // OnLostFocus is protected, so it is invoked through reflection. It raises LostFocus
            // without real keyboard focus moving, so handlers bound to leaving the control run as
            // they would when the user tabs away.
            typeof(Control).GetMethod("OnLostFocus", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { EventArgs.Empty });
        }

        [Fact]
        public void TheConnectionPagesShowAndSaveEverySection()
        {
            // Each protocol gets a distinct port, so a page showing the port of the wrong section
            // would fail the checks below.
            ConnectionParams stored = new ConnectionParams();
            stored.GeneralParams.ConnectionName = "Web01";
            stored.GeneralParams.ServerName = "web01.example.org";
            stored.GeneralParams.Description = "front end";
            stored.RDPParams.Port = "3390";
            stored.SSHParams.Port = "2222";
            stored.TelnetParams.Port = "2323";
            stored.ICAParams.Port = "1495";
            // Connections here are added under parent 0, the top level. The returned id is used
            // for every later read and write.
            int id = Call(() => StoreManager.StoreProvider.AddNewConnection(0, stored));

            using (Form form = new Form())
            {
                ConnectionPropertiesControl control = new ConnectionPropertiesControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                // Showing the form creates the window handles of the control and its pages before
                // any parameters are loaded into them.
                form.Show();
                control.Modify = true;
                control.ConnectionParams = Call(() => StoreManager.StoreProvider.GetConnection(id));
                control.ReadOnly = false;

                // The navigation tree is a private field. Selecting its nodes switches the shown
                // page as a click would.
                DevComponents.AdvTree.AdvTree tree = Field<DevComponents.AdvTree.AdvTree>(control, "treeNav");
                // Flattens the top-level nodes and their direct children, in tree order; deeper
                // nodes are not visited. ToList takes the list before any selection changes the
                // tree.
                foreach (DevComponents.AdvTree.Node node in tree.Nodes.Cast<DevComponents.AdvTree.Node>().SelectMany(n => new[] { n }.Concat(n.Nodes.Cast<DevComponents.AdvTree.Node>())).ToList())
                {
                    // Hidden nodes are skipped, so pages the control hides for this connection do
                    // not need to produce content.
                    if (!node.Visible) continue;
                    tree.SelectedNode = node;
                    Assert.NotNull(control.ActiveContent);
                }

                // Each loaded value must appear on the page of its own section, for example RDP
                // 3390 and ICA 1495, not swapped.
                Assert.Equal("web01.example.org", Field<TextBox>(Field<object>(control, "m_pageGeneralConnection"), "txtComputerName").Text);
                Assert.Equal("front end", Field<TextBox>(Field<object>(control, "m_pageGeneralOrganization"), "txtDescription").Text);
                Assert.Equal("3390", Field<TextBox>(Field<object>(control, "m_pageRdpConnection"), "txtPort").Text);
                Assert.Equal("1495", Field<TextBox>(Field<object>(control, "m_pageIcaConnection"), "txtPort").Text);
                Assert.Equal("2323", Field<TextBox>(Field<object>(control, "m_pageTelnetConnection"), "txtPort").Text);
                // The SSH page's port box is found by control name at any depth under the page.
                // Single throws if there is none or more than one. The same box is edited further
                // down.
                Control sshPort = Field<Control>(control, "m_pageSshConnection").Controls.Find("textBoxPort", true).Single();
                Assert.Equal("2222", sshPort.Text);

                // One field of each section is changed. Two check boxes are toggled, so their
                // saved value differs from the loaded one whatever that was.
                TextBox server = Field<TextBox>(Field<object>(control, "m_pageGeneralConnection"), "txtComputerName");
                Enter(server, () => server.Text = "web02.example.org");
                TextBox description = Field<TextBox>(Field<object>(control, "m_pageGeneralOrganization"), "txtDescription");
                Enter(description, () => description.Text = "back end");
                TextBox rdpPort = Field<TextBox>(Field<object>(control, "m_pageRdpConnection"), "txtPort");
                Enter(rdpPort, () => rdpPort.Text = "3391");
                TextBox telnetPort = Field<TextBox>(Field<object>(control, "m_pageTelnetConnection"), "txtPort");
                Enter(telnetPort, () => telnetPort.Text = "2424");
                CheckBox compression = Field<CheckBox>(Field<object>(control, "m_pageIcaExperience"), "m_cbCompression");
                Enter(compression, () => compression.Checked = !compression.Checked);
                Enter(sshPort, () => sshPort.Text = "2200");
                CheckBox copyRect = Field<CheckBox>(Field<object>(control, "m_pageVncConnection"), "chkCopyRect");
                Enter(copyRect, () => copyRect.Checked = !copyRect.Checked);

                // Reading ConnectionParams after the edits returns the parameters as the pages now
                // hold them; this is the object written to the store.
                ConnectionParams edited = control.ConnectionParams;
                Call(() => { StoreManager.StoreProvider.SetConnection(id, edited); return 0; });
            }

            // Read after the form is disposed, so the checks see only what SetConnection stored.
            ConnectionParams saved = Call(() => StoreManager.StoreProvider.GetConnection(id));
            Assert.Equal("web02.example.org", saved.GeneralParams.ServerName);
            Assert.Equal("back end", saved.GeneralParams.Description);
            Assert.Equal("3391", saved.RDPParams.Port);
            Assert.Equal("2424", saved.TelnetParams.Port);
            Assert.Equal("2200", saved.SSHParams.Port);
            // CopyRect and Compression were toggled, so inequality with the original shows the
            // change was saved without depending on the default value.
            Assert.NotEqual(stored.VNCParams.CopyRect, saved.VNCParams.CopyRect);
            // The test never sets the session name, yet it must come back as this value after
            // passing through the pages.
            Assert.Equal("Default Settings", saved.SSHParams.PuTTYSession);
            Assert.NotEqual(stored.ICAParams.Compression, saved.ICAParams.Compression);
        }
    
        [Fact]
        public void MultiEditChangesOnlyTheCheckedSettingsOfEachConnection()
        {
            // A and B differ only in name, server and RDP port (3390 and 3391). The RDP port is
            // edited below but not ticked, so each connection must keep its own port.
            int[] ids = new[] { "A", "B" }.Select(name =>
            {
                ConnectionParams c = new ConnectionParams();
                c.GeneralParams.ConnectionName = name;
                c.GeneralParams.ServerName = name.ToLower() + ".example.org";
                c.RDPParams.Port = name == "A" ? "3390" : "3391";
                return Call(() => StoreManager.StoreProvider.AddNewConnection(0, c));
            }).ToArray();

            List<string> properties;
            ConnectionParams edited;
            using (Form form = new Form())
            {
                ConnectionPropertiesControl control = new ConnectionPropertiesControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                form.Show();
                // In multi-edit mode the control starts from empty parameters. Only settings whose
                // multi-edit box is ticked are later copied onto each connection.
                control.MultiEdit = true;
                control.ConnectionParams = new ConnectionParams();

                object organization = Field<object>(control, "m_pageGeneralOrganization");
                TextBox description = Field<TextBox>(organization, "txtDescription");
                Enter(description, () => description.Text = "rack 4");
                object icaExperience = Field<object>(control, "m_pageIcaExperience");
                CheckBox compression = Field<CheckBox>(icaExperience, "m_cbCompression");
                Enter(compression, () => compression.Checked = !compression.Checked);
                TextBox rdpPort = Field<TextBox>(Field<object>(control, "m_pageRdpConnection"), "txtPort");
                Enter(rdpPort, () => rdpPort.Text = "4000");
                Control ssh = Field<Control>(control, "m_pageSshConnection");
                Control sshPort = ssh.Controls.Find("textBoxPort", true).Single();
                Enter(sshPort, () => sshPort.Text = "2200");
                // Maps each page to the tag suffix of its multi-edit check box. The RDP port has
                // no entry, so its edit of 4000 stays out of the property list.
                Dictionary<Control, string> checkedSettings = new Dictionary<Control, string> { { (Control)organization, "Description" }, { (Control)icaExperience, "ICACompression" }, { ssh, "SSHPort" } };
                foreach (KeyValuePair<Control, string> setting in checkedSettings)
                    Assert.Single(Descendants(setting.Key).OfType<CheckBox>().Where(b => b.Visible && (string)b.Tag == "MultiEdit:" + setting.Value)).Checked = true;
                // Only the three ticked names come back, in the order asserted below.
                properties = control.GetMultiEditProperties();
                edited = control.ConnectionParams;
            }

            Assert.Equal(new[] { "Description", "ICACompression", "SSHPort" }, properties);
            foreach (int id in ids)
            {
                ConnectionParams c = Call(() => StoreManager.StoreProvider.GetConnection(id));
                // Each stored connection is read, receives only the listed properties from the
                // edited parameters, and is written back. For example, A gets description rack 4
                // and SSH port 2200 but keeps RDP port 3390.
                StoreManager.SetMultiEditConnectionParams(c, edited, properties);
                Call(() => { StoreManager.StoreProvider.SetConnection(id, c); return 0; });
            }
            // The sorted listing puts A before B, which the port order 3390, 3391 relies on.
            List<ConnectionParams> saved = StoreManager.GetSubConnectionsSorted(0);
            Assert.All(saved, c => Assert.Equal("rack 4", c.GeneralParams.Description));
            Assert.All(saved, c => Assert.Equal(edited.ICAParams.Compression, c.ICAParams.Compression));
            Assert.All(saved, c => Assert.Equal("2200", c.SSHParams.Port));
            Assert.Equal(new[] { "3390", "3391" }, saved.Select(c => c.RDPParams.Port));
        }

        [Fact]
        public void AutoFillAddsTheLoadedServerNameOnceAfterTheConnectionName()
        {
            using (Form form = new Form())
            {
                ConnectionPropertiesControl control = new ConnectionPropertiesControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                form.Show();
                // With auto-fill on, the server name follows the connection name, and the loaded
                // server name .lan stays as its suffix.
                control.AutoFillServerName = true;
                control.ConnectionParams = new ConnectionParams { GeneralParams = { ServerName = ".lan" } };

                object general = Field<object>(control, "m_pageGeneralConnection");
                TextBox name = Field<TextBox>(general, "txtName");
                Enter(name, () => name.Text = "srv");
                // The second change is made without leaving the box. The expected srv1.lan shows
                // that the suffix follows the current name once, giving neither srv.lan nor
                // srv1.lan.lan.
                name.Text = "srv1";
                Assert.Equal("srv1.lan", Field<TextBox>(general, "txtComputerName").Text);
            }
        }

        [Fact]
        public void TheNextConnectionKeepsItsFullScreenPlaceAndAClearedProxyPortKeepsTheStoredOne()
        {
            // The two parameter sets differ in place and proxy settings, so values left over from
            // the first connection would show in the second.
            ConnectionParams tab = new ConnectionParams { GeneralParams = { ConnectionPlace = ConnectionPlace.TabView } };
            ConnectionParams full = new ConnectionParams { GeneralParams = { ConnectionPlace = ConnectionPlace.FullScreen, AutoSize = true }, VNCParams = { ProxyType = VNCProxyType.HTTP, ProxyPort = 8080 } };
            ConnectionParams edited;
            using (Form form = new Form())
            {
                ConnectionPropertiesControl control = new ConnectionPropertiesControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                form.Show();
                control.Modify = true;
                // the dialog's Next shows one connection after the other in the same pages
                control.ConnectionParams = tab;
                control.ConnectionParams = full;
                control.ReadOnly = false;

                // Leaving the monitor list without a change must keep FullScreen, not the TabView
                // place of the connection shown before.
                Control monitor = Field<Control>(Field<object>(control, "m_pageGeneralDisplay"), "cbMonitor");
                Enter(monitor, () => { });
                MaskedTextBox proxyPort = Field<MaskedTextBox>(Field<object>(control, "m_pageVncConnection"), "txtProxyPort");
                // A cleared proxy port box must leave the loaded 8080 in the parameters.
                Enter(proxyPort, () => proxyPort.Text = "");
                edited = control.ConnectionParams;
            }

            Assert.Equal(ConnectionPlace.FullScreen, edited.GeneralParams.ConnectionPlace);
            Assert.Equal(8080, edited.VNCParams.ProxyPort);
        }

        [Fact]
        public void TheCredentialsPageKeepsTheStoredPasswordUntilANewOneIsTyped()
        {
            // Credentials here are added under parent -1, the top level. The password is stored in
            // the protected form from SetClearTextPassword.
            int id = Call(() => StoreManager.StoreProvider.AddNewCredential(-1, new CredentialsParams { Name = "Admin", UserName = "admin", PasswordPrompt = false, Password = vSecureIT2.SetClearTextPassword("secret") }));

            using (Form form = new Form())
            {
                CredentialsPropertiesControl control = new CredentialsPropertiesControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                form.Show();
                control.Modify = true;
                control.CredentialsParams = Call(() => StoreManager.StoreProvider.GetCredentials(id));
                // The general page is a field reachable directly on this control. Its boxes are
                // still read by name through Field.
                Assert.Equal("admin", Field<TextBox>(control.m_pageGeneralCredentials, "m_tbUserName").Text);

                TextBox domain = Field<TextBox>(control.m_pageGeneralCredentials, "m_tbDomain");
                // At first only the domain changes. The saved password must still decrypt to
                // secret, so the untouched password boxes do not overwrite it.
                Enter(domain, () => domain.Text = "CORP");
                CredentialsParams edited = control.CredentialsParams;
                Call(() => { StoreManager.StoreProvider.SetCredentials(id, edited); return 0; });
                Assert.Equal("secret", vSecureIT2.GetClearTextPassword(Call(() => StoreManager.StoreProvider.GetCredentials(id)).Password));

                // The password and its confirmation box get the same new text before the
                // parameters are read back.
                foreach (string box in new[] { "m_tbPassword", "m_tbConfPassword" })
                {
                    TextBox password = Field<TextBox>(control.m_pageGeneralCredentials, box);
                    Enter(password, () => password.Text = "changed");
                }
                edited = control.CredentialsParams;
                Call(() => { StoreManager.StoreProvider.SetCredentials(id, edited); return 0; });
            }

            CredentialsParams saved = Call(() => StoreManager.StoreProvider.GetCredentials(id));
            Assert.Equal("CORP", saved.Domain);
            Assert.Equal("changed", vSecureIT2.GetClearTextPassword(saved.Password));
        }

        [Fact]
        public void TheFolderAndApplicationPagesShowAndSaveTheirItems()
        {
            // Connection folders are added under 0 and application folders under -2, the parents
            // the other tests use for these kinds.
            int folderId = Call(() => StoreManager.StoreProvider.AddNewFolder(0, new FolderParams { Name = "Servers", FolderType = FolderTypes.ConnectionFolder }));
            int appFolderId = Call(() => StoreManager.StoreProvider.AddNewFolder(-2, new FolderParams { Name = "Tools", FolderType = FolderTypes.AppFolder }));
            int appId = Call(() => StoreManager.StoreProvider.AddNewExternalApplication(appFolderId, new ExternalAppParams { DisplayName = "Putty", FileName = "putty.exe" }));

            using (Form form = new Form())
            {
                FolderPropertiesControl folder = new FolderPropertiesControl { Dock = DockStyle.Fill };
                AppFolderPropertiesControl appFolder = new AppFolderPropertiesControl();
                ExtAppPropertiesControl app = new ExtAppPropertiesControl();
                // All three controls share one form; only the folder control is docked.
                form.Controls.AddRange(new Control[] { folder, appFolder, app });
                form.Show();

                folder.FolderParams = Call(() => StoreManager.StoreProvider.GetFolder(folderId));
                folder.ReadOnly = false;
                appFolder.FolderParams = Call(() => StoreManager.StoreProvider.GetFolder(appFolderId));
                app.ExternalAppParams = Call(() => StoreManager.StoreProvider.GetExternalApplication(appId));
                Assert.Equal("Servers", Field<TextBox>(Field<object>(folder, "m_pageGeneral"), "m_tbName").Text);
                Assert.Equal("Tools", Field<TextBox>(appFolder, "m_tbName").Text);
                Assert.Equal("putty.exe", Field<TextBox>(app, "m_tbFileName").Text);

                TextBox description = Field<TextBox>(Field<object>(folder, "m_pageGeneral"), "m_tbDescription");
                Enter(description, () => description.Text = "web servers");
                object synch = Field<object>(folder, "m_pageSynch");
                // The combo index is set to the enum's numeric value, so the list's item order is
                // taken to match FolderSyncType.
                Field<ComboBox>(synch, "comboBoxExType").SelectedIndex = (int)FolderSyncType.CSV;
                // The source is set without Enter. The final assertion shows it is still saved
                // when the folder parameters are read.
                Field<TextBox>(synch, "textBoxSource").Text = "/tmp/servers.csv";
                TextBox appName = Field<TextBox>(appFolder, "m_tbName");
                Enter(appName, () => appName.Text = "Admin tools");
                TextBox arguments = Field<TextBox>(app, "m_tbArguments");
                Enter(arguments, () => arguments.Text = "-ssh %SERVER%");

                // Each control's parameters are read before the form is disposed. All three are
                // then written within one open connection.
                FolderParams editedFolder = folder.FolderParams;
                FolderParams editedAppFolder = appFolder.FolderParams;
                ExternalAppParams editedApp = app.ExternalAppParams;
                Call(() =>
                {
                    StoreManager.StoreProvider.SetFolder(folderId, editedFolder);
                    StoreManager.StoreProvider.SetFolder(appFolderId, editedAppFolder);
                    StoreManager.StoreProvider.SetExternalApplication(appId, editedApp);
                    return 0;
                });
            }

            FolderParams saved = Call(() => StoreManager.StoreProvider.GetFolder(folderId));
            Assert.Equal("web servers", saved.Description);
            Assert.Equal(FolderSyncType.CSV, saved.SyncParams.Type);
            Assert.Equal("/tmp/servers.csv", saved.SyncParams.Source);
            Assert.Equal("Admin tools", Call(() => StoreManager.StoreProvider.GetFolder(appFolderId)).Name);
            Assert.Equal("-ssh %SERVER%", Call(() => StoreManager.StoreProvider.GetExternalApplication(appId)).Arguments);
        }

        /// <summary>
        /// Yields every control below parent depth-first, each followed by its own descendants;
        /// parent itself is not included. Evaluation is lazy, so the tree is walked only when
        /// enumerated.
        /// </summary>
        private static IEnumerable<Control> Descendants(Control parent)
        {
            return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Descendants(c)));
        }
    }
}
