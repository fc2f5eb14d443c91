using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using Timer = System.Windows.Forms.Timer;
using DevComponents.DotNetBar;
using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.User;
using prileno.vCCDesktop.Dialogs;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCDesktopFrontend.Dialogs;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vSIT2;
using Xunit;

namespace prileno.vCCDesktop.Tests
{
    public class DesktopTests
    {
        public DesktopTests()
        {
            // the desktop opens once, for the user logged on then; each test runs on a thread of its own
            Assert.NotNull(DesktopFixture.Desktop);
            Thread.CurrentPrincipal = DesktopFixture.User;
        }

        private static TopicTreeViewControl Tree(TopicTypes topicType)
        {
            foreach (Control panel in DesktopFixture.Field<NavigationPane>("navigationPane1").Controls)
                if (panel is NavigationPanePanel && ((TopicTreeViewControl)panel.Controls[0]).TopicType == topicType)
                    return (TopicTreeViewControl)panel.Controls[0];
            return null;
        }

        private static void Click(string item)
        {
            DesktopFixture.Desktop.GetType().GetMethod(item + "_Click", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(DesktopFixture.Desktop, new object[] { null, null });
        }

        /// <summary>
        /// Runs the action that opens a modal dialog, hands the open dialog to the drive (which may
        /// answer it), then closes it if it is still open.
        /// </summary>
        private static void Dialog<T>(Action open, Action<T> drive) where T : Form
        {
            bool seen = false;
            Timer timer = new Timer();
            timer.Interval = 200;
            timer.Tick += delegate
            {
                foreach (Form form in Application.OpenForms)
                    if (form is T && form != DesktopFixture.Desktop)
                    {
                        timer.Stop();
                        seen = true;
                        try
                        {
                            drive((T)form);
                        }
                        finally
                        {
                            if (form.Visible && form.DialogResult == DialogResult.None)
                                form.Close();
                        }
                        return;
                    }
            };
            timer.Start();
            open();
            timer.Stop();
            Assert.True(seen, typeof(T).Name + " opened");
        }

        /// <summary>
        /// Pumps the desktop's messages until the condition holds: the tree commands end in
        /// background workers.
        /// </summary>
        private static void WaitFor(Func<bool> condition)
        {
            DateTime end = DateTime.Now.AddSeconds(20);
            while (!condition() && DateTime.Now < end)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Assert.True(condition());
        }

        private static void ClickItem(BaseItem item)
        {
            typeof(BaseItem).GetMethod("RaiseClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(item, null);
        }

        /// <summary>
        /// The node selected in the tree, which has the focus, as the user leaves it.
        /// </summary>
        private static void Select(TopicTreeViewControl tree, TreeNode node)
        {
            tree.TreeViewDataItems.SelectedNode = node;
            tree.TreeViewDataItems.Focus();
            Application.DoEvents();
        }

        private static TreeNode Child(TreeNode parent, string text)
        {
            foreach (TreeNode node in parent.Nodes)
                if (node.Text == text)
                    return node;
            return null;
        }

        /// <summary>
        /// The file mode store of the remote desktop module.
        /// </summary>
        private static string Store()
        {
            return File.ReadAllText(Path.Combine(GetXmlConfiguration.ConfigurationFolderUser, "vRDStore.xml"));
        }

        /// <summary>
        /// Adds an item to the remote desktop module's store as the module's own dialogs do, and
        /// shows it in the tree.
        /// </summary>
        private static int Add(ObjectTypes type, int parentId, object data)
        {
            int id = 0;
            string externalId = string.Empty;
            ((IModuleDynamicDataItems)ModuleAccessor.GetModule(ModuleTypes.RemoteDesktop).ModuleData.ModuleOriginal)
                .InsertDynamicDataItem(new TreeNodeItem { ObjectType = type, ParentId = parentId }, data, ref id, ref externalId);
            DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.RemoteDesktop);
            Tree(TopicTypes.RemoteDesktop).TreeViewDataItems.ExpandAll();
            return id;
        }

        private static int AddFolder(string name, int parentId = 0)
        {
            return Add(ObjectTypes.Folder, parentId, new FolderParams { Name = name });
        }

        private static void AddConnection(string name, int parentId)
        {
            ConnectionParams connection = new ConnectionParams();
            connection.GeneralParams.ConnectionName = name;
            connection.GeneralParams.ServerName = name + ".lan";
            Add(ObjectTypes.Connection, parentId, connection);
        }

        /// <summary>
        /// The node of the path below Connections.
        /// </summary>
        private static TreeNode Node(params string[] path)
        {
            TreeNode node = Tree(TopicTypes.RemoteDesktop).TreeViewDataItems.Nodes[0];
            foreach (string text in path)
                node = Child(node, text);
            return node;
        }

        /// <summary>
        /// The names of the connections (or folders) the store holds below the parent.
        /// </summary>
        private static string[] Stored(string element, int parentId)
        {
            string name = element == "Connection" ? "ConnectionName" : "Name";
            return XDocument.Parse(Store()).Descendants(element).Where(e => (int)e.Element("ParentId") == parentId)
                .Select(e => e.Descendants(name).First().Value.Trim()).OrderBy(n => n).ToArray();
        }

        /// <summary>
        /// Runs the action and answers each message box it shows (Yes where it asks) and the
        /// password prompt of an export or import (with "pw"); gives the texts of the message boxes.
        /// </summary>
        private static List<string> Answer(Action action)
        {
            List<string> texts = new List<string>();
            Timer timer = new Timer();
            timer.Interval = 100;
            timer.Tick += delegate
            {
                foreach (Form form in ToList<Form>(Application.OpenForms))
                {
                    if (!form.Visible)
                        continue;
                    if (form.GetType().Name == "MessageBoxForm")
                    {
                        texts.Add((string)form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form));
                        Button yes = ToList<Button>(form.Controls).Find(b => b.Text.Replace("&", "") == "Yes");
                        if (yes != null)
                            yes.PerformClick();
                        else
                            form.Close();
                    }
                    else if (form.GetType().Name == "PasswordDialog")
                    {
                        foreach (TextBox box in ToList<TextBox>(form.Controls))
                            box.Text = "pw";
                        ((Button)form.AcceptButton).PerformClick();
                    }
                }
            };
            timer.Start();
            try
            {
                action();
            }
            finally
            {
                timer.Stop();
            }
            return texts;
        }

