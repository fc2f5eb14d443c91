using System.Windows.Forms;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// The remote desktop (RDP) client of a connection.
    /// </summary>
    public class RdpClientControl : RemoteClientControlBase
    {
        public RdpClientControl(ConnectionParams connParams)
            : base("RDP", connParams, connParams.Port)
        {
        }

        /// <summary>
        /// Whether the client authenticates on the network level (CredSSP) before the session.
        /// </summary>
        public static bool SupportsNLA
        {
            get { return false; }
        }

        public static string GetVersion()
        {
            return GetClientVersion();
        }

        /// <summary>
        /// Hands a message of the desktop window to the client.
        /// </summary>
        public void _WndProc(ref Message m)
        {
            DefWndProc(ref m);
        }
    }
}
