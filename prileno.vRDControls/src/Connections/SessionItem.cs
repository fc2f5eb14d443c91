namespace prileno.vRDCommonLib
{
    public enum SessionState
    {
        Active = 0,
        Disconnected = 1
    }

    /// <summary>
    /// One user session on the host of a connection, as the session watcher read it.
    /// </summary>
    public class SessionItem
    {
        public enum ProtocolType
        {
            Console = 0,
            ICA = 1,
            RDP = 2
        }

        public int SessionID;
        public string UserName;
        public string ClientName;
        public SessionState SessionState;
        public ProtocolType ClientProtocolType;
        public System.DateTime LogonTime;
    }
}
