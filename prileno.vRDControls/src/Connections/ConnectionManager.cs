/*
 * Keeps the connection windows and the external application windows of the workspace. Every
 * connect overload ends in Connect(ConnectionParams, ConnectionOptions), which works on a clone,
 * applies the options, resolves credentials, may ask for a password, gets a window from the
 * IConnectionPanel, records a ConnStateParams both here and in StoreManager.ConnStates, raises
 * ConnectionOpening, writes history, and then connects or queues the window. Closing runs back
 * through DocumentClosing, which undoes that bookkeeping. Initialize has to be called first, since
 * every window comes from the panel.
 */
using System;
using System.Collections.Generic;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vRDControls.DockControls;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// Opens, keeps and closes the connection windows of the workspace.
    /// </summary>
    public class ConnectionManager
    {
        /// <summary>
        /// Null until Initialize sets it.
        /// </summary>
        private IConnectionPanel m_ConnectionPanel;
        private readonly List<IConnectionDocument> m_Documents = new List<IConnectionDocument>();
        private readonly List<IExtAppDocument> m_ExtAppDocuments = new List<IExtAppDocument>();
        /// <summary>
        /// Holds the same ConnStateParams object that is added to StoreManager.ConnStates, so
        /// DocumentClosing can remove exactly that one, and Reconnect(int) can read how each window
        /// was opened.
        /// </summary>
        private readonly Dictionary<IConnectionDocument, ConnStateParams> m_ConnStates = new Dictionary<IConnectionDocument, ConnStateParams>();
        /// <summary>
        /// Windows opened with DelayConnect, kept until StartDelayedConnections runs.
        /// </summary>
        private readonly List<ConnectionControl> m_DelayedConnections = new List<ConnectionControl>();

        public event ConnectionManagerEventHandlerDelegate ConnectionOpening;
        public event ConnectionManagerEventHandlerDelegate ConnectionClosing;

        public void Initialize(IConnectionPanel connectionPanel)
        {
            m_ConnectionPanel = connectionPanel;
        }

        public List<IConnectionDocument> ConnectionDocuments
        {
            // Returns the live list, not a copy.
            get { return m_Documents; }
        }

        #region Connect
        public IConnectionDocument Connect(int id)
        {
            return Connect(id, new ConnectionOptions());
        }

        public IConnectionDocument Connect(int id, ConnectionOptions options)
        {
            IConnectionDocument doc = null;
            Connect(id, options, ref doc);
            return doc;
        }

        /// <summary>
        /// Connects the stored connection id; doc gets its window, or stays null when the
        /// connection does not exist.
        /// </summary>
        public void Connect(int id, ConnectionOptions options, ref IConnectionDocument doc)
        {
            // The store connection is open only for this single read.
            StoreManager.StoreProvider.OpenConnection();
            ConnectionParams connParams = StoreManager.StoreProvider.GetConnection(id);
            StoreManager.StoreProvider.CloseConnection();
            // An unknown id leaves doc as it was, so the two-argument overload returns null.
            if (connParams != null)
            {
                doc = Connect(connParams, options);
            }
        }

        public IConnectionDocument Connect(ConnectionParams connParams)
        {
            return Connect(connParams, new ConnectionOptions());
        }

        /// <summary>
        /// Opens a window for the connection, changed by the options for this connect only, and
        /// connects it unless the options delay it.
        /// </summary>
        public IConnectionDocument Connect(ConnectionParams connParams, ConnectionOptions options)
        {
            // The fields set below go to the clone, not to connParams itself.
            ConnectionParams p = (ConnectionParams)connParams.Clone();
            // a stored connection opens with its default protocol; the others (quick connect,
            // web links) carry theirs
            p.ConnProtocol = options.SetProtocol ? options.Protocol : (p.Id > 0 || p.ConnProtocol == ConnectionProtocol.Default ? p.GeneralParams.DefaultProtocol : p.ConnProtocol);
            if (options.SetPlace)
            {
                p.GeneralParams.ConnectionPlace = options.Place;
            }
            // Copied after SetPlace may have changed it, so ConnPlace reflects the option.
            p.ConnPlace = p.GeneralParams.ConnectionPlace;
            if (options.SetMonitor)
            {
                p.MonitorId = options.Monitor;
            }
            if (options.SetConsole)
            {
                p.RDPParams.Console = options.Console;
            }
            // Guid.Empty means no tab was given, and the connection keeps its own TabId.
            if (!options.TabId.Equals(Guid.Empty))
            {
                p.TabId = options.TabId;
            }
            p.DoNotSetLocation = options.DoNotSetLocation;
            p.StartDelayed = options.DelayConnect;
            // Credentials from the options count only with an id above 0; otherwise a stored
            // connection gets its host's credentials, and one that is not stored keeps what it
            // carries.
            if (options.SetCreds && options.CredId > 0)
            {
                StoreManager.StoreProvider.OpenConnection();
                p.Credentials = StoreManager.StoreProvider.GetCredentials(options.CredId);
                StoreManager.StoreProvider.CloseConnection();
            }
            else if (p.Id > 0)
            {
                p.Credentials = StoreManager.GetCredentialsFromHost(p);
            }
            // Cancelling the prompt returns null before any window exists; on OK, Prompt puts a
            // filled-in copy of the credentials on p.
            if (p.Credentials != null && p.Credentials.PasswordPrompt && !PasswordPromptDialog.Prompt(p))
            {
                return null;
            }

            IConnectionDocument doc = m_ConnectionPanel.AddNewConnectionDocument(p);
            // The panel must return a ConnectionControl, or this cast throws.
            ConnectionControl control = (ConnectionControl)doc;
            control.DocumentClosing += DocumentClosing;
            m_Documents.Add(doc);
            // the window keeps its id in the saved layout, by which a restart reopens it
            ConnStateParams state = new ConnStateParams { ItemId = p.Id, CredId = p.Credentials != null ? p.Credentials.Id : -1, MonId = p.MonitorId, Place = p.ConnPlace, Protocol = p.ConnProtocol, TabId = control.DockControl.Guid };
            m_ConnStates.Add(doc, state);
            StoreManager.ConnStates.Add(state);
            // Raised before connecting, so handlers see the window even when its connect then
            // fails.
            ConnectionOpening?.Invoke(doc);
            AddHistoryItem(p, false);
            // A delayed window stays open but unconnected.
            if (p.StartDelayed)
            {
                m_DelayedConnections.Add(control);
            }
            else if (!Connect(control))
            {
                return null;
            }
            return doc;
        }

        /// <summary>
        /// Connects the window's client; a client that fails to connect is reported and its
        /// window closed.
        /// </summary>
        private static bool Connect(ConnectionControl control)
        {
            try
            {
                control.Connect();
                return true;
            }
            catch (Exception ex)
            {
                // The error and its exception are shown before the window is closed.
                MessageHandler.ShowMessage(prileno.vRDControls.Properties.Resources.Message_ErrorOccurredOnConnect, MessageTypes.Error, ex, true);
                control.Close();
                return false;
            }
        }

        /// <summary>
        /// Connects the windows whose connect was delayed.
        /// </summary>
        public void StartDelayedConnections()
        {
            // Works on a copy, and the field is emptied first, so the loop does not run over a
            // list that changes.
            List<ConnectionControl> delayed = new List<ConnectionControl>(m_DelayedConnections);
            m_DelayedConnections.Clear();
            foreach (ConnectionControl control in delayed)
            {
                Connect(control);
            }
        }

        /// <summary>
        /// Connects the stored connection id anew, each open window of it with the protocol, place
        /// and credentials it was opened with.
        /// </summary>
        public void Reconnect(int id)
        {
            // The states are read before the windows close, because closing removes their entries
            // from m_ConnStates.
            List<ConnStateParams> states = GetOpenedConnections(id).ConvertAll(doc => m_ConnStates[doc]);
            Disconnect(id);
            // With no window open, a single connect uses the defaults.
            if (states.Count == 0)
            {
                Connect(id);
            }
            foreach (ConnStateParams state in states)
            {
                // Two open windows, say RDP docked and SSH full screen, give two new windows
                // opened the same way; a CredId of -1 leaves SetCreds off, so the host's
                // credentials are looked up again.
                Connect(id, new ConnectionOptions { SetProtocol = true, Protocol = state.Protocol, SetPlace = true, Place = state.Place, SetMonitor = true, Monitor = state.MonId, SetCreds = state.CredId > 0, CredId = state.CredId });
            }
        }

        public void Reconnect(IConnectionDocument doc)
        {
            Disconnect(doc);
            // Only the protocol is kept; the params are the clone that the earlier connect stored
            // on the window.
            Connect(doc.ConnectionParams, new ConnectionOptions { SetProtocol = true, Protocol = doc.ConnectionParams.ConnProtocol });
        }

        public void ReconnectAll()
        {
            // Iterates a copy, because each Reconnect closes one window and opens another.
            foreach (IConnectionDocument doc in new List<IConnectionDocument>(m_Documents))
            {
                Reconnect(doc);
            }
        }
        #endregion

        #region Disconnect
        /// <summary>
        /// The closing event is raised first, while the window is still listed; then history is
        /// written and every record of the window is removed.
        /// </summary>
        private void DocumentClosing(IConnectionDocument doc)
        {
            ConnectionClosing?.Invoke(doc);
            AddHistoryItem(doc.ConnectionParams, true);
            m_Documents.Remove(doc);
            m_DelayedConnections.Remove((ConnectionControl)doc);
            ConnStateParams state;
            if (m_ConnStates.TryGetValue(doc, out state))
            {
                StoreManager.ConnStates.Remove(state);
                m_ConnStates.Remove(doc);
            }
        }

        /// <summary>
        /// Writes the connect or disconnect of a stored connection to the history of the
        /// database store.
        /// </summary>
        private static void AddHistoryItem(ConnectionParams connParams, bool disconnect)
        {
            // History is written only for a SQL store and only for stored connections (Id above
            // 0).
            SQLStoreProvider store = StoreManager.StoreProvider as SQLStoreProvider;
            if (store != null && connParams.Id > 0)
            {
                store.OpenConnection();
                store.AddNewHistoryItem(connParams, disconnect, Environment.MachineName);
                store.CloseConnection();
            }
        }

        /// <summary>
        /// Only closes the window; the cleanup runs in DocumentClosing.
        /// </summary>
        public void Disconnect(IConnectionDocument doc)
        {
            ((ConnectionControl)doc).Close();
        }

        public void Disconnect(int id)
        {
            // FindAll returns a new list, so closing windows does not disturb this loop.
            foreach (IConnectionDocument doc in GetOpenedConnections(id))
            {
                Disconnect(doc);
            }
        }

        public void Disconnect(ConnectionParams connParams)
        {
            Disconnect(connParams.Id);
        }

        public void DisconnectAll()
        {
            foreach (IConnectionDocument doc in new List<IConnectionDocument>(m_Documents))
            {
                Disconnect(doc);
            }
        }
        #endregion

        #region Opened connections
        public bool IsConnectionOpened(int id)
        {
            return GetOpenedConnections(id).Count > 0;
        }

        public List<IConnectionDocument> GetOpenedConnections(int id)
        {
            return m_Documents.FindAll(delegate(IConnectionDocument doc) { return doc.ConnectionParams.Id == id; });
        }

        /// <summary>
        /// The stored connections (id above 0) that have a window open, each once.
        /// </summary>
        public List<int> GetOpenedConnIds()
        {
            List<int> ids = new List<int>();
            foreach (IConnectionDocument doc in m_Documents)
            {
                // Skips unstored connections and ids already added, so each id appears once.
                if (doc.ConnectionParams.Id > 0 && !ids.Contains(doc.ConnectionParams.Id))
                    ids.Add(doc.ConnectionParams.Id);
            }
            return ids;
        }

        public bool HasOpenedConnection(bool withExtApps)
        {
            // External applications count only when withExtApps is true.
            return m_Documents.Count > 0 || (withExtApps && m_ExtAppDocuments.Count > 0);
        }

        /// <summary>
        /// Brings the first window of the connection id to the front.
        /// </summary>
        public void Select(int id)
        {
            List<IConnectionDocument> docs = GetOpenedConnections(id);
            // The first match is the window that was opened earliest among those still open.
            if (docs.Count > 0)
                docs[0].SelectDocument();
        }
        #endregion

        #region External applications
        /// <summary>
        /// Starts the application in a window of the workspace.
        /// </summary>
        public void StartExtApp(ExternalAppParams extappParams, bool noArgs, int credId)
        {
            IExtAppDocument doc = m_ConnectionPanel.AddNewExtAppDocument();
            ExternalAppControl control = (ExternalAppControl)doc;
            // The window leaves the list by itself when its application stops.
            control.AppStopped += delegate { m_ExtAppDocuments.Remove(doc); };
            m_ExtAppDocuments.Add(doc);
            m_ConnectionPanel.StartExtApp(doc, extappParams, noArgs, credId);
            // an application that could not start never stops: it is not running
            if (control.ExtAppProcess == null)
                m_ExtAppDocuments.Remove(doc);
        }

        public void CloseAllExtApps()
        {
            // Iterates a copy, since AppStopped can remove entries while windows close; the Clear
            // afterwards empties the list in any case.
            foreach (IExtAppDocument doc in new List<IExtAppDocument>(m_ExtAppDocuments))
            {
                doc.Close();
            }
            m_ExtAppDocuments.Clear();
        }
        #endregion

        #region Overview and toolbars
        public void RefreshThumbnailsAll()
        {
            // Hands every open connection window to the overview for new pictures.
            m_ConnectionPanel.AddNewOverviewDocument().RefreshThumbnails(m_Documents);
        }

        public void ChangeThumbnailSize(ThumbnailSize thumbnailSize)
        {
            m_ConnectionPanel.AddNewOverviewDocument().ChangeThumbnailSize(thumbnailSize);
        }

        public void ChangeToolbarPositionTabView(ToolbarPositions toolbarPosition)
        {
            ChangeToolbarPosition(toolbarPosition, false);
        }

        public void ChangeToolbarPositionFullscreen(ToolbarPositions toolbarPosition)
        {
            ChangeToolbarPosition(toolbarPosition, true);
        }

        private void ChangeToolbarPosition(ToolbarPositions toolbarPosition, bool fullscreen)
        {
            foreach (IConnectionDocument doc in m_Documents)
            {
                // Only windows on the matching side change: full-screen windows when fullscreen is
                // true, all others when it is false.
                if ((doc.ConnectionParams.ConnPlace == ConnectionPlace.FullScreen) == fullscreen)
                    ((ConnectionControl)doc).SetToolbarPosition(toolbarPosition);
            }
        }
        #endregion
    }

    /// <summary>
    /// The connection manager of the workspace, for the parts that have no other way to it.
    /// </summary>
    public static class ConnectionManagerAccessor
    {
        /// <summary>
        /// Null until something sets it; ExtAppManager.Start reaches the manager through it.
        /// </summary>
        public static ConnectionManager ConnectionManager { get; set; }
    }
}
