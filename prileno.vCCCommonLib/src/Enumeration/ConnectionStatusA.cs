namespace prileno.vCCCommonLib.Enumeration
{
    /// <summary>
    /// Der Status einer Verbindung mit Remote-Agent.
    /// </summary>
    public enum ConnectionStatusA
    {
        /// <summary>Available</summary>
        Available = 0,

        /// <summary>No access </summary>
        NoAccess,

        /// <summary>Access</summary>
        Access,

        /// <summary>Not Available</summary>
        NotAvailable,

        /// <summary>Unknown</summary>
        Unknown 
    }
}
