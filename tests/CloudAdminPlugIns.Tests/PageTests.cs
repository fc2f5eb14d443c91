/*
 * Tests the plug-ins' property pages by hosting each one in a shown Form, setting Properties and
 * reading Properties back. The getter rebuilds the value from the controls, so an edit in a
 * control changes what it returns. CustomizePropertiesWithMultiEditTags is checked to take from
 * the source only the fields whose tags are listed, keeping the rest of the target. The PuTTY
 * session list and PuttyStoreDialog read and write session keys under the current user's registry;
 * those tests create the keys they need and remove them in finally. The PuTTY test finds its child
 * process through /proc, so it assumes a Linux process tree.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using Microsoft.Win32;
using PlugInRDP.Controls;
using PlugInRDP.DataObjects;
using PlugInRDP.Dialogs;
using PlugInRDP.RDPControl;
using PlugInSSHTelnet.Controls;
using PlugInSSHTelnet.DataObjects;
using PlugInSSHTelnet.Dialogs;
using PlugInSync.Controls;
using PlugInSync.DataObjects;
using Xunit;

namespace CloudAdminPlugIns.Tests
{
    /// <summary>
    /// The property pages and dialogs of the plug-ins, hosted in a window as the properties dialog does.
    /// </summary>
    [Collection("Environment")]
    public class PageTests
    {
        /// <summary>
        /// Docks the page to fill a new, already shown Form. Callers dispose that form in a using
        /// block, which also disposes the page as its child control.
        /// </summary>
        private static Form Host(Control page)
        {
            var host = new Form();
            page.Dock = DockStyle.Fill;
            host.Controls.Add(page);
            host.Show();
            return host;
        }

        [Fact]
        public void SshPageShowsAndSavesItsPropertiesAndMergesOnlyTaggedFields()
        {
            // the session list shows the PuTTY sessions of the registry by their decoded names
            string session = "web " + Guid.NewGuid().ToString("N");
            // A space in a session name is stored as %20 in the registry key name. The page lists
            // the decoded name, which is why the plain name with a space can be set as
            // PuTTYSession.
            string key = "Software\\SimonTatham\\PuTTY\\Sessions\\" + session.Replace(" ", "%20");
            // The key exists only while the constructor runs, so the page's session list comes
            // from the registry at construction, and the registry is left as it was.
            Registry.CurrentUser.CreateSubKey(key).Close();
            var page = new SSHConnectionPropertiesControl();
            Registry.CurrentUser.DeleteSubKey(key);
            using (Host(page))
            {
                page.Properties = new SSHConnectionProperties { Port = "2222", Compression = true, PuTTYSession = session, Logfile = "/tmp/ssh.log", AppendLogFile = true };
                page.ReadOnly = false;
                var saved = (SSHConnectionProperties)page.Properties;
                // Assert.Equal uses the type's equality, so every field set above has to survive
                // the round trip through the controls.
                Assert.Equal(new SSHConnectionProperties { Port = "2222", Compression = true, PuTTYSession = session, Logfile = "/tmp/ssh.log", AppendLogFile = true }, saved);
                // Editing the port box changes the next Properties read to "22", showing the
                // getter reads the controls on each call.
                TestEnvironment.Field<MaskedTextBox>(page, "textBoxPort").Text = "22";
                Assert.Equal("22", ((SSHConnectionProperties)page.Properties).Port);

                // Only the "SshPort" tag is given, so Port comes from the source as "99". Logfile
                // keeps the target's value, empty here, rather than the source's "other".
                var merged = (SSHConnectionProperties)page.CustomizePropertiesWithMultiEditTags(new SSHConnectionProperties(),
                    new SSHConnectionProperties { Port = "99", Logfile = "other" }, new List<string> { "SshPort" });
                Assert.Equal("99", merged.Port);
                Assert.Equal(string.Empty, merged.Logfile);
                // A source that is not SSHConnectionProperties yields null instead of a merged
                // object.
                Assert.Null(page.CustomizePropertiesWithMultiEditTags(new SSHConnectionProperties(), new object(), new List<string>()));
            }
        }

        [Fact]
        public void SshPageConfigureStartsPuttyAndRefillsTheSessionsOnceItIsClosed()
        {
            string session = "lab " + Guid.NewGuid().ToString("N");
            string key = "Software\\SimonTatham\\PuTTY\\Sessions\\" + session.Replace(" ", "%20");
            var page = new SSHConnectionPropertiesControl();
            using (Host(page))
            {
                page.Properties = new SSHConnectionProperties();
                // While PuTTY (a child of this process) is open a session is saved, then PuTTY is closed.
                var closer = new Thread(() =>
                {
                    Process putty = null;
                    // Polls at most 200 times, 100 ms apart, about 20 seconds, for a PuTTY
                    // process. The fourth field of /proc/<pid>/stat is the parent id: for "7
                    // (putty) S 42 …", the text after ')' splits into "", "S", "42", and 42 must
                    // be this process.
                    for (int i = 0; i < 200 && putty == null; i++, Thread.Sleep(100))
                        putty = Process.GetProcessesByName("putty").FirstOrDefault(p =>
                            int.Parse(File.ReadAllText("/proc/" + p.Id + "/stat").Split(')')[1].Split(' ')[2]) == Process.GetCurrentProcess().Id);
                    // The key is created even when no PuTTY was found, so the assertion below
                    // reports the missing refill rather than a missing key.
                    Registry.CurrentUser.CreateSubKey(key).Close();
                    putty?.Kill();
                });
                closer.Start();
                try
                {
                    // Returns only once PuTTY has exited, after which the page refills the session
                    // combo box from the registry.
                    TestEnvironment.Click(page, "buttonXConfigure");
                }
                finally
                {
                    // Joining first guarantees the key already exists when it is deleted. The
                    // false argument keeps DeleteSubKey from throwing if it is gone.
                    closer.Join();
                    Registry.CurrentUser.DeleteSubKey(key, false);
                }
                Assert.Contains(TestEnvironment.Field<ComboBox>(page, "comboBoxExSession").Items.Cast<PlugInSSHTelnet.Helper.PuttySessionComboItem>(), i => i.Value == session);
            }
        }

        [Fact]
        public void RdpPageShowsAndSavesLocalResourcesWithTheDriveSelection()
        {
            var page = new LocalResourcesPropertiesControl();
            using (Host(page))
            {
                var props = new RDPLocalResourcesProperties
                {
                    LocalDrives = true, RdpDrives = new List<RdpDrive> { new RdpDrive { Name = "/", Redirect = true } }, SmartCard = true,
                    KeyboardMode = RDPLocalResourcesProperties.RDPKeyboardMode.ApplyRemote, RemoteAudioPlayback = RDPLocalResourcesProperties.RDPRemoteAudioPlayback.None
                };
                page.Properties = props;
                // With local drives on and only "/" redirected, the drive check box shows
                // Indeterminate, meaning some but not all drives.
                Assert.Equal(CheckState.Indeterminate, TestEnvironment.Field<CheckBox>(page, "checkBoxDiskDrives").CheckState);
                var saved = (RDPLocalResourcesProperties)page.Properties;
                Assert.True(saved.LocalDrives && saved.SmartCard);
                Assert.Equal("/", saved.RdpDrives.Single().Name);
                Assert.Equal(RDPLocalResourcesProperties.RDPKeyboardMode.ApplyRemote, saved.KeyboardMode);
                Assert.Equal(RDPLocalResourcesProperties.RDPRemoteAudioPlayback.None, saved.RemoteAudioPlayback);

                // All drives are stored as an empty list, no drives as none redirected.
                TestEnvironment.Field<CheckBox>(page, "checkBoxDiskDrives").CheckState = CheckState.Checked;
                Assert.Empty(((RDPLocalResourcesProperties)page.Properties).RdpDrives);
                TestEnvironment.Field<CheckBox>(page, "checkBoxDiskDrives").CheckState = CheckState.Unchecked;
                Assert.False(((RDPLocalResourcesProperties)page.Properties).LocalDrives);

                // With only "RdpDiskDrives" tagged, LocalDrives comes from the source as false,
                // while Printer and the single drive stay as in the target. The passed-in props
                // object itself keeps LocalDrives true.
                var merged = (RDPLocalResourcesProperties)page.CustomizePropertiesWithMultiEditTags(props,
                    new RDPLocalResourcesProperties { LocalDrives = false, Printer = false }, new List<string> { "RdpDiskDrives" });
                Assert.False(merged.LocalDrives);
                Assert.True(merged.Printer);
                Assert.Single(merged.RdpDrives);
                Assert.True(props.LocalDrives);
            }
        }

        [Fact]
        public void LocalResourcesDialogListsTheClientDrivesWithTheSavedChoice()
        {
            // RdpControl supplies the client's drives; the first one is marked as the single
            // redirected drive.
            var control = new RdpControl();
            string first = control.RdpDrives.First().Name;
            var props = new RDPLocalResourcesProperties { LocalDrives = true, RdpDrives = new List<RdpDrive> { new RdpDrive { Name = first, Redirect = true } }, DynamicLocalDrives = true };
            using (var dialog = new LocalResourcesDialog(props, control))
            {
                dialog.Show();
                Assert.True(dialog.RdpDrives.Single(d => d.Name == first).Redirect);
                // The dialog lists every client drive, not only the saved one, with the saved
                // choice applied.
                Assert.Equal(control.RdpDrives.Count, dialog.RdpDrives.Count);
                Assert.True(dialog.DynamicDrives);
                // One redirected drive out of one counts as all drives and gives Checked; with
                // more client drives only some are redirected, giving Indeterminate.
                Assert.Equal(control.RdpDrives.Count == 1 ? CheckState.Checked : CheckState.Indeterminate, dialog.DriveMapping);
            }
        }

        [Fact]
        public void AdSyncPageShowsAndSavesItsProperties()
        {
            TestEnvironment.Open();
            IBaseItem folder = TestEnvironment.AddFolder(ConnectionManager.ID_CONNECTIONS_ROOT, "AD");
            var page = new ActiveDirectorySync();
            using (Host(page))
            {
                // BaseItem is set before Properties so the page has its folder when the values
                // arrive.
                page.BaseItem = folder;
                var props = new ActiveDirectoryProperties
                {
                    OU = "CN=A,DC=lab\nCN=B,DC=lab", SyncType = ActiveDirectoryProperties.ADSyncType.Group, CompareField = ActiveDirectoryProperties.SyncField.Name,
                    NameMapping = ActiveDirectoryProperties.SyncNameMapping.FQDNFQDN, Protocol = CloudAdminAPI.DataObjects.ConnectionProtocols.SSH,
                    DeleteOption = CloudAdminCommon.Helper.SyncOptions.SyncDeleteOptions.Ignore, FlatSync = true, LastSync = new DateTime(2020, 1, 1)
                };
                page.Properties = props;
                var saved = (ActiveDirectoryProperties)page.Properties;
                // The OU lines written with "\n" come back joined by Environment.NewLine.
                Assert.Equal("CN=A,DC=lab" + Environment.NewLine + "CN=B,DC=lab", saved.OU);
                // Restoring the original OU text leaves every other field, LastSync included, to
                // be compared by the type's equality.
                saved.OU = props.OU;
                Assert.Equal(props, saved);
            }
        }

        [Fact]
        public void OUExcludesDialogEditsTheJoinedExcludeList()
        {
            using (var dialog = new PlugInSync.Dialogs.SynchADExcludesDialog())
            {
                // Entries are separated by "||". The doubled separator gives an empty entry, which
                // is dropped, so the list comes back with two entries.
                dialog.OUList = "OU=A,DC=lab||||OU=B,DC=lab";
                dialog.Show();
                Assert.Equal("OU=A,DC=lab||OU=B,DC=lab", dialog.OUList);
                DataGridView grid = TestEnvironment.Field<DataGridView>(dialog, "dataGridViewX1");
                grid.ClearSelection();
                // Removing the selected first row leaves only the second OU in the joined list.
                grid.Rows[0].Selected = true;
                TestEnvironment.Click(dialog, "buttonRemove");
                Assert.Equal("OU=B,DC=lab", dialog.OUList);
            }
        }

        [Fact]
        public void PuttyStoreCopiesSessionsBetweenTheRegistryAndTheDataStore()
        {
            TestEnvironment.Open();
            // The name already contains %20 because it is the registry key name; the store keeps
            // sessions under that same encoded name.
            string name = "test%20" + Guid.NewGuid().ToString("N");
            string key = "Software\\SimonTatham\\PuTTY\\Sessions\\" + name;
            using (RegistryKey session = Registry.CurrentUser.CreateSubKey(key))
            {
                session.SetValue("HostName", "host1");
                session.SetValue("PortNumber", 2222, RegistryValueKind.DWord);
            }
            try
            {
                using (var dialog = new PuttyStoreDialog())
                {
                    dialog.Show();
                    ListView list = TestEnvironment.Field<ListView>(dialog, "listView1");
                    list.Items.Cast<ListViewItem>().Single(i => ((PuttySession)i.Tag).Name == name).Checked = true;
                    // Copying the checked session to the data store adds it to the static
                    // PuttyStoreDialog.PuttySessions; the message box shown meanwhile is dismissed
                    // with Cancel.
                    TestEnvironment.CloseModals(() => TestEnvironment.Click(dialog, "buttonCopyTo"));

                    PuttySession stored = PuttyStoreDialog.PuttySessions.Single(s => s.Name == name);
                    Assert.Equal("host1", stored.Items.Single(i => i.Name == "HostName").Value);

                    // With the registry key gone, the copy back from the data store has to
                    // recreate it from the stored items.
                    Registry.CurrentUser.DeleteSubKeyTree(key);
                    TestEnvironment.Field<RadioButton>(dialog, "radioButtonDataStore").Checked = true;
                    list.Items.Cast<ListViewItem>().Single(i => ((PuttySession)i.Tag).Name == name).Checked = true;
                    // This direction asks a question, answered Yes, before the session is written
                    // to the registry.
                    TestEnvironment.CloseModals(() => TestEnvironment.Click(dialog, "buttonCopyTo"), DialogResult.Yes);
                }
                using (RegistryKey session = Registry.CurrentUser.OpenSubKey(key))
                {
                    Assert.Equal("host1", session.GetValue("HostName"));
                    Assert.Equal(RegistryValueKind.DWord, session.GetValueKind("PortNumber"));
                    Assert.Equal(2222, session.GetValue("PortNumber"));
                }
            }
            finally
            {
                // The false argument lets cleanup pass when the key is already gone.
                Registry.CurrentUser.DeleteSubKeyTree(key, false);
            }
        }

        [Fact]
        public void PuttyStoreShowsNoDataStoreSessionsWhenTheRegistryHasNone()
        {
            TestEnvironment.Open();
            // PuttySessions is static shared state; it is set here to one stored session.
            PuttyStoreDialog.PuttySessions = new List<PuttySession> { new PuttySession { Name = "stored" } };
            Registry.CurrentUser.DeleteSubKeyTree("Software\\SimonTatham\\PuTTY\\Sessions", false);
            using (var dialog = new PuttyStoreDialog())
            {
                dialog.Show();
                TestEnvironment.Field<RadioButton>(dialog, "radioButtonDataStore").Checked = true;
                TestEnvironment.Field<RadioButton>(dialog, "radioButtonRegistry").Checked = true;
                // Switching back to the registry view after the data-store view shows nothing,
                // since the registry has no sessions; the stored session stays out of that list.
                Assert.Empty(TestEnvironment.Field<ListView>(dialog, "listView1").Items);
            }
        }
    }
}
