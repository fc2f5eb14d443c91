using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Timer = System.Windows.Forms.Timer;
using DevComponents.DotNetBar;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCDesktopFrontend.Dialogs;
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
            });
            Dialog<DialogInfoAbout>(() => Click("buttonItemInfoAbout"), dialog =>
                Assert.Equal(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.Modules.Count, ((ListView)dialog.Controls[0]).Items.Count));
            Dialog<DialogDatabaseManager>(() => Click("buttonItemEnvironments"), dialog =>
                Assert.Equal(GetDbProvider.GetConnectionString(), ToList<TextBox>(dialog.Controls)[0].Text));
        }
    }
}