        /// <summary>
        /// A key pressed in the control, as the X11 driver queues it for the window that has the
        /// focus, then handled by the message loop.
        /// </summary>
        private static void Press(Control control, Keys key)
        {
            Type xplat = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUI");
            Type message = typeof(Control).Assembly.GetType("System.Windows.Forms.Msg");
            xplat.GetMethod("PostMessage", BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic, null,
                new[] { typeof(IntPtr), message, typeof(IntPtr), typeof(IntPtr) }, null)
                .Invoke(null, new object[] { control.Handle, Enum.ToObject(message, 0x100), (IntPtr)(int)key, IntPtr.Zero });
            Application.DoEvents();
        }

        private static IEnumerable<T> Descendants<T>(Control parent) where T : Control
        {
            foreach (Control control in parent.Controls)
            {
                if (control is T)
                    yield return (T)control;
                foreach (T child in Descendants<T>(control))
                    yield return child;
            }
        }

        /// <summary>
        /// The tree's mouse handlers, as the tree raises them, with the pointer on the node.
        /// </summary>
        private static void Mouse(string handler, TreeNode node, EventArgs e)
        {
            Mouse(handler, new System.Drawing.Point(node.Bounds.X + 5, node.Bounds.Y + node.Bounds.Height / 2), e);
        }

