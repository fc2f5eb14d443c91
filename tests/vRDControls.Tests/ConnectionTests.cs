/*
 * Clicks the connection tab page's context menu the way a user does and checks which client
 * windows, sessions and processes result. ConnectionMenu.Click opens the menu and walks nested
 * items by their resource texts before clicking the last one. AnswerYes answers the modal question
 * an action shows, and Opened requires exactly one document for a connection. The tests start from
 * MenuTree.Open. They change stored connections through StoreConnection and SaveConnection, and
 * they set profile values in try blocks whose finally resets them.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using Thread = System.Threading.Thread;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using prileno.vCCAPI.Common;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.DockControls;
using prileno.vRDControls.TabPages;
using RDClients;
using TD.SandDock;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The context menu the connection tab page adds to the tree, clicked as the user does.
    /// </summary>
    public static class ConnectionMenu
    {
        /// <summary>
        /// Item texts are looked up in the resources of the assembly that holds MenuHandler, so
        /// they match the texts the menu shows.
        /// </summary>
        public static readonly ResourceManager Strings = new ResourceManager("prileno.vRDControls.Properties.Resources", typeof(MenuHandler).Assembly);

        /// <summary>
        /// Opens the tree's context menu on the selected nodes and clicks the item reached through
        /// the items named by the resource keys.
        /// </summary>
        public static void Click(TopicTreeViewControl tree, params string[] keys)
        {
            ContextMenuStrip menu = tree.TreeViewDataItems.ContextMenuStrip;
            // a right click on the tree makes it the menu's source (Mono sets it only then)
            typeof(ContextMenuStrip).GetMethod("SetSourceControl", BindingFlags.Instance | BindingFlags.NonPublic)?.Invoke(menu, new object[] { tree.TreeViewDataItems });
            // The menu is shown before the search, so the items are read as they are when the menu
            // opens on the selected nodes.
            menu.Show(tree.TreeViewDataItems, new Point(1, 1));
            ToolStripItemCollection items = menu.Items;
            ToolStripMenuItem item = null;
            // Every key after the first opens the drop-down of the item found so far and searches
            // inside it. For example, (CONNECT, "Connection_MenuExtension_ConnectInTabView") finds
            // the connect item, opens its drop-down and then finds the tab item.
            foreach (string key in keys)
            {
                if (item != null)
                {
                    item.ShowDropDown();
                    items = item.DropDownItems;
                }
                string text = Strings.GetString(key);
                // First throws when no item has the text, which fails the test.
                item = items.OfType<ToolStripMenuItem>().First(i => i.Text == text);
            }
            // The menu is closed before the click; the Enabled assertion reports the item's text
            // when it fails.
            menu.Close();
            Assert.True(item.Enabled, item.Text);
            item.PerformClick();
            // Runs the messages the click posted before the caller checks the result.
            Application.DoEvents();
        }

        /// <summary>
        /// Runs the action and answers the question box it shows with Yes.
        /// </summary>
        public static void AnswerYes(Action action)
        {
            // A Forms timer ticks only while messages are pumped, which the modal box's own loop
            // does inside action. The first tick that finds a visible modal form stops the timer
            // and answers Yes. seen makes the test fail when no question was shown.
            bool seen = false;
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += delegate
            {
                Form box = Application.OpenForms.OfType<Form>().FirstOrDefault(f => f.Visible && f.Modal);
                if (box == null)
                    return;
                timer.Stop();
                seen = true;
                Yes(box);
            };
            timer.Start();
            action();
            timer.Stop();
            Assert.True(seen, "question asked");
        }

        /// <summary>
        /// Searches the box's controls depth first for a button whose DialogResult is Yes and
        /// clicks the first one found. Without such a button, setting the form's DialogResult to
        /// Yes closes it instead.
        /// </summary>
        private static void Yes(Form box)
        {
            Stack<Control> controls = new Stack<Control>(new[] { box });
            while (controls.Count > 0)
            {
                Control control = controls.Pop();
                if (control is Button && ((Button)control).DialogResult == DialogResult.Yes)
                {
                    ((Button)control).PerformClick();
                    return;
                }
                foreach (Control child in control.Controls)
                    controls.Push(child);
            }
            box.DialogResult = DialogResult.Yes;
        }

        /// <summary>
        /// Fails unless exactly one document is open for the connection id, and returns that
        /// document.
        /// </summary>
        public static IConnectionDocument Opened(int id)
        {
            return Assert.Single(MenuHandler.ConnectionManager.GetOpenedConnections(id));
        }
    }

    public class ConnectionTests
    {
        /// <summary>
        /// Resource keys of the "connect with protocol" and "connect" submenus.
        /// </summary>
        private const string VIA = "Connection_MenuExtension_ConnectWithProtocols_Root";
        private const string CONNECT = "Connection_MenuExtension_Connect_Root";

        [Fact]
        public void ConnectVia_OpensTheClientOfEachProtocol()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            int id = MenuTree.ConnectionId;
            // For each protocol, the client control and the server's active session must both
            // report it; after Disconnect the session must be inactive.
            foreach (string protocol in new[] { "RDP", "ICA", "VNC" })
            {
                ConnectionMenu.Click(tree, VIA, "Connection_MenuExtension_ConnectVia" + protocol);
                Assert.Equal(protocol, ((RemoteClientControlBase)ConnectionMenu.Opened(id).ClientControl).Controls.OfType<RemoteClientControl>().Single().Protocol);
                TerminalSession session = TerminalServer.EnumerateSessions(ConnectionMenu.Opened(id).ConnectionParams.GeneralParams.ServerName).Single(s => s.Active);
                Assert.Equal(protocol, session.Protocol);
                ConnectionMenu.Click(tree, "Connection_MenuExtension_Disconnect");
                Assert.False(session.Active);
            }

            // HTTP has its own client control and creates no session to check.
            ConnectionMenu.Click(tree, VIA, "Connection_MenuExtension_ConnectViaHTTP");
            Assert.IsType<HttpClientControl>(ConnectionMenu.Opened(id).ClientControl);
            ConnectionMenu.Click(tree, "Connection_MenuExtension_Disconnect");

            // SSH and Telnet run in PuTTY when the profile says so
            ProfileData.SetValue(ProfileKeys.CaiWshClient, true);
            try
            {
                foreach (string protocol in new[] { "SSH", "Telnet" })
                {
                    ConnectionMenu.Click(tree, VIA, "Connection_MenuExtension_ConnectVia" + protocol);
                    Process putty = ((SSHTelnetClientControlPutty)ConnectionMenu.Opened(id).ClientControl).PuttyProcess;
                    // The arguments must hold "-ssh -P 22" or "-telnet -P 23" and end with the
                    // server name.
                    Assert.Contains("-" + protocol.ToLower() + " -P " + (protocol == "SSH" ? "22" : "23"), putty.StartInfo.Arguments);
                    Assert.EndsWith(ConnectionMenu.Opened(id).ConnectionParams.GeneralParams.ServerName, putty.StartInfo.Arguments);
                    ConnectionMenu.Click(tree, "Connection_MenuExtension_Disconnect");
                    // Disconnect must end the client process within 5 seconds.
                    Assert.True(putty.WaitForExit(5000));
                }
            }
            finally
            {
                ProfileData.SetValue(ProfileKeys.CaiWshClient, false);
            }
            // Every connection opened above has been disconnected.
            Assert.Empty(MenuHandler.ConnectionManager.ConnectionDocuments);
        }

        [Fact]
        public void Connect_OpensInATabASeparateWindowOrFullScreen()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            int id = MenuTree.ConnectionId;
            // A tab docks as a Document, a separate window floats, and full screen sets FullScreen
            // on the client.
            ConnectionMenu.Click(tree, CONNECT, "Connection_MenuExtension_ConnectInTabView");
            ConnectionControl tab = (ConnectionControl)ConnectionMenu.Opened(id);
            Assert.Equal(DockSituation.Document, tab.DockControl.DockSituation);
            ConnectionMenu.Click(tree, "Connection_MenuExtension_Disconnect");

            ConnectionMenu.Click(tree, CONNECT, "Connection_MenuExtension_ConnectInSeparateWindow");
            ConnectionControl window = (ConnectionControl)ConnectionMenu.Opened(id);
            Assert.Equal(DockSituation.Floating, window.DockControl.DockSituation);
            Assert.False(window.Controls.OfType<RdpClientControl>().Single().Controls.OfType<RemoteClientControl>().Single().FullScreen);
            ConnectionMenu.Click(tree, "Connection_MenuExtension_Disconnect");

            ConnectionMenu.Click(tree, CONNECT, "Connection_MenuExtension_ConnectInFullScreen");
            ConnectionControl fullScreen = (ConnectionControl)ConnectionMenu.Opened(id);
            Assert.True(fullScreen.Controls.OfType<RdpClientControl>().Single().Controls.OfType<RemoteClientControl>().Single().FullScreen);
            ConnectionMenu.Click(tree, "Connection_MenuExtension_Disconnect");
            // Each disconnect disposed the dock control of its window.
            Assert.True(tab.DockControl.IsDisposed && window.DockControl.IsDisposed && fullScreen.DockControl.IsDisposed);
        }

        [Fact]
        public void ReconnectAndConnectAll_KeepTheProtocolAndOpenEachConnectionOnce()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // Reconnect must create a new document but keep VNC, the protocol the first connect
            // used.
            ConnectionMenu.Click(tree, VIA, "Connection_MenuExtension_ConnectViaVNC");
            IConnectionDocument first = ConnectionMenu.Opened(MenuTree.ConnectionId);
            ConnectionMenu.Click(tree, "Connection_MenuExtension_Reconnect");
            IConnectionDocument second = ConnectionMenu.Opened(MenuTree.ConnectionId);
            Assert.NotSame(first, second);
            Assert.IsType<VNCClientControl>(second.ClientControl);
            // the window's own toolbar reconnects it in place
            ((ConnectionControl)second).Controls.OfType<ToolStrip>().Single().Items[0].PerformClick();
            ConnectionControl third = (ConnectionControl)ConnectionMenu.Opened(MenuTree.ConnectionId);
            Assert.NotSame(second, third);
            Assert.True(third.DockControl.IsOpen);
            Assert.IsType<VNCClientControl>(third.ClientControl);
            // third is now the open document that Connect All must leave untouched.
            second = third;

            // connect all in the folder opens the other connection and leaves the open one
            ProfileData.SetValue(ProfileKeys.ConnectAllWithoutDelay, true);
            MenuTree.Select(tree, MenuTree.FolderId);
            // Connect All asks for confirmation; afterwards the open document is the same
            // instance, and the second connection has exactly one document.
            ConnectionMenu.AnswerYes(() => ConnectionMenu.Click(tree, "Connection_MenuExtension_ConnectAll"));
            Assert.Same(second, ConnectionMenu.Opened(MenuTree.ConnectionId));
            ConnectionMenu.Opened(MenuTree.SecondConnectionId);

            // Disconnect All also asks first and closes every document.
            ConnectionMenu.AnswerYes(() => ConnectionMenu.Click(tree, "Connection_MenuExtension_DisconnectAll"));
            Assert.Empty(MenuHandler.ConnectionManager.ConnectionDocuments);
        }

        [Fact]
        public void Connect_OpensNothingWhenThePasswordPromptIsCancelledOrTheProtocolUnknown()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // The connection switches to the test credential, whose password is asked for on
            // connect.
            ConnectionParams connection = StoreConnection(MenuTree.ConnectionId);
            connection.CredentialsParams.CredentialsUsage = CredentialsUsage.Personal;
            connection.CredentialsParams.CredentialsId = MenuTree.CredentialId;
            SaveConnection(connection);
            // Cancelling the password prompt must leave no document open.
            MenuTree.Answer<PasswordPromptDialog>(() => ConnectionMenu.Click(tree, CONNECT, "Connection_MenuExtension_ConnectInTabView"),
                dialog => dialog.CancelButton.PerformClick());
            Assert.Empty(MenuHandler.ConnectionManager.ConnectionDocuments);

            MenuTree.Answer<PasswordPromptDialog>(() => ConnectionMenu.Click(tree, CONNECT, "Connection_MenuExtension_ConnectInTabView"),
                dialog =>
                {
                    // The first text box takes the user name and the last one the password; the
                    // name must reach the client control.
                    dialog.Controls[0].Controls.OfType<TextBox>().First().Text = "tester";
                    dialog.Controls[0].Controls.OfType<TextBox>().Last().Text = "secret";
                    dialog.AcceptButton.PerformClick();
                });
            Assert.Equal("tester", ((Control)ConnectionMenu.Opened(MenuTree.ConnectionId).ClientControl).Controls.OfType<RemoteClientControl>().Single().UserName);
            // Disconnects directly through the handler instead of the menu.
            MenuHandler.OnDisconnectFromServer(MenuTree.ConnectionId);

            connection.CredentialsParams.CredentialsUsage = CredentialsUsage.Inherit;
            // A protocol value cast from an int; the connect path is expected to reject it with a
            // NotSupportedException that reaches the trace output.
            connection.GeneralParams.DefaultProtocol = (ConnectionProtocol)42;
            SaveConnection(connection);
            List<string> log = new List<string>();
            // The listener is removed in finally so its log doesn't collect output from later
            // tests.
            TraceListener listener = new LogListener(log);
            Trace.Listeners.Add(listener);
            try
            {
                // Any boxes the failed connect shows are collected and ignored; only the trace log
                // is checked.
                MenuTree.Messages(() => ConnectionMenu.Click(tree, CONNECT, "Connection_MenuExtension_ConnectInTabView"));
            }
            finally
            {
                Trace.Listeners.Remove(listener);
            }
            Assert.Empty(MenuHandler.ConnectionManager.ConnectionDocuments);
            Assert.Contains(log, line => line.Contains("NotSupportedException"));
        }

        /// <summary>
        /// Makes the connection a Telnet connection to a port of this machine where nothing
        /// listens.
        /// </summary>
        private static void TelnetToAClosedPort(int id)
        {
            // The system picks a free loopback port, the connection is pointed at it, and the
            // listener is stopped before saving, so nothing listens there.
            System.Net.Sockets.TcpListener listener = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            listener.Start();
            ConnectionParams connection = StoreConnection(id);
            connection.GeneralParams.ServerName = System.Net.IPAddress.Loopback.ToString();
            connection.GeneralParams.DefaultProtocol = ConnectionProtocol.Telnet;
            connection.TelnetParams.Port = ((System.Net.IPEndPoint)listener.LocalEndpoint).Port.ToString();
            listener.Stop();
            SaveConnection(connection);
        }

        private static bool AnyWindowOpen()
        {
            // True when a live, open dock control holds a connection window or an external
            // application window.
            return ((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).GetDockControls()
                .Any(c => !c.IsDisposed && c.IsOpen && c.Controls.Cast<Control>().Any(w => w is ConnectionControl || w is ExternalAppControl));
        }

        [Fact]
        public void Connect_ThatFailsShowsTheErrorAndLeavesNoWindow()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            TelnetToAClosedPort(MenuTree.ConnectionId);
            // One error box is expected, starting with the resource text for a failed connect.
            List<string> messages = MenuTree.Messages(() => ConnectionMenu.Click(tree, VIA, "Connection_MenuExtension_ConnectViaTelnet"));
            Assert.StartsWith(ConnectionMenu.Strings.GetString("Message_ErrorOccurredOnConnect"), Assert.Single(messages));
            Assert.Empty(MenuHandler.ConnectionManager.ConnectionDocuments);
            Assert.False(AnyWindowOpen());
        }

        [Fact]
        public void ConnectAll_GoesOnPastAConnectionThatFails()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            TelnetToAClosedPort(MenuTree.ConnectionId);
            ProfileData.SetValue(ProfileKeys.ConnectAllWithoutDelay, true);
            MenuTree.Select(tree, MenuTree.FolderId);
            // The first connection fails and shows its boxes, while the second still opens.
            Assert.Equal(2, MenuTree.Messages(() => ConnectionMenu.Click(tree, "Connection_MenuExtension_ConnectAll")).Count);
            Assert.False(MenuHandler.ConnectionManager.IsConnectionOpened(MenuTree.ConnectionId));
            ConnectionMenu.Opened(MenuTree.SecondConnectionId);
            // Closes the second connection so no document is left open.
            MenuHandler.ConnectionManager.DisconnectAll();
        }

        [Fact]
        public void StartExternalApp_ThatCannotStartShowsTheError()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            StoreManager.StoreProvider.OpenConnection();
            ExternalAppParams app = StoreManager.StoreProvider.GetExternalApplication(MenuTree.AppId);
            // A file that cannot be started makes the start fail with a single message and no
            // window.
            app.FileName = "/nonexistent/editor";
            StoreManager.StoreProvider.SetExternalApplication(app.Id, app);
            StoreManager.StoreProvider.CloseConnection();
            StoreManager.ClearCache();

            MenuTree.Select(tree, MenuTree.AppId);
            Assert.Single(MenuTree.Messages(() => ConnectionMenu.Click(tree, "Connection_MenuExtension_Start")));
            Assert.False(AnyWindowOpen());
            Assert.False(MenuHandler.ConnectionManager.HasOpenedConnection(true));
        }

        [Fact]
        public void StartExternalApp_RunsTheProcessWithItsArgumentsInAWindowUntilItEnds()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            string folder = Path.Combine(Path.GetTempPath(), "vRDControls.Tests.ExtApp");
            Directory.CreateDirectory(folder);
            string mark = Path.Combine(folder, "started");
            // File.Delete does nothing when the mark is missing, so the first run needs no check.
            File.Delete(mark);
            StoreManager.StoreProvider.OpenConnection();
            ExternalAppParams app = StoreManager.StoreProvider.GetExternalApplication(MenuTree.AppId);
            app.FileName = "/bin/sh";
            // The shell writes its working directory into "started", relative to WorkDir, then
            // sleeps a second; the mark's content proves that both WorkDir and the arguments were
            // used.
            app.Arguments = "-c \"pwd > started; sleep 1\"";
            app.WorkDir = folder;
            StoreManager.StoreProvider.SetExternalApplication(app.Id, app);
            StoreManager.StoreProvider.CloseConnection();
            StoreManager.ClearCache();

            MenuTree.Select(tree, MenuTree.AppId);
            ConnectionMenu.Click(tree, "Connection_MenuExtension_Start");
            // Exactly one dock control must hold the application, titled with the application's
            // display name.
            DockControl window = ((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).GetDockControls().Single(c => c.Controls.OfType<ExternalAppControl>().Any());
            ExternalAppControl control = window.Controls.OfType<ExternalAppControl>().Single();
            Assert.Equal(app.DisplayName, window.Text);
            Assert.True(control.ExtAppProcess.WaitForExit(10000));
            Assert.Equal(folder, File.ReadAllText(mark).Trim());
            // Waits up to 50 × 100 ms = 5 s for the window to close after the process ends.
            for (int i = 0; i < 50 && !window.IsDisposed && window.IsOpen; i++)
            {
                Thread.Sleep(100);
                Application.DoEvents();
            }
            Assert.False(window.IsOpen);
            Assert.False(MenuHandler.ConnectionManager.HasOpenedConnection(true));

            // a connection connected via external application starts its application instead
            ConnectionParams connection = StoreConnection(MenuTree.ConnectionId);
            // ExternalAppId tells the connection which stored application to start.
            connection.ExtAppParams.ExternalAppId = MenuTree.AppId;
            SaveConnection(connection);
            File.Delete(mark);
            MenuTree.Select(tree, MenuTree.ConnectionId);
            ConnectionMenu.Click(tree, VIA, "Connection_MenuExtension_ConnectViaExtApp");
            // Only open dock controls are searched, since the earlier, closed application window
            // may still be listed.
            control = ((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).GetDockControls().Where(c => c.IsOpen)
                .SelectMany(c => c.Controls.OfType<ExternalAppControl>()).Single();
            Assert.True(control.ExtAppProcess.WaitForExit(10000));
            Assert.Equal(folder, File.ReadAllText(mark).Trim());
            // An application window opened through a connection is not counted as a connection
            // document.
            Assert.Empty(MenuHandler.ConnectionManager.ConnectionDocuments);
        }

        [Fact]
        public void Restart_ReopensTheConnectionsOpenAtExit()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // These three profile values are set for this test only; finally turns them off and
            // clears the saved docking layout.
            ProfileData.SetValue(ProfileKeys.ReconnectAfterRestart, true);
            ProfileData.SetValue(ProfileKeys.ExitNoMsg, true);
            ProfileData.SetValue(ProfileKeys.vRDAppRememberAutoT, true);
            try
            {
                ConnectionMenu.Click(tree, VIA, "Connection_MenuExtension_ConnectViaVNC");
                // OnExitModule returns true and closes every connection.
                Assert.True(MenuHandler.OnExitModule());
                Assert.Empty(MenuHandler.ConnectionManager.ConnectionDocuments);

                // the next start opens the same store and restores the window by the saved layout
                MenuTree.Open();
                Assert.IsType<VNCClientControl>(ConnectionMenu.Opened(MenuTree.ConnectionId).ClientControl);
                Assert.True(TerminalServer.EnumerateSessions(ConnectionMenu.Opened(MenuTree.ConnectionId).ConnectionParams.GeneralParams.ServerName).Single(s => s.Active).Protocol == "VNC");
            }
            finally
            {
                ProfileData.SetValue(ProfileKeys.ReconnectAfterRestart, false);
                ProfileData.SetValue(ProfileKeys.ExitNoMsg, false);
                ProfileData.SetValue(ProfileKeys.vRDAppRememberAutoT, false);
                // The layout is cleared so later tests don't reopen this window at start.
                ConfigDb.SaveConfigurationValue(PreferencesTypes.vRD_DockingLayout, string.Empty);
            }
        }

        /// <summary>
        /// Reads the stored parameters of a connection between opening and closing the store.
        /// </summary>
        private static ConnectionParams StoreConnection(int id)
        {
            StoreManager.StoreProvider.OpenConnection();
            ConnectionParams connection = StoreManager.StoreProvider.GetConnection(id);
            StoreManager.StoreProvider.CloseConnection();
            return connection;
        }

        /// <summary>
        /// Writes the connection back and clears the cache, so the next menu action reads the new
        /// values.
        /// </summary>
        private static void SaveConnection(ConnectionParams connection)
        {
            StoreManager.StoreProvider.OpenConnection();
            StoreManager.StoreProvider.SetConnection(connection.Id, connection);
            StoreManager.StoreProvider.CloseConnection();
            StoreManager.ClearCache();
        }

        /// <summary>
        /// Appends every Write and WriteLine message to the list it was given.
        /// </summary>
        private class LogListener : TraceListener
        {
            private readonly List<string> m_Log;
            public LogListener(List<string> log) { m_Log = log; }
            public override void Write(string message) { m_Log.Add(message); }
            public override void WriteLine(string message) { m_Log.Add(message); }
        }
    }
}
