namespace prileno.vRDCommonLib.Interfaces
{
    /// <summary>
    /// The client of one protocol inside a connection window (IConnectionDocument.ClientControl).
    /// </summary>
    public interface IClientControl
    {
        event System.EventHandler Connected;
        void Connect();
        void Disconnect();
        void FullScreen();
    }
}
