/*
 * Drives the host administration items of the connection menu and checks what they cause: sessions
 * ending and returning on a Windows host, commands reaching a local sshd, an error box, a message
 * in a session, or a wake-up packet on a UDP port. Each test first calls OpenWithCredentials,
 * which stores a password-bearing credential and points the first connection at it, then selects
 * that connection so ConnectionMenu.Click acts on it. Store edits always follow the same order:
 * OpenConnection, read, change, write back, CloseConnection, ClearCache. ClearCache is what makes
 * the tree and menu handlers see the new values. WaitFor pumps the Windows Forms message loop
 * while polling, because several actions finish only after later UI events.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.Dialogs;
using prileno.vRDControls.TabPages;
using prileno.vSIT2;
using RDClients;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The administration of the hosts from the connection menu: restart, shut down, wake up, and
    /// messages to the users of their sessions.
    /// </summary>
    public class ConnectionAdminTests
    {
        /// <summary>
        /// Resource key of the Windows administration submenu, given to ConnectionMenu.Click as the
        /// first key before the item's own key.
        /// </summary>
        private const string WINDOWS = "Connection_MenuExtension_AdminWindows";

        /// <summary>
        /// The tree with the first connection using the stored credentials, which keep their
        /// password, on the server given (null: the one it was created with).
        /// </summary>
        private static TopicTreeViewControl OpenWithCredentials(string server)
        {
            // MenuTree.Open builds the tree on the test store; everything after it rewrites the
            // first connection and its credential in that store.
            TopicTreeViewControl tree = MenuTree.Open();
            StoreManager.StoreProvider.OpenConnection();
            CredentialsParams creds = StoreManager.StoreProvider.GetCredentials(MenuTree.CredentialId);
            // With the prompt off and a password stored, no password dialog blocks the menu
            // actions that follow.
            creds.PasswordPrompt = false;
            creds.Password = vSecureIT2.SetClearTextPassword("secret");
            StoreManager.StoreProvider.SetCredentials(creds.Id, creds);
            ConnectionParams connection = StoreManager.StoreProvider.GetConnection(MenuTree.ConnectionId);
            // Personal usage together with CredentialsId binds the connection to the credential
            // edited above.
            connection.CredentialsParams.CredentialsUsage = CredentialsUsage.Personal;
            connection.CredentialsParams.CredentialsId = creds.Id;
            connection.GeneralParams.ServerName = server ?? connection.GeneralParams.ServerName;
            // WakeOnLan_SendsTheMagicPacketToTheServerPort expects exactly these six bytes, 0x0A
            // to 0x5F, repeated in its packet.
            connection.GeneralParams.MACAddress = "0A1B2C3D4E5F";
            StoreManager.StoreProvider.SetConnection(connection.Id, connection);
            StoreManager.StoreProvider.CloseConnection();
            // Without clearing the cache, the refreshed tree would still show the connection as it
            // was before these edits.
            StoreManager.ClearCache();
            tree.RefreshTree();
            // Selecting the folder first and the connection last leaves the connection as the node
            // the context menu opens on.
            MenuTree.Select(tree, MenuTree.FolderId);
            MenuTree.Select(tree, MenuTree.ConnectionId);
            return tree;
        }

        /// <summary>
        /// Polls up to 100 times with 50 ms sleeps, about 5 seconds in all, and runs pending UI
        /// events each round. If the condition already holds, it returns at once; if it never
        /// holds, the final Assert fails the test.
        /// </summary>
        private static void WaitFor(Func<bool> condition)
        {
            for (int i = 0; i < 100 && !condition(); i++)
            {
                System.Threading.Thread.Sleep(50);
                Application.DoEvents();
            }
            Assert.True(condition());
        }

        [Fact]
        public void RestartAndShutdownWindows_EndTheSessionsAndARestartReconnects()
        {
            // The tab connection gives "win1" one active session, whose id is compared after the
            // restart.
            TopicTreeViewControl tree = OpenWithCredentials("win1");
            ConnectionMenu.Click(tree, "Connection_MenuExtension_Connect_Root", "Connection_MenuExtension_ConnectInTabView");
            // Single fails unless exactly one session of the host is active.
            int before = TerminalServer.EnumerateSessions("win1").Single(s => s.Active).SessionId;

            // Restart asks for confirmation, which AnswerYes answers with Yes.
            ConnectionMenu.AnswerYes(() => ConnectionMenu.Click(tree, WINDOWS, "Connection_MenuExtension_Restart"));
            // After a restart the connection reopens by itself, and the host ends with exactly one
            // session.
            WaitFor(() => MenuHandler.IsConnectionOpened(MenuTree.ConnectionId) && TerminalServer.EnumerateSessions("win1").Count == 1);
            // A different session id shows that the old session ended and a new one was made.
            Assert.NotEqual(before, TerminalServer.EnumerateSessions("win1").Single(s => s.Active).SessionId);

            ConnectionMenu.AnswerYes(() => ConnectionMenu.Click(tree, WINDOWS, "Connection_MenuExtension_Shutdown"));
            // By the time Click returns, shutdown has closed the connection; the host's sessions
            // disappear later, hence the WaitFor.
            Assert.False(MenuHandler.IsConnectionOpened(MenuTree.ConnectionId));
            WaitFor(() => TerminalServer.EnumerateSessions("win1").Count == 0);
        }

        /// <summary>
        /// Starts the program without the shell, waits for it and fails the test on any nonzero
        /// exit code.
        /// </summary>
        private static void Run(string file, string arguments)
        {
            using (Process process = Process.Start(new ProcessStartInfo(file, arguments) { UseShellExecute = false }))
            {
                process.WaitForExit();
                Assert.Equal(0, process.ExitCode);
            }
        }

        /// <summary>
        /// Restart and shutdown of a Linux host run their command over SSH: an sshd of this test on
        /// a loopback port, which takes the test's key and records each command instead of running
        /// it.
        /// </summary>
        [Fact]
        public void RestartAndShutdownLinux_SendTheCommandsOverSsh()
        {
            // Deleting the directory first means no keys or recorded commands from an earlier run
            // carry over.
            string dir = Path.Combine(Path.GetTempPath(), "vRDControls.Tests.sshd");
            if (Directory.Exists(dir))
                Directory.Delete(dir, true);
            Directory.CreateDirectory(Path.Combine(dir, ".ssh"));
            // sshd needs this directory to exist when it starts.
            Directory.CreateDirectory("/run/sshd");
            // Host key with an empty passphrase (-N ""), created quietly.
            Run("ssh-keygen", "-q -t ed25519 -N \"\" -f " + Path.Combine(dir, "host_key"));
            // The client key goes into dir/.ssh, the place the SSH client searches once HOME
            // points at dir.
            Run("ssh-keygen", "-q -t ed25519 -N \"\" -f " + Path.Combine(dir, ".ssh", "id_ed25519"));
            // The client's public key becomes the only key the server accepts.
            File.Copy(Path.Combine(dir, ".ssh", "id_ed25519.pub"), Path.Combine(dir, "authorized_keys"));
            string commands = Path.Combine(dir, "commands");
            // record.sh appends the command the client asked for ($SSH_ORIGINAL_COMMAND) to the
            // commands file as one line; ForceCommand runs it instead of that command.
            File.WriteAllText(Path.Combine(dir, "record.sh"), "#!/bin/sh\necho \"$SSH_ORIGINAL_COMMAND\" >> " + commands + "\n");
            Run("chmod", "+x " + Path.Combine(dir, "record.sh"));
            // Port 0 lets the system choose a free loopback port; the listener is stopped so sshd
            // can bind that port.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            // Binds sshd to the loopback only and uses the test's host key and authorized keys. It
            // allows key login only, turns off PAM and StrictModes, and forces the recording
            // script.
            File.WriteAllText(Path.Combine(dir, "sshd_config"), string.Join("\n", "Port " + port, "ListenAddress 127.0.0.1", "HostKey " + Path.Combine(dir, "host_key"),
                "PidFile " + Path.Combine(dir, "sshd.pid"), "AuthorizedKeysFile " + Path.Combine(dir, "authorized_keys"), "PermitRootLogin prohibit-password",
                "PasswordAuthentication no", "UsePAM no", "StrictModes no", "ForceCommand " + Path.Combine(dir, "record.sh")) + "\n");
            // -D keeps sshd in the foreground as a child process, so Kill in finally stops it; -E
            // writes its log to sshd.log.
            Process sshd = Process.Start(new ProcessStartInfo("/usr/sbin/sshd", "-D -E " + Path.Combine(dir, "sshd.log") + " -f " + Path.Combine(dir, "sshd_config")) { UseShellExecute = false });
            // Kept so that HOME can be restored both on success and in finally.
            string home = Environment.GetEnvironmentVariable("HOME");
            try
            {
                // A SocketException means sshd is not accepting connections yet, so WaitFor
                // retries until it is.
                WaitFor(() => { try { using (new TcpClient("127.0.0.1", port)) return true; } catch (SocketException) { return false; } });
                TopicTreeViewControl tree = OpenWithCredentials("127.0.0.1");
                StoreManager.StoreProvider.OpenConnection();
                ConnectionParams connection = StoreManager.StoreProvider.GetConnection(MenuTree.ConnectionId);
                // The SSH port is stored as a string in the connection's SSH settings.
                connection.SSHParams.Port = port.ToString();
                StoreManager.StoreProvider.SetConnection(connection.Id, connection);
                CredentialsParams creds = StoreManager.StoreProvider.GetCredentials(MenuTree.CredentialId);
                // The SSH login uses the name of the user running the test, whose key the server
                // accepts.
                creds.UserName = Environment.UserName;
                StoreManager.StoreProvider.SetCredentials(creds.Id, creds);
                StoreManager.StoreProvider.CloseConnection();
                StoreManager.ClearCache();

                // the SSH client offers the keys of the user's home
                Environment.SetEnvironmentVariable("HOME", dir);
                // Both commands must be sent before Click returns, because the recording is read
                // right after the two clicks.
                ConnectionMenu.Click(tree, "Connection_MenuExtension_AdminLinux", "Connection_MenuExtension_Restart");
                ConnectionMenu.Click(tree, "Connection_MenuExtension_AdminLinux", "Connection_MenuExtension_Shutdown");
                // HOME is restored before the assertion; finally restores it again if anything
                // above throws.
                Environment.SetEnvironmentVariable("HOME", home);
                // Restart sends "reboot" and shutdown sends "init 0", recorded in click order.
                Assert.Equal(new[] { "reboot", "init 0" }, File.ReadAllLines(commands));
            }
            finally
            {
                Environment.SetEnvironmentVariable("HOME", home);
                sshd.Kill();
            }
        }

        [Fact]
        public void RestartLinux_WithNothingOnTheSshPort_ShowsTheError()
        {
            // The SSH port set below belonged to a listener that was stopped, so nothing answers
            // on it.
            TopicTreeViewControl tree = OpenWithCredentials("127.0.0.1");
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            StoreManager.StoreProvider.OpenConnection();
            ConnectionParams connection = StoreManager.StoreProvider.GetConnection(MenuTree.ConnectionId);
            connection.SSHParams.Port = port.ToString();
            StoreManager.StoreProvider.SetConnection(connection.Id, connection);
            StoreManager.StoreProvider.CloseConnection();
            StoreManager.ClearCache();

            // Exactly one message box is expected from the failed SSH restart.
            string message = Assert.Single(MenuTree.Messages(() => ConnectionMenu.Click(tree, "Connection_MenuExtension_AdminLinux", "Connection_MenuExtension_Restart")));
            // Only the prefix is compared: the resource text with the connection name formatted
            // in, so any detail after it does not matter.
            Assert.StartsWith(string.Format(ConnectionMenu.Strings.GetString("MessageBox_ErrorOnShutdownOrRestartLinux"), connection.GeneralParams.ConnectionName), message);
        }

        [Fact]
        public void SendMessageAll_ReachesTheSessionsOfTheHost()
        {
            // the session watcher knows the connection from its creation
            TopicTreeViewControl tree = OpenWithCredentials(null);
            ConnectionMenu.Click(tree, "Connection_MenuExtension_Connect_Root", "Connection_MenuExtension_ConnectInTabView");
            // The active session on the connection's server is the one that must receive the
            // message.
            TerminalSession session = TerminalServer.EnumerateSessions(ConnectionMenu.Opened(MenuTree.ConnectionId).ConnectionParams.GeneralParams.ServerName).Single(s => s.Active);
            // the sessions are read in the background before the dialog asks for the message
            MenuTree.Answer<SendMessageDialog>(() =>
            {
                // WaitFor keeps pumping events, so the background session read and the dialog
                // answer below can run; the action ends once the session holds a message.
                ConnectionMenu.Click(tree, WINDOWS, "Connection_MenuExtension_SendMessageAll");
                WaitFor(() => session.Messages.Count > 0);
            }, dialog =>
            {
                // The dialog has one single-line box, filled with the title, and one multiline
                // box, filled with the text.
                TextBox[] boxes = dialog.Controls.OfType<TextBox>().ToArray();
                boxes.Single(b => !b.Multiline).Text = "Maintenance";
                boxes.Single(b => b.Multiline).Text = "Restart at noon";
                ((Button)dialog.AcceptButton).PerformClick();
            });
            // The session receives the title and the text joined as "title: text".
            Assert.Equal("Maintenance: Restart at noon", session.Messages.Single());
        }

        [Fact]
        public void WakeOnLan_SendsTheMagicPacketToTheServerPort()
        {
            TopicTreeViewControl tree = OpenWithCredentials("127.0.0.1");
            using (UdpClient receiver = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
            {
                ConfigDb.SaveConfigurationValue(PreferencesTypes.WakeOnLanMode, "1");
                ConfigDb.SaveConfigurationValue(PreferencesTypes.WakeOnLanPortNumber, ((IPEndPoint)receiver.Client.LocalEndPoint).Port.ToString());
                // finally resets the mode to "0" even if the click throws, so later tests don't
                // send packets.
                try
                {
                    ConnectionMenu.Click(tree, WINDOWS, "Connection_MenuExtension_WakeOnLan");
                }
                finally
                {
                    ConfigDb.SaveConfigurationValue(PreferencesTypes.WakeOnLanMode, "0");
                }
                // A missing packet makes Receive throw after 5 seconds instead of waiting forever.
                receiver.Client.ReceiveTimeout = 5000;
                IPEndPoint from = null;
                byte[] packet = receiver.Receive(ref from);
                byte[] mac = { 0x0A, 0x1B, 0x2C, 0x3D, 0x4E, 0x5F };
                // The packet is 6 bytes of 0xFF followed by the MAC repeated 16 times: 6 + 16 × 6
                // = 102 bytes.
                Assert.Equal(Enumerable.Repeat((byte)0xFF, 6).Concat(Enumerable.Repeat(mac, 16).SelectMany(b => b)).ToArray(), packet);
            }
        }
    }
}
