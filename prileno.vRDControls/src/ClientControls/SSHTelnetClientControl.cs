/*
 * Opens either an SSH shell through SSH.NET or a plain TCP socket for Telnet, and from then on
 * treats both as one Stream. A background thread copies whatever arrives into a read-only text
 * box, and each key pressed in that box is written straight to the stream. Key presses before
 * Connect or after Disconnect are dropped, because the stream is null then.
 */
using System;
using System.Drawing;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.vSIT2;
using Renci.SshNet;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// A terminal of an SSH or Telnet connection: what the host sends is shown, the keys typed are
    /// sent to it.
    /// </summary>
    public class SSHTelnetClientControl : UserControl, IClientControl
    {
        /// <summary>
        /// Read-only, so typed characters never appear locally; the box shows only what the host
        /// sends back.
        /// </summary>
        private readonly TextBox m_Terminal = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, BackColor = Color.Black, ForeColor = Color.LightGray, Font = new Font(FontFamily.GenericMonospace, 9) };
        private readonly ConnectionParams m_Params;
        private SshClient m_SshClient;
        private TcpClient m_TcpClient;
        /// <summary>
        /// Null before Connect and after Disconnect; Terminal_KeyPress checks this before it
        /// writes.
        /// </summary>
        private Stream m_Stream;

        public SSHTelnetClientControl(ConnectionParams connParams)
        {
            m_Params = connParams;
            m_Terminal.KeyPress += Terminal_KeyPress;
            Controls.Add(m_Terminal);
        }

        public event EventHandler Connected;

        public void Connect()
        {
            string server = m_Params.GeneralParams.ServerName;
            if (m_Params.ConnProtocol == ConnectionProtocol.SSH)
            {
                CredentialsParams creds = m_Params.Credentials;
                // Without credentials, the password is empty and the user name falls back to the
                // Windows account that runs the program.
                string password = creds != null && creds.Password != null ? vSecureIT2.GetClearTextPassword(creds.Password) : string.Empty;
                m_SshClient = new SshClient(server, m_Params.Port, creds != null ? creds.UserName : Environment.UserName, password);
                m_SshClient.Connect();
                // Shell with terminal type vt100, 80 columns by 24 rows, 800 by 600 pixels and a
                // buffer of 1024.
                m_Stream = m_SshClient.CreateShellStream("vt100", 80, 24, 800, 600, 1024);
            }
            else
            {
                // The TcpClient constructor connects at once, so a refused or unknown host throws
                // out of Connect.
                m_TcpClient = new TcpClient(server, m_Params.Port);
                m_Stream = m_TcpClient.GetStream();
            }
            // Background thread, so a Read that is still blocked does not keep the process alive;
            // it gets the stream as an argument, not the field that Disconnect clears.
            Thread reader = new Thread(ReadOutput) { IsBackground = true };
            reader.Start(m_Stream);
            Connected?.Invoke(this, EventArgs.Empty);
        }

        private void ReadOutput(object stream)
        {
            byte[] buffer = new byte[4096];
            try
            {
                int count;
                // Read blocks until data comes, and a return of 0 ends the loop.
                while ((count = ((Stream)stream).Read(buffer, 0, buffer.Length)) > 0)
                {
                    string text = Encoding.UTF8.GetString(buffer, 0, count);
                    // BeginInvoke moves the append onto the UI thread; output that arrives before
                    // the handle exists is dropped.
                    if (IsHandleCreated)
                        BeginInvoke(new Action(() => m_Terminal.AppendText(text)));
                }
            }
            catch (Exception)
            {
                // the connection was closed
            }
        }

        private void Terminal_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (m_Stream != null)
            {
                // Each key is sent on its own as UTF-8, for example Enter as the single byte 13,
                // and it is flushed so the host gets it at once.
                byte[] data = Encoding.UTF8.GetBytes(e.KeyChar.ToString());
                m_Stream.Write(data, 0, data.Length);
                m_Stream.Flush();
            }
            // Marked handled, so the text box does nothing more with the key.
            e.Handled = true;
        }

        public void Disconnect()
        {
            // Closing the stream makes the blocked Read in ReadOutput throw, which ends the reader
            // thread.
            if (m_Stream != null)
                m_Stream.Close();
            if (m_SshClient != null)
                m_SshClient.Disconnect();
            if (m_TcpClient != null)
                m_TcpClient.Close();
            m_Stream = null;
        }

        public void FullScreen()
        {
            // There is no full-screen mode inside the control, so the containing form, if there is
            // one, is maximized.
            Form form = FindForm();
            if (form != null)
                form.WindowState = FormWindowState.Maximized;
        }

        public static string GetVersion()
        {
            // Reports the SSH.NET assembly version, for Telnet connections too.
            return typeof(SshClient).Assembly.GetName().Version.ToString();
        }
    }
}
