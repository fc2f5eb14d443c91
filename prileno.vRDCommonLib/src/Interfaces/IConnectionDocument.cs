using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Interfaces
{
    /// <summary>
    /// A window that shows one open connection.
    /// </summary>
    public interface IConnectionDocument
    {
        ConnectionParams ConnectionParams { get; }
        IClientControl ClientControl { get; }
        TD.SandDock.DockControl DockControl { get; }
        void SelectDocument();
    }
}
