/*
 * Runs SSH or Telnet in a separate process of the program named putty instead of inside the
 * control. Connect builds its command line from the protocol's saved PuTTY session, the port, the
 * SSH user name and the server, and keeps the process so that Disconnect can kill it. GetVersion
 * runs putty --version, and IsPrilenoBuild looks for "prileno" in the line it returns.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// An SSH or Telnet connection in PuTTY, started with the connection's PuTTY session.
    /// </summary>
    public class SSHTelnetClientControlPutty : UserControl, IClientControl
    {
        private const string PUTTY = "putty";
        private readonly ConnectionParams m_Params;

        public SSHTelnetClientControlPutty(ConnectionParams connParams)
        {
            m_Params = connParams;
        }

        public event EventHandler Connected;

        public Process PuttyProcess { get; private set; }

        public void Connect()
        {
            bool ssh = m_Params.ConnProtocol == ConnectionProtocol.SSH;
            // For SSH, session "Default Settings", port 22, user "ann" and server "host1", the
            // line becomes: -load "Default Settings" -ssh -P 22 -l ann host1.
            string args = string.Format("-load \"{0}\" {1} -P {2} ", ssh ? m_Params.SSHParams.PuTTYSession : m_Params.TelnetParams.PuTTYSession, ssh ? "-ssh" : "-telnet", m_Params.Port);
            // A user name is passed only for SSH; no password is ever put on the command line.
            if (ssh && m_Params.Credentials != null && m_Params.Credentials.UserName != "")
                args += "-l " + m_Params.Credentials.UserName + " ";
            PuttyProcess = Process.Start(new ProcessStartInfo(PUTTY, args + m_Params.GeneralParams.ServerName) { UseShellExecute = false });
            // Raised as soon as the process has started, without waiting for PuTTY to reach the
            // host.
            Connected?.Invoke(this, EventArgs.Empty);
        }

        public void Disconnect()
        {
            // Does nothing when PuTTY was never started or has already exited.
            if (PuttyProcess != null && !PuttyProcess.HasExited)
                PuttyProcess.Kill();
        }

        public void FullScreen()
        {
        }

        /// <summary>
        /// Version line of the installed PuTTY, null when there is none.
        /// </summary>
        public static string GetVersion()
        {
            try
            {
                // Output is redirected and no window is shown; only the first line is read.
                Process p = Process.Start(new ProcessStartInfo(PUTTY, "--version") { UseShellExecute = false, RedirectStandardOutput = true, CreateNoWindow = true });
                string version = p.StandardOutput.ReadLine();
                p.WaitForExit();
                // An empty first line gives null, and so does any exception while starting, for
                // example when putty cannot be found.
                return string.IsNullOrEmpty(version) ? null : version;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Whether the installed PuTTY is the build made for this program.
        /// </summary>
        public static bool IsPrilenoBuild()
        {
            string version = GetVersion();
            // Case-insensitive search for the text anywhere in the version line.
            return version != null && version.IndexOf("prileno", StringComparison.OrdinalIgnoreCase) >= 0;
        }
    }
}
