namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// One line of a CSV import; every value as read from the file.
    /// </summary>
    public class ConnectionImportParams
    {
        public int Index;
        public string ConnectionName = string.Empty;
        public string ServerName = string.Empty;
        public string MACAddress = string.Empty;
        public string MgmtBoardUrl = string.Empty;
        public string Protocol = string.Empty;
        public string Port = string.Empty;
        public string Folder = string.Empty;
    }
}
