// Stand-in for the RDP, ICA and VNC ActiveX client controls (mstscax, Citrix ICA client, VNC viewer), which no registry serves: shows that it is connected to the given host and raises the client's events.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace RDClients
{
    /// <summary>The screen of a remote session.</summary>
    public class RemoteClientControl : UserControl
    {
        private readonly Label m_Screen = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
        private int m_SessionId;

        public RemoteClientControl(string protocol)
        {
            Protocol = protocol;
            BackColor = Color.Black;
            m_Screen.ForeColor = Color.White;
            Controls.Add(m_Screen);
        }

        public event EventHandler Connected;
        public event EventHandler Disconnected;

        public string Protocol { get; private set; }
        public string Server { get; set; }
        public int Port { get; set; }
        public string UserName { get; set; }
        public bool FullScreen { get; set; }
        public bool IsConnected { get; private set; }

        public void Connect()
        {
            if (string.IsNullOrEmpty(Server))
                throw new InvalidOperationException("No server to connect to.");
            m_SessionId = TerminalServer.Logon(Server, UserName, Environment.MachineName, Protocol);
            IsConnected = true;
            m_Screen.Text = string.Format("{0} session {1} on {2}:{3}\r\n{4}", Protocol, m_SessionId, Server, Port, UserName);
            Connected?.Invoke(this, EventArgs.Empty);
        }

        public void Disconnect()
        {
            if (!IsConnected)
                return;
            TerminalServer.Disconnect(Server, m_SessionId);
            IsConnected = false;
            m_Screen.Text = string.Empty;
            Disconnected?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Redraws the session screen.</summary>
        public void RefreshScreen()
        {
            m_Screen.Invalidate();
        }
    }
}
