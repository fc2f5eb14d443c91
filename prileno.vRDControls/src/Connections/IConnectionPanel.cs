using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib
{
    public delegate void ConnectionManagerEventHandlerDelegate(IConnectionDocument connDoc);

    /// <summary>
    /// The workspace the connection manager opens its windows in.
    /// </summary>
    public interface IConnectionPanel
    {
        IConnectionDocument AddNewConnectionDocument(ConnectionParams connectionParams);
        IOverviewDocument AddNewOverviewDocument();
        IExtAppDocument AddNewExtAppDocument();
        void StartExtApp(IExtAppDocument document, ExternalAppParams extappParams, bool noArgs, int credId);
    }

    /// <summary>
    /// A window running an external application.
    /// </summary>
    public interface IExtAppDocument
    {
        ExternalAppParams ExternalAppParams { get; }
        void Close();
    }

    /// <summary>
    /// The logbook of the selected computer.
    /// </summary>
    public interface IServerLogDocument
    {
        void RefreshServerLogDocument(int id, string serverName);
    }

    /// <summary>
    /// The overview of the pictures of all open connections.
    /// </summary>
    public interface IOverviewDocument
    {
        void RefreshThumbnails(System.Collections.Generic.List<IConnectionDocument> documents);
        void ChangeThumbnailSize(ThumbnailSize thumbnailSize);
    }
}
