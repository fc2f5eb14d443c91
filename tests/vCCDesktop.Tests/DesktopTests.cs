using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using prileno.vCCAPI;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCDesktopFrontend.Dialogs;
using Xunit;

namespace prileno.vCCDesktop.Tests
{
    public class DesktopTests
    {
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
        /// Clicks a menu item that opens a modal dialog and hands the open dialog to the check,
        /// then closes it.
        /// </summary>
        private static void ClickDialog<T>(string item, Action<T> check) where T : Form
        {
            bool seen = false;
            Timer timer = new Timer();
            timer.Interval = 200;
            timer.Tick += delegate
            {
                foreach (Form form in Application.OpenForms)
                    if (form is T)
                    {
                        timer.Stop();
                        seen = true;
                        check((T)form);
                        form.Close();
                        return;
                    }
            };
            timer.Start();
            Click(item);
            timer.Stop();
            Assert.True(seen, typeof(T).Name + " opened");
        }

        [Fact]
        public void Desktop_ShowsTopicsWithTreesToolbarAndMenus()
        {
            NavigationPane navigation = DesktopFixture.Field<NavigationPane>("navigationPane1");
            List<TopicTypes> topics = new List<TopicTypes>();
            foreach (BaseItem item in navigation.Items)
                topics.Add((TopicTypes)item.Tag);
            Assert.Contains(TopicTypes.RemoteDesktop, topics);
            foreach (TopicTypes topic in topics)
                Assert.NotEmpty(Tree(topic).TreeViewDataItems.Nodes);
            Assert.Equal(TopicTypes.RemoteDesktop, ((TopicTreeViewControl)navigation.SelectedPanel.Controls[0]).TopicType);
            Assert.NotEmpty(DesktopFixture.Field<Bar>("barToolbar").Items);
            Assert.Equal(topics.Count, DesktopFixture.Field<ButtonItem>("buttonItemTopics").SubItems.Count);
        }

        [Fact]
        public void TreeCommands_FollowTheSelectedRemoteDesktopNode()
        {
            TopicTreeViewControl tree = Tree(TopicTypes.RemoteDesktop);
            tree.TreeViewDataItems.SelectedNode = tree.TreeViewDataItems.Nodes[0];
            ButtonItem newItem = DesktopFixture.Field<ButtonItem>("buttonItemNew");
            Assert.NotEmpty(newItem.SubItems);
            Assert.Equal(newItem.SubItems[0].Text, DesktopFixture.Field<ButtonItem>("toolbarNew").Tooltip);

            Click("buttonItemFind");
            Form find = ToList(Application.OpenForms).Find(form => form is DialogFind);
            Assert.NotNull(find);
            find.Close();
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

        private static List<Form> ToList(FormCollection forms)
        {
            List<Form> list = new List<Form>();
            foreach (Form form in forms)
                list.Add(form);
            return list;
        }

        [Fact]
        public void AdminDialogs_ShowTheirData()
        {
            ClickDialog<DialogInfoAbout>("buttonItemInfoAbout", dialog =>
                Assert.Equal(prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.Modules.Count, ((ListView)dialog.Controls[0]).Items.Count));
        }
    }
}
