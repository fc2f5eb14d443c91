using System;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// An open connection tab, saved so it can be reopened at the next start.
    /// </summary>
    [Serializable]
    public class ConnStateParams
    {
        public int ItemId;
        public int CredId;
        public int MonId;
        public ConnectionPlace Place;
        public ConnectionProtocol Protocol;
        public Guid TabId;
    }
}
