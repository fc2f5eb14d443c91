/*
 * Shows a connection's remote screen through the shared client with protocol "VNC" and the
 * connection's port, and can ask that client to redraw it.
 */
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// The VNC viewer of a connection.
    /// </summary>
    public class VNCClientControl : RemoteClientControlBase
    {
        public VNCClientControl(ConnectionParams connParams)
            : base("VNC", connParams, connParams.Port)
        {
        }

        public static string GetVersion()
        {
            return GetClientVersion();
        }

        public void RefreshScreen()
        {
            m_Client.RefreshScreen();
        }
    }
}
