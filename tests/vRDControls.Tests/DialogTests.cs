/*
 * Drives the module's properties, multi-edit, default-connection, personal-profile and
 * session-info dialogs through MenuHandler and the tree's menu, then reads the store back to check
 * what each dialog saved. Each test opens the tree with MenuTree.Open and picks an item. It then
 * hands MenuTree.Answer two things: the call that opens a dialog, and a callback that works the
 * dialog. Inside the callback, Edit finds a text box by the text it shows, types over it and
 * clicks a button. Stored brackets every store read with the provider's OpenConnection and
 * CloseConnection. Dialogs that save through the worker "bgMultiEdit" are waited on before the
 * callback returns.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Security;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.Dialogs;
using prileno.vRDControls.TabPages;
using RDClients;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The dialogs that the tree's Properties action and the module's menu open through
    /// MenuHandler.
    /// </summary>
    public class DialogTests
    {
        /// <summary>
        /// Opens the store provider's connection, runs the read, closes the connection and returns
        /// what was read. If read throws, CloseConnection is skipped. Writes use it as well by
        /// returning a dummy value.
        /// </summary>
        private static T Stored<T>(Func<T> read)
        {
            StoreManager.StoreProvider.OpenConnection();
            T value = read();
            StoreManager.StoreProvider.CloseConnection();
            return value;
        }

        /// <summary>
        /// Types the new text over the field that shows the old one and presses OK.
        /// </summary>
        private static void Edit(Form dialog, string oldText, string newText)
        {
            // Casts the dialog's AcceptButton to Button, so a dialog whose AcceptButton is not a
            // Button throws InvalidCastException. The OK result is asserted only after the click
            // has run.
            Edit(dialog, oldText, newText, (Button)dialog.AcceptButton);
            Assert.Equal(DialogResult.OK, dialog.DialogResult);
        }

        /// <summary>
        /// Takes the button explicitly so that a step such as Next can be pressed instead of OK.
        /// </summary>
        private static void Edit(Form dialog, string oldText, string newText, Button button)
        {
            // Takes the first box, in the depth-first order of All, whose text equals oldText. An
            // empty oldText would match any blank box, so then only the box named txtComputerName
            // qualifies; Edit(dialog, "", "gateway.lan") writes there. First throws
            // InvalidOperationException when nothing matches.
            TextBoxBase box = All(dialog).OfType<TextBoxBase>().First(t => t.Text == oldText && (oldText != string.Empty || t.Name == "txtComputerName"));
            // Focus goes to the box before the text is set and to the button afterwards, so focus
            // leaves the box as it would when a user clicks the button.
            box.Focus();
            box.Text = newText;
            button.Focus();
            button.PerformClick();
        }

        /// <summary>
        /// Walks every descendant depth-first, yielding each child before that child's own
        /// children; the parent itself is not yielded. The walk is lazy and recursive, and it is
        /// public so that MenuDatabaseTests can search dialogs with it too.
        /// </summary>
        public static IEnumerable<Control> All(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control grandChild in All(child))
                    yield return grandChild;
            }
        }

        /// <summary>
        /// Selects the node with the given id, then calls OnShowProperties with that item as the
        /// single entry of the list and with its Id. MenuTree.Answer receives the callback typed to
        /// the dialog T.
        /// </summary>
        private static void ShowProperties<T>(TopicTreeViewControl tree, int id, Action<T> answer) where T : Form
        {
            ITreeNodeItem item = MenuTree.Select(tree, id);
            MenuTree.Answer(() => MenuHandler.OnShowProperties(item, new List<ITreeNodeItem> { item }, item.Id), answer);
        }

        [Fact]
        public void PropertiesDialogs_SaveTheEditedItemIntoTheStore()
        {
            // The old texts handed to Edit, such as "srv1.lan" or "Servers", must be what the
            // items show right after MenuTree.Open. Otherwise Edit finds no box and throws.
            TopicTreeViewControl tree = MenuTree.Open();

            ShowProperties<ConnectionDialog>(tree, MenuTree.ConnectionId, dialog =>
            {
                Edit(dialog, "srv1.lan", "srv1.example.org");
                // Waiting for bgMultiEdit inside the callback keeps the store read that follows
                // from running before the worker has finished.
                MenuTree.WaitForWorker(dialog, "bgMultiEdit");
            });
            Assert.Equal("srv1.example.org", Stored(() => StoreManager.StoreProvider.GetConnection(MenuTree.ConnectionId)).GeneralParams.ServerName);

            ShowProperties<CredentialsDialog>(tree, MenuTree.CredentialId, dialog => Edit(dialog, "administrator", "root"));
            Assert.Equal("root", Stored(() => StoreManager.StoreProvider.GetCredentials(MenuTree.CredentialId)).UserName);

            ShowProperties<FolderDialog>(tree, MenuTree.FolderId, dialog => Edit(dialog, "Servers", "Hosts"));
            Assert.Equal("Hosts", Stored(() => StoreManager.StoreProvider.GetFolder(MenuTree.FolderId)).Name);

            ShowProperties<CredFolderDialog>(tree, MenuTree.CredFolderId, dialog => Edit(dialog, "Keys", "Vault"));
            Assert.Equal("Vault", Stored(() => StoreManager.StoreProvider.GetFolder(MenuTree.CredFolderId)).Name);

            ShowProperties<AppFolderDialog>(tree, MenuTree.AppFolderId, dialog => Edit(dialog, "Tools", "Utilities"));
            Assert.Equal("Utilities", Stored(() => StoreManager.StoreProvider.GetFolder(MenuTree.AppFolderId)).Name);

            // The box that shows "true" is the one whose text ends up as the app's FileName, so
            // the store read checks FileName and not DisplayName.
            ShowProperties<ExternalAppsDialog>(tree, MenuTree.AppId, dialog => Edit(dialog, "true", "false"));
            Assert.Equal("false", Stored(() => StoreManager.StoreProvider.GetExternalApplication(MenuTree.AppId)).FileName);
        }

        [Fact]
        public void PropertiesDialog_StoresThePortTypedOnTheVncPage()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            ShowProperties<ConnectionDialog>(tree, MenuTree.ConnectionId, dialog =>
            {
                // Single throws unless the dialog holds exactly one ConnectionPropertiesControl.
                ConnectionPropertiesControl properties = All(dialog).OfType<ConnectionPropertiesControl>().Single();
                // treeNav and nodeVncConnection are private instance fields. Selecting the VNC
                // node in the navigation tree brings up the page whose box shows "5900". If either
                // field is renamed, GetField returns null and GetValue throws
                // NullReferenceException.
                System.Reflection.BindingFlags flags = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance;
                ((DevComponents.AdvTree.AdvTree)typeof(ConnectionPropertiesControl).GetField("treeNav", flags).GetValue(properties)).SelectedNode =
                    (DevComponents.AdvTree.Node)typeof(ConnectionPropertiesControl).GetField("nodeVncConnection", flags).GetValue(properties);
                Edit(dialog, "5900", "5901");
                MenuTree.WaitForWorker(dialog, "bgMultiEdit");
            });
            // Port is compared as the string "5901", the same text typed into the box.
            Assert.Equal("5901", Stored(() => StoreManager.StoreProvider.GetConnection(MenuTree.ConnectionId)).VNCParams.Port);
        }

        /// <summary>
        /// Opens the properties of the first of two items of a kind from the tree's menu, edits
        /// it, steps to the second with Next, edits that and presses OK.
        /// </summary>
        private static void EditBoth<T>(TopicTreeViewControl tree, int firstId, string[] oldTexts, string[] newTexts) where T : Form
        {
            // Only the first item is selected. Next reaches the second item from there.
            MenuTree.Select(tree, firstId);
            // Opens the properties through the tree's menu extension rather than through
            // OnShowProperties, so the dialog comes with Next.
            MenuTree.Answer<T>(() => ConnectionMenu.Click(tree, "Connection_MenuExtension_Properties"), dialog =>
            {
                // The first edit clicks buttonNext instead of OK. The second old text must then be
                // shown by the dialog for the second item, and that edit presses OK and asserts
                // its result.
                Edit(dialog, oldTexts[0], newTexts[0], All(dialog).OfType<Button>().Single(b => b.Name == "buttonNext"));
                Edit(dialog, oldTexts[1], newTexts[1]);
            });
        }

        [Fact]
        public void PropertiesDialogs_StepToTheNextItemAndSaveTheEditsOfEach()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // a second item of each kind beside the first
            int folderId = MenuTree.AddFolder("Sites");
            // Credentials and credential folders are added under parent -1, application folders
            // and applications under -2, beside the fixture's items of the same kind.
            int credentialId = MenuTree.Add(ObjectTypes.TN_Credential, -1, new CredentialsParams { Name = "guest", UserName = "visitor" });
            int credFolderId = MenuTree.Add(ObjectTypes.TN_CredFolder, -1, new FolderParams { Name = "Locks" });
            int appFolderId = MenuTree.Add(ObjectTypes.TN_Folder_App, -2, new FolderParams { Name = "Toys" });
            int appId = MenuTree.Add(ObjectTypes.ExternalApp, -2, new ExternalAppParams { DisplayName = "viewer", FileName = "cat" });
            // The tree is refreshed after the adds, before any dialog steps through it with Next.
            tree.RefreshTree();

            EditBoth<CredentialsDialog>(tree, MenuTree.CredentialId, new[] { "administrator", "visitor" }, new[] { "root", "nobody" });
            // Both credentials are read back in id order: the fixture's first, then the added one.
            Assert.Equal(new[] { "root", "nobody" }, new[] { MenuTree.CredentialId, credentialId }.Select(id => Stored(() => StoreManager.StoreProvider.GetCredentials(id)).UserName).ToArray());

            EditBoth<FolderDialog>(tree, MenuTree.FolderId, new[] { "Servers", "Sites" }, new[] { "Hosts", "Places" });
            EditBoth<CredFolderDialog>(tree, MenuTree.CredFolderId, new[] { "Keys", "Locks" }, new[] { "Vault", "Safe" });
            EditBoth<AppFolderDialog>(tree, MenuTree.AppFolderId, new[] { "Tools", "Toys" }, new[] { "Utilities", "Games" });
            // The three folder kinds are all read through GetFolder, so one assertion covers them
            // in the order they were edited.
            Assert.Equal(new[] { "Hosts", "Places", "Vault", "Safe", "Utilities", "Games" }, new[] { MenuTree.FolderId, folderId, MenuTree.CredFolderId, credFolderId, MenuTree.AppFolderId, appFolderId }
                .Select(id => Stored(() => StoreManager.StoreProvider.GetFolder(id)).Name).ToArray());

            // For applications, the first old text is the fixture app's FileName "true" and the
            // second is the added app's FileName "cat".
            EditBoth<ExternalAppsDialog>(tree, MenuTree.AppId, new[] { "true", "cat" }, new[] { "false", "tac" });
            Assert.Equal(new[] { "false", "tac" }, new[] { MenuTree.AppId, appId }.Select(id => Stored(() => StoreManager.StoreProvider.GetExternalApplication(id)).FileName).ToArray());
        }

        /// <summary>
        /// Next hands the same security page the second connection, which then shows that
        /// connection's own groups and not the first one's as well.
        /// </summary>
        [Fact]
        public void ConnectionDialog_NextConnection_ShowsOnlyItsOwnGroups()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // Each connection gets a single assignment whose GroupId and DataId equal its own id,
            // so a group shown later can be traced to the connection it came from.
            foreach (int id in new[] { MenuTree.ConnectionId, MenuTree.SecondConnectionId })
            {
                ConnectionParams connection = Stored(() => StoreManager.StoreProvider.GetConnection(id));
                connection.SecurityParams = new List<SecurityGroupAssignments> { new SecurityGroupAssignments { GroupId = id, DataId = id, SecurityIdents = new List<string> { "_Edit_" } } };
                // Stored needs a result, so the write returns a dummy 0.
                Stored(() => { StoreManager.StoreProvider.SetConnection(id, connection); return 0; });
            }
            // Assigned inside the callback and checked after Answer returns.
            List<SecurityGroupAssignments> second = null;
            MenuTree.Answer<ConnectionDialog>(() => ConnectionMenu.Click(tree, "Connection_MenuExtension_Properties"), dialog =>
            {
                // Next is pressed with no edit, and the worker is awaited, so the control holds
                // the second connection's params when they are read.
                All(dialog).OfType<Button>().Single(b => b.Name == "buttonNext").PerformClick();
                MenuTree.WaitForWorker(dialog, "bgMultiEdit");
                second = All(dialog).OfType<ConnectionPropertiesControl>().Single().ConnectionParams.SecurityParams;
            });
            // Any group whose GroupId is the first connection's id means the first connection's
            // groups were carried over. xUnit also fails on a null list.
            Assert.DoesNotContain(second, group => group.GroupId == MenuTree.ConnectionId);
        }

        [Fact]
        public void MultiEdit_SetsTheCheckedSettingOnEverySelectedConnection()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // Multi-select mode must be on before SelectedNodes is set. The casts to TreeNodeItem
            // reach each item's TreeNode.
            tree.SwitchMultiSelectMode(true);
            tree.SelectedNodes = new ArrayList { ((prileno.vCCCommonLib.Factory.TreeNodeItem)MenuTree.Select(tree, MenuTree.ConnectionId)).TreeNode, ((prileno.vCCCommonLib.Factory.TreeNodeItem)tree.GetTreeNodeItem(MenuTree.SecondConnectionId)).TreeNode };
            ITreeNodeItem item = tree.GetTreeNodeItem(MenuTree.ConnectionId);
            // The list passed holds only the first item. The second connection is selected only
            // through the tree's SelectedNodes.
            MenuTree.Answer<ConnectionDialog>(() => MenuHandler.OnShowProperties(item, new List<ITreeNodeItem> { item }, item.Id), dialog =>
            {
                // The check box tagged "MultiEdit:ServerName" picks the server name as the field
                // to apply. Comparing with "...".Equals(c.Tag) keeps a null Tag from throwing.
                All(dialog).OfType<CheckBox>().Single(c => "MultiEdit:ServerName".Equals(c.Tag)).Checked = true;
                // An empty old text sends the new text into txtComputerName.
                Edit(dialog, "", "farm.example.org");
                MenuTree.WaitForWorker(dialog, "bgMultiEdit");
            });
            // The expected pairs keep each connection's own name, "srv1" and "srv2", and give both
            // the same server name, so only the ticked field changes.
            Assert.Equal(new[] { "srv1|farm.example.org", "srv2|farm.example.org" }, new[] { MenuTree.ConnectionId, MenuTree.SecondConnectionId }
                .Select(id => Stored(() => StoreManager.StoreProvider.GetConnection(id))).Select(c => c.GeneralParams.ConnectionName + "|" + c.GeneralParams.ServerName).ToArray());

            // the folder's multi-edit reaches the connections inside it
            tree.SwitchMultiSelectMode(false);
            // A folder alone is passed to OnMultiEdit with -1, and the assertion expects both
            // connections in that folder to get the server name.
            MenuTree.Answer<ConnectionDialog>(() => MenuHandler.OnMultiEdit(new List<ITreeNodeItem> { MenuTree.Select(tree, MenuTree.FolderId) }, -1), dialog =>
            {
                All(dialog).OfType<CheckBox>().Single(c => "MultiEdit:ServerName".Equals(c.Tag)).Checked = true;
                Edit(dialog, "", "pool.example.org");
                MenuTree.WaitForWorker(dialog, "bgMultiEdit");
            });
            Assert.Equal(new[] { "pool.example.org", "pool.example.org" }, new[] { MenuTree.ConnectionId, MenuTree.SecondConnectionId }
                .Select(id => Stored(() => StoreManager.StoreProvider.GetConnection(id)).GeneralParams.ServerName).ToArray());
        }

        [Fact]
        public void DefaultConnectionAndPersonalProfile_AreSavedFromTheirMenuDialogs()
        {
            MenuTree.Open();
            // Read before any dialog runs, so the final assertion can tell whether the profile
            // dialog touched this value.
            string loginCheck = GetPreferences.GetValueAsString(PreferencesTypes.UPConfig);
            // Stores an empty personal profile before the dialogs run.
            ConfigDb.SaveConfigurationValue(PreferencesTypes.vRD_PersonalProfile, string.Empty, PreferencesPageTypes.UserSpecificPreferences);
            // The default connection dialog's server box starts empty, so Edit targets
            // txtComputerName.
            MenuTree.Answer<DefaultConnectionDialog>(() => new MenuHandler().SetDefaultConnectionParams(null), dialog => Edit(dialog, "", "gateway.lan"));
            Assert.Equal("gateway.lan", Stored(() => StoreManager.StoreProvider.GetDefaultConnection()).GeneralParams.ServerName);
            // new connections start from the default connection
            Assert.Equal("gateway.lan", new ConnectionParams().GeneralParams.ServerName);

            // The profile dialog shows "gateway.lan", the server just saved as default, and it is
            // changed to "jump.lan".
            MenuTree.Answer<PersonalProfilesDialog>(() => new MenuHandler().SetPersonalProfiles(null), dialog => Edit(dialog, "gateway.lan", "jump.lan"));
            // A second opening checks that the saved profile comes back into txtComputerName.
            MenuTree.Answer<PersonalProfilesDialog>(() => new MenuHandler().SetPersonalProfiles(null), dialog =>
                Assert.Contains(All(dialog).OfType<TextBoxBase>(), t => t.Name == "txtComputerName" && t.Text == "jump.lan"));
            // the login's check value is kept apart from the profile
            Assert.Equal(loginCheck, GetPreferences.GetValueAsString(PreferencesTypes.UPConfig));
        }

        [Fact]
        public void SessionInfo_ShowsTheSelectedSessionOfTheConnection()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // Every earlier session on srv1.lan is logged off, so the Single on the connection's
            // child nodes sees only the session opened here.
            foreach (TerminalSession earlier in TerminalServer.EnumerateSessions("srv1.lan"))
                TerminalServer.Logoff("srv1.lan", earlier.SessionId);
            // The returned session id is kept for the logoff at the end.
            int sessionId = TerminalServer.Logon("srv1.lan", "user1", "client1", "RDP");
            MenuHandler.OnRefreshSessions(new List<ITreeNodeItem> { MenuTree.Select(tree, MenuTree.ConnectionId) });

            tree.RefreshTree(MenuTree.ConnectionId);
            // The session shows as the only child node of the connection after the refresh.
            TreeNode sessionNode = ((prileno.vCCCommonLib.Factory.TreeNodeItem)tree.GetTreeNodeItem(MenuTree.ConnectionId)).TreeNode.Nodes.Cast<TreeNode>().Single();
            tree.TreeViewDataItems.SelectedNode = sessionNode;
            // SubItems[1] of some row must show "user1", the user the session was opened for.
            MenuTree.Answer<SessionInfoDialog>(() => MenuHandler.OnSessionShowDetailedInfo(), dialog =>
                Assert.Contains(All(dialog).OfType<ListView>().Single().Items.Cast<ListViewItem>(), i => i.SubItems[1].Text == "user1"));
            TerminalServer.Logoff("srv1.lan", sessionId);
        }
    }
}
