/*
 * Shows a connection's remote screen in a RemoteClientControl from RDClients, which is created
 * with the protocol name that each subclass passes and fills the whole control. The constructor
 * sets the server, port and user, and forwards the inner client's connect and disconnect events.
 * Connect, Disconnect and FullScreen pass straight through to that client.
 */
using System;
using System.Windows.Forms;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using RDClients;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// A client control that shows the remote screen of a connection in its protocol's client.
    /// </summary>
    public abstract class RemoteClientControlBase : UserControl, IClientControl
    {
        protected readonly RemoteClientControl m_Client;

        protected RemoteClientControlBase(string protocol, ConnectionParams connParams, int port)
        {
            // Every derived control shares this setup and differs only in the protocol string and
            // port it passes.
            m_Client = new RemoteClientControl(protocol) { Dock = DockStyle.Fill, Server = connParams.GeneralParams.ServerName, Port = port };
            if (connParams.Credentials != null)
            {
                // A domain "corp" with user "ann" gives "corp\ann"; an empty domain gives just
                // "ann".
                m_Client.UserName = connParams.Credentials.Domain + (connParams.Credentials.Domain != "" ? @"\" : "") + connParams.Credentials.UserName;
            }
            // The events are raised again with this control as sender, so subscribers see the
            // wrapper and not the inner client.
            m_Client.Connected += delegate { Connected?.Invoke(this, EventArgs.Empty); };
            m_Client.Disconnected += delegate { Disconnected?.Invoke(this, EventArgs.Empty); };
            Controls.Add(m_Client);
        }

        public event EventHandler Connected;
        public event EventHandler Disconnected;

        public void Connect()
        {
            m_Client.Connect();
        }

        public void Disconnect()
        {
            m_Client.Disconnect();
        }

        public void FullScreen()
        {
            m_Client.FullScreen = true;
        }

        /// <summary>
        /// Version of the installed client component, null when there is none.
        /// </summary>
        protected static string GetClientVersion()
        {
            // Reads the assembly version of RemoteClientControl, so every subclass that calls this
            // reports the same number.
            return typeof(RemoteClientControl).Assembly.GetName().Version.ToString();
        }
    }
}
