using System;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// What a single connect changes on the stored connection: each value is used only when its
    /// Set flag is on.
    /// </summary>
    public class ConnectionOptions
    {
        public bool SetCreds = false;
        public int CredId = -1;
        public bool SetMonitor = false;
        public int Monitor = -1;
        public bool SetPlace = false;
        public ConnectionPlace Place = ConnectionPlace.AnyPosition;
        public bool SetProtocol = false;
        public ConnectionProtocol Protocol = ConnectionProtocol.Default;
        public bool SetConsole = false;
        public bool Console = false;
        public Guid TabId = Guid.Empty;
        public bool DoNotSetLocation = false;
        public bool DelayConnect = false;
    }
}
