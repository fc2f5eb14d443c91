/*
 * Holds one connection history record in public fields. XMLStoreProvider writes each record as a
 * History element, and its ClearHistory removes and orders records by ConnectionDate.
 */
using System;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// One entry of the connection history.
    /// </summary>
    [Serializable]
    public class HistoryParams
    {
        public int Id;
        public string ConnectionName = string.Empty;
        public string ServerName = string.Empty;
        public string UserName = string.Empty;
        public ConnectionProtocol Protocol;
        public string ClientName = string.Empty;
        public string ConsoleUser = string.Empty;
        public bool Disconnect;
        public DateTime ConnectionDate;
    }
}
