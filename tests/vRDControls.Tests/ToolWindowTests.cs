/*
 * Opens the tool windows of the connection workspace by invoking the module's administration menu
 * functions through reflection, as the desktop's menu items do. Each window is then looked up
 * among the open dock controls and driven: quick connect opens an unstored server, which the
 * logbook, the overview and the find window then show or search. Messages, history and the
 * components check follow. A second test opens a stored connection from the notification icon's
 * context menu.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib.Controls;
using prileno.vRDControls.DockControls;
using prileno.vRDControls.TabPages;
using TD.SandDock;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The tool windows of the connection workspace, opened by the module's administration menu
    /// the way the desktop calls its functions, and the menu of the notification area icon.
    /// </summary>
    public class ToolWindowTests
    {
        /// <summary>
        /// Searches only the direct child controls of each open dock control of the desktop's
        /// SandDockManager; Single throws when no window, or more than one, of type T is open.
        /// </summary>
        public static T Window<T>() where T : Control
        {
            return ((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).GetDockControls()
                .Where(c => c.IsOpen).SelectMany(c => c.Controls.OfType<T>()).Single();
        }

        /// <summary>
        /// Depth-first walk that yields each child before its own descendants.
        /// </summary>
        private static IEnumerable<Control> All(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control grandChild in All(child))
                    yield return grandChild;
            }
        }

        /// <summary>
        /// Runs the remote desktop administration menu function as the desktop's menu item does.
        /// </summary>
        public static void Menu(string startFunction)
        {
            // Exactly one remote desktop menu item may carry the given start function name.
            AdministrationMenuItem item = ModuleAccessor.GetAdministrationMenuItems(TopicTypes.RemoteDesktop).Cast<AdministrationMenuItem>()
                .Single(i => i.FromModule == prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop && i.StartFunction == startFunction);
            // The two true arguments make GetType throw when the class is missing and ignore case
            // in its name.
            Type type = Assembly.LoadFrom(item.AssemblyName).GetType(item.ClassFullName, true, true);
            MethodInfo start = type.GetMethod(item.StartFunction);
            // Static functions are invoked without an instance, others on a new instance built
            // with the parameterless constructor. A function with one parameter receives the menu
            // item's icon; any other function is called with no arguments.
            start.Invoke(start.IsStatic ? null : Activator.CreateInstance(type), start.GetParameters().Length == 1 ? new object[] { item.Icon } : null);
            // Lets pending window messages run, so the window the function opened is in place
            // before the test looks for it.
            Application.DoEvents();
        }

        [Fact]
        public void ToolWindows_OpenFromTheMenuAndDoTheirWork()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            Form desktop = DesktopAccessor.DesktopInterface.DesktopWindow;
            // The desktop window is shown for this test and hidden again in the finally block.
            desktop.Show();
            try
            {
                // the logbook shows the computer of the active connection window
                Menu("ServerLog");

                // quick connect opens a server that is not in the store
                Menu("QuickConnect");
                QuickConnectControl quickConnect = Window<QuickConnectControl>();
                // The first text box of the quick connect window takes the server name.
                All(quickConnect).OfType<TextBox>().First().Text = "adhoc1";
                All(quickConnect).OfType<Button>().Single().PerformClick();
                // The quick-connected server is opened under the fixed QUICKCONNECT_ID, not under
                // a store id.
                Assert.Equal("adhoc1", ConnectionMenu.Opened(QuickConnectControl.QUICKCONNECT_ID).ConnectionParams.GeneralParams.ServerName);
                Assert.Equal("adhoc1", Window<ServerLogControl>().Text);

                Menu("GotoOverview");
                // After the first entry of the overview's context menu runs, the overview must
                // hold one button, for adhoc1.
                Window<OverviewControl>().ContextMenuStrip.Items[0].PerformClick();
                Assert.Equal(new[] { "adhoc1" }, All(Window<OverviewControl>()).OfType<Button>().Select(b => b.Text).ToArray());


                Menu("FindItems");
                FindInTreeViewControl find = Window<FindInTreeViewControl>();
                All(find).OfType<TextBox>().Single(t => t.Name == "textBoxItemFindWhat").Text = "srv2";
                DataGridView grid = All(find).OfType<DataGridView>().Single();
                // The search text must match exactly one row, and that row's tree item must be
                // srv2.
                Assert.Equal("srv2", ((FindItem)Assert.Single(grid.Rows.Cast<DataGridViewRow>()).DataBoundItem).TreeNodeItem.Text);

                Menu("ShowMessages");
                MenuHandler.ConnectionUserControl.AddMessage(new prileno.vRDCommonLib.vRDMessage { Text = "hello" });
                // The added message text has to show up in the second column of the messages list.
                Assert.Contains("hello", All(Window<MessagesControl>()).OfType<ListView>().Single().Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text));

                Menu("ShowHistory");
                // Only checks that exactly one history window is open.
                Window<HistoryControl>();

                // the components check reads the version of each client
                Menu("ComponentsCheck");
                // The expected texts are read by name from the resources of the vRDControls
                // assembly.
                ResourceManager strings = new ResourceManager("prileno.vRDControls.Properties.Resources", typeof(MenuHandler).Assembly);
                ComponentCheckControl check = Window<ComponentCheckControl>();
                // The detail labels are private fields, so they are read by reflection from the
                // open control.
                Func<string, string> label = name => ((Control)typeof(ComponentCheckControl).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(check)).Text;
                Assert.Equal(strings.GetString("DialogComponentsCheck_SSH_Internal_Details_Succeed"), label("labelXSSHDetails"));
                Assert.Equal(strings.GetString("DialogComponentsCheck_VNC_Details_Succeed"), label("labelXVNCDetails"));
            }
            finally
            {
                desktop.Hide();
            }
        }

        [Fact]
        public void TrayMenu_ListsTheConnectionsAndAppsAndConnectsTheClickedOne()
        {
            MenuTree.Open();
            // The tray's menu belongs to the notify icon of the connection user control.
            ContextMenuStrip tray = MenuHandler.ConnectionUserControl.notifyIconConnections.ContextMenuStrip;
            tray.Show(Point.Empty);
            try
            {
                // Groups are the top-level entries that have a submenu.
                List<ToolStripMenuItem> groups = tray.Items.OfType<ToolStripMenuItem>().Where(i => i.DropDownItems.Count > 0).ToList();
                // The Servers folder must appear exactly once across all groups, and the editor
                // app must appear in one of them.
                ToolStripMenuItem folder = groups.SelectMany(g => g.DropDownItems.OfType<ToolStripMenuItem>()).Single(i => i.Text == "Servers");
                Assert.Contains(groups.SelectMany(g => g.DropDownItems.OfType<ToolStripMenuItem>()), i => i.Text == "editor");
                folder.DropDownItems.OfType<ToolStripMenuItem>().Single(i => i.Text == "srv1").PerformClick();
            }
            finally
            {
                tray.Close();
            }
            // Ends by requiring, through ConnectionMenu.Opened, the connection with the id
            // MenuTree holds after the click.
            ConnectionMenu.Opened(MenuTree.ConnectionId);
        }
    }
}
