using CloudAdminAPI.DataObjects;

namespace CloudAdminCommon.DataObjects
{
    /// <summary>
    /// Properties of a connection item.
    /// </summary>
    public class ConnectionProperties
    {
        public string Destination = string.Empty;
        public ConnectionProtocols Protocol = ConnectionProtocols.None;
        public string IpAddress = string.Empty;
        public string MacAddress = string.Empty;
        public string Url = string.Empty;
        /// <summary>The port of the connection's protocol; 0 leaves it as it is.</summary>
        public int Port;
    }
}