        private static void Mouse(string handler, System.Drawing.Point point, EventArgs e)
        {
            TreeView view = Tree(TopicTypes.RemoteDesktop).TreeViewDataItems;
            Cursor.Position = view.PointToScreen(point);
            typeof(TopicTreeViewControl).GetMethod("m_treeViewDataItems_" + handler, BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(Tree(TopicTypes.RemoteDesktop), new object[] { view, e });
        }

        [Fact]
        public void Desktop_ShowsTopicsWithTreesToolbarAndMenus()
        {
            NavigationPane navigation = DesktopFixture.Field<NavigationPane>("navigationPane1");
            List<TopicTypes> topics = new List<TopicTypes>();
            foreach (BaseItem item in navigation.Items)
                topics.Add((TopicTypes)item.Tag);
            Assert.Contains(TopicTypes.RemoteDesktop, topics);
            Assert.Contains(TopicTypes.Infrastructure, topics);
            foreach (TopicTypes topic in topics)
                Assert.NotEmpty(Tree(topic).TreeViewDataItems.Nodes);
            Assert.Equal(TopicTypes.RemoteDesktop, ((TopicTreeViewControl)navigation.SelectedPanel.Controls[0]).TopicType);
            Assert.NotEmpty(DesktopFixture.Field<Bar>("barToolbar").Items);
            Assert.Equal(topics.Count, DesktopFixture.Field<ButtonItem>("buttonItemTopics").SubItems.Count);
        }

        /// <summary>
        /// New, rename, properties, find and delete on the remote desktop tree, each through the
        /// desktop's menu and the module's dialog, change the module's store; a delete the user
        /// does not confirm changes nothing.
        /// </summary>
        [Fact]
        public void TreeCommands_NewRenamePropertiesFindDelete_ChangeTheStore()
        {
            TopicTreeViewControl tree = Tree(TopicTypes.RemoteDesktop);
            // the tree is built anew after a command: its nodes are read each time
            Func<string, TreeNode> connections = text => text == null ? tree.TreeViewDataItems.Nodes[0] : Child(tree.TreeViewDataItems.Nodes[0], text);
            Select(tree, connections(null));
            ButtonItem newItem = DesktopFixture.Field<ButtonItem>("buttonItemNew");
            Assert.Equal(newItem.SubItems[0].Text, DesktopFixture.Field<ButtonItem>("toolbarNew").Tooltip);
            BaseItem newFolder = null;
            foreach (BaseItem item in newItem.SubItems)
                if (item.Text == "Folder")
                    newFolder = item;

            Dialog<Form>(() => ClickItem(newFolder), dialog =>
            {
                dialog.Controls.Find("m_tbName", true)[0].Text = "Servers";
                ((Button)dialog.Controls.Find("m_bOK", true)[0]).PerformClick();
            });
            WaitFor(() => connections("Servers") != null);
            Assert.Contains("<Name>Servers</Name>", Store());

            Select(tree, connections("Servers"));
            Click("buttonItemRename");
            TextBox label = ToList<TextBox>(tree.TreeViewDataItems.Controls)[0];
            label.Text = "Hosts";
            connections("Servers").EndEdit(false);
            Assert.NotNull(connections("Hosts"));
            Assert.Contains("<Name>Hosts</Name>", Store());
            Assert.DoesNotContain("<Name>Servers</Name>", Store());

            Dialog<Form>(() => Click("buttonItemProperties"), dialog =>
            {
                dialog.Controls.Find("m_tbDescription", true)[0].Text = "the hosts of the lab";
                ((Button)dialog.Controls.Find("m_bOK", true)[0]).PerformClick();
            });
            Assert.Contains("the hosts of the lab", Store());

            Select(tree, connections(null));
            Click("buttonItemFind");
            Form find = ToList<Form>(Application.OpenForms).Find(form => form is DialogFind);
            find.Controls.Find("textBoxFindWhat", true)[0].Text = "hosts";
            ((Button)find.Controls.Find("buttonFind", true)[0]).PerformClick();
            find.Close();
            Assert.Same(connections("Hosts"), tree.GetSelectedTreeNode());

            Select(tree, connections("Hosts"));
            Dialog<Form>(() => Click("buttonItemDelete"), dialog => dialog.DialogResult = DialogResult.No);
            Assert.Contains("<Name>Hosts</Name>", Store());
            Dialog<Form>(() => Click("buttonItemDelete"), dialog => dialog.DialogResult = DialogResult.Yes);
            WaitFor(() => connections("Hosts") == null);
            Assert.DoesNotContain("<Name>Hosts</Name>", Store());
        }

        /// <summary>
        /// Dragging a node near the bottom edge scrolls through user32, which Mono lacks; the drag
        /// goes on.
        /// </summary>
        [Fact]
        public void DragOver_AtTheBottomEdge_GoesOnWithoutUser32()
        {
            TopicTreeViewControl tree = Tree(TopicTypes.RemoteDesktop);
            TreeView view = tree.TreeViewDataItems;
            System.Drawing.Point bottom = view.PointToScreen(new System.Drawing.Point(5, view.Height - 2));
            Cursor.Position = bottom;
            DragEventArgs drag = new DragEventArgs(new DataObject(view.Nodes[0]), 0, bottom.X, bottom.Y, DragDropEffects.Move, DragDropEffects.Move);
            typeof(TopicTreeViewControl).GetMethod("m_treeViewDataItems_DragOver", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(tree, new object[] { view, drag });
            Assert.Equal(DragDropEffects.None, drag.Effect);
        }

        /// <summary>
        /// Two connections copied and a folder with a child cut, each through the desktop's menu
        /// and pasted into another folder: the clipboard holds the tree's mark, so Paste is
        /// offered, and the store holds the copies and the moved folder there.
        /// </summary>
        [Fact]
        public void CopyAndCut_ThenPaste_PutTheItemsIntoAnotherFolder()
        {
            TopicTreeViewControl tree = Tree(TopicTypes.RemoteDesktop);
            int source = AddFolder("PasteSource");
            AddConnection("cp1", source);
            AddConnection("cp2", source);
            AddConnection("cp3", AddFolder("PasteChild", source));
            int target = AddFolder("PasteTarget");

            tree.SelectedNodes = new ArrayList { Node("PasteSource", "cp1"), Node("PasteSource", "cp2") };
            tree.SwitchMultiSelectMode(true);
            Click("buttonItemCopy");
            Select(tree, Node("PasteTarget"));
            Assert.True(DesktopFixture.Field<ButtonItem>("buttonItemPaste").Enabled);
            Click("buttonItemPaste");
            // the copies are made by the tree's worker; the tree is read again once it has ended
            System.ComponentModel.BackgroundWorker copying = (System.ComponentModel.BackgroundWorker)typeof(TopicTreeViewControl)
                .GetField("backgroundWorkerNewItems", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(tree);
            WaitFor(() => !copying.IsBusy);
            Assert.Equal(new[] { "cp1", "cp2" }, Stored("Connection", target));

            Select(tree, Node("PasteSource", "PasteChild"));
            Click("buttonItemCut");
            Select(tree, Node("PasteTarget"));
            Click("buttonItemPaste");
            Assert.Equal(new[] { "PasteChild" }, Stored("Folder", target));
            Assert.Equal(new[] { "cp1", "cp2" }, Stored("Connection", source));
        }

        /// <summary>
        /// An empty name, for a new folder or in a rename, is refused with the program's message
        /// by the naming rules of the remote desktop items; the store keeps no nameless folder.
        /// </summary>
        [Fact]
        public void EmptyName_OfANewFolderOrARename_IsRefused()
        {
            TopicTreeViewControl tree = Tree(TopicTypes.RemoteDesktop);
            int folder = AddFolder("Named");
            string refused = string.Format(GetResources.ResError("NodeNameValidation.Min.Text"), string.Empty, 1);

            Select(tree, Node("Named"));
            Click("buttonItemRename");
            ToList<TextBox>(tree.TreeViewDataItems.Controls)[0].Text = string.Empty;
            Assert.Equal(new[] { refused }, Answer(() => Node("Named").EndEdit(false)));

            Select(tree, Node());
            BaseItem newFolder = ToList<BaseItem>(DesktopFixture.Field<ButtonItem>("buttonItemNew").SubItems).Find(item => item.Text == "Folder");
            Dialog<Form>(() => ClickItem(newFolder), dialog =>
                Assert.Equal(new[] { refused }, Answer(() => ((Button)dialog.Controls.Find("m_bOK", true)[0]).PerformClick())));
            Assert.Contains("Named", Stored("Folder", 0));
            Assert.DoesNotContain(string.Empty, Stored("Folder", 0));
        }

        /// <summary>
        /// F2 pressed in the tree reaches the desktop's Rename item, whose shortcut it is: the
        /// selected node opens for editing.
        /// </summary>
        [Fact]
        public void F2_InTheTree_RenamesTheSelectedNode()
        {
            TopicTreeViewControl tree = Tree(TopicTypes.RemoteDesktop);
            AddFolder("F2Folder");
            Select(tree, Node("F2Folder"));
            Press(tree.TreeViewDataItems, Keys.F2);
            Assert.True(Node("F2Folder").IsEditing);
            Node("F2Folder").EndEdit(true);
        }

        /// <summary>
        /// The connections of a folder exported to a file through the export wizard of the
        /// desktop's menu, then imported into another folder through the import wizard: the
        /// feature page leads on to the file page, and the store holds the imported connections.
        /// </summary>
        [Fact]
        public void ExportAndImportWizards_CopyTheConnectionsOfAFolderThroughAFile()
        {
            TopicTreeViewControl tree = Tree(TopicTypes.RemoteDesktop);
            int source = AddFolder("ExportSource");
            AddConnection("ex1", source);
            AddConnection("ex2", source);
            int target = AddFolder("ImportTarget");
            string file = Path.Combine(Path.GetTempPath(), "vccdesktop-export.vre");
            File.Delete(file);
            Action<DialogWizardTemplate> firstFeatureToFile = wizard =>
            {
                Descendants<ListBox>(wizard).Single().SelectedIndex = 0;
                Assert.NotEqual(ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Button_Finish), wizard.buttonNext.Text);
                wizard.buttonNext.PerformClick();
                Descendants<TextBox>(wizard).First(box => box.Visible).Text = file;
                wizard.buttonNext.PerformClick();
            };

            Select(tree, Node("ExportSource"));
            Answer(() => Dialog(() => Click("buttonItemExport"), firstFeatureToFile));
            Assert.True(File.Exists(file));
            Select(tree, Node("ImportTarget"));
            Answer(() => Dialog(() => Click("buttonItemImport"), firstFeatureToFile));
            Assert.Equal(new[] { "ex1", "ex2" }, Stored("Connection", target));
        }

        /// <summary>
        /// Offline and Take Offline switch the modules to their offline data and back: offline,
        /// both are checked and the logs are closed; online again, the logs open.
        /// </summary>
        [Fact]
        public void OfflineItems_SwitchOfflineAndBackOnline()
        {
            ButtonItem offline = DesktopFixture.Field<ButtonItem>("buttonItemOffline");
            ButtonItem takeOffline = DesktopFixture.Field<ButtonItem>("buttonItemTakeOffline");
            ClickItem(offline);
            Assert.True(GetXmlConfiguration.OfflineMode);
            Assert.True(takeOffline.Checked);
            Assert.False(DesktopFixture.Field<ButtonItem>("buttonItemLogs").Enabled);
            ClickItem(takeOffline);
            Assert.False(GetXmlConfiguration.OfflineMode);
            Assert.False(offline.Checked);
            Assert.True(DesktopFixture.Field<ButtonItem>("buttonItemLogs").Enabled);
        }

        /// <summary>
        /// The program's start attaches its handler of unhandled exceptions, which reports them
        /// with the program's message.
        /// </summary>
        [Fact]
        public void Main_AttachesTheUnhandledExceptionHandler()
        {
            Type desktop = DesktopFixture.Desktop.GetType();
            // the start that only shows the command line help
            Answer(() => desktop.GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { new[] { "/?" } }));
            Delegate handlers = (Delegate)typeof(AppDomain).GetField("UnhandledException", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(AppDomain.CurrentDomain);
            Delegate handler = handlers.GetInvocationList().Single(d => d.Method.DeclaringType == desktop);
            List<string> texts = Answer(() => handler.DynamicInvoke(AppDomain.CurrentDomain, new UnhandledExceptionEventArgs(new InvalidOperationException("lost"), false)));
            Assert.Contains(GetResources.ResError("Desktop.UnknownException.Error"), Assert.Single(texts));
        }

        /// <summary>
        /// A folder dragged onto another folder, through the tree's mouse and drag handlers, moves
        /// there in the store.
        /// </summary>
        [Fact]
        public void DragAndDrop_OfAFolderOntoAnother_MovesIt()
        {
            AddFolder("Dragged");
            int target = AddFolder("DropHere");
            Mouse("MouseDown", Node("Dragged"), new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0));
            DragEventArgs drag = new DragEventArgs(new DataObject(Node("Dragged")), 0, 0, 0, DragDropEffects.Move, DragDropEffects.None);
            Mouse("DragOver", Node("DropHere"), drag);
            Assert.Equal(DragDropEffects.Move, drag.Effect);
            Mouse("DragDrop", Node("DropHere"), drag);
            Assert.Equal(new[] { "Dragged" }, Stored("Folder", target));
            // the next click lands on no node
            Mouse("MouseDown", new System.Drawing.Point(5, Tree(TopicTypes.RemoteDesktop).TreeViewDataItems.Height - 2), new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0));
        }

