using System;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// One logbook entry of a server.
    /// </summary>
    public class ServerLogData
    {
        public int ServerId;
        public int LogId;
        public DateTime ServerLogDate;
        public string Username;
        public string Details;
    }
}
