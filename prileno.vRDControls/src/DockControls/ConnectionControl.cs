/*
 * Shows one open connection inside a dock window. The constructor picks a client control by
 * protocol, fills the control with it, adds a toolbar with reconnect and disconnect, and puts
 * itself into the given dock window. Close ends the connection only once: it raises
 * DocumentClosing, disconnects the client and closes the dock window unless that window is already
 * being disposed. Disposing this control also calls Close. The client's Connected event is passed
 * on as OnConnected, with this control as the argument.
 */
using System;
using System.Windows.Forms;
using TD.SandDock;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Factory;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// The window of one open connection: it holds the client control of the connection's
    /// protocol.
    /// </summary>
    public class ConnectionControl : UserControl, IConnectionDocument
    {
        private readonly DockControl m_DockControl;
        private readonly ToolStrip m_Toolbar = new ToolStrip();
        /// <summary>
        /// Stops a second run of Close, which can be reached by a direct call and again through
        /// Disposed when closing the dock window disposes this control.
        /// </summary>
        private bool m_Closed;

        public event ConnectionManagerEventHandlerDelegate DocumentClosing;
        public event ConnectionManagerEventHandlerDelegate OnConnected;

        public ConnectionControl(ConnectionParams connectionParams, DockControl dockControl)
        {
            ConnectionParams = connectionParams;
            m_DockControl = dockControl;
            // An unsupported protocol throws here, before anything is added to the dock window.
            ClientControl = CreateClientControl(connectionParams);
            ClientControl.Connected += delegate { OnConnected?.Invoke(this); };
            // The cast requires every client control to be a Control.
            Control client = (Control)ClientControl;
            client.Dock = DockStyle.Fill;
            Controls.Add(client);
            m_Toolbar.Items.Add(Properties.Resources.Connection_MenuExtension_Reconnect, null, delegate { prileno.vRDControls.TabPages.MenuHandler.OnReconnect(this); });
            m_Toolbar.Items.Add(Properties.Resources.Connection_MenuExtension_Disconnect, null, delegate { prileno.vRDControls.TabPages.MenuHandler.OnDisconnectFromServer(this); });
            Controls.Add(m_Toolbar);
            // The profile stores the toolbar position as an int that is cast to the enum.
            SetToolbarPosition((ToolbarPositions)prileno.vCCCommonLib.Configuration.ProfileData.GetValueAsInt32(prileno.vCCCommonLib.Configuration.ProfileKeys.vRD_ConnToolbar));
            Dock = DockStyle.Fill;
            dockControl.Controls.Add(this);
            // A control disposed along with its window still disconnects through Close.
            Disposed += delegate { Close(); };
        }

        private static IClientControl CreateClientControl(ConnectionParams connectionParams)
        {
            switch (connectionParams.ConnProtocol)
            {
                case ConnectionProtocol.ICA:
                    return new ICAClientControl(connectionParams);
                case ConnectionProtocol.VNC:
                    return new VNCClientControl(connectionParams);
                case ConnectionProtocol.SSH:
                case ConnectionProtocol.Telnet:
                    // SSH and Telnet both use the PuTTY-based client when this profile flag is
                    // set.
                    if (prileno.vCCCommonLib.Configuration.ProfileData.GetValueAsBoolean(prileno.vCCCommonLib.Configuration.ProfileKeys.CaiWshClient))
                        return new SSHTelnetClientControlPutty(connectionParams);
                    return new SSHTelnetClientControl(connectionParams);
                case ConnectionProtocol.HTTP:
                    return new HttpClientControl(connectionParams);
                case ConnectionProtocol.RDP:
                case ConnectionProtocol.RDPConsole:
                    return new RdpClientControl(connectionParams);
                default:
                    // Protocols that are not listed here are refused with this exception.
                    throw new NotSupportedException("No client for the protocol " + connectionParams.ConnProtocol + ".");
            }
        }

        public ConnectionParams ConnectionParams { get; private set; }

        public IClientControl ClientControl { get; private set; }

        /// <summary>
        /// The dock window the connection shows in.
        /// </summary>
        public DockControl DockControl
        {
            get { return m_DockControl; }
        }

        /// <summary>
        /// Builds a new item on every read, holding only the id, the name and the type.
        /// </summary>
        public ITreeNodeItem TreeNodeItem
        {
            get
            {
                TreeNodeItem item = new TreeNodeItem();
                item.Id = ConnectionParams.Id;
                item.Text = ConnectionParams.GeneralParams.ConnectionName;
                item.ObjectType = ObjectTypes.Connection;
                return item;
            }
        }

        public void Connect()
        {
            ClientControl.Connect();
        }

        /// <summary>
        /// Ends the connection and closes its window.
        /// </summary>
        public void Close()
        {
            if (m_Closed)
                return;
            m_Closed = true;
            // Raised before the disconnect, so handlers still see the client connected.
            DocumentClosing?.Invoke(this);
            ClientControl.Disconnect();
            // Skipped when the dock window is already being disposed, which is the case when its
            // disposal reached Close through this control.
            if (!m_DockControl.IsDisposed && !m_DockControl.Disposing)
                m_DockControl.Close();
        }

        public void SetToolbarPosition(ToolbarPositions toolbarPosition)
        {
            m_Toolbar.Visible = toolbarPosition != ToolbarPositions.none;
            // Any value other than bottom docks the toolbar at the top; none also hides it.
            m_Toolbar.Dock = toolbarPosition == ToolbarPositions.bottom ? DockStyle.Bottom : DockStyle.Top;
        }

        public void SelectDocument()
        {
            m_DockControl.Activate();
        }

        /// <summary>
        /// Each of these getters returns null when the client is of another type.
        /// </summary>
        public RdpClientControl getRDPClientControl()
        {
            return ClientControl as RdpClientControl;
        }

        public SSHTelnetClientControlPutty getSSHTelnetClientControlPutty()
        {
            return ClientControl as SSHTelnetClientControlPutty;
        }

        public ExternalAppControl getExtAppClientControl()
        {
            return ClientControl as ExternalAppControl;
        }
    }
}