        /// <summary>
        /// Protection Mode with a password keeps a private and a shared credential; the next start
        /// asks for the password: a wrong one gets the program's message, the right one with
        /// Change password logs on under a new one. Protection Mode again goes back to the Windows
        /// account, and the next start passes through; the credentials read back each time.
        /// </summary>
        [Fact]
        public void ProtectionMode_WithAPasswordAndBack_KeepsTheCredentialsAndTheLogin()
        {
            int own = Add(ObjectTypes.TN_Credential_Private, -1, new CredentialsParams { Name = "own", UserName = "me", PasswordPrompt = false, Private = true, Password = vSecureIT2.SetClearTextPassword("private") });
            int shared = Add(ObjectTypes.TN_Credential, -1, new CredentialsParams { Name = "team", UserName = "we", PasswordPrompt = false, Private = false, Password = vSecureIT2.SetClearTextPassword("shared") });
            Action readBack = () =>
            {
                XMLStoreProvider store = new XMLStoreProvider();
                Assert.Equal("private", vSecureIT2.GetClearTextPassword(store.GetCredentials(own).Password));
                Assert.Equal("shared", vSecureIT2.GetClearTextPassword(store.GetCredentials(shared).Password));
            };
            Func<string, Action<DialogChangePwd>> newPassword = password => dialog =>
            {
                foreach (TextBox box in ToList<TextBox>(dialog.Controls).Skip(1))
                    box.Text = password;
                ((Button)dialog.AcceptButton).PerformClick();
            };
            // the steps of the next start in file mode, up to its choice of the login
            Func<bool> nextStartPassesThrough = () =>
            {
                vSecureIT2.InitializeWithStandardPwd();
                GetPreferences.LoadConfigurationFromDatabase();
                return GetPreferences.GetValueAsInt32(PreferencesTypes.USERMANTYPE) != 2;
            };
            ButtonItem protectionMode = DesktopFixture.Field<ButtonItem>("buttonItemProtectionMode");
            Assert.True(protectionMode.Visible);

            Dialog(() => ClickItem(protectionMode), newPassword("first"));
            readBack();
            Assert.False(nextStartPassesThrough());
            DialogResult login = DialogResult.None;
            List<string> messages = null;
            Dialog<DialogLogin>(() => login = new DialogLogin(LoginState.NormalLogon).ShowDialog(), dialog =>
            {
                Button ok = (Button)dialog.Controls.Find("buttonLogin", true)[0];
                dialog.Controls.Find("textBoxPassword", true)[0].Text = "wrong";
                messages = Answer(() => ok.PerformClick());
                dialog.Controls.Find("textBoxPassword", true)[0].Text = "first";
                ((CheckBox)dialog.Controls.Find("checkBoxChangePassword", true)[0]).Checked = true;
                Dialog(() => ok.PerformClick(), newPassword("second"));
            });
            Assert.Equal(new[] { GetResources.ResError("DialogLogin.File.WrongPassword.Text") }, messages);
            Assert.Equal(DialogResult.OK, login);
            readBack();

            ClickItem(protectionMode);
            Assert.True(nextStartPassesThrough());
            UserLogin.InitPassThrough();
            readBack();
        }

