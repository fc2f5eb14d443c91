/*
 * Static entry points behind the remote-desktop module's menus, toolbars and console calls: they
 * read the selected tree node or the given tree items, load stored connection data through
 * StoreManager.StoreProvider, and hand the work to the connection manager, external-app manager,
 * session watcher or shutdown manager. The four static references at the top are set from outside
 * through the public properties, and many handlers use them without a null check, so they must be
 * assigned before the menus run. Asynchronous work returns through callbacks: session refreshes
 * call back into the Do… methods, and shutdown, restart, log-off and send-message results arrive
 * in OperationCompleted. Instances only add the icon-taking menu commands and a connection-tree
 * popup menu built from cached tree images.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Text;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Diagnostics;
using System.Threading;
using System.Net;
using System.Net.Sockets;
using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.NewDialog;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Dialogs;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vRDControls.Dialogs;
using prileno.vRDControls.Properties;
using prileno.WinCommonLib.Networking;
using prileno.WinCommonLibC.Networking;
using prileno.CommonLib.Helper;
using prileno.SshLib;
using prileno.vSIT2;
using prileno.vCCCommonLib;

namespace prileno.vRDControls.TabPages
{
    public class MenuHandler
    {
        /// <summary>
        /// Shared tree view used to read the current selection, refresh the tree and check item
        /// names; assigned through the TopicTreeViewControl property.
        /// </summary>
        private static ITopicTreeView m_TopicTreeViewControl = null;
        private static ConnectionManager m_ConnectionManager = null;
        private static ExtAppManager m_ExtAppManager = null;
        private static ConnectionTab m_ConnectionUserControl = null;
        /// <summary>
        /// Created by its field initializer, which runs before the static constructor body, so the
        /// constructor can subscribe OperationCompleted to it. Callers ask IsAlreadyRequested
        /// before queueing and skip a connection that already has a request.
        /// </summary>
        private static ShutdownManager m_ShutdownManager = new ShutdownManager();
        /// <summary>
        /// Item that EditCredential_PreValidateNewData validates against; set only while
        /// OnEdit_Credential has its dialog open and reset to null afterwards.
        /// </summary>
        private static ITreeNodeItem m_ItemToValidate = null;
        /// <summary>
        /// Makes the free-license 15-connection warning of the CSV export appear once per export;
        /// OnCSVExport resets it to false before each run.
        /// </summary>
        private static bool m_Only15ConnShown = false;
        /// <summary>
        /// When set from outside, ShowProperties_PreValidateNewData validates against this item
        /// instead of the tree's current selection.
        /// </summary>
        public static ITreeNodeItem ValidationItem = null;
        /// <summary>
        /// Read by OnExitModule; when false the docking layout is not written on exit.
        /// </summary>
        public static bool SaveLayoutData = true;
        /// <summary>
        /// Collects SSH output line by line through OutputReceiver; cleared before each host in
        /// OnShutdownOrRestartServerLinux and attached to that host's error message.
        /// </summary>
        public static string LinuxCommandOutput = String.Empty;

        /// <summary>
        /// Folder and connection icons loaded lazily on the first ConnectionTreePopup call and kept
        /// for this instance.
        /// </summary>
        private Image m_FolderImage = null;
        private Image m_ConnectionImage = null;
        /// <summary>
        /// Image list and node types taken from the plugin's node object types on each popup;
        /// CreateButtonItemForNode picks menu icons from them through GetIndexOfImage.
        /// </summary>
        private ImageList m_TreeImages = null;
        private NodeObjectType nodeTypeFolder;
        private NodeObjectType nodeTypeConnection;

        #region constructor
        /// <summary>
        /// Runs once, before the first use of the class: wires shutdown-manager results to
        /// OperationCompleted and sets up the tree refresh timer from the stored
        /// RefreshCacheInterval in minutes, where 0 leaves no timer.
        /// </summary>
        static MenuHandler()
        {
            //Register for the events of the shutdown/restart manager and also hash into the events of the folder actions for disabling of menu items
            m_ShutdownManager.OperationCompleted += new OperationCompletedDelegate(OperationCompleted);
            OnChangeRefreshCache(ProfileData.GetValueAsInt32(ProfileKeys.RefreshCacheInterval));
        }

        public MenuHandler()
        {
        }
        #endregion constructor

        #region callfromconsole

        /// <summary>
        /// Opens a URL as a tab connection built in memory rather than loaded from the store; does
        /// nothing while no connection manager is assigned.
        /// </summary>
        public static void CallWeblinkFromConsoleStatic(string url, string displayName)
        {
            if (m_ConnectionManager != null)
            {
                ConnectionParams param = new ConnectionParams();
                //ID has to be unique - check for existence later
                param.Id = -999;
                param.GeneralParams.IconId = "3";
                param.GeneralParams.ConnectionName = displayName;
                param.GeneralParams.MgmtBoardUrl = url;
                param.ConnProtocol = ConnectionProtocol.Weblink;
                param.ConnPlace = ConnectionPlace.TabView;

                m_ConnectionManager.Connect(param);
            }
        }

        /// <summary>
        /// Shows a help URL. With a connection manager, every open document with the same Id whose
        /// client is an HttpClientControl navigates to the new URL, and only when none did is a new
        /// connection opened in an external window. Without a manager the URL goes to the default
        /// browser instead.
        /// </summary>
        public static void CallHelplinkFromConsoleStatic(ConnectionParams param)
        {
            if (m_ConnectionManager != null)
            {
                // Stays true when no open document could take the URL, including when a document
                // with this Id is open but its client is not an HttpClientControl.
                bool firstConnection = true;
                if (m_ConnectionManager.IsConnectionOpened(param.Id))
                {
                    foreach (IConnectionDocument conn in m_ConnectionManager.ConnectionDocuments)
                    {
                        if (conn.ConnectionParams != null && conn.ConnectionParams.Id == param.Id)
                        {
                            if (conn.ClientControl is HttpClientControl)
                            {
                                ((HttpClientControl)conn.ClientControl).GoTo(param.GeneralParams.MgmtBoardUrl);
                                firstConnection = false;
                            }
                        }
                    }
                }

                if (firstConnection)
                {
                    param.GeneralParams.ConnectionPlace = ConnectionPlace.ExternalWindow;
                    m_ConnectionManager.Connect(param);
                }
            }
            else
            {
                int queryIndex = param.GeneralParams.MgmtBoardUrl.IndexOf("?");
                StartProcess.StartUrlProcess(queryIndex >= 0 ? param.GeneralParams.MgmtBoardUrl.Substring(0, queryIndex) : param.GeneralParams.MgmtBoardUrl);
            }
        }
        #endregion callfromconsole

        #region public information
        //--------------------------------------------
        //public static information
        public static ITopicTreeView TopicTreeViewControl
        {
            get { return m_TopicTreeViewControl; }
            set { m_TopicTreeViewControl = value; }
        }

        public static ConnectionManager ConnectionManager
        {
            get { return m_ConnectionManager; }
            set { m_ConnectionManager = value; }
        }

        public static ExtAppManager ExtAppManager
        {
            get { return m_ExtAppManager; }
            set { m_ExtAppManager = value; }
        }

        public static ConnectionTab ConnectionUserControl
        {
            get { return m_ConnectionUserControl; }
            set { m_ConnectionUserControl = value; }
        }

        /// <summary>
        /// Forwards to the connection tab; silently skipped while the tab is not assigned.
        /// </summary>
        public static void RefreshQuickConnect()
        {
            if (m_ConnectionUserControl != null)
            {
                m_ConnectionUserControl.RefreshQuickConnect();
            }
        }
        #endregion public information

        #region Menubar Handling
        //-------------------------------------
        //Menubar Handling

        /*  Datei - Anzeigeoptionen */
        public static void OnSetDefaultConnectionParams()
        {
            DefaultConnectionDialog options = new DefaultConnectionDialog();
            options.ShowDialog();
        }
        public static void OnSetPersonalProfiles()
        {
            PersonalProfilesDialog pDialog = new PersonalProfilesDialog();
            pDialog.ShowDialog();
        }

        /// <summary>
        /// For each item, brings its first already open document to the front; only items with no
        /// open document are connected, using default ConnectionOptions. The try wraps the whole
        /// loop, so an exception on one item shows one error and skips the remaining items.
        /// </summary>
        public static void OnConnectOrOpen(List<ITreeNodeItem> treeNodeItems)
        {
            try
            {
                foreach (ITreeNodeItem item in treeNodeItems)
                {
                    List<IConnectionDocument> openedDocs = m_ConnectionManager.GetOpenedConnections(item.Id);
                    if (openedDocs != null && openedDocs.Count > 0)
                        openedDocs[0].SelectDocument();
                    else
                        OnConnectToServer(new List<ITreeNodeItem>() { item }, new ConnectionOptions());
                }
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Resources.Message_ErrorOccurredOnConnect, MessageTypes.Error, ex, true);
            }
        }

        /// <summary>
        /// Loads each item's stored ConnectionParams inside its own open/close of the store, then
        /// passes them to the params overload. The try around the loop means the first failure
        /// stops the rest and is reported once.
        /// </summary>
        public static void OnConnectToServer(List<ITreeNodeItem> treeNodeItems, ConnectionOptions options)
        {
            try
            {
                foreach (ITreeNodeItem item in treeNodeItems)
                {
                    StoreManager.StoreProvider.OpenConnection();
                    ConnectionParams connParam = StoreManager.StoreProvider.GetConnection(item.Id);
                    StoreManager.StoreProvider.CloseConnection();
                    OnConnectToServer(connParam, options);
                }
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Resources.Message_ErrorOccurredOnConnect, MessageTypes.Error, ex, true);
            }
        }

        /// <summary>
        /// The protocol that decides the route is options.Protocol when options.SetProtocol is
        /// true, otherwise the stored default protocol; everything that does not open as an
        /// external app goes to the connection manager together with the options.
        /// </summary>
        public static void OnConnectToServer(ConnectionParams currConnParams, ConnectionOptions options)
        {
            // Connections that this connect opens with the external application start the
            // connection's app through the app manager; they never reach the connection manager.
            if ((options.SetProtocol ? options.Protocol : currConnParams.GeneralParams.DefaultProtocol) == ConnectionProtocol.ExternalApp)
            {
                m_ExtAppManager.Start(currConnParams.ExtAppParams.ExternalAppId, currConnParams.Id, -1, false);
                return;
            }
            m_ConnectionManager.Connect(currConnParams, options);
        }

        /// <summary>
        /// Disconnects each item by its Id; the first exception ends the loop and shows a single
        /// disconnect error.
        /// </summary>
        public static void OnDisconnectFromServer(List<ITreeNodeItem> treeNodeItems)
        {
            try
            {
                foreach (ITreeNodeItem item in treeNodeItems)
                {
                    OnDisconnectFromServer(item.Id);
                }
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Resources.Message_ErrorOccurredOnDisconnect, MessageTypes.Error, ex, true);
            }
        }

        public static void OnReconnect(List<ITreeNodeItem> treeNodeItems)
        {
            try
            {
                foreach (ITreeNodeItem item in treeNodeItems)
                {
                    m_ConnectionManager.Reconnect(item.Id);
                }
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Resources.Message_ErrorOccurredOnReconnect, MessageTypes.Error, ex, true);
            }
        }

        /// <summary>
        /// A document with a stored Id above 0 is reconnected by that Id when the
        /// ReconnectWithStoredParams profile flag is on; otherwise, and always for documents whose
        /// Id is 0 or below, the open document itself is handed back to the manager.
        /// </summary>
        public static void OnReconnect(IConnectionDocument conn)
        {
            try
            {
                if (conn.ConnectionParams.Id > 0 && ProfileData.GetValueAsBoolean(ProfileKeys.ReconnectWithStoredParams))
                    m_ConnectionManager.Reconnect(conn.ConnectionParams.Id);
                else
                    m_ConnectionManager.Reconnect(conn);
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Resources.Message_ErrorOccurredOnReconnect, MessageTypes.Error, ex, true);
            }
        }

        public static void OnDisconnectFromServer(IConnectionDocument conn)
        {
            m_ConnectionManager.Disconnect(conn);
        }

        public static void OnDisconnectFromServer(int itemId)
        {
            m_ConnectionManager.Disconnect(itemId);
        }

        /// <summary>
        /// Collects connection Ids below a folder depth first: each subfolder's Ids come before the
        /// folder's own connections. With folder 1 holding subfolder 2 (connection 5) and
        /// connection 3, the result is [5, 3]. The store connection is closed before each recursive
        /// call, so the open/close pairs never nest.
        /// </summary>
        private static List<int> GetAllSubConnectionId(int parentId)
        {
            List<int> connIds = new List<int>();
            StoreManager.StoreProvider.OpenConnection();
            List<FolderParams> folders = StoreManager.StoreProvider.GetSubFolders(parentId, FolderTypes.Connections);
            StoreManager.StoreProvider.CloseConnection();
            foreach (FolderParams folder in folders)
            {
                connIds.AddRange(GetAllSubConnectionId(folder.Id));
            }

            StoreManager.StoreProvider.OpenConnection();
            List<ConnectionParams> conns = StoreManager.StoreProvider.GetSubConnections(parentId);
            StoreManager.StoreProvider.CloseConnection();
            foreach (ConnectionParams param in conns)
            {
                connIds.Add(param.Id);
            }
            return connIds;
        }

        /// <summary>
        /// Connects or disconnects every connection entry below the selected root or connection
        /// folder; any other selection does nothing. Connecting skips entries that are already
        /// open, while disconnecting calls Disconnect for every entry.
        /// </summary>
        public static void OnConnectDisconnectAll(bool connect)
        {
            ITreeNodeItem currTreeNodeItem = (ITreeNodeItem)m_TopicTreeViewControl.GetSelectedTreeNode().Tag;
            if (currTreeNodeItem.ObjectType == ObjectTypes.RootFolder || currTreeNodeItem.ObjectType == ObjectTypes.ConnectionFolder)
            {
                // The yes/no question is asked only when this list is not empty; an empty folder
                // runs no question and no loop.
                List<ITreeNodeItem> children = TreeNodeHelper.GetTreeNodeChildsByType(null, ObjectTypes.ConnectionEntry, (TreeNodeItem)currTreeNodeItem);
                if (children.Count > 0)
                {
                    if (connect)
                    {
                        if (MessageHandler.ShowMessage(Resources.MessageBox_ConnectAll_ReallyConnect, MessageTypes.Question, string.Empty, false, MessageBoxButtons.YesNo) == DialogResult.No)
                            return;
                    }
                    else if (MessageHandler.ShowMessage(Resources.MessageBox_DisconnectAll_ReallyDisconnect, MessageTypes.Question, string.Empty, false, MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        return;
                    }
                }

                foreach (ITreeNodeItem item in children)
                {
                    if (connect)
                    {
                        if (!m_ConnectionManager.IsConnectionOpened(item.Id))
                            m_ConnectionManager.Connect(item.Id);
                    }
                    else
                    {
                        m_ConnectionManager.Disconnect(item.Id);
                    }

                    // Between connects, unless ConnectAllWithoutDelay is set, 30 rounds of a 100
                    // ms sleep plus Application.DoEvents give a 3-second pause during which the UI
                    // keeps handling messages; disconnects get no pause.
                    if (connect && !ProfileData.GetValueAsBoolean(ProfileKeys.ConnectAllWithoutDelay))
                    {
                        for (int i = 0; i < 30; i++)
                        {
                            Thread.Sleep(100);
                            Application.DoEvents();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Switches the sort mode of the selected folder-type node and stores it. Switching to
        /// manual order first writes the current display order, so the children keep the positions
        /// they show now: three children get order numbers 1, 2 and 3 from top to bottom. The flag
        /// then goes to the index table and to the cache. The tree is refreshed in every case, also
        /// when the selection is not a folder.
        /// </summary>
        public static void OnSortAlpha(bool sortAlpha)
        {
            TreeNodeItem currTreeNodeItem = (TreeNodeItem)m_TopicTreeViewControl.GetSelectedTreeNode().Tag;
            if (currTreeNodeItem.ObjectType == ObjectTypes.ConnectionFolder || currTreeNodeItem.ObjectType == ObjectTypes.RootFolder ||
                currTreeNodeItem.ObjectType == ObjectTypes.CredentialsFolder || currTreeNodeItem.ObjectType == ObjectTypes.CredentialsFolderPrivate ||
                currTreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolderPrivate || currTreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolder)
            {
                if (!sortAlpha)
                {
                    int orderNum = 0;
                    foreach (TreeNode node in currTreeNodeItem.TreeNode.Nodes)
                    {
                        orderNum++;
                        ITreeNodeItem childItem = (ITreeNodeItem)node.Tag;
                        StoreManager.StoreProvider.OpenConnection();
                        StoreManager.StoreProvider.SetIndexTableOrderNum(childItem.Id, orderNum, childItem.ObjectType);
                        StoreManager.StoreProvider.CloseConnection();
                    }
                }
                StoreManager.StoreProvider.OpenConnection();
                StoreManager.StoreProvider.SetIndexTableSort(currTreeNodeItem.Id, sortAlpha);
                StoreManager.StoreProvider.CloseConnection();
                StoreManager.StoreProvider.SetSortingInCache(currTreeNodeItem.ObjectType, currTreeNodeItem.Id, sortAlpha);
            }

            // An item with Id -2 triggers a refresh of the whole tree; any other Id refreshes from
            // that item.
            if (currTreeNodeItem.Id == -2)
                m_TopicTreeViewControl.RefreshTree();
            else
                m_TopicTreeViewControl.RefreshTree(currTreeNodeItem.Id);
        }

        /* Datei - Konfiguration importieren/exportieren */
        public static void OnBackup(string filename, bool dbBackup)
        {
            // A database backup casts the provider to SQLStoreProvider, so it needs that provider;
            // otherwise everything is exported with Id -100 and UnknownObject. Success is written
            // to the change log with the current time in general ("G") format and confirmed; an
            // access error shows an error; any other result shows nothing.
            SPResult result;
            if (dbBackup)
                result = ((SQLStoreProvider)StoreManager.StoreProvider).SQLDatabaseBackup(filename);
            else
                result = StoreManager.Export(-100, ObjectTypes.UnknownObject, filename);
            if (result == SPResult.SPResult_Success)
            {
                ChangeLogAccessor.ChangeLog.InsertChangeLog(TopicTypes.Plugin, ModuleTypes.RDAdminModule, ChangeLogActions.Backup, "ChangeLogActions_Backup", DateTime.Now.ToString("G"));
                MessageHandler.ShowMessage(Resources.MessageBox_Backup_BackupOK, MessageTypes.Information);
            }
            else if (result == SPResult.SPResult_Access)
                MessageHandler.ShowMessage(Resources.MessageBox_Backup_Error, MessageTypes.Error);
        }

        /// <summary>
        /// Exports the selected tree item, by its Id and object type, to the file; the result is
        /// reported with the same messages as a backup.
        /// </summary>
        public static void OnExport(string filename)
        {
            /* retrieve seleceted folder to export */
            ITreeNodeItem currTreeNodeItem = (ITreeNodeItem)m_TopicTreeViewControl.GetSelectedTreeNode().Tag;

            SPResult result = StoreManager.Export(
                currTreeNodeItem.Id,
                currTreeNodeItem.ObjectType,
                filename);

            if (result == SPResult.SPResult_Success)
            {
                ChangeLogAccessor.ChangeLog.InsertChangeLog(TopicTypes.Plugin, ModuleTypes.RDAdminModule, ChangeLogActions.Export, "ChangeLogActions_Export", DateTime.Now.ToString("G"));
                MessageHandler.ShowMessage(Resources.MessageBox_Backup_BackupOK, MessageTypes.Information);
            }
            else if (result == SPResult.SPResult_Access)
            {
                MessageHandler.ShowMessage(Resources.MessageBox_Backup_Error, MessageTypes.Error);
            }
        }

        /// <summary>
        /// Restores after a yes/no warning. Every loop pass first disconnects all connections and
        /// then restores the database through SQLStoreProvider or imports everything at Id -100. A
        /// password error shows a message and runs the pass again; success, access, file-type and
        /// version errors, and any other result, end the loop.
        /// </summary>
        public static void OnRestore(string filename, bool databaseRestore)
        {
            DialogResult result = MessageHandler.ShowMessage(Resources.MessageBox_Restore_Warning, MessageTypes.Warning, string.Empty, false, MessageBoxButtons.YesNo);

            if (result == DialogResult.Yes)
            {
                while (true)
                {
                    ConnectionManager.DisconnectAll();
                    SPResult spresult;
                    if (databaseRestore)
                        spresult = ((SQLStoreProvider)StoreManager.StoreProvider).SQLDatabaseRestore(filename);
                    else
                        spresult = StoreManager.Import(-100, ObjectTypes.UnknownObject, filename, true, false);
                    if (spresult == SPResult.SPResult_Success)
                    {
                        // Before the tree is refreshed, state cached from the data before the
                        // restore is dropped: sessions, the store cache and the extended image
                        // Ids; then the tree icons are set again and ConnectionParams is
                        // initialized from the provider.
                        SessionWatcher.Instance.DeleteAllConnections();
                        StoreManager.ClearCache();
                        StoreManager.DeleteAllExtendedImageIds();
                        StoreManager.SetExtendedIconsForTreeview();

                        ConnectionParams.Initialize(StoreManager.StoreProvider);
                        if (databaseRestore)
                        {
                            ((SQLStoreProvider)StoreManager.StoreProvider).ReadIndexTable();
                            //After DatabaseRestore the cached credentials in the safe prooviders dont fit any more to
                            //the credentials loaded now in memory.
                            SecurityCacheProvider.DataProvider.ClearCache();
                        }
                  
                        DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Plugin);

                        ChangeLogAccessor.ChangeLog.InsertChangeLog(TopicTypes.Plugin, ModuleTypes.RDAdminModule, ChangeLogActions.Restore, "ChangeLogActions_Restore", DateTime.Now.ToString("G"));
                        MessageHandler.ShowMessage(Resources.MessageBox_Restore_RestoreOK, MessageTypes.Information);
                        break;
                    }
                    else if (spresult == SPResult.SPResult_Access)
                    {
                        MessageHandler.ShowMessage(Resources.MessageBox_Restore_Error, MessageTypes.Error);
                        break;
                    }
                    else if (spresult == SPResult.SPResult_ImportFileTypeError)
                    {
                        MessageHandler.ShowMessage(Resources.MessageBox_Restore_FileFormatError, MessageTypes.Error);
                        break;
                    }
                    else if (spresult == SPResult.SPResult_ImportFileWrongVersionError)
                    {
                        MessageHandler.ShowMessage(Resources.MessageBox_Restore_FileWrongVersion, MessageTypes.Error);
                        break;
                    }
                    else if (spresult == SPResult.SPResult_ImportPassword)
                        MessageHandler.ShowMessage(Resources.MessageBox_Restore_PasswordError, MessageTypes.Error);
                    else
                        break;
                }
            }
        }

        /// <summary>
        /// Imports into the selected item; the messages name external apps when an external-app
        /// folder is selected and connections otherwise. As in OnRestore a password error repeats
        /// the import, while success, access and file-type errors, and any other result, leave the
        /// loop; unlike it nothing is disconnected first, and a success only clears the store cache
        /// before refreshing the tree.
        /// </summary>
        public static void OnImport(string filename, bool overwriteData, bool makePublic)
        {
            // retrieve seleceted folder to import
            ITreeNodeItem treeNodeItem = (ITreeNodeItem)m_TopicTreeViewControl.GetSelectedTreeNode().Tag;

            string StrImpExpType = string.Empty;

            if (treeNodeItem.ObjectType == ObjectTypes.ExternalAppFolderPrivate || treeNodeItem.ObjectType == ObjectTypes.ExternalAppFolder)	// import(export) External Apps
                StrImpExpType = Resources.ImportExport_ExtApps;
            else
                StrImpExpType = Resources.ImportExport_Connections;

            while (true)
            {
                SPResult result = StoreManager.Import(treeNodeItem.Id, treeNodeItem.ObjectType, filename,
                    overwriteData, makePublic);

                if (result == SPResult.SPResult_Success)
                {
                    StoreManager.ClearCache();
                    DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Plugin);

                    ChangeLogAccessor.ChangeLog.InsertChangeLog(TopicTypes.Plugin, ModuleTypes.RDAdminModule, ChangeLogActions.Import, "ChangeLogActions_Import", DateTime.Now.ToString("G"));
                    MessageHandler.ShowMessage(string.Format(Resources.MessageBox_Import_ImportOK, StrImpExpType), MessageTypes.Information);
                    break;
                }
                else if (result == SPResult.SPResult_Access)
                {
                    MessageHandler.ShowMessage(string.Format(Resources.MessageBox_Import_Error, StrImpExpType), MessageTypes.Error);
                    break;
                }
                else if (result == SPResult.SPResult_ImportFileTypeError)
                {
                    MessageHandler.ShowMessage(Resources.MessageBox_Restore_FileFormatError, MessageTypes.Error);
                    break;
                }
                else if (result == SPResult.SPResult_ImportPassword)
                    MessageHandler.ShowMessage(Resources.MessageBox_Restore_PasswordError, MessageTypes.Error);
                else
                    break;
            }
        }

        /// <summary>
        /// Starts the connection wizard in its custom method with CSV import switched on, pointed
        /// at the file, with the selected tree item as the target.
        /// </summary>
        public static void OnCSVImport(string filename)
        {
            // retrieve currently seleceted folder to import
            ITreeNodeItem treeNodeItem = (ITreeNodeItem)m_TopicTreeViewControl.GetSelectedTreeNode().Tag;

            ConnectionWizard csvimpdialog = new ConnectionWizard();
            csvimpdialog.CurrentTreeNodeItem = treeNodeItem;
            csvimpdialog.SelectedMethod = (int)ConnectionWizard.Methods.Custom;
            csvimpdialog.CSVFilePath = filename;
            csvimpdialog.CSVImp = true;
            csvimpdialog.StartDialog();
        }

        /// <summary>
        /// Writes one quoted CSV line per connection of a folder, then recurses into its subfolders
        /// in sorted order, passing the folder path built so far. Each line holds name, server,
        /// MAC, management URL, default protocol, the port of that protocol and the folder path,
        /// each quoted and joined by the delimiter. With ";" a line could read
        /// "A";"h";"";"";"VNC";"5900";"X\Y" for subfolder Y of top-level subfolder X; connections
        /// directly in the exported folder get "" as path.
        /// </summary>
        private static void DoCSVExport(int folderId, string folderName, TextWriter csvwriter, string delimiter, ref int expConnCount)
        {
            List<ConnectionParams> conns = StoreManager.GetSubConnectionsSorted(folderId);
            foreach (ConnectionParams param in conns)
            {
                // With a free license the export stops at 15 lines: once expConnCount, shared by
                // reference across the recursion, reaches 15, this call returns before writing
                // more or visiting its subfolders, and every later folder that has connections
                // returns at its first one. The warning appears only on the first hit because
                // m_Only15ConnShown is then true.
                if (ModuleAccessor.License.ProdLicType == prileno.CommonLib.License.ProductType.vRDFree &&
                    expConnCount >= 15)
                {
                    if (!m_Only15ConnShown)
                    {
                        MessageHandler.ShowMessage(Resources.MessageBox_Warning_Only15Conn, MessageTypes.Warning);
                        m_Only15ConnShown = true;
                    }
                    return;
                }
                StringBuilder sNewLine = new StringBuilder();
                sNewLine.Append(
                    "\"" + param.GeneralParams.ConnectionName + "\"" + delimiter +
                    "\"" + param.GeneralParams.ServerName + "\"" + delimiter +
                    "\"" + param.GeneralParams.MACAddress + "\"" + delimiter +
                    "\"" + param.GeneralParams.MgmtBoardUrl + "\"" + delimiter +
                    "\"" + param.GeneralParams.DefaultProtocol.ToString() + "\"" + delimiter +
                    "\""
                    );
                // Only the port of the default protocol is written; any protocol not listed here
                // falls back to the RDP port.
                switch (param.GeneralParams.DefaultProtocol)
                {
                    case (ConnectionProtocol.RDP):
                        sNewLine.Append(param.RDPParams.Port + "\"" + delimiter + "\"");
                        break;
                    case (ConnectionProtocol.ICA):
                        sNewLine.Append(param.ICAParams.Port + "\"" + delimiter + "\"");
                        break;
                    case (ConnectionProtocol.VNC):
                        sNewLine.Append(param.VNCParams.Port + "\"" + delimiter + "\"");
                        break;
                    case (ConnectionProtocol.SSH):
                        sNewLine.Append(param.SSHParams.Port + "\"" + delimiter + "\"");
                        break;
                    case (ConnectionProtocol.Telnet):
                        sNewLine.Append(param.TelnetParams.Port + "\"" + delimiter + "\"");
                        break;
                    default:
                        sNewLine.Append(param.RDPParams.Port + "\"" + delimiter + "\"");
                        break;
                }
                // The opening quote of this field was appended after the protocol; this closes it
                // around the folder path.
                sNewLine.Append(folderName + "\"");

                csvwriter.WriteLine(sNewLine.ToString());
                expConnCount++;
            }
            List<FolderParams> folders = StoreManager.GetSubFoldersSorted(folderId, FolderTypes.Connections);
            foreach (FolderParams folder in folders)
            {
                // Builds the path with a backslash separator; the exported folder's own call has
                // an empty path, so a child "X" gets "X" and its child "Y" gets "X\Y".
                DoCSVExport(folder.Id, folderName != "" ? folderName + "\\" + folder.Name : folder.Name, csvwriter, delimiter, ref expConnCount);
            }
        }

        /// <summary>
        /// Single-connection variant used when a connection entry is selected: the same fields as
        /// the folder variant, no license limit, and an empty quoted folder field. A connection not
        /// found in the store writes nothing.
        /// </summary>
        private static void DoCSVExport(int connectionId, TextWriter csvwriter, string delimiter)
        {
            StoreManager.StoreProvider.OpenConnection();
            ConnectionParams param = StoreManager.StoreProvider.GetConnection(connectionId);
            StoreManager.StoreProvider.CloseConnection();
            if (param != null)
            {
                StringBuilder sNewLine = new StringBuilder();
                sNewLine.Append(
                    "\"" + param.GeneralParams.ConnectionName + "\"" + delimiter +
                    "\"" + param.GeneralParams.ServerName + "\"" + delimiter +
                    "\"" + param.GeneralParams.MACAddress + "\"" + delimiter +
                    "\"" + param.GeneralParams.MgmtBoardUrl + "\"" + delimiter +
                    "\"" + param.GeneralParams.DefaultProtocol.ToString() + "\"" + delimiter +
                    "\""
                    );
                switch (param.GeneralParams.DefaultProtocol)
                {
                    case (ConnectionProtocol.RDP):
                        sNewLine.Append(param.RDPParams.Port + "\"" + delimiter + "\"");
                        break;
                    case (ConnectionProtocol.ICA):
                        sNewLine.Append(param.ICAParams.Port + "\"" + delimiter + "\"");
                        break;
                    case (ConnectionProtocol.VNC):
                        sNewLine.Append(param.VNCParams.Port + "\"" + delimiter + "\"");
                        break;
                    case (ConnectionProtocol.SSH):
                        sNewLine.Append(param.SSHParams.Port + "\"" + delimiter + "\"");
                        break;
                    case (ConnectionProtocol.Telnet):
                        sNewLine.Append(param.TelnetParams.Port + "\"" + delimiter + "\"");
                        break;
                    default:
                        sNewLine.Append(param.RDPParams.Port + "\"" + delimiter + "\"");
                        break;
                }
                // Closes the quote opened after the port, so the last field is "".
                sNewLine.Append("\"");
                csvwriter.WriteLine(sNewLine.ToString());
            }
        }

        /// <summary>
        /// Exports the selected item as CSV with the delimiter from the CsvCharacter profile key,
        /// ";" by default, overwriting the file with Encoding.Default. A connection entry gives one
        /// line; any other item is walked as a folder. Any exception, including one while opening
        /// the file, shows the failure message instead of the success message.
        /// </summary>
        public static void OnCSVExport(string filename)
        {
            m_Only15ConnShown = false;
            /* retrieve seleceted folder to export */
            ITreeNodeItem currTreeNodeItem = (ITreeNodeItem)m_TopicTreeViewControl.GetSelectedTreeNode().Tag;

            try
            {
                string delimiter = ProfileData.GetValueAsString(ProfileKeys.CsvCharacter, ";");

                using (TextWriter csvwriter = new StreamWriter(filename, false, Encoding.Default))
                {
                    if (currTreeNodeItem.ObjectType == ObjectTypes.ConnectionEntry)
                        DoCSVExport(currTreeNodeItem.Id, csvwriter, delimiter);
                    else
                    {
                        int expConnCount = 0;
                        DoCSVExport(currTreeNodeItem.Id, string.Empty, csvwriter, delimiter, ref expConnCount);
                    }
                }
                MessageHandler.ShowMessage(Resources.MessageBox_CSVExport_OK, MessageTypes.Information);
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Resources.MessageBox_CSVExport_Failed, MessageTypes.Error, ex, true);
            }
        }

        /// <summary>
        /// Callback of SessionWatcher.RefreshMultiple for OnLogOffOrSendMessageAll. errorMessages
        /// maps each connection Id to its refresh error, and an empty string counts as success;
        /// failed connections get an error naming their text from connTexts, and the rest go on to
        /// SessionLogOffOrSendMessage, which then takes every session of those connections.
        /// </summary>
        private static void DoLogOffOrSendMessageAll(List<int> connIds, Hashtable errorMessages, object userParam)
        {
            SendMsgAllParams param = (SendMsgAllParams)userParam;
            bool sendMsg = param.SendMsg;
            Hashtable connTexts = param.ConnTexts;

            //connIds with have active sessions only. Also maybe not all sessions
            List<int> lstConnIdsDone = new List<int>();

            //Output errors, if found
            foreach (int connId in connIds)
            {
                string errMsg = (string)errorMessages[connId];
                if (errMsg != "")
                {
                    MessageHandler.ShowMessage(
                        string.Format(sendMsg ? Resources.MessageBox_SendMessageAll_Error : Resources.MessageBox_LogOffAll_Error, (string)connTexts[connId]) + "\r\n" + errMsg,
                        MessageTypes.Error
                        );
                }
                else
                {
                    lstConnIdsDone.Add(connId);
                }
            }

            SessionLogOffOrSendMessage(lstConnIdsDone, sendMsg);
        }

        /// <summary>
        /// Both overloads gather Ids and display texts, refresh the sessions of those connections,
        /// and let DoLogOffOrSendMessageAll act once the refresh completes. Here each Id must occur
        /// only once in treeNodeItems, since Hashtable.Add throws ArgumentException on a repeated
        /// key.
        /// </summary>
        public static void OnLogOffOrSendMessageAll(List<ITreeNodeItem> treeNodeItems, bool sendMsg)
        {
            //Collect information
            List<int> connIds = new List<int>();
            Hashtable connTexts = new Hashtable();
            foreach (ITreeNodeItem item in treeNodeItems)
            {
                connIds.Add(item.Id);
                connTexts.Add(item.Id, item.Text);
            }

            //Refresh all sessions, then send messages or logoff all
            SessionWatcher.Instance.RefreshMultiple(connIds, DoLogOffOrSendMessageAll, false, new SendMsgAllParams(sendMsg, connTexts));
        }

        public static void OnLogOffOrSendMessageAll(bool sendMsg, List<IConnectionDocument> docs)
        {
            //Collect information
            List<int> connIds = new List<int>();
            Hashtable connTexts = new Hashtable();
            foreach (IConnectionDocument doc in docs)
            {
                // Documents whose stored Id is 0 or below, such as the in-memory web link with Id
                // -999, are left out.
                if (doc.ConnectionParams.Id > 0 && !connTexts.ContainsKey(doc.ConnectionParams.Id))
                {
                    connIds.Add(doc.ConnectionParams.Id);
                    // Two open documents of the same stored connection are taken only once.
                    connTexts.Add(doc.ConnectionParams.Id, doc.ConnectionParams.GeneralParams.ConnectionName);
                }
            }
            //Refresh all sessions, then send messages or logoff all
            SessionWatcher.Instance.RefreshMultiple(connIds, DoLogOffOrSendMessageAll, false, new SendMsgAllParams(sendMsg, connTexts));
        }


        /*  Extras - Optionen/Neu/Bearbeiten */
        private static ValidateResults ShowProperties_PreValidateNewData(NewDialogData data, bool showWarningMessage, bool showCancelButton)
        {
            // Validator for the property dialogs: checks the new text against the naming rules,
            // using ValidationItem when set and the selected tree node otherwise, with that same
            // item as the comparison item.
            ITreeNodeItem currTreeNodeItem;
            if (ValidationItem != null)
                currTreeNodeItem = ValidationItem;
            else
                currTreeNodeItem = (ITreeNodeItem)m_TopicTreeViewControl.GetSelectedTreeNode().Tag;

            return m_TopicTreeViewControl.CheckItemTextRules(currTreeNodeItem, data.NewText, currTreeNodeItem, showWarningMessage, true, showCancelButton);
        }

        /// <summary>
        /// Opens the property dialog that fits the item's object type, looking the item up by
        /// itemId when none is passed; each of these dialogs gets ShowProperties_PreValidateNewData
        /// as validator and the shared tree view. Object types not listed here open nothing.
        /// </summary>
        public static void OnShowProperties(ITreeNodeItem currTreeNodeItem, List<ITreeNodeItem> idList, int itemId)
        {
            Cursor.Current = Cursors.WaitCursor;
            if(currTreeNodeItem == null)
                currTreeNodeItem = m_TopicTreeViewControl.GetTreeNodeItem(itemId);

            if (currTreeNodeItem.ObjectType == ObjectTypes.CredentialEntry || currTreeNodeItem.ObjectType == ObjectTypes.CredentialsPrivate)
            {
                CredentialsDialog dialog = new CredentialsDialog(currTreeNodeItem, idList);
                dialog.ValidateNewData = new ValidateNewData(ShowProperties_PreValidateNewData);
                dialog.TopicTreeView = m_TopicTreeViewControl;
                dialog.StartDialog();
            }
            else if (currTreeNodeItem.ObjectType == ObjectTypes.ConnectionFolder || currTreeNodeItem.ObjectType == ObjectTypes.RootFolder)
            {
                FolderDialog dialog = new FolderDialog(currTreeNodeItem.ObjectType == ObjectTypes.RootFolder,
                    currTreeNodeItem.ObjectType == ObjectTypes.RootFolder ? -1 : currTreeNodeItem.ParentId,
                    currTreeNodeItem, idList);
                dialog.TopicTreeView = m_TopicTreeViewControl;
                dialog.ValidateNewData = new ValidateNewData(ShowProperties_PreValidateNewData);
                dialog.StartDialog();
            }
            else
                if (currTreeNodeItem.ObjectType == ObjectTypes.ConnectionEntry)
                {
                    // With more than one node selected, the dialog edits all selected items: the
                    // caller's idList is cleared in place and then replaced locally by the tree's
                    // selection, so the caller's list is empty afterwards.
                    bool isMultiEditMode = m_TopicTreeViewControl.GetSelectedTreeNodes().Count > 1;
                    if (isMultiEditMode)
                    {
                        idList.Clear();
                        idList = m_TopicTreeViewControl.GetSelectedTreeNodeItems();
                    }
                    ConnectionDialog dialog = new ConnectionDialog(currTreeNodeItem.ParentId, currTreeNodeItem, idList, isMultiEditMode);
                    dialog.ValidateNewData = new ValidateNewData(ShowProperties_PreValidateNewData);
                    dialog.TopicTreeView = m_TopicTreeViewControl;
                    dialog.StartDialog();
                }
                else
                    if (currTreeNodeItem.ObjectType == ObjectTypes.CredentialsFolder || currTreeNodeItem.ObjectType == ObjectTypes.CredentialsFolderPrivate)
                    {
                        CredFolderDialog dialog = new CredFolderDialog(currTreeNodeItem.ObjectType == ObjectTypes.CredentialsFolderPrivate,
                            currTreeNodeItem.ParentId, currTreeNodeItem, idList);
                        dialog.TopicTreeView = m_TopicTreeViewControl;
                        dialog.ValidateNewData = new ValidateNewData(ShowProperties_PreValidateNewData);
                        dialog.StartDialog();
                    }
                    else
                        if (currTreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolderPrivate || currTreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolder)
                        {
                            AppFolderDialog dialog = new AppFolderDialog(currTreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolderPrivate, currTreeNodeItem.ParentId,
                                currTreeNodeItem, idList);
                            dialog.TopicTreeView = m_TopicTreeViewControl;
                            dialog.ValidateNewData = new ValidateNewData(ShowProperties_PreValidateNewData);
                            dialog.StartDialog();
                        }
                        else
                            if (currTreeNodeItem.ObjectType == ObjectTypes.ExternalAppEntry)
                            {
                                ExternalAppsDialog dialog = new ExternalAppsDialog(currTreeNodeItem.ParentId,
                                    currTreeNodeItem, idList);
                                dialog.ValidateNewData = new ValidateNewData(ShowProperties_PreValidateNewData);
                                dialog.TopicTreeView = m_TopicTreeViewControl;
                                dialog.StartDialog();
                            }
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Opens one multi-edit connection dialog for every connection entry below the given
        /// folders, collected through TreeNodeHelper; a null or empty list falls back to the item
        /// with itemId. Only the first item's type is checked, so when it is not a folder no dialog
        /// opens.
        /// </summary>
        public static void OnMultiEdit(List<ITreeNodeItem> itemList, int itemId)
        {
            Cursor.Current = Cursors.WaitCursor;
            if (itemList == null)
            {
                itemList = new List<ITreeNodeItem>();
            }
            if (itemList.Count == 0)
                itemList.Add(m_TopicTreeViewControl.GetTreeNodeItem(itemId));

            if (itemList[0].ObjectType == ObjectTypes.ConnectionFolder || itemList[0].ObjectType == ObjectTypes.RootFolder)
            {
                List<ITreeNodeItem> tniChildren = new List<ITreeNodeItem>();
                foreach (ITreeNodeItem item in itemList)
                {
                    //Child-Connections ermitteln
                    List<ITreeNodeItem> children = TreeNodeHelper.GetTreeNodeChildsByType(null, ObjectTypes.ConnectionEntry, (TreeNodeItem)item);

                    tniChildren.AddRange(children);
                }
                ConnectionDialog dialog = new ConnectionDialog(itemList[0].ParentId, itemList[0], tniChildren, true);
                dialog.ValidateNewData = new ValidateNewData(ShowProperties_PreValidateNewData);
                dialog.TopicTreeView = m_TopicTreeViewControl;
                dialog.StartDialog();
            }//if ConnectionEntry or Folder
            Cursor.Current = Cursors.Default;
        }
        #endregion Menubar Handling

        #region Add new theme

        /* Aktionen - Neu - Anmeldeinformation erstellen */
        private static ValidateResults NewCredential_PreValidateNewData(NewDialogData data, bool showWarningMessage, bool showCancelButton)
        {
            // Validator for a new credential: a blank item of the dialog's object type is checked
            // against the item with Id -1 as comparison item, without a cancel button.
            TreeNodeItem itemNew = new TreeNodeItem();
            itemNew.ObjectType = data.ObjectType;
            ITreeNodeItem itemOld = m_TopicTreeViewControl.GetTreeNodeItem(-1);
            return m_TopicTreeViewControl.CheckItemTextRules(itemNew, data.NewText, itemOld, showWarningMessage, false, false);
        }

        /// <summary>
        /// Returns the new credential's Id, or 0 when the dialog is cancelled. The dialog's result
        /// object is stamped with the current time and user, stored under parent -1, and the tree
        /// is refreshed from -1.
        /// </summary>
        public static int OnNew_Credential(bool initPrivate)
        {
            int credentialsId = 0;
            CredentialsDialog dialog = new CredentialsDialog(initPrivate);
            dialog.ValidateNewData = new ValidateNewData(NewCredential_PreValidateNewData);
            if (dialog.StartDialog() == DialogResult.OK)
            {
                /* retrieve newly created Credential-Data -> CredentialsParams */
                CredentialsParams newCredentialParams = (CredentialsParams)dialog.NewData.NewExtensionObject;
                newCredentialParams.LastUpdate = DateTime.Now;
                newCredentialParams.LastUpdateBy = ConfigDb.CurrentUserName;

                StoreManager.StoreProvider.OpenConnection();
                credentialsId = StoreManager.StoreProvider.AddNewCredential(-1, newCredentialParams);
                StoreManager.StoreProvider.CloseConnection();
                m_TopicTreeViewControl.RefreshTree(-1);
            }
            return credentialsId;
        }
        #endregion Add new theme

        #region Edit theme

        /// <summary>
        /// Validates against m_ItemToValidate because the delegate signature carries no item;
        /// OnEdit_Credential sets that field before the dialog opens.
        /// </summary>
        private static ValidateResults EditCredential_PreValidateNewData(NewDialogData data, bool showWarningMessage, bool showCancelButton)
        {
            return m_TopicTreeViewControl.CheckItemTextRules(m_ItemToValidate, data.NewText, m_ItemToValidate, showWarningMessage, true, false);
        }

        /* Aktionen - Bearbeiten - Anmeldeinformation bearbeiten */
        public static bool OnEdit_Credential(int credentialsId)
        {
            // Returns true only when the credential exists in the store and the dialog ends with
            // OK.
            bool isAccepted = false;
            StoreManager.StoreProvider.OpenConnection();
            CredentialsParams credentialsParams = StoreManager.StoreProvider.GetCredentials(credentialsId);
            StoreManager.StoreProvider.CloseConnection();

            if (credentialsParams != null)
            {
                // Set before the dialog starts so EditCredential_PreValidateNewData can reach it,
                // and cleared once the dialog is done, whatever its result.
                m_ItemToValidate = m_TopicTreeViewControl.GetTreeNodeItem(credentialsId);
                CredentialsDialog dialog = new CredentialsDialog(m_ItemToValidate, null);
                dialog.ValidateNewData = new ValidateNewData(EditCredential_PreValidateNewData);
                if(dialog.StartDialog() == DialogResult.OK)
                {
                    /* retrieve newly created Credential-Data -> pConnectionProfile */
                    CredentialsParams newCredentialsParams = (CredentialsParams)dialog.NewData.NewExtensionObject;
                    newCredentialsParams.LastUpdate = DateTime.Now;
                    newCredentialsParams.LastUpdateBy = ConfigDb.CurrentUserName;

                    StoreManager.StoreProvider.OpenConnection();
                    StoreManager.StoreProvider.SetCredentials(credentialsId, newCredentialsParams);
                    StoreManager.StoreProvider.CloseConnection();
                    m_TopicTreeViewControl.RefreshTree(0);

                    // Outside offline mode, every connection using this credential gets the new
                    // login in the session watcher: domain "CORP" and user "adm" give "CORP\adm",
                    // an empty domain gives just "adm".
                    if (!GetXmlConfiguration.OfflineMode)
                    {
                        StoreManager.StoreProvider.OpenConnection();
                        List<int> connIds = StoreManager.StoreProvider.GetConnectionsOfCredentials(newCredentialsParams.Id);
                        StoreManager.StoreProvider.CloseConnection();
                        foreach (int connId in connIds)
                            SessionWatcher.Instance.SetUserNamePassword(connId, newCredentialsParams.Domain + (newCredentialsParams.Domain != "" ? "\\" : "") + newCredentialsParams.UserName, newCredentialsParams.Password);
                    }

                    isAccepted = true;
                }
                m_ItemToValidate = null;
            }
            return isAccepted;
        }
        #endregion Edit theme

        #region Add/Delete/Clone theme

        /* clone, new folder...*/
        public static void OnAfterNewItemCreated(int currTreeNodeItemId, int itemId)
        {
            /* -> returns OK / Cancel */
            if (currTreeNodeItemId == 0)
                m_TopicTreeViewControl.RefreshTree();
            else
                m_TopicTreeViewControl.RefreshTree(currTreeNodeItemId);
            // A currTreeNodeItemId of 0 refreshed the whole tree above; after the refresh any
            // itemId other than -1 is selected.
            if (itemId != -1)
                m_TopicTreeViewControl.SelectTreeNodeItem(itemId);
        }
        /// <summary>
        /// True when the text passes the tree's naming rules for a new item of this type under the
        /// given parent.
        /// </summary>
        public static bool OnBeforeNewItemCreated(ObjectTypes objectType, string newText, ITreeNodeItem parentItem)
        {
            return OnBeforeNewItemCreated(objectType, newText, parentItem, false);
        }
        public static bool OnBeforeNewItemCreated(ObjectTypes objectType, string newText, ITreeNodeItem parentItem, bool showMessage)
        {
            TreeNodeItem itemNew = new TreeNodeItem();
            itemNew.ObjectType = objectType;
            return (m_TopicTreeViewControl.CheckItemTextRules(itemNew, newText, parentItem, true, false, false) == ValidateResults.Ok);
        }

        public static bool OnBeforeNewItemCreated(ObjectTypes objectType, string newText, int parentItemId)
        {
            return OnBeforeNewItemCreated(objectType, newText, parentItemId, false);
        }
        /// <summary>
        /// Looks the parent up by Id and passes showMessage on as the warning flag; the
        /// three-argument overload passes false.
        /// </summary>
        public static bool OnBeforeNewItemCreated(ObjectTypes objectType, string newText, int parentItemId, bool showMessage)
        {
            TreeNodeItem itemNew = new TreeNodeItem();
            itemNew.ObjectType = objectType;
            ITreeNodeItem itemParent = m_TopicTreeViewControl.GetTreeNodeItem(parentItemId);
            return (m_TopicTreeViewControl.CheckItemTextRules(itemNew, newText, itemParent, showMessage, false, false) == ValidateResults.Ok);
        }

        #endregion Add/Delete/Clone theme


        /// <summary>
        /// The icon-taking instance commands forward to the connection tab and need
        /// m_ConnectionUserControl to be assigned first.
        /// </summary>
        public void QuickConnect(Icon icon)
        {
            m_ConnectionUserControl.ShowQuickConnect();
        }

        public void ShowHistory(Icon icon)
        {
            m_ConnectionUserControl.ShowConnectionHistory();
        }

        public void SetDefaultConnectionParams(Icon icon)
        {
            OnSetDefaultConnectionParams();
        }

        public void SetPersonalProfiles(Icon icon)
        {
            OnSetPersonalProfiles();
        }

        public void ServerLog(Icon icon)
        {
            m_ConnectionUserControl.ShowServerLogDocument();
        }

        public void FindItems(Icon icon)
        {
            m_ConnectionUserControl.ShowFindItems();
        }

        public void ShowMessages(Icon icon)
        {
            m_ConnectionUserControl.ShowMessages();
        }

        /// <summary>
        /// Refreshes the thumbnails of all connections, then switches to the overview when asked.
        /// </summary>
        public static void OnRefreshThumbnails(bool showOverviewWhenFinished)
        {
            m_ConnectionManager.RefreshThumbnailsAll();
            if (showOverviewWhenFinished)
            {
                OnGotoOverview();
            }
        }

        /// <summary>
        /// Picks the icon index for a tree item. Without an extended image (Id 0 and empty string)
        /// the node type's base index is used. Otherwise the key is the extended Id as text when it
        /// is above 0, else the extended string, so Id 7 gives key "7"; a key found in
        /// ExtendedImageIndex returns its index, and a missing key or map falls back to the base
        /// index.
        /// </summary>
        public static int GetIndexOfImage( TreeNodeItem item, NodeObjectType type)
        {
            if (item.ExtendedImageId == 0 && item.ExtendedImageString == string.Empty)
            {
                return type.ImageIndex;
            }

            string key = string.Empty;
            if (item.ExtendedImageId > 0)
                key = item.ExtendedImageId.ToString();
            else
                key = item.ExtendedImageString;

            if (type.ExtendedImageIndex != null && type.ExtendedImageIndex.ContainsKey(key))
            {
                return type.ExtendedImageIndex[key];
            }
            return type.ImageIndex;
        }

        /// <summary>
        /// Builds a menu entry for a tree node: folders become submenus filled recursively through
        /// AddConnectionsToMenu, connection entries become clickable items whose Tag holds the tree
        /// item for ConnectionTree_Clicked, and other node types give null. m_TreeImages and the
        /// node types must be set by ConnectionTreePopup first.
        /// </summary>
        private DevComponents.DotNetBar.ButtonItem CreateButtonItemForNode(TreeNode node)
        {
            if ((ObjectTypes)((ITreeNodeItem)node.Tag).ObjectType == ObjectTypes.ConnectionFolder ||
                ((ITreeNodeItem)node.Tag).ObjectType == ObjectTypes.RootFolder)
            {

                DevComponents.DotNetBar.ButtonItem item = new DevComponents.DotNetBar.ButtonItem(node.Text);

                item.Image = m_TreeImages.Images[GetIndexOfImage((TreeNodeItem)node.Tag, nodeTypeFolder)];

                item.Text = node.Text;
                AddConnectionsToMenu(item, node.Nodes);
                return item;
            }
            if((ObjectTypes)((ITreeNodeItem)node.Tag).ObjectType == ObjectTypes.ConnectionEntry)
            {
                DevComponents.DotNetBar.ButtonItem item = new DevComponents.DotNetBar.ButtonItem(node.Text);

                item.Image = m_TreeImages.Images[GetIndexOfImage((TreeNodeItem)node.Tag, nodeTypeConnection)];

                item.Click += new EventHandler(ConnectionTree_Clicked);
                item.Text = node.Text;
                item.Tag = node.Tag;
                return item;
            }
            return null;
        }

        /// <summary>
        /// Adds only connection folders and entries, so CreateButtonItemForNode never returns null
        /// for what is added here; a null collection adds nothing.
        /// </summary>
        private void AddConnectionsToMenu(DevComponents.DotNetBar.ButtonItem item, TreeNodeCollection nodes)
        {
            if (nodes == null)
                return;
            foreach (TreeNode node in nodes)
            {
                if ((ObjectTypes)((ITreeNodeItem)node.Tag).ObjectType == ObjectTypes.ConnectionFolder ||
                    ((ITreeNodeItem)node.Tag).ObjectType == ObjectTypes.ConnectionEntry)
                {
                    item.SubItems.Add(CreateButtonItemForNode(node));
                }
            }
        }

        public void ConnectionTree(Icon icon, object sender)
        {
            DesktopAccessor.DesktopInterface.ShowTreeviewControl(true);
        }

        /// <summary>
        /// Rebuilds the popup's submenu from the tree every time it opens: the children of each
        /// root-folder node become entries, so the menu shows the tree as it is at that moment.
        /// When nothing was added a blank entry is inserted, leaving the submenu with at least one
        /// item.
        /// </summary>
        public void ConnectionTreePopup(object sender)
        {
            DevComponents.DotNetBar.ButtonItem item = (DevComponents.DotNetBar.ButtonItem)sender;

            if (m_FolderImage == null)
                m_FolderImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.RDAdminModule, "prileno.vRDResources.Icons.folder.ico");
            if (m_ConnectionImage == null)
                m_ConnectionImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.RDAdminModule, "prileno.vRDResources.Icons.server.ico");
            if(m_TreeImages != null)
            {
                m_TreeImages.Images.Clear();
                m_TreeImages = new ImageList();
                m_TreeImages.ImageSize = new Size(16, 16);
                m_TreeImages.ColorDepth = ColorDepth.Depth24Bit;
            }
            // Images and node types are read again on each popup, so GetIndexOfImage works with
            // the collection's extended image indexes at that time.
            NodeObjectTypeCollection type = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Plugin);
            m_TreeImages = type.Images;
            nodeTypeFolder = type.GetItem(ObjectTypes.ConnectionFolder);
            nodeTypeConnection = type.GetItem(ObjectTypes.ConnectionEntry);

            item.SubItems.Clear();

            foreach (TreeNode node in m_TopicTreeViewControl.RootItems)
            {
                if ((ObjectTypes)((ITreeNodeItem)node.Tag).ObjectType == ObjectTypes.RootFolder)
                {
                    foreach (TreeNode subNode in node.Nodes)
                    {
                        item.SubItems.Add(CreateButtonItemForNode(subNode));
                    }
                }
            }
            if (item.SubItems.Count == 0)
                item.SubItems.Add(new DevComponents.DotNetBar.ButtonItem(" "));
            try
            {
                ((DevComponents.DotNetBar.Bar)item.Parent.ContainerControl).RecalcLayout();
            }
            catch (Exception)
            { //Catch, if parent container used is type of DevComponents.DotNetBar.Metro.MetroToolboxItemsContainer
            }

        }

        /// <summary>
        /// Connects the stored connection behind the clicked entry by the Id of the tree item kept
        /// in its Tag.
        /// </summary>
        public void ConnectionTree_Clicked(object sender, EventArgs e)
        {
            DevComponents.DotNetBar.ButtonItem item = (DevComponents.DotNetBar.ButtonItem)sender;
            ITreeNodeItem clickedNode = (ITreeNodeItem)item.Tag;
            m_ConnectionManager.Connect(clickedNode.Id);
        }

        public void ComponentsCheck(Icon icon)
        {
            m_ConnectionUserControl.ShowComponentsCheck();
        }

        public void GotoOverview(Icon icon)
        {
            OnGotoOverview();
        }

        public void AnalyseAndRepair(Icon icon)
        {
            DialogAnalyseAndRepair dialog = new DialogAnalyseAndRepair();
            dialog.Icon = icon;
            dialog.ShowDialog();
        }

        public static void OnGotoOverview()
        {
            m_ConnectionUserControl.GotoOverview();
        }

        #region Externe Anwendungen

        /*  Aktionen - Anwendung Starten */
        public static void OnStartExtApp(List<ITreeNodeItem> treeNodeItems, bool noArgs, int credId)
        {
            // Starts each external-app entry as itself with connection Id 0 and the given
            // credential Id; other item types are passed over. There is no try block here, so an
            // exception goes to the caller.
            foreach (ITreeNodeItem item in treeNodeItems)
            {
                if ((ObjectTypes)item.ObjectType == ObjectTypes.ExternalAppEntry)
                {
                    /* start the External-Application:*/
                    m_ExtAppManager.Start(item.Id, 0, credId, noArgs);
                }
            }
        }

        /// <summary>
        /// Starts one given external app for each connection entry, with -1 as credential Id; the
        /// first exception stops the loop and shows one error.
        /// </summary>
        public static void OnStartExtApp(List<ITreeNodeItem> treeNodeItems, int extAppId, bool noArgs)
        {
            try
            {
                foreach (ITreeNodeItem item in treeNodeItems)
                {
                    if ((ObjectTypes)item.ObjectType == ObjectTypes.ConnectionEntry)
                    {
                        /* start the External-Application:*/
                        m_ExtAppManager.Start(extAppId, item.Id, -1, noArgs);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Resources.Message_ErrorOccurred, MessageTypes.Error, ex, true);
            }
        }

        /// <summary>
        /// For each selected connection entry, starts the external app stored in that connection's
        /// ExtAppParams; connections without an app Id above 0 are skipped.
        /// </summary>
        public static void OnStartExtApp() //For global ExtApp "*"
        {
            try
            {
                foreach (TreeNode node in m_TopicTreeViewControl.GetSelectedTreeNodes())
                {
                    ITreeNodeItem item = (ITreeNodeItem)node.Tag;
                    if ((ObjectTypes)item.ObjectType == ObjectTypes.ConnectionEntry)
                    {
                        StoreManager.StoreProvider.OpenConnection();
                        ConnectionParams connparam =
                            StoreManager.StoreProvider.GetConnection(item.Id);
                        StoreManager.StoreProvider.CloseConnection();

                        if (connparam != null && connparam.ExtAppParams.ExternalAppId > 0)
                        {
                            /* start the External-Application:*/
                            m_ExtAppManager.Start(connparam.ExtAppParams.ExternalAppId, item.Id, -1, false);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Resources.Message_ErrorOccurred, MessageTypes.Error, ex, true);
            }
        }

        #endregion Externe Anwendungen
        /* Aktionen - Alle Trennen */
        private static void DoLogOffTotal2(List<int> connIds, Hashtable errorMessages, object userParam)
        {
            // Second refresh callback of the log-off-all flow. userParam holds each connection's
            // sessions from before the disconnect, and they are compared with the freshly
            // refreshed list: a session that was Active before and is Disconnected now is queued
            // for log-off with the host's stored credentials.
            ResourceManager RM = new System.Resources.ResourceManager("prileno.vRDResources.ModulResources", System.Reflection.Assembly.Load("vRDResources"));

            List<SMConnectionItem> lstConnItem = new List<SMConnectionItem>();
            Dictionary<int, List<SessionItem>> sessionItems = (Dictionary<int, List<SessionItem>>)userParam;
            foreach (int connId in connIds)
            {
                string errMsg = (string)errorMessages[connId];
                if (errMsg == "")
                {
                    List<SessionItem> items2 = SessionWatcher.Instance.GetSessions(connId);
                    // All sessions must be refreshed so ordering will be ok
                    //(don't use SessionWatcher.Instance.GetSessions(connId, false) !)
                    foreach (SessionItem currItem in sessionItems[connId])
                    {
                        if (currItem.SessionState == SessionState.Active)
                        {
                            SessionItem item = items2.Find(delegate (SessionItem s)
                                {
                                    return s.SessionID == currItem.SessionID;
                                });
                            // Matching is by SessionID in the refreshed list, and a session no
                            // longer listed is skipped. At most one session per connection is
                            // queued, because the break after adding it ends the loop over that
                            // connection's sessions; an earlier request, a password prompt or
                            // missing credentials also end it after showing an error.
                            if (item != null && item.SessionState == SessionState.Disconnected)
                            {
                                // The session is disconnected, we try to stop it by logging off
                                StoreManager.StoreProvider.OpenConnection();
                                ConnectionParams connParam = StoreManager.StoreProvider.GetConnection(connId);
                                StoreManager.StoreProvider.CloseConnection();
                                if (connParam != null)
                                {
                                    CredentialsParams creds = StoreManager.GetCredentialsFromHost(connParam);
                                    if (creds != null)
                                    {
                                        if (m_ShutdownManager.IsAlreadyRequested(connId))
                                        {
                                            MessageHandler.ShowMessage(string.Format(Resources.MessageBox_AlreadyShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                                            break;
                                        }
                                        else if (creds.PasswordPrompt)
                                        {
                                            MessageHandler.ShowMessage(string.Format(Resources.MessageBox_NoPasswordForShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                                            break;
                                        }
                                        else
                                        {
                                            string clientProtocolType = String.Empty;
                                            if (item.ClientProtocolType == SessionItem.ProtocolType.ICA)
                                                clientProtocolType = RM.GetString("RemoteDesktop.Session.ClientProtocolType.ICA");
                                            else if (item.ClientProtocolType == SessionItem.ProtocolType.RDP)
                                                clientProtocolType = RM.GetString("RemoteDesktop.Session.ClientProtocolType.RDP");

                                            string connText = string.Format(RM.GetString("RemoteDesktop.Session.Text"),
                                                                            item.UserName,
                                                                            item.ClientName,
                                                                            clientProtocolType != "" ? " via " + clientProtocolType : "",
                                                                            RM.GetString(item.SessionState == SessionState.Active ? "RemoteDesktop.Session.Active" : "RemoteDesktop.Session.Disconnected"));


                                            lstConnItem.Add(new SMConnectionItem(connParam, item.SessionID, false, null, SMOperation.LogOff));
                                            // Only one thread per time
                                            break;
                                        }
                                    }
                                    else
                                    {
                                        MessageHandler.ShowMessage(string.Format(Resources.MessageBox_NoCredentialsForShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                                        break;
                                    }
                                }
                                else
                                    break;
                            }
                        }
                    }
                }
            }
            // All queued log-offs go to the shutdown manager in one call; their results arrive in
            // OperationCompleted.
            if (lstConnItem.Count > 0)
                m_ShutdownManager.DoOperation(lstConnItem);
        }

        private static void DoLogOffTotal(List<int> connIds, Hashtable errorMessages, object userParam)
        {
            // First refresh callback: takes a snapshot of the session lists of every connection
            // that refreshed without error, disconnects every open connection, blocks the calling
            // thread 3000 ms, then refreshes those connections again with the snapshot as
            // userParam so DoLogOffTotal2 can compare before and after.
            Dictionary<int, List<SessionItem>> sessionItems = new Dictionary<int, List<SessionItem>>();
            List<int> lstOkConnIds = new List<int>();
            foreach (int connId in connIds)
            {
                string errMsg = (string)errorMessages[connId];
                if (errMsg == "")
                {
                    lstOkConnIds.Add(connId);
                    List<SessionItem> items = SessionWatcher.Instance.GetSessions(connId);
                    sessionItems.Add(connId, items);
                }
            }
            OnDisconnectTotal();
            // Wait 3 seconds for disconnect.
            System.Threading.Thread.Sleep(3000);

            //Only call Refresh once for each connection to prevent manipulation on sessionItems
            SessionWatcher.Instance.RefreshMultiple(lstOkConnIds, DoLogOffTotal2, false, sessionItems);
        }

        /// <summary>
        /// Entry of the log-off-all flow: refreshes the sessions of all opened connections and
        /// continues in DoLogOffTotal; nothing happens when HasOpenedConnection(false) is false.
        /// </summary>
        public static void OnLogOffTotal()
        {
            if (m_ConnectionManager.HasOpenedConnection(false))
            {
                //Only call Refresh once for each connection to prevent manipulation on sessionItems
                SessionWatcher.Instance.RefreshMultiple(m_ConnectionManager.GetOpenedConnIds(), DoLogOffTotal, false, null);
            }
        }

        public static void OnDisconnectTotal()
        {
            if (m_ConnectionManager != null && m_ConnectionManager.HasOpenedConnection(false))
            {
                m_ConnectionManager.DisconnectAll();
            }
        }

        public static void OnCloseExtAppsTotal()
        {
            if (m_ConnectionManager != null)
            {
                m_ConnectionManager.CloseAllExtApps();
            }
        }

        public static void OnReconnectTotal()
        {
            if (m_ConnectionManager != null && m_ConnectionManager.HasOpenedConnection(false))
            {
                m_ConnectionManager.ReconnectAll();
            }
        }
        #region Exit
        //-----------------------------------------------------------------------------
        public static bool OnExitModule()
        {
            // Returns false only when open connections exist and the user answers No to the exit
            // warning. Errors while saving the layout are shown but do not change the result. With
            // ExitNoMsg set the warning is skipped and the exit goes ahead as if answered Yes.
            bool ret = true;

            //save docking data
            try
            {
                if (m_ConnectionUserControl != null)
                {
                    // The tray icon is hidden first; the layout is then stored per user as
                    // vRD_DockingLayout unless SaveLayoutData was set to false.
                    m_ConnectionUserControl.notifyIconConnections.Visible = false;
                    if (SaveLayoutData)
                    {
                        string dockingLayout = m_ConnectionUserControl.GetDockingLayout();
                        ConfigDb.SaveConfigurationValue(PreferencesTypes.vRD_DockingLayout, dockingLayout, PreferencesPageTypes.UserSpecificPreferences);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage("Error saving layout data.", MessageTypes.Error, ex, true, true);
            }

            //Disconnect all
            if (m_ConnectionManager != null && m_ConnectionManager.HasOpenedConnection(true))
            {
                if (ProfileData.GetValueAsBoolean(ProfileKeys.ExitNoMsg) ||
                    MessageHandler.ShowMessage(Resources.MessageBox_Exit_Warning, MessageTypes.Warning, string.Empty, false, MessageBoxButtons.YesNo) ==
                                                DialogResult.Yes)
                {
                    //serialize ConnStates to config.xml
                    if (ProfileData.GetValueAsBoolean(ProfileKeys.ReconnectAfterRestart))
                    {
                        // Only when ReconnectAfterRestart is on; the states are saved before
                        // DisconnectAll runs below.
                        ConfigDb.SaveConfigurationValue(PreferencesTypes.ConnectionsLastState, StoreManager.ConnStates, typeof(List<ConnStateParams>), PreferencesPageTypes.UserSpecificPreferences);
                    }

                    if (m_ConnectionManager != null)
                    {
                        m_ConnectionManager.DisconnectAll();
                    }
                }
                else
                {
                    ret = false;
                }
            }
            // if we we are in offline mode, save current data
            if (ret && GetXmlConfiguration.OfflineMode && StoreManager.StoreProvider is SQLStoreProvider)
            {
                ((SQLStoreProvider)StoreManager.StoreProvider).SaveOfflineData();
                // After the offline data is saved, these profile values record that an offline
                // database exists, copy OfflineDatabaseBackupFile into OfflineBackupFile, mark the
                // offline exit and keep the licence key read from the preferences.
                ProfileData.SetValue(ProfileKeys.OfflineDatabaseExists, true);
                ProfileData.SetValue(ProfileKeys.OfflineBackupFile, ProfileData.GetValueAsString(ProfileKeys.OfflineDatabaseBackupFile));
                ProfileData.SetValue(ProfileKeys.OfflineExit, true);
                ProfileData.SetValue(ProfileKeys.OfflineLicense, GetPreferences.GetValueAsString(PreferencesTypes.LICENSE_KEY));
            }
            return ret;
        }
        #endregion Exit

        #region Restart and Shutdown

        /// <summary>
        /// Restarts or shuts down the server of one open document: session Id 0, needConnect true,
        /// and the document attached so ExecuteRestartShutdownByList disconnects that document
        /// rather than going by its params. The usual confirmation question still applies.
        /// </summary>
        public static void OnShutdownOrRestartServer(IConnectionDocument connDoc, bool restart)
        {
            List<SMConnectionItem> lstConnItem = new List<SMConnectionItem>();

            SMConnectionItem item = new SMConnectionItem(connDoc.ConnectionParams, 0, true, null, restart ? SMOperation.Restart : SMOperation.Shutdown);
            item.ConnectionDocument = connDoc;
            lstConnItem.Add(item);
            ExecuteRestartShutdownByList(lstConnItem, restart, false);
        }

        /// <summary>
        /// Returns connIds unchanged when given. Otherwise it builds them from treeNodeItems: with
        /// allinFolders, from the sorted sub-connections of each item taken as a folder; without
        /// it, from the items' own Ids.
        /// </summary>
        private static List<int> GetIdsFromList(List<ITreeNodeItem> treeNodeItems, List<int> connIds, bool allinFolders)
        {
            //Gibt es connIds nicht, versuchen wir sie aus treeNodeItems aufzubauen (wenn allinFolders true, sind treeNodeItems Folder,
            //ansonsten sind treeNodeItems ConnectionParams)
            if (connIds == null)
            {
                //Wenn allinFolders true, bauen wir connIds aus connIds der treeNodeItems auf, ansonsten sind treeNodeItems wirklich treeNodeItems aller Connections
                if (allinFolders)
                {
                    connIds = new List<int>();
                    foreach (ITreeNodeItem item in treeNodeItems)
                    {
                        List<ConnectionParams> conns = StoreManager.GetSubConnectionsSorted(item.Id);
                        foreach (ConnectionParams param in conns)
                        {
                            connIds.Add(param.Id);
                        }
                    }
                }
                else
                {
                    connIds = new List<int>();
                    foreach (ITreeNodeItem item in treeNodeItems)
                    {
                        connIds.Add(item.Id);
                    }
                }
            }
            return connIds;
        }

        /// <summary>
        /// Shuts down or reboots Linux hosts over SSH, one after another on the calling thread:
        /// "reboot" for restart, "init 0" for shutdown, run as the stored user with the clear-text
        /// password from vSecureIT2. Unlike the Windows path there is no confirmation, no change
        /// log entry and no shutdown-manager queue; hosts whose credentials prompt for a password
        /// or that have none get an error and are skipped.
        /// </summary>
        public static void OnShutdownOrRestartServerLinux(List<ITreeNodeItem> treeNodeItems, List<int> connIds, bool allinFolders, bool restart)
        {
            connIds = GetIdsFromList(treeNodeItems, connIds, allinFolders);
                
            foreach (int connId in connIds)
            {
                StoreManager.StoreProvider.OpenConnection();
                ConnectionParams connParam = StoreManager.StoreProvider.GetConnection(connId);
                StoreManager.StoreProvider.CloseConnection();
                if (connParam != null)
                {
                    connParam.Credentials = StoreManager.GetCredentialsFromHost(connParam);
                    if (connParam.Credentials != null)
                    {
                        if (connParam.Credentials.PasswordPrompt)
                        {
                            // Bsp: Einstellung: Passwort bei jedem vRd-Zugriff zuerst abfragen!!!! , sprich: nicht gespeichert
                            MessageHandler.ShowMessage(string.Format(Resources.MessageBox_NoPasswordForShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                        }
                        else
                        {
                            // The SSH port stays 22 when the stored port cannot be converted to an
                            // integer; the output buffer is emptied so an error message shows only
                            // this host's output.
                            int sshPort = 22;
                            LinuxCommandOutput = string.Empty;
                            try
                            {
                                sshPort = Convert.ToInt32(connParam.SSHParams.Port);
                            }
                            catch (Exception)
                            {
                            }
                            string command = (restart) ? "reboot" : "init 0";

                            try
                            {
                                SshExecutor sshEx = new SshExecutor(new SshExecutor.LogOutputReceiver(OutputReceiver));
                                sshEx.ExecuteSSHv2(connParam.GeneralParams.ServerName, connParam.Credentials.UserName, vSecureIT2.GetClearTextPassword(connParam.Credentials.Password), command, sshPort);
                            }
                            catch (Exception ex)
                            {
                                MessageHandler.ShowMessage(string.Format(Resources.MessageBox_ErrorOnShutdownOrRestartLinux, connParam.GeneralParams.ConnectionName), MessageTypes.Error, LinuxCommandOutput, ex, true, false);
                            }
                        }
                    }
                    else
                    {
                        MessageHandler.ShowMessage(string.Format(Resources.MessageBox_NoCredentialsForShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                    }
                }
            }
        }

        /// <summary>
        /// Log callback handed to SshExecutor; each chunk becomes one CRLF-terminated line in
        /// LinuxCommandOutput.
        /// </summary>
        public static void OutputReceiver(string output)
        {
            LinuxCommandOutput += output + "\r\n";
        }
        
        /// <summary>
        /// Queues shutdown or restart for Windows hosts. Each connection is checked in turn: one
        /// already requested, one whose credentials prompt for a password, or one without
        /// credentials shows an error and is left out. For a restart, a connection open now is
        /// marked needConnect so OperationCompleted reconnects it afterwards. A folder selection
        /// that yields no Ids shows a warning instead of the confirmation.
        /// </summary>
        public static void OnShutdownOrRestartServer(List<ITreeNodeItem> treeNodeItems, List<int> connIds, bool allinFolders, bool restart)
        {
            connIds = GetIdsFromList(treeNodeItems, connIds, allinFolders);
            List<SMConnectionItem> lstConnItem = new List<SMConnectionItem>();
                
            // check whether there is a password prompt mode
            foreach (int connId in connIds)
            {
                StoreManager.StoreProvider.OpenConnection();
                ConnectionParams connParam = StoreManager.StoreProvider.GetConnection(connId);
                StoreManager.StoreProvider.CloseConnection();
                if (connParam != null)
                {
                    connParam.Credentials = StoreManager.GetCredentialsFromHost(connParam);
                    if (connParam.Credentials != null)
                    {
                        if (m_ShutdownManager.IsAlreadyRequested(connId))
                        {
                            MessageHandler.ShowMessage(string.Format(Resources.MessageBox_AlreadyShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                        }
                        else if (connParam.Credentials.PasswordPrompt)
                        {
                            MessageHandler.ShowMessage(string.Format(Resources.MessageBox_NoPasswordForShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                        }
                        else
                        {
                            bool needConnect = restart && m_ConnectionManager.IsConnectionOpened(connId);
                            lstConnItem.Add(new SMConnectionItem(connParam, 0, needConnect, null, restart ? SMOperation.Restart : SMOperation.Shutdown));
                        }
                    }
                    else
                    {
                        MessageHandler.ShowMessage(string.Format(Resources.MessageBox_NoCredentialsForShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                    }
                }
            }
            if (allinFolders && connIds.Count < 1)
            {
                MessageHandler.ShowMessage(Resources.MessageBox_RestartShutdown_Failed_Warning + "\r\n" + Resources.MessageBox_RestartShutdown_EmptyFolder_Warning, MessageTypes.Warning);
            }
            else
            {
                ExecuteRestartShutdownByList(lstConnItem, restart, allinFolders);
            }
        }

        /// <summary>
        /// Nothing happens for an empty list. Otherwise one yes/no question is asked: a single item
        /// is named in it, while several items get the "all" text when they came from folders and
        /// the "all selected" text otherwise. On Yes each item is disconnected and logged as reboot
        /// or shutdown with its name and time, and the whole list is passed to the shutdown
        /// manager.
        /// </summary>
        private static void ExecuteRestartShutdownByList(List<SMConnectionItem> connItemList, bool restart, bool allinFolders)
        {
            if (connItemList.Count == 0)
                return;
            //Show info msgbox
            string txt = "";
            if (connItemList.Count == 1)
            {
                txt = string.Format(restart ? Resources.MessageBox_Restart_Warning : Resources.MessageBox_Shutdown_Warning, connItemList[0].ItemName);
            }
            else if (connItemList.Count > 1)
            {
                txt = restart ? (allinFolders ? Resources.MessageBox_RestartAll_Warning : Resources.MessageBox_RestartAllSelected_Warning) :
                                     (allinFolders ? Resources.MessageBox_ShutdownAll_Warning : Resources.MessageBox_ShutdownAllSelected_Warning);
            }

            DialogResult dialogResult = MessageHandler.ShowMessage(txt, MessageTypes.Warning, string.Empty, false, MessageBoxButtons.YesNo);

            if (dialogResult == DialogResult.Yes)
            {
                foreach (SMConnectionItem item in connItemList)
                {
                    if(item.ConnectionDocument != null)
                        m_ConnectionManager.Disconnect(item.ConnectionDocument);
                    else
                        m_ConnectionManager.Disconnect(item.ConnectionParam);
                    // During a restart the item's icon is set to extended image Id 2 in the tree
                    // and in the store; OperationCompleted sets it back to 0 when the operation
                    // ends, whatever the result.
                    if (restart && item.Id > 0)
                    {
                        m_TopicTreeViewControl.ChangeCurrentImageId(item.Id, 2);
                        StoreManager.SetExtendedImageId(item.Id, 2);
                    }

                    ChangeLogAccessor.ChangeLog.InsertChangeLog(item.ItemName, TopicTypes.Plugin, ModuleTypes.RDAdminModule, restart ? ChangeLogActions.Reboot : ChangeLogActions.Shutdown, restart ? "ChangeLogActions_Reboot" : "ChangeLogActions_Shutdown", item.ItemName + "|" + DateTime.Now.ToString("G"));
                }
                m_ShutdownManager.DoOperation(connItemList);
            }
        } 

        public static bool IsConnectionOpened(int itemId)
        {
            return m_ConnectionManager.IsConnectionOpened(itemId);
        }

        /// <summary>
        /// Handler for the shutdown manager's results, wired in the static constructor. Each
        /// completed item resets the shutdown/restart icon, reconnects a host after a successful
        /// restart when it is marked needConnect, shows errors with the returned message, and after
        /// the last log-off item refreshes that connection's sessions.
        /// </summary>
        private static void OperationCompleted(int connId, string itemName, SMOperation operation, SMReturnCode retCode, string errorMessage, bool needConnect, bool lastItem)
        {
            if (operation == SMOperation.Shutdown || operation == SMOperation.Restart)
            {
                m_TopicTreeViewControl.ChangeCurrentImageId(connId, 0);
                StoreManager.SetExtendedImageId(connId, 0);
            }

            if (operation == SMOperation.Restart)
            {
                if (retCode == SMReturnCode.Success)
                {
                    if (needConnect)
                    {
                        // Only connections whose stored default protocol is ICA get the 5000 ms
                        // pause; others reconnect without it.
                        if (IsDefaultProtocolICA(connId))
                            Thread.Sleep(5000);
                        // Sleep 5 secs -> wait for old session until complete is killed
                        m_ConnectionManager.Connect(connId);
                    }
                }
                else if (retCode == SMReturnCode.Error)
                {
                    MessageHandler.ShowMessage(string.Format(Resources.MessageBox_Restart_Error, itemName) + "\r\n" + errorMessage, MessageTypes.Error);
                }
                else if (retCode == SMReturnCode.WaitTimeOut)
                {
                    // Only a restart reports a wait timeout; shutdown, log-off and send-message
                    // show a message only for Error.
                    MessageHandler.ShowMessage(string.Format(Resources.MessageBox_Restart_WaitTimeOut, itemName) + "\r\n" + errorMessage, MessageTypes.Error);
                }
            }
            else if (operation == SMOperation.Shutdown)
            {
                if (retCode == SMReturnCode.Error)
                {
                    MessageHandler.ShowMessage(string.Format(Resources.MessageBox_Shutdown_Error, itemName) + "\r\n" + errorMessage, MessageTypes.Error);
                }
            }
            else if (operation == SMOperation.LogOff)
            {
                if (retCode == SMReturnCode.Error)
                {
                    MessageHandler.ShowMessage(string.Format(Resources.MessageBox_LogOff_Error, itemName) + "\r\n" + errorMessage, MessageTypes.Error);
                }
                if (lastItem)
                {
                    // After last item is finished, refresh the session !
                    // Restart, Shutdown and LogOff are independent -> refresh after last!
                    SessionWatcher.Instance.RefreshOne(connId, null, false, null);
                }
            }
            else if (operation == SMOperation.SendMessage)
            {
                if (retCode == SMReturnCode.Error)
                {
                    MessageHandler.ShowMessage(string.Format(Resources.MessageBox_SendMessage_Error, itemName) + "\r\n" + errorMessage, MessageTypes.Error);
                }
            }
        }

        /// <summary>
        /// True only when the stored connection exists and its default protocol is ICA; a missing
        /// connection gives false.
        /// </summary>
        private static bool IsDefaultProtocolICA(int connId)
        {
            StoreManager.StoreProvider.OpenConnection();
            ConnectionParams connParam = StoreManager.StoreProvider.GetConnection(connId);
            StoreManager.StoreProvider.CloseConnection();
            if (connParam != null)
            {
                if (connParam.GeneralParams.DefaultProtocol == ConnectionProtocol.ICA)
                    return true;
            }
            return false;
        }

        #endregion Restart and Shutdown

        #region helpfunctions

        public static void OnChangeThumbnailSize(ThumbnailSize thumbnailSize)
        {
            if (m_ConnectionManager != null)
            {
                m_ConnectionManager.ChangeThumbnailSize(thumbnailSize);
            }
        }

        /// <summary>
        /// Called from the static constructor and when the setting changes. 0 stops and drops the
        /// timer; any other value creates it once and converts minutes to milliseconds, so 10 gives
        /// 10 × 60 × 1000 = 600000 ms. Timer.Interval rejects values below 1, so a negative setting
        /// throws here.
        /// </summary>
        public static void OnChangeRefreshCache(int refreshInterval)
        {
            if (refreshInterval == 0)
            {
                if (m_RefreshTimer != null)
                {
                    m_RefreshTimer.Stop();
                    m_RefreshTimer = null;
                }
            }
            else
            {
                if (m_RefreshTimer == null)
                {
                    m_RefreshTimer = new System.Windows.Forms.Timer();
                    m_RefreshTimer.Tick += new EventHandler(OnRefreshCache);
                }
                m_RefreshTimer.Interval = refreshInterval * 60 * 1000;
                m_RefreshTimer.Start();
            }
        }

        /// <summary>
        /// Each tick reloads the plugin's tree view.
        /// </summary>
        private static void OnRefreshCache(object myObject, EventArgs myEventArgs)
        {
            DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Plugin);
        }

        public static void OnChangeHookManager(bool on)
        {
            if (m_ConnectionUserControl != null)
            {
                m_ConnectionUserControl.ChangeHookManager(on);
            }
        }

        public static void OnChangeSysTrayIcon(ShowSysTrayIconTypes sysTrayIcon)
        {
            if (m_ConnectionUserControl != null)
            {
                m_ConnectionUserControl.ChangeSysTrayIcon(sysTrayIcon);
            }
        }

        public static void OnChangeToolbarPositionTabView(ToolbarPosition toolbarPosition)
        {
            if (m_ConnectionManager != null)
            {
                m_ConnectionManager.ChangeToolbarPositionTabView(toolbarPosition);
            }
        }

        public static void OnChangeToolbarPositionFullscreen(ToolbarPosition toolbarPosition)
        {
            if (m_ConnectionManager != null)
            {
                m_ConnectionManager.ChangeToolbarPositionFullscreen(toolbarPosition);
            }
        }

        public static void OnChangeSessionRefreshInterval(int interval)
        {
            SessionWatcher.Instance.ChangeSessionRefreshInterval(interval);
        }

        public static void OnOpenUrlInDefaultBrowser(List<ITreeNodeItem> treeNodeItems)
        {
            foreach (ITreeNodeItem item in treeNodeItems)
            {
                StoreManager.StoreProvider.OpenConnection();
                ConnectionParams connParam = StoreManager.StoreProvider.GetConnection(item.Id);
                StoreManager.StoreProvider.CloseConnection();
                if (connParam != null && connParam.GeneralParams.MgmtBoardUrl != "")
                {
                    try
                    {
                        if (UrlmonWrapper.IsValidURL(connParam.GeneralParams.MgmtBoardUrl))
                            Process.Start(connParam.GeneralParams.MgmtBoardUrl);
                        else if (UrlmonWrapper.IsValidURL("http://" + connParam.GeneralParams.MgmtBoardUrl))
                            Process.Start("http://" + connParam.GeneralParams.MgmtBoardUrl);
                        else
                            MessageHandler.ShowMessage(Resources.MessageBox_ConnectToMgmtBoard_NotValidUrl, MessageTypes.Error);
                        continue;
                    }
                    catch (Exception)
                    {
                        MessageHandler.ShowMessage(Resources.MessageBox_ConnectToMgmtBoard_Error, MessageTypes.Error);
                        continue;
                    }
                }
                MessageHandler.ShowMessage(Resources.MessageBox_ConnectToMgmtBoard_NotValidUrl, MessageTypes.Error);
            }
        }

        /// <summary>
        /// Sends a Wake-on-LAN magic packet for a 6-byte MAC to the broadcast address on port
        /// 40000: 17 × 6 = 102 bytes, the first six 0xff and then the MAC repeated 16 times, so
        /// byte i*6+j holds mac[j] for i from 1 to 16.
        /// </summary>
        private static void WakeOnLan(byte[] mac)
        {
            UdpClient client = new UdpClient();
            client.Connect(IPAddress.Broadcast, 40000);

            byte[] packet = new byte[17 * 6];

            for (int i = 0; i < 6; i++)
                packet[i] = 0xff;

            for (int i = 1; i <= 16; i++)
                for (int j = 0; j < 6; j++)
                    packet[i * 6 + j] = mac[j];

            client.Send(packet, packet.Length);
        }

        /// <summary>
        /// Wakes each connection's host when its MAC string has exactly 12 characters;
        /// "001122334455" passes, while "00-11-22-33-44-55" has 17 and is skipped without a
        /// message. WakeOnLanMode 0 uses SendWakeOnLan and logs only on success; any other mode
        /// sends through CWakeOnLan to the configured port, with 7 as fallback, at the address
        /// resolved from the server name, and always logs.
        /// </summary>
        public static void OnWakeOnLan(List<ITreeNodeItem> treeNodeItems)
        {
            foreach (ITreeNodeItem item in treeNodeItems)
            {
                StoreManager.StoreProvider.OpenConnection();
                ConnectionParams connParam = StoreManager.StoreProvider.GetConnection(item.Id);
                StoreManager.StoreProvider.CloseConnection();
                if (connParam != null && connParam.GeneralParams.MACAddress.Length == 12)
                {
                    if (GetPreferences.GetValueAsInt32(PreferencesTypes.WakeOnLanMode) == 0) //default mode
                    {
                        if (WinCommonLibC.Networking.WakeOnLan.SendWakeOnLan(connParam.GeneralParams.MACAddress))
                        {
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(connParam.GeneralParams.ConnectionName, TopicTypes.Plugin, ModuleTypes.RDAdminModule, prileno.vCCAPI.Helper.ChangeLogActions.WakeOnLan, "ChangeLogActions_WakeOnLan", connParam.GeneralParams.ConnectionName + "|" + DateTime.Now.ToString("G"));
                        }
                        else
                        {
                            MessageHandler.ShowMessage(Resources.ProductName, MessageTypes.Warning);
                        }
                    }
                    else
                    {
                        CWakeOnLan wol = new CWakeOnLan(connParam.GeneralParams.MACAddress, GetPreferences.GetValueAsInt32(PreferencesTypes.WakeOnLanPortNumber, 7), WinCommonLib.Networking.CNetwork.GetIpAddressFromComputerName(connParam.GeneralParams.ServerName));
                        wol.WakeUp();
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(connParam.GeneralParams.ConnectionName, TopicTypes.Plugin, ModuleTypes.RDAdminModule, prileno.vCCAPI.Helper.ChangeLogActions.WakeOnLan, "ChangeLogActions_WakeOnLan", connParam.GeneralParams.ConnectionName + "|" + DateTime.Now.ToString("G"));
                    }
                }
            }
        }

        /*  Ansicht - Aktualisieren*/
        public static void OnRefreshSessions(List<ITreeNodeItem> treeNodeItems)
        {
            // In SessionRefreshServerMode 0, a connection not yet known to the session watcher is
            // registered first with its server, the login "Domain\User" or "" and the password or
            // null when no credentials exist; then all given connections are refreshed together.
            int serverMode = ProfileData.GetValueAsInt32(ProfileKeys.SessionRefreshServerMode);

            List<int> connIds = new List<int>();
            foreach (ITreeNodeItem item in treeNodeItems)
            {
                connIds.Add(item.Id);
                if (serverMode == 0)
                {
                    if (!SessionWatcher.Instance.ConnectionItems.ContainsKey(item.Id))
                    {
                        StoreManager.StoreProvider.OpenConnection();
                        ConnectionParams param = StoreManager.StoreProvider.GetConnection(item.Id);
                        StoreManager.StoreProvider.CloseConnection();
                        CredentialsParams credential = StoreManager.GetCredentialsFromHost(param);
                        SessionWatcher.Instance.SetConnection(param.Id, param.GeneralParams.ServerName, (credential != null ? credential.Domain + (credential.Domain != "" ? "\\" : "") + credential.UserName : ""), (credential != null ? credential.Password : null));

                    }
                }
            }
            SessionWatcher.Instance.RefreshMultiple(connIds, null, false, null);
        }

        public static void OnRefreshSessionsAll() //For Global Action "*"
        {
            // Works like OnRefreshSessions, but each selected node is taken as a folder and its
            // sorted sub-connections are refreshed.
            int serverMode = ProfileData.GetValueAsInt32(ProfileKeys.SessionRefreshServerMode);

            List<int> connIds = new List<int>();
            foreach (TreeNode node in m_TopicTreeViewControl.GetSelectedTreeNodes())
            {
                ITreeNodeItem item = (ITreeNodeItem)node.Tag;
                List<ConnectionParams> connParams = StoreManager.GetSubConnectionsSorted(item.Id);
                foreach (ConnectionParams param in connParams)
                {
                    connIds.Add(param.Id);
                    if (serverMode == 0)
                    {
                        if (!SessionWatcher.Instance.ConnectionItems.ContainsKey(param.Id))
                        {
                            CredentialsParams credential = StoreManager.GetCredentialsFromHost(param);
                            SessionWatcher.Instance.SetConnection(param.Id, param.GeneralParams.ServerName, (credential != null ? credential.Domain + (credential.Domain != "" ? "\\" : "") + credential.UserName : ""), (credential != null ? credential.Password : null));
                        }
                    }
                }
            }
            SessionWatcher.Instance.RefreshMultiple(connIds, null, false, null);
        }

        /// <summary>
        /// Logs off or messages sessions. With connIds, every session the watcher holds for those
        /// connections is taken; with null, the selected session nodes are used instead. Each
        /// connection then needs stored credentials without a password prompt and no earlier
        /// request, else an error is shown and it is skipped. One shutdown-manager item is made per
        /// session, and a message dialog or a log-off confirmation decides whether they run.
        /// </summary>
        public static void SessionLogOffOrSendMessage(List<int> connIds, bool sendMsg)
        {
            Dictionary<int, List<SessionItem>> dict = new Dictionary<int, List<SessionItem>>();

            if (connIds != null)
            {
                foreach (int connId in connIds)
                {
                    List<SessionItem> items = SessionWatcher.Instance.GetSessions(connId);
                    if (!dict.ContainsKey(connId))
                        dict.Add(connId, items);
                }
            }
            else
            {
                foreach (TreeNode node in m_TopicTreeViewControl.GetSelectedTreeNodes())
                {
                    ITreeNodeItem treeNodeItem = (ITreeNodeItem)node.Tag;
                    // A session node's ParentId is its connection Id, and its position among its
                    // siblings is the index into the watcher's session list, so the third node
                    // maps to items[2]. Positions at or past the list's end are ignored.
                    if (treeNodeItem.ObjectType == ObjectTypes.ConnId)
                    {
                        int connId = treeNodeItem.ParentId;
                        List<SessionItem> items = SessionWatcher.Instance.GetSessions(connId);
                        int index = node.Parent.Nodes.IndexOf(node);
                        if (index < items.Count)
                        {
                            if (!dict.ContainsKey(connId))
                                dict.Add(connId, new List<SessionItem>());
                            dict[connId].Add(items[index]);
                        }
                    }
                }
            }

            ResourceManager RM = new System.Resources.ResourceManager("prileno.vRDResources.ModulResources", System.Reflection.Assembly.Load("vRDResources"));
            //Log off the sessions.
            List<SMConnectionItem> lstConnItem = new List<SMConnectionItem>();
            foreach (int connId in dict.Keys)
            {
                StoreManager.StoreProvider.OpenConnection();
                ConnectionParams connParam = StoreManager.StoreProvider.GetConnection(connId);
                StoreManager.StoreProvider.CloseConnection();
                if (connParam != null)
                {
                    connParam.Credentials = StoreManager.GetCredentialsFromHost(connParam);
                    if (connParam.Credentials != null)
                    {
                        if (m_ShutdownManager.IsAlreadyRequested(connId))
                        {
                            MessageHandler.ShowMessage(string.Format(Resources.MessageBox_AlreadyShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                        }
                        else if (connParam.Credentials.PasswordPrompt)
                        {
                            MessageHandler.ShowMessage(string.Format(Resources.MessageBox_NoPasswordForShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                        }
                        else
                        {
                            foreach (SessionItem item in dict[connId])
                            {
                                string clientProtocolType = String.Empty;
                                if (item.ClientProtocolType == SessionItem.ProtocolType.ICA)
                                    clientProtocolType = RM.GetString("RemoteDesktop.Session.ClientProtocolType.ICA");
                                else if (item.ClientProtocolType == SessionItem.ProtocolType.RDP)
                                    clientProtocolType = RM.GetString("RemoteDesktop.Session.ClientProtocolType.RDP");

                                string connText = string.Format(RM.GetString("RemoteDesktop.Session.Text"),
                                                                item.UserName,
                                                                item.ClientName,
                                                                clientProtocolType != "" ? " via " + clientProtocolType : "",
                                                                RM.GetString(item.SessionState == SessionState.Active ? "RemoteDesktop.Session.Active" : "RemoteDesktop.Session.Disconnected"));

                                lstConnItem.Add(new SMConnectionItem(connParam, item.SessionID, false, null, sendMsg ? SMOperation.SendMessage : SMOperation.LogOff));
                            }
                        }
                    }
                    else
                    {
                        MessageHandler.ShowMessage(string.Format(Resources.MessageBox_NoCredentialsForShutdownOrRestartOrLogOff, connParam.GeneralParams.ConnectionName), MessageTypes.Error);
                    }
                }
            }
            // Returns without any dialog when every connection was skipped.
            if (lstConnItem.Count == 0)
                return;

            //Show Message window
            string[] texts = null;
            if (sendMsg)
            {
                //Show Send-Message-Box
                SendMessageDialog dlg = new SendMessageDialog();
                // Cancelling drops the whole operation; otherwise the title and text from the
                // dialog are shared by all items.
                if (dlg.ShowDialog() != DialogResult.OK)
                    return;
                texts = new string[2];
                texts[0] = dlg.MessageTitle;
                texts[1] = dlg.Message;
                foreach (SMConnectionItem item in lstConnItem)
                    item.MessageTexts = texts;
            }
            else
            {
                //Show Info Message
                string txt = "";
                if (lstConnItem.Count == 1)
                {
                    txt = Resources.MessageBox_LogOff_Warning;
                }
                else if (lstConnItem.Count > 1)
                {
                    // Several sessions get the "all" text when the call came with connIds and the
                    // "all selected" text when it came from the tree selection.
                    txt = connIds != null ? Resources.MessageBox_LogOffAll_Warning : Resources.MessageBox_LogOffAllSelected_Warning;
                }
                if (MessageHandler.ShowMessage(txt, MessageTypes.Warning, string.Empty, false, MessageBoxButtons.YesNo) != DialogResult.Yes)
                    return;
            }

            // A change log entry is written for every item before the operation is queued; results
            // come back through OperationCompleted.
            foreach (SMConnectionItem item in lstConnItem)
            {
                if (sendMsg)
                {
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(item.ItemName, TopicTypes.Plugin, ModuleTypes.RDAdminModule, prileno.vCCAPI.Helper.ChangeLogActions.SendMsg2, "ChangeLogActions_SendMsg2", item.UserName + "|" + item.ItemName);
                }
                else
                {
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(item.ItemName, TopicTypes.Plugin, ModuleTypes.RDAdminModule, prileno.vCCAPI.Helper.ChangeLogActions.Logoff2, "ChangeLogActions_Logoff2", item.UserName + "|" + item.ItemName);
                }
            }
            m_ShutdownManager.DoOperation(lstConnItem);
        }

        /// <summary>
        /// Callback of RefreshOne for OnSessionShowDetailedInfo: connIds holds the one refreshed
        /// connection and userParam the boxed session Id. The session is looked up again by Id in
        /// the refreshed list, so a changed order does not matter; a session that has gone shows
        /// nothing.
        /// </summary>
        private static void DoSessionShowDetailedInfo(List<int> connIds, Hashtable errorMessages, object userParam)
        {
            int connId = connIds[0];
            int currSessionId = (int)userParam;

            //Refresh already done by helper method. Get actual items
            List<SessionItem> items = SessionWatcher.Instance.GetSessions(connId);

            SessionItem item = items.Find(delegate (SessionItem s)
                            {
                                return s.SessionID == currSessionId;
                            });
            if (item != null)
            {
                SessionInfoDialog info = new SessionInfoDialog(item);
                info.ShowDialog();
            }
        }

        /// <summary>
        /// The selected node's position picks the session before the refresh, and only its
        /// SessionID is carried to DoSessionShowDetailedInfo; nodes of other types, or positions
        /// past the list's end, do nothing.
        /// </summary>
        public static void OnSessionShowDetailedInfo()
        {
            TreeNode nodeSelected = m_TopicTreeViewControl.GetSelectedTreeNode();
            ITreeNodeItem item0 = (ITreeNodeItem)nodeSelected.Tag;
            if (item0.ObjectType == ObjectTypes.ConnId)
            {
                // I assume, TreeView-layout won't change. Otherwise it would be unpredictable which session is shown!

                int connId = item0.ParentId;
                List<SessionItem> items = SessionWatcher.Instance.GetSessions(connId);
                int i = nodeSelected.Parent.Nodes.IndexOf(nodeSelected);
                if (i < items.Count)
                {
                    SessionWatcher.Instance.RefreshOne(item0.ParentId, new SessionWatcherRefreshCompletedDelegate(DoSessionShowDetailedInfo), true, items[i].SessionID);
                }
            }
        }

        public static void SwitchOfflineMode(bool offline)
        {
            if (m_ConnectionUserControl != null)
            {
                m_ConnectionUserControl.SwitchOfflineMode(offline);
            }
        }
        #endregion helpfunctions

        #region PrivateMembers
        /// <summary>
        /// Refresh timer managed by OnChangeRefreshCache; null while the interval is 0.
        /// </summary>
        private static System.Windows.Forms.Timer m_RefreshTimer;
        #endregion PrivateMembers
    }
}