        private static List<T> ToList<T>(System.Collections.IEnumerable items)
        {
            List<T> list = new List<T>();
            foreach (object item in items)
                if (item is T)
                    list.Add((T)item);
            return list;
        }

        /// <summary>
        /// The administration dialogs of the desktop's menu open and show the data of file mode:
        /// the preferences with the pages of the loaded modules, the loaded modules, the
        /// environment in use.
        /// </summary>
        [Fact]
        public void AdminDialogs_ShowTheirData()
        {
            Dialog<DialogPreferences>(() => Click("buttonItemOptions"), dialog =>
            {
                TabControl pages = ToList<TabControl>(dialog.Controls)[0];
                Assert.Equal(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetPreferencesTabPages().Count, pages.TabPages.Count);
                Assert.Contains(pages.TabPages.Cast<TabPage>(), page => page.Controls[0] is NonTrustedDomains);
                // two accounts added for one domain, and the second edited: the first stays
                NonTrustedDomains domains = (NonTrustedDomains)pages.TabPages.Cast<TabPage>().Single(page => page.Controls[0] is NonTrustedDomains).Controls[0];
                Func<string, object> field = name => typeof(NonTrustedDomains).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(domains);
                ListView list = (ListView)field("listViewEx1");
                Action<string, string> account = (button, user) => Dialog<DialogNonTrustedDomain>(() => ClickItem((BaseItem)field(button)), edit =>
                {
                    ToList<TextBox>(edit.Controls)[0].Text = "lab";
                    ToList<TextBox>(edit.Controls)[1].Text = user;
                    ToList<Button>(edit.Controls)[0].PerformClick();
                });
                account("buttonItemAdd", "ann");
                account("buttonItemAdd", "bob");
                list.Items[list.Items.Count - 1].Selected = true;
                account("buttonItemEdit", "cid");
                Assert.Equal(new[] { "ann", "cid" }, list.Items.Cast<ListViewItem>().Skip(list.Items.Count - 2).Select(item => item.SubItems[1].Text));
            });
            Dialog<DialogInfoAbout>(() => Click("buttonItemInfoAbout"), dialog =>
                Assert.Equal(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.Modules.Count, ((ListView)dialog.Controls[0]).Items.Count));
            Dialog<DialogDatabaseManager>(() => Click("buttonItemEnvironments"), dialog =>
                Assert.Equal(GetDbProvider.GetConnectionString(), ToList<TextBox>(dialog.Controls)[0].Text));
        }
    }
}
