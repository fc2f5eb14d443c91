/*
 * Acts as the remote-desktop module's entry point for the host: it exposes module metadata and
 * localized strings, builds tree items for credentials, connections, sessions, external apps and
 * folders, and inserts, deletes and counts those items. It also installs or upgrades the module
 * database, creates the store provider, switches offline mode, re-protects stored passwords when
 * the login password changes, and renames the login user. Most state is static and lives outside
 * the class: StoreManager.StoreProvider is created by InitializeModule and read by nearly every
 * other method, and SessionWatcher and MenuHandler are updated as items change. Store calls are
 * bracketed by OpenConnection and CloseConnection. LoadDataBefore must run before SaveDataAfter
 * because they share the password-change fields.
 */
namespace prileno.vRDResources
{
    using CommonLib;
    using prileno.vCCAPI;
    using prileno.vCCAPI.Common;
    using prileno.vCCAPI.Helper;
    using prileno.vCCAPI.Modules;
    using prileno.vCCAPI.Resources;
    using prileno.vCCAPI.Security;
    using prileno.vCCAPI.User;
    using prileno.vCCCommonLib;
    using prileno.vCCCommonLib.Configuration;
    using prileno.vCCCommonLib.Database;
    using prileno.vCCCommonLib.Factory;
    using prileno.vCCCommonLib.Factory.Preferences;
    using Preferences = prileno.vCCCommonLib.Factory.Preferences;
    using prileno.vCCCommonLib.Helper;
    using prileno.vCCCommonLib.Security;
    using prileno.vCCCommonLib.User;
    using prileno.vRDCommonLib;
    using prileno.vRDCommonLib.Interfaces;
    using prileno.vRDCommonLib.Params;
    using prileno.vRDCommonLib.Providers;
    using prileno.vRDControls.TabPages;
    using prileno.vSIT;
    using prileno.vSIT2;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Reflection;
    using System.Resources;
    using System.Threading;
    using System.Windows.Forms;

    /// <summary>
    /// Implements the host's module interfaces on one object. Its own fields hold only two resource
    /// managers and the password-change working set. The store, the session watcher and the menu
    /// handler are static and shared with the rest of the program, so calls made here change state
    /// that every other user of those classes sees.
    /// </summary>
    public class ModuleStructure : IModule, IModuleInstall, IModuleChangeLogs, IModuleDynamicDataItems, IModuleDynamicDataItemsDelete,
        IModuleDynamicDataItemsExtensions, IModuleInit, IModuleExit, IModuleOffline, IModuleResetUserSettings, IModuleChangeLoginPwd,
        IModuleChangeLoginUser, IModuleRefreshView
    {
        #region Fields ***

        /// <summary>
        /// Supplies every user-facing string this class produces, such as the module name, error
        /// texts, session labels and root folder captions. It is set once in the constructor and
        /// never replaced.
        /// </summary>
        private ResourceManager m_ResourceManager;
        /// <summary>
        /// Stays null until ChangeLogResources is first read. It is then created once and the same
        /// instance is returned on every later read.
        /// </summary>
        private ResourceManager m_ChangeLogs;

        #endregion

        #region Constructor  ***

        /// <summary>
        /// The base name must match a resource embedded in the executing assembly. A wrong name
        /// does not fail here; the first GetString call throws MissingManifestResourceException
        /// instead.
        /// </summary>
        public ModuleStructure()
        {
            // Create resource manager instance
            this.m_ResourceManager = new ResourceManager("prileno.vRDResources.ModulResources", Assembly.GetExecutingAssembly());
        }

        #endregion

        #region IModule Members ***

        /// <summary>
        /// Lists the embedded structure XML resources the host should load. A new array is built on
        /// every read, so callers may change the array they get without affecting later reads.
        /// </summary>
        public string[] ModuleStructXmlName
        {
            get
            {
                // In file mode only the main structure file is returned. In database mode the
                // DatabaseOnly file is appended as a second entry, so database-only nodes exist
                // only when a database store is used.
                if (GetXmlConfiguration.FileMode)
                {
                    return new string[1] { "prileno.vRDResources.ModuleStructure.xml" };
                }
                else
                {
                    return new string[2] {"prileno.vRDResources.ModuleStructure.xml", "prileno.vRDResources.ModuleStructure.DatabaseOnly.xml"};
                }
            }
        }

        public ResourceManager ResourceManager
        {
            get { return this.m_ResourceManager; }
        }

        public string ModuleName
        {
            // Looked up on every read, so the result follows the current UI culture. A missing key
            // yields null rather than an exception.
            get { return this.m_ResourceManager.GetString("ModuleName"); }
        }

        public string ModuleDescription
        {
            get { return this.m_ResourceManager.GetString("ModuleDescription"); }
        }

        #endregion

        #region DynamicDataItems ***

        /// <summary>
        /// Returns the child items of one tree node, chosen by the node kind in objectType and
        /// keyed by parentItem.Id. Each branch reads from the store or the session watcher and
        /// turns each record into a TreeNodeItem. An object type that matches no branch yields an
        /// empty list. Any exception shows an error and returns null, so callers must tell null
        /// (failure) apart from an empty list (no children).
        /// </summary>
        public List<ITreeNodeItem> GetDynamicDataItems(ObjectTypes objectType, ITreeNodeItem parentItem)
        {
            bool openExternalMode = false;
            List<ITreeNodeItem> TempItemCollection = new List<ITreeNodeItem>();

            try
            {

                // Get subitems of credential (can only be a another credential or the credential folder)
                if (objectType == ObjectTypes.TN_Credential || openExternalMode == true)
                {
                    // Comes through StoreManager, which returns the records already sorted. Unlike
                    // GetAllDataItemsOfType, this path does not call OpenConnection or
                    // CloseConnection itself.
                    List<CredentialsParams> subCreds = StoreManager.GetSubCredentialsSorted(parentItem.Id);
                    foreach (CredentialsParams credsParam in subCreds)
                    {
                        // Records with a null or empty name are skipped. The returned count can
                        // therefore be lower than the number of stored sub-credentials.
                        if (!String.IsNullOrEmpty(credsParam.Name))
                        {
                            TreeNodeItem item = new TreeNodeItem();
                            item.Text = credsParam.Name;
                            item.Description = credsParam.Description;
                            item.Id = credsParam.Id;
                            item.ExternalIdentifier = String.Empty;
                            item.LastUpdate = credsParam.LastUpdate;
                            item.LastUpdateBy = credsParam.LastUpdateBy;
                            item.ObjectType = (credsParam.Private) ? ObjectTypes.TN_Credential : ObjectTypes.TN_Credential_Private;
                            // When decryption fails, ExtendedImageId 1 selects the error overlay
                            // and the localized error text replaces the stored description, so the
                            // stored description is not shown. Otherwise the overlay id is reset
                            // to 0.
                            if (credsParam.DecryptionError)
                            {
                                item.ExtendedImageId = 1;
                                item.Description = this.m_ResourceManager.GetString("Credential_Decryption_Error");
                            }
                            else
                            {
                                item.ExtendedImageId = 0;
                            }
                            TempItemCollection.Add(item);
                        }
                    }
                }



                // Get subitems of connection
                else if (objectType == ObjectTypes.TN_Connection)
                {
                    List<ConnectionParams> subConnections = StoreManager.GetSubConnectionsSorted(parentItem.Id, true);
                    foreach (ConnectionParams connParam in subConnections)
                    {
                        if (!String.IsNullOrEmpty(connParam.GeneralParams.ConnectionName))
                        {
                            TreeNodeItem item = new TreeNodeItem();
                            item.Text = connParam.GeneralParams.ConnectionName;
                            // The tooltip is built by ConnectionParams from the general
                            // parameters. Only connection nodes get a tooltip in this method.
                            item.Tooltip = ConnectionParams.GetConnectionToolTip(connParam.GeneralParams);
                            item.Description = connParam.GeneralParams.Description;
                            item.Id = connParam.Id;
                            item.ExternalIdentifier = String.Empty;
                            item.LastUpdate = connParam.LastUpdate;
                            item.LastUpdateBy = connParam.LastUpdateBy;
                            item.ObjectType = ObjectTypes.TN_Connection;
                            // The overlay id is fetched from the store for each connection.
                            // ExtendedImageString is set only when IconId is non-empty, so an
                            // empty IconId leaves the item's default image in place.
                            item.ExtendedImageId = StoreManager.GetExtendedImageId(connParam.Id);
                            if (!String.IsNullOrEmpty(connParam.GeneralParams.IconId))
                            {
                                item.ExtendedImageString = connParam.GeneralParams.IconId;
                            }
                            TempItemCollection.Add(item);

                            // When the session watch interval is greater than zero, listing a
                            // connection folder registers every listed connection with
                            // SessionWatcher. The account string joins domain and user: domain
                            // CORP and user bob give CORP\bob, an empty domain gives bob, and
                            // missing host credentials give an empty string with a null password.
                            if (ProfileData.GetValueAsInt32(ProfileKeys.WTS_SessionWatchInterval) > 0)
                            {
                                CredentialsParams credentialsFromHost = StoreManager.GetCredentialsFromHost(connParam);
                                SessionWatcher.Instance.SetConnection(connParam.Id, connParam.GeneralParams.ServerName, credentialsFromHost == null ? "" : credentialsFromHost.Domain + (credentialsFromHost.Domain != "" ? @"\" : "") + credentialsFromHost.UserName, credentialsFromHost == null ? null : credentialsFromHost.Password);
                            }
                        }
                    }
                }



                // Get all sessions
                else if (objectType == ObjectTypes.TN_WTSSession)
                {
                    // parentItem here is a connection node, so its Id selects which connection's
                    // sessions are returned.
                    List<SessionItem> sessions = SessionWatcher.Instance.GetSessions(parentItem.Id);
                    foreach (SessionItem sessionItem in sessions)
                    {
                        // Only ICA and RDP get a localized protocol name. For any other protocol
                        // type the string stays empty, and the " via …" part of the label is left
                        // out below.
                        string clientProtocolString = "";
                        if (sessionItem.ClientProtocolType == SessionItem.ProtocolType.ICA)
                        {
                            clientProtocolString = this.m_ResourceManager.GetString("RemoteDesktop.Session.ClientProtocolType.ICA");
                        }
                        else if (sessionItem.ClientProtocolType == SessionItem.ProtocolType.RDP)
                        {
                            clientProtocolString = this.m_ResourceManager.GetString("RemoteDesktop.Session.ClientProtocolType.RDP");
                        }

                        TreeNodeItem item = new TreeNodeItem("NODELETE,NORENAME");
                        // The resource format string gets four arguments in this order: user name,
                        // client name, the optional " via <protocol>" suffix and a state text.
                        // Only SessionState.Active maps to the Active text; every other state
                        // shows as Disconnected.
                        item.Text = String.Format(this.m_ResourceManager.GetString("RemoteDesktop.Session.Text"),
                            sessionItem.UserName,
                            sessionItem.ClientName,
                            clientProtocolString != "" ? " via " + clientProtocolString : "",
                            this.m_ResourceManager.GetString(sessionItem.SessionState == SessionState.Active ? "RemoteDesktop.Session.Active" : "RemoteDesktop.Session.Disconnected"));
                        // Each session node reuses its parent connection's Id, so all sessions
                        // under one connection share one Id and differ only in their text. The
                        // timestamp and user are the current ones, not values read from the store.
                        item.Id = parentItem.Id;
                        item.ExternalIdentifier = String.Empty;
                        item.ObjectType = ObjectTypes.TN_WTSSession;
                        item.LastUpdate = DateTime.Now;
                        item.LastUpdateBy = ConfigDb.CurrentUserName;

                        TempItemCollection.Add(item);
                    }
                }



                // Get subitems of external app
                else if (objectType == ObjectTypes.TN_ExternalApp)
                {
                    List<ExternalAppParams> subExternalApps = StoreManager.GetSubExternalAppsSorted(parentItem.Id);
                    foreach (ExternalAppParams extAppParam in subExternalApps)
                    {
                        if (!String.IsNullOrEmpty(extAppParam.DisplayName))
                        {
                            TreeNodeItem item = new TreeNodeItem();
                            item.Text = extAppParam.DisplayName;
                            item.Description = String.Empty;
                            item.Id = extAppParam.Id;
                            // Only external apps set ParentId here, taken from the app's ParentId.
                            item.ParentId = extAppParam.ParentId;
                            item.ExternalIdentifier = String.Empty;
                            item.LastUpdate = extAppParam.LastUpdate;
                            item.LastUpdateBy = extAppParam.LastUpdateBy;
                            item.ObjectType = ObjectTypes.TN_ExternalApp;
                            item.ExtendedImageString = extAppParam.ImageId;
                            TempItemCollection.Add(item);
                        }
                    }
                }



                // Get all subitems of a folder (private/public credentials)
                else if (objectType == ObjectTypes.TN_CredFolder ||
                         objectType == ObjectTypes.TN_Folder ||
                         objectType == ObjectTypes.TN_Folder_App)
                {
                    // Maps node kind to folder kind: TN_CredFolder gives PrivateCredentialFolder,
                    // TN_Folder_App gives AppFolder, and TN_Folder keeps NormalFolder.
                    // InsertDynamicDataItem and GetAllDataItemsOfType use the same mapping, so a
                    // folder is read back with the kind it was stored with.
                    FolderTypes folderType = FolderTypes.NormalFolder;
                    if (objectType == ObjectTypes.TN_CredFolder)
                    {
                        // PrivateCredentialFolder
                        folderType = FolderTypes.PrivateCredentialFolder;
                    }
                    if (objectType == ObjectTypes.TN_Folder_App)
                    {
                        // AppFolder
                        folderType = FolderTypes.AppFolder;
                    }

                    List<FolderParams> subFolders = StoreManager.GetSubFoldersSorted(parentItem.Id, folderType);
                    foreach (FolderParams folderParam in subFolders)
                    {
                        if (!String.IsNullOrEmpty(folderParam.Name))
                        {
                            TreeNodeItem item = new TreeNodeItem();
                            item.Text = folderParam.Name;
                            item.Description = folderParam.Description;
                            item.Id = folderParam.Id;
                            item.ExternalIdentifier = String.Empty;
                            item.LastUpdate = folderParam.LastUpdate;
                            item.LastUpdateBy = folderParam.LastUpdateBy;
                            // Each child folder takes the requested objectType, so subfolders of
                            // an app folder are again app folders, and likewise for the other
                            // kinds.
                            item.ObjectType = objectType;
                            item.ExtendedImageString = folderParam.ImageId;
                            TempItemCollection.Add(item);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The object type and parent id go into the message. Any items collected before
                // the exception are discarded, because null is returned instead of the partial
                // list.
                MessageHandler.ShowMessage("Error getting items (" + objectType.ToString() + " - ParentId: " + parentItem.Id.ToString() + ")", MessageTypes.Error, ex, true);
                return null;
            }

            return TempItemCollection;

        }

        #endregion

        #region IModuleDynamicDataItemsDelete ***

        public bool UpdateDynamicDataItem(ITreeNodeItem dataItem)
        {
            return true;
        }

        /// <summary>
        /// Deletes one stored item of the given kind. A single store connection is opened before
        /// the branch and closed after it. The result is false only when the connection to delete
        /// is currently open; every other kind, including ones matching no branch, returns true.
        /// </summary>
        public bool DeleteDynamicDataItem(ObjectTypes objectType, int dataItemId, string externalId)
        {
            bool retVal = true;

            StoreManager.StoreProvider.OpenConnection();

            if (objectType == ObjectTypes.TN_Credential ||
                objectType == (ObjectTypes.TN_Credential_Private))
            {

                // Both credential kinds go through the same delete. The item's overlay image id is
                // removed too, and the quick connect menu is rebuilt, as it is after a credential
                // insert.
                StoreManager.StoreProvider.DeleteCredentials(dataItemId);
                StoreManager.DeleteExtendedImageId(dataItemId);
                MenuHandler.RefreshQuickConnect();

            }
            else if (objectType == ObjectTypes.TN_CredFolder ||
                     objectType == ObjectTypes.TN_Folder ||
                     objectType == ObjectTypes.TN_Folder_App)
            {

                // All three folder kinds use the same store delete. Only the id is passed, so the
                // folder kind plays no part here.
                StoreManager.StoreProvider.DeleteFolder(dataItemId);
                StoreManager.DeleteExtendedImageId(dataItemId);

            }
            else if (objectType == ObjectTypes.TN_Connection)
            {

                // A connection that MenuHandler reports as open is not deleted. Instead a
                // localized reason is placed in TreeNodeHelper.DeleteErrorDetailString and false
                // is returned.
                if (MenuHandler.IsConnectionOpened(dataItemId))
                {
                    TreeNodeHelper.DeleteErrorDetailString = this.m_ResourceManager.GetString("DeleteItem.OpenConnection");
                    retVal = false;
                }
                else
                {
                    StoreManager.StoreProvider.DeleteConnection(dataItemId);
                    StoreManager.DeleteExtendedImageId(dataItemId);
                    // Removes the connection from the session watcher. This undoes the
                    // SetConnection registration made when connections are listed or inserted.
                    SessionWatcher.Instance.DeleteConnection(dataItemId);
                }

            }
            else if (objectType == ObjectTypes.TN_ExternalApp)
            {

                StoreManager.StoreProvider.DeleteExternalApplication(dataItemId);

            }

            StoreManager.StoreProvider.CloseConnection();

            return retVal;
        }

        #endregion

        #region IModuleDynamicDataItemsExtensions ***

        /// <summary>
        /// Stores a new tree item and returns its new store id through newItemId. extensionObject
        /// must be the params type for the node kind; the explicit casts throw InvalidCastException
        /// for any other type. A null extensionObject is replaced with default params. Each branch
        /// stamps the local time and the current user's full name. The method always returns true,
        /// and an unmatched ObjectType leaves newItemId unchanged.
        /// </summary>
        public bool InsertDynamicDataItem(ITreeNodeItem newItem, object extensionObject, ref int newItemId, ref string newExtensionId)
        {
            if (newItem.ObjectType == ObjectTypes.TN_Credential || newItem.ObjectType == ObjectTypes.TN_Credential_Private)
            {
                CredentialsParams credParams = (CredentialsParams)extensionObject;
                if (credParams == null)
                {
                    // default setup
                    credParams = new CredentialsParams();
                }

                credParams.LastUpdate = DateTime.Now;
                credParams.LastUpdateBy = vCCUser.GetUserIdentity().FullName;

                StoreManager.StoreProvider.OpenConnection();
                newItemId = StoreManager.StoreProvider.AddNewCredential(newItem.ParentId, credParams);
                StoreManager.StoreProvider.CloseConnection();

                // The quick connect menu is rebuilt after a credential is stored, matching the
                // credential delete path.
                MenuHandler.RefreshQuickConnect();
            }
            else if (newItem.ObjectType == ObjectTypes.TN_CredFolder || newItem.ObjectType == ObjectTypes.TN_Folder || newItem.ObjectType == ObjectTypes.TN_Folder_App)
            {
                FolderParams fParams = (FolderParams)extensionObject;
                if (fParams == null)
                {
                    // default setup
                    fParams = new FolderParams();
                }

                fParams.LastUpdate = DateTime.Now;
                fParams.LastUpdateBy = vCCUser.GetUserIdentity().FullName;

                // The folder kind is taken from the node kind and overrides any FolderType the
                // caller's params carried.
                if (newItem.ObjectType == ObjectTypes.TN_CredFolder)
                {
                    fParams.FolderType = FolderTypes.PrivateCredentialFolder;
                }
                else if (newItem.ObjectType == ObjectTypes.TN_Folder_App)
                {
                    fParams.FolderType = FolderTypes.AppFolder;
                }
                else
                {
                    fParams.FolderType = FolderTypes.NormalFolder;
                }

                ((TreeNodeItem)newItem).ExtendedImageString = fParams.ImageId;

                StoreManager.StoreProvider.OpenConnection();
                // The store assigns the new id. newItem.ParentId decides where the folder is
                // placed.
                newItemId = StoreManager.StoreProvider.AddNewFolder(newItem.ParentId, fParams);
                StoreManager.StoreProvider.CloseConnection();
            }
            else if (newItem.ObjectType == ObjectTypes.TN_Connection)
            {
                ConnectionParams connParams = (ConnectionParams)extensionObject;
                if (connParams == null)
                {
                    // default setup
                    connParams = new ConnectionParams();
                }

                connParams.LastUpdate = DateTime.Now;
                connParams.LastUpdateBy = vCCUser.GetUserIdentity().FullName;

                ((TreeNodeItem)newItem).ExtendedImageString = connParams.GeneralParams.IconId;

                StoreManager.StoreProvider.OpenConnection();
                // The store assigns the id returned here, and newItem.ParentId places the
                // connection in the tree.
                newItemId = StoreManager.StoreProvider.AddNewConnection(newItem.ParentId, connParams);
                StoreManager.StoreProvider.CloseConnection();

                // Only connections created from caller-supplied params are registered with
                // SessionWatcher; a default connection built from null is not. Before the
                // credential lookup, the params object gets the store-assigned id so it carries
                // that id. The account string is built as in GetDynamicDataItems.
                if (extensionObject != null)
                {
                    connParams.Id = newItemId;
                    CredentialsParams credentialsFromHost = StoreManager.GetCredentialsFromHost(connParams);
                    SessionWatcher.Instance.SetConnection(newItemId, connParams.GeneralParams.ServerName, credentialsFromHost == null ? "" : credentialsFromHost.Domain + (credentialsFromHost.Domain != "" ? @"\" : "") + credentialsFromHost.UserName, credentialsFromHost == null ? null : credentialsFromHost.Password);
                }
            }
            else if (newItem.ObjectType == ObjectTypes.TN_ExternalApp)
            {
                ExternalAppParams connParams = (ExternalAppParams)extensionObject;
                if (connParams == null)
                {
                    // default setup
                    connParams = new ExternalAppParams();
                }

                connParams.LastUpdate = DateTime.Now;
                connParams.LastUpdateBy = vCCUser.GetUserIdentity().FullName;
                // The app's ParentId is taken from the tree parent, so it matches the ParentId
                // passed to the store.
                connParams.ParentId = newItem.ParentId;

                ((TreeNodeItem)newItem).ExtendedImageString = connParams.ImageId;

                StoreManager.StoreProvider.OpenConnection();
                // Both the params' ParentId and the argument come from newItem.ParentId, so the
                // two agree.
                newItemId = StoreManager.StoreProvider.AddNewExternalApplication(newItem.ParentId, connParams);
                StoreManager.StoreProvider.CloseConnection();
            }

            return true;
        }

        #endregion

        #region IModuleDynamicDataItems ***

        /// <summary>
        /// Counts stored objects of one kind by turning the enum into the store's key string. Both
        /// credential kinds count together under "Credential". An object type matching no branch
        /// passes an empty string to GetNumberOfObjects.
        /// </summary>
        public int GetObjectTypeAmount(ObjectTypes objectType)
        {
            string objectTypeString = "";
            if (objectType == ObjectTypes.TN_Credential || objectType == ObjectTypes.TN_Credential_Private)
            {
                objectTypeString = "Credential";
            }
            else if (objectType == ObjectTypes.TN_Connection)
            {
                objectTypeString = "Connection";
            }
            else if (objectType == ObjectTypes.TN_Folder)
            {
                objectTypeString = "Folder";
            }
            else if (objectType == ObjectTypes.TN_CredFolder)
            {
                objectTypeString = "CredFolder";
            }
            else if (objectType == ObjectTypes.TN_Folder_App)
            {
                objectTypeString = "AppFolder";
            }
            else if (objectType == ObjectTypes.TN_ExternalApp)
            {
                objectTypeString = "ExternalApp";
            }

            StoreManager.StoreProvider.OpenConnection();
            // The count is read inside its own open/close pair, so this method needs no open
            // connection from the caller.
            int retVal = StoreManager.StoreProvider.GetNumberOfObjects(objectTypeString);
            StoreManager.StoreProvider.CloseConnection();

            return retVal;
        }

        /// <summary>
        /// converts old data row content (pre 2010 R2) to new credential params object
        /// </summary>
        /// <param name="dr">data row object</param>
        /// <returns>credential params object</returns>
        private CredentialsParams GetOldCredentialParamsFromDataRow(DataRow dr)
        {
            // Apart from UseLocalComputer, which goes through the helper, each column is read with
            // a direct cast. A DBNull or a differently typed value therefore throws
            // InvalidCastException.
            CredentialsParams param = new CredentialsParams();
            param.Id = (int)dr["Id"];
            param.LastUpdate = (DateTime)dr["LastUpdate"];
            param.LastUpdateBy = (String)dr["LastUpdateBy"];
            param.Name = (String)dr["Name"];
            param.Description = (String)dr["Description"];
            param.UserName = (String)dr["UserName"];
            param.Domain = (String)dr["Domain"];
            param.PasswordPrompt = (bool)dr["PasswordPrompt"];
            param.UseLocalComputer = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "UseLocalComputer");
            param.Private = (bool)dr["Private"];
            // The password is converted only when the credential does not prompt for it. A
            // prompting credential keeps the default Password of a new CredentialsParams.
            if (!param.PasswordPrompt)
            {
                // The old password is saved in the new format as well.
                param.Password = vSecureIT2.SetClearTextPassword(vSecureIT.Decrypt((String)dr["Password"]));
            }
            // OrderNum is read only when the row's table has that column. Otherwise it keeps its
            // default.
            if (dr.Table.Columns.Contains("OrderNum"))
            {
                param.OrderNum = (int)dr["OrderNum"];
            }
            return param;
        }
        #endregion

        #region IModuleInstall Members ***

        /// <summary>
        /// Classifies an installed database version string against the current one. The current
        /// version is the four-part version of vRDInstall.dll in the startup folder, and
        /// Assembly.LoadFrom throws if that file cannot be loaded. An empty string means
        /// FreshInstall. The current version or any listed 2012 patch from Patch2 to Patch7_1 means
        /// UpToDate. The listed 2010, 2011, 2012 and 2012 Patch1 versions mean DatabaseUpdate.
        /// Anything else means NoUpdate. The comparison is exact and ordinal.
        /// </summary>
        public InstallValidation CheckModuleVersion(string installedVersion)
        {
            // Load the install assembly
            Assembly installAssembly = Assembly.LoadFrom(System.IO.Path.Combine(Application.StartupPath, "vRDInstall.dll"));
            // Version of the RD module
            string currentVersionString = installAssembly.GetName().Version.ToString(4);

            // Version check only if database is already installed
            if (installedVersion == String.Empty)
            {
                // Fresh install
                return InstallValidation.FreshInstall;
            }
            else if (installedVersion == currentVersionString ||
                     (installedVersion == DatabaseVersions.vRD_Version_2012_Patch6) ||
                     (installedVersion == DatabaseVersions.vRD_Version_2012_Patch5) ||
                     (installedVersion == DatabaseVersions.vRD_Version_2012_Patch4) ||
                     (installedVersion == DatabaseVersions.vRD_Version_2012_Patch3) ||
                     (installedVersion == DatabaseVersions.vRD_Version_2012_Patch2) ||
                     (installedVersion == DatabaseVersions.vRD_Version_2012_Patch7) ||
                     (installedVersion == DatabaseVersions.vRD_Version_2012_Patch7_1))
            {
                // Up to date
                return InstallValidation.UpToDate;
            }
            // if db supports vRD 2010 then it can be upgraded
            else if (installedVersion == DatabaseVersions.vRD_Version_2010_R2 ||
                     installedVersion == DatabaseVersions.vRD_Version_2010_R2_Patch1 ||
                     installedVersion == DatabaseVersions.vRD_Version_2010_R2_Patch2 ||
                     installedVersion == DatabaseVersions.vRD_Version_2010_R2_Patch3 ||
                     installedVersion == DatabaseVersions.vRD_Version_2010_Pre ||
                     installedVersion == DatabaseVersions.vRD_Version_2010 ||
                     installedVersion == DatabaseVersions.vRD_Version_2011 ||
                     installedVersion == DatabaseVersions.vRD_Version_2011_Patch1 ||
                     installedVersion == DatabaseVersions.vRD_Version_2011_Patch2 ||
                     installedVersion == DatabaseVersions.vRD_Version_2011_Patch3 ||
                     installedVersion == DatabaseVersions.vRD_Version_2012 ||
                     installedVersion == DatabaseVersions.vRD_Version_2012_Patch1)
            {
                // Update database
                return InstallValidation.DatabaseUpdate;
            }
            // the existient table is not supported by the new vRD
            else
            {
                // No update
                return InstallValidation.NoUpdate;
            }
        }

        /// <summary>
        /// Creates or upgrades the database by running embedded script batches from vRDInstall.dll,
        /// then records the install assembly's version as the module version. That recorded value
        /// is the same string CheckModuleVersion compares against, so a check after this call
        /// reports UpToDate. The method returns true whenever the scripts and registration return
        /// without throwing.
        /// </summary>
        public bool InstallModule(string connectionString, string accessUser, string installedVersion, bool silent)
        {
            // Load the install assembly
            Assembly installAssembly = Assembly.LoadFrom(System.IO.Path.Combine(Application.StartupPath, "vRDInstall.dll"));
            // Version of the RD module
            string currentVersionString = installAssembly.GetName().Version.ToString(4);

            // The script names are relative to the "prileno.vRDInstall." prefix handed to
            // GetStandardInstallHelper. Each array runs as one ExecuteDbScripts call, in array
            // order.
            string[] scriptFiles2010R2Setup = new string[2] { "Schema.dbSchema.sql", "StoredProc.dbStoredProc.sql" };
            string[] scriptFilesUpdate2010 = new string[2] { "Schema._2010.dbSchema.sql", "StoredProc._2010.dbDeleteStoredProc.sql" };
            // This batch is the stored-procedure refresh that runs at the end of every upgrade.
            // Its script is also the second entry of the fresh-install batch, so both paths end
            // with the same procedures.
            string[] scriptFilesUpdate2010R2 = new string[1] { "StoredProc.dbStoredProc.sql" };
            string[] scriptFilesUpdate2010R22 = new string[1] { "Content._2010R2.dbIcons.sql" };
            string[] scriptFilesUpdate2010R23 = new string[1] { "Schema._2010R2.dbSchema.sql" };
            string[] scriptFilesUpdate2010R24 = new string[2] { "Schema._2010R2.dbSchema_Main.sql", "Content._2010R2.dbDeleteOldPrefs.sql" };
            string[] scriptFilesUpdate2011 = new string[2] { "Schema._2011.dbSchema.sql", "StoredProc._2011.dbDeleteStoredProc.sql" };
            string[] scriptFilesUpdate2011_2 = new string[2] { "Schema._2011.dbSchemaMain.sql", "Content._2011.dbContent.sql" };
            string[] scriptFilesUpdate2012 = new string[1] { "Content._2012.dbContentNullValues.sql" };

            // Init install-db-helper with global default values
            InstallDb installDbHelper = InstallDb.GetStandardInstallHelper("vRDInstall.dll", "prileno.vRDInstall.", silent, accessUser, connectionString);

            // A null or empty version means a fresh install: the full schema and procedure setup
            // runs and the upgrade chain is skipped.
            if (String.IsNullOrEmpty(installedVersion))
            {
                installDbHelper.ExecuteDbScripts(scriptFiles2010R2Setup, true);
            }
            else
            {
                // Each step below rewrites installedVersion to the level it reaches, so the next
                // if matches in the same call and the steps run as a chain. Starting from 2010,
                // the call runs the 2010, R2 icons, R2 schema, R2 main schema, 2011, 2011 main and
                // 2012 batches in that order, then the procedure refresh.
                if (installedVersion == DatabaseVersions.vRD_Version_2010 ||
                     installedVersion == DatabaseVersions.vRD_Version_2010_Pre)
                {
                    installDbHelper.ExecuteDbScripts(scriptFilesUpdate2010, true);
                    installedVersion = DatabaseVersions.vRD_Version_2010_R2;
                }

                if (installedVersion == DatabaseVersions.vRD_Version_2010_R2)
                {
                    installDbHelper.ExecuteDbScripts(scriptFilesUpdate2010R22, true);
                    installedVersion = DatabaseVersions.vRD_Version_2010_R2_Patch1;
                }

                // This step jumps from Patch1 straight to Patch3. The Patch2 test below therefore
                // matches only a database that was already at Patch2 when the call began.
                if (installedVersion == DatabaseVersions.vRD_Version_2010_R2_Patch1)
                {
                    installDbHelper.ExecuteDbScripts(scriptFilesUpdate2010R23, true);
                    installedVersion = DatabaseVersions.vRD_Version_2010_R2_Patch3;
                }

                if (installedVersion == DatabaseVersions.vRD_Version_2010_R2_Patch2 ||
                    installedVersion == DatabaseVersions.vRD_Version_2010_R2_Patch3)
                {
                    // Besides the schema scripts, this step sets every stored quick connect
                    // entry's ConnectionPlace to AnyPosition and saves the list back. When no
                    // preferences exist (null), nothing is saved.
                    installDbHelper.ExecuteDbScripts(scriptFilesUpdate2010R24, true);
                    // Change existing imports QuickConnect "ConnectionPlace" preferences
                    List<QuickConnectItem> prefs = (List<QuickConnectItem>)Preferences.GetPreferences.GetValueAsObject(PreferencesTypes.vRD_QuickConnect, typeof(List<QuickConnectItem>), false);
                    if (prefs != null)
                    {
                        foreach (QuickConnectItem qItem in prefs)
                        {
                            qItem.ConnectionPlace = ConnectionPlace.AnyPosition;
                        }
                        ConfigDb.SaveConfigurationValue(PreferencesTypes.vRD_QuickConnect, prefs, typeof(List<QuickConnectItem>), PreferencesPageTypes.TreeView);
                    }
                    installedVersion = DatabaseVersions.vRD_Version_2011;
                }

                // 2011, Patch1 and Patch2 all run the same 2011 batch and then continue as Patch3.
                if (installedVersion == DatabaseVersions.vRD_Version_2011 ||
                    installedVersion == DatabaseVersions.vRD_Version_2011_Patch1 ||
                    installedVersion == DatabaseVersions.vRD_Version_2011_Patch2)
                {
                    installDbHelper.ExecuteDbScripts(scriptFilesUpdate2011, true);
                    installedVersion = DatabaseVersions.vRD_Version_2011_Patch3;
                }

                if (installedVersion == DatabaseVersions.vRD_Version_2011_Patch3)
                {
                    installDbHelper.ExecuteDbScripts(scriptFilesUpdate2011_2, true);
                    installedVersion = DatabaseVersions.vRD_Version_2012;
                }

                // This is the last step, and nothing after it changes installedVersion. A database
                // at 2012 Patch1, which CheckModuleVersion rates as DatabaseUpdate, matches none
                // of the steps, so only the procedure refresh and the version registration run for
                // it.
                if (installedVersion == DatabaseVersions.vRD_Version_2012)
                {
                    installDbHelper.ExecuteDbScripts(scriptFilesUpdate2012, true);
                }

                // Always refresh the stored procedures
                installDbHelper.ExecuteDbScripts(scriptFilesUpdate2010R2, true);
            }

            // Register installed/updated version in vCC database
            ModulesDb.RegisterModuleVersion(ModuleTypes.vRemoteDesktop, currentVersionString, connectionString);
            return true;
        }

        #endregion

        #region IModuleInit Members ***

        /// <summary>
        /// Creates the shared store provider once. When StoreManager.StoreProvider is already set,
        /// nothing happens. File mode uses the XML provider; otherwise the SQL provider is used,
        /// and in offline mode it first loads its offline data. ConnectionParams is given the
        /// provider before StoreManager is initialized with the localized root captions, and only
        /// then are the tree icons and history size adjusted. The method always returns true.
        /// </summary>
        public bool InitializeModule()
        {
            // Connect to RD Database
            if (StoreManager.StoreProvider == null)
            {
                IStoreProvider storeProvider;
                if (GetXmlConfiguration.FileMode)
                {
                    storeProvider = new XMLStoreProvider();
                }
                else
                {
                    storeProvider = new SQLStoreProvider();
                    if (GetXmlConfiguration.OfflineMode)
                    {
                        ((SQLStoreProvider)storeProvider).LoadOfflineData();
                    }
                }
                ConnectionParams.Initialize(storeProvider);
                StoreManager.Initialize(storeProvider, this.m_ResourceManager.GetString("RemoteDesktop.Connections.Text"), this.m_ResourceManager.GetString("RemoteDesktop.Credentials.Text"), this.m_ResourceManager.GetString("RemoteDesktop.ExternalApps.Text"));
                StoreManager.SetExtendedIconsForTreeview();
                StoreManager.AdjustConnectionHistorySize();
            }

            return true;
        }

        public bool ExitModule()
        {
            // The exit result comes from MenuHandler alone, so MenuHandler decides whether the
            // module may close.
            return MenuHandler.OnExitModule();
        }
        #endregion

        #region IModuleChangeLogs Members
        /// <summary>
        /// Gets a getter for the changelog resource.
        /// </summary>
        public ResourceManager ChangeLogResources
        {
            // Created on first read and reused after that. The changelog resource is separate from
            // the main module resource.
            get
            {
                if (this.m_ChangeLogs == null)
                {
                    this.m_ChangeLogs = new ResourceManager("prileno.vRDResources.ChangeLogs", Assembly.GetExecutingAssembly());
                }
                return this.m_ChangeLogs;
            }
        }

        /// <summary>
        /// Gets all data items of the module
        /// </summary>
        /// <param name="type">The type of data item</param>
        /// <returns>List of ITreeNodeItems</returns>
        public System.Collections.Generic.List<ITreeNodeItem> GetAllDataItemsOfType(ObjectTypes type)
        {
            // Initializes the store if needed, so this method can be called before
            // InitializeModule. Unlike GetDynamicDataItems, it reads directly from the provider
            // with the fixed -2 argument, keeps empty names, sets no ExternalIdentifier and always
            // uses overlay 0. It has no try/catch, so store exceptions reach the caller. A type
            // matching no branch returns an empty list.
            if (StoreManager.StoreProvider == null)
            {
                this.InitializeModule();
            }

            List<ITreeNodeItem> retStruct = new List<ITreeNodeItem>();

            if (type == ObjectTypes.TN_Credential_Private)
            {
                StoreManager.StoreProvider.OpenConnection();
                // The provider call is wrapped in its own open/close pair, and the list is built
                // only after the connection is closed.
                List<CredentialsParams> subCreds = StoreManager.StoreProvider.GetSubCredentials(-2);
                StoreManager.StoreProvider.CloseConnection();
                foreach (CredentialsParams credsParam in subCreds)
                {
                    if (!credsParam.Private)
                    {
                        TreeNodeItem item = new TreeNodeItem();
                        item.Text = credsParam.Name;
                        item.Description = credsParam.Description;
                        item.Id = credsParam.Id;
                        item.LastUpdate = credsParam.LastUpdate;
                        item.LastUpdateBy = credsParam.LastUpdateBy;
                        item.ObjectType = ObjectTypes.TN_Credential_Private;
                        item.ExtendedImageId = 0;
                        retStruct.Add(item);
                    }
                }
            }
            else if (type == ObjectTypes.TN_CredFolder || type == ObjectTypes.TN_Folder || type == ObjectTypes.TN_Folder_App)
            {
                FolderTypes folderType = FolderTypes.NormalFolder;
                if (type == ObjectTypes.TN_CredFolder)
                {
                    folderType = FolderTypes.PrivateCredentialFolder;
                }
                else if (type == ObjectTypes.TN_Folder_App)
                {
                    folderType = FolderTypes.AppFolder;
                }

                StoreManager.StoreProvider.OpenConnection();
                // Uses the same folder-kind mapping as GetDynamicDataItems and the same -2
                // argument as the credential branch.
                List<FolderParams> subFolders = StoreManager.StoreProvider.GetSubFolders(-2, folderType);
                StoreManager.StoreProvider.CloseConnection();
                foreach (FolderParams folderParam in subFolders)
                {
                    TreeNodeItem item = new TreeNodeItem();
                    item.Text = folderParam.Name;
                    item.Description = folderParam.Description;
                    item.Id = folderParam.Id;
                    item.LastUpdate = folderParam.LastUpdate;
                    item.LastUpdateBy = folderParam.LastUpdateBy;
                    item.ObjectType = type;
                    item.ExtendedImageId = 0;
                    retStruct.Add(item);
                }
            }
            else if (type == ObjectTypes.TN_Connection)
            {
                StoreManager.StoreProvider.OpenConnection();
                List<ConnectionParams> subConnections = StoreManager.StoreProvider.GetSubConnections(-2);
                StoreManager.StoreProvider.CloseConnection();
                foreach (ConnectionParams connParam in subConnections)
                {
                    TreeNodeItem item = new TreeNodeItem();
                    item.Text = connParam.GeneralParams.ConnectionName;
                    // The description starts with the default protocol's enum name. A non-empty
                    // description is appended after " - ", so a protocol printed as X with the
                    // description Lab gives "X - Lab".
                    item.Description = connParam.GeneralParams.DefaultProtocol.ToString();
                    if (connParam.GeneralParams.Description != string.Empty)
                    {
                        item.Description = item.Description + " - " + connParam.GeneralParams.Description;
                    }
                    item.Id = connParam.Id;
                    item.LastUpdate = connParam.LastUpdate;
                    item.LastUpdateBy = connParam.LastUpdateBy;
                    item.ObjectType = ObjectTypes.TN_Connection;
                    item.ExtendedImageId = 0;
                    retStruct.Add(item);
                }
            }

            return retStruct;
        }
        #endregion

        #region IModuleOffline Members ***

        /// <summary>
        /// MenuHandler is told first in both directions. Going offline does nothing else. Going
        /// online clears the store cache and the security cache, runs InitializeModule and redraws
        /// the Credentials tree.
        /// </summary>
        public void SwitchOfflineMode(bool offline)
        {
            MenuHandler.SwitchOfflineMode(offline);

            if (offline == false)
            {
                // Clear cache so that cached data may be reloaded
                StoreManager.StoreProvider.ClearCache();
                SecurityCacheProvider.DataProvider.ClearCache();
                this.InitializeModule();

                // Refresh tree to show cached data
                DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Credentials);
            }
        }

        /// <summary>
        /// Refuses offline mode while the CACHE_DataEnabled profile value is true. In that case it
        /// shows an information box and returns false; otherwise it returns true with no further
        /// check.
        /// </summary>
        public bool CanSwitchToOfflineMode()
        {
            // Not possible to generate cache data if credential caching is active
            if (ProfileData.GetValueAsBoolean(ProfileKeys.CACHE_DataEnabled))
            {
                MessageBox.Show(this.m_ResourceManager.GetString("ChangeToOffline.ErrorNoCaching"),
                    ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.MessageBox_Caption_Information),
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }

            return true;
        }

        #endregion

        #region IModuleResetUserSettings Members

        /// <summary>
        /// Only clears MenuHandler.SaveLayoutData. No stored data or preferences are changed here.
        /// </summary>
        public void ResetUserSettings()
        {
            // Reset the Opened tabpages and windows on the next start of vSitRemote
            MenuHandler.SaveLayoutData = false;
        }
        #endregion

        #region IModuleChangeLoginPwd Members ***

        /// <summary>
        /// Working set shared by LoadDataBefore and SaveDataAfter: the credentials read, the
        /// provider used to read and write them, and the clear-text passwords keyed by credential
        /// id. SaveDataAfter depends on all three being filled by an earlier LoadDataBefore.
        /// </summary>
        List<CredentialsParams> pwdChangeCreds;
        IStoreProvider pwdChangeProvider;
        Dictionary<int, string> pwdClearText = new Dictionary<int, string>();

        /// <summary>
        /// Reads every credential and converts the stored passwords to clear text before the login
        /// protection changes. The active provider is reused when there is one. Otherwise a new
        /// provider is created for the current mode, without going through InitializeModule, so it
        /// is neither registered with StoreManager nor loaded with offline data. Returns false only
        /// when the user declines to continue after a credential fails to convert.
        /// </summary>
        public bool LoadDataBefore()
        {
            if (StoreManager.StoreProvider != null)
            {
                pwdChangeProvider = StoreManager.StoreProvider;
            }
            else
            {
                if (GetXmlConfiguration.FileMode)
                {
                    pwdChangeProvider = new XMLStoreProvider();
                }
                else
                {
                    pwdChangeProvider = new SQLStoreProvider();
                }
            }
            pwdChangeProvider.OpenConnection();
            // The flag is set only for this one read and reset before the connection closes, so
            // other reads through a shared provider are not affected.
            pwdChangeProvider.GetAllCredentialsForPwdChange = true;
            pwdChangeCreds = pwdChangeProvider.GetSubCredentials(-2);
            pwdChangeProvider.GetAllCredentialsForPwdChange = false;
            pwdChangeProvider.CloseConnection();

            // Cleared so that passwords from an earlier run do not carry over into this one.
            pwdClearText.Clear();
            foreach (CredentialsParams param in pwdChangeCreds)
            {
                // Only private credentials that store a password are converted. All others are
                // written back in SaveDataAfter unchanged.
                if (!param.PasswordPrompt && param.Private)
                {
                    try
                    {
                        // Try to convert the password to a clear text string.
                        string clear = vSecureIT2.GetClearTextPassword(param.Password);
                        // Clear password was returned, save it as regular string into the dictionary with the paramId as key
                        pwdClearText.Add(param.Id, clear);
                    }
                    catch (Exception)
                    {
                        // Yes skips this credential: it stays out of the dictionary and is later
                        // saved with its password untouched. No returns false at once and leaves
                        // the dictionary partly filled. A duplicate id also lands here, because
                        // Dictionary.Add throws on an existing key.
                        if (MessageBox.Show(string.Format(this.m_ResourceManager.GetString("ChangeProtectionMode.ErrorReadingCredential"), param.DisplayName), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.MessageBox_Caption_Warning), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                        {
                            return false;
                        }
                    }
                }
            }
            // Everything is fine so far, return true:
            return true;
        }

        /// <summary>
        /// Re-encodes each password saved by LoadDataBefore with SetClearTextPassword and writes
        /// back the whole credential list, changed or not, through the same provider. It throws
        /// NullReferenceException if LoadDataBefore has not filled pwdChangeCreds. The same three
        /// conditions as in LoadDataBefore pick which passwords are replaced.
        /// </summary>
        public void SaveDataAfter()
        {
            foreach (CredentialsParams param in pwdChangeCreds)
            {
                if (!param.PasswordPrompt && param.Private && pwdClearText.ContainsKey(param.Id))
                {
                    param.Password = vSecureIT2.SetClearTextPassword(pwdClearText[param.Id]);
                }
            }
            pwdChangeProvider.OpenConnection();
            pwdChangeProvider.SetAllCredentials(pwdChangeCreds);
            pwdChangeProvider.CloseConnection();
        }

        #endregion

        #region IModuleRefreshView Members
        /// <summary>
        /// Clears the store cache only for the Credentials topic and only when not in offline mode,
        /// so offline data is kept in place.
        /// </summary>
        public void PreRefreshView(TopicTypes topicType)
        {
            // Clears cache after an update in Pref-Dialogue
            if (topicType == TopicTypes.Credentials && GetXmlConfiguration.OfflineMode == false)
            {
                StoreManager.ClearCache();
            }
        }
        #endregion

        #region IModuleChangeLoginUser members ***

        /// <summary>
        /// is called during login if credentials don't match any existing users in db and
        /// offers module possibility to let user change its loginname
        /// </summary>
        /// <param name="userNew">new login name string</param>
        /// <param name="princ">current principal identity</param>
        /// <param name="switchToStandalone">flag if program is switched from LDAP to Standalons</param>
        /// <returns>true if login name change was successful or false if it failed.</returns>
        public bool ChangeUserData(string userNew, System.Security.Principal.IPrincipal princ, bool switchToStandalone)
        {
            // Only the SQL provider supports renaming; any other provider, or none, returns false
            // with no change. When switching to standalone, the principal is read from the current
            // thread and userNew is checked with empty domain and SID. Otherwise the passed
            // principal's domain, SID and name are checked. A taken name shows a warning and
            // returns false. On success the store's UserFullName becomes userNew. Both casts throw
            // InvalidCastException if the principal or identity is not the program's own type.
            if (StoreManager.StoreProvider is SQLStoreProvider)
            {
                SQLStoreProvider sqlStoreProvider = (SQLStoreProvider)StoreManager.StoreProvider;
                // check if the prompted user already exists, if not rename user to new login name
                if (switchToStandalone == true)
                {
                    vCCPrincipal pr = ((vCCPrincipal)Thread.CurrentPrincipal);
                    vCCIdentity id = ((vCCIdentity)pr.Identity);

                    if (sqlStoreProvider.CheckUpdateLoginUser(userNew, String.Empty, String.Empty, userNew))
                    {
                        // The update receives userNew and the current identity's domain, SID and
                        // name, followed by empty domain and SID and userNew again. The other
                        // branch passes its arguments in the mirrored order.
                        sqlStoreProvider.UpdateLoginUser(userNew, id.Domain, pr.UserSid, id.Name, String.Empty, String.Empty, userNew);
                    }
                    else
                    {
                        MessageBox.Show(this.m_ResourceManager.GetString("ChangeLoginUser.UserAlreadyExists"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.MessageBox_Caption_Warning), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return false;
                    }
                }
                else
                {
                    vCCPrincipal pr = ((vCCPrincipal)princ);
                    vCCIdentity id = ((vCCIdentity)pr.Identity);
                    if (sqlStoreProvider.CheckUpdateLoginUser(userNew, id.Domain, pr.UserSid, id.Name))
                    {
                        // Here userNew comes with an empty domain and SID and the store's current
                        // full name, followed by the passed principal's domain, SID and name.
                        sqlStoreProvider.UpdateLoginUser(userNew, String.Empty, String.Empty, sqlStoreProvider.UserFullName, id.Domain, pr.UserSid, id.Name);
                    }
                    else
                    {
                        MessageBox.Show(this.m_ResourceManager.GetString("ChangeLoginUser.UserAlreadyExists"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.MessageBox_Caption_Warning), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return false;
                    }
                }

                // set the new full user name
                sqlStoreProvider.UserFullName = userNew;

                return true;

            }
            return false;
        }
        #endregion

        /// <summary>
        /// Gets sub items without the using a security check.
        /// </summary>
        /// <param name="deleteItem">The delete item.</param>
        /// <returns>List of all the sub items (if it is a folder).</returns>
        public List<ITreeNodeItem> GetSubItemsWithoutSecurity(ITreeNodeItem deleteItem)
        {
            // In file mode there is no such query, so null is returned and callers must handle
            // null. Otherwise the provider is cast to SQLStoreProvider and the sub-items of
            // deleteItem are read inside an open/close pair.
            if (StoreManager.StoreProvider is XMLStoreProvider)
            {
                return null;
            }
            else
            {
                List<ITreeNodeItem> subItems = null;
                StoreManager.StoreProvider.OpenConnection();
                subItems = ((SQLStoreProvider)StoreManager.StoreProvider).GetSubItemsWithoutSecurity(deleteItem);
                StoreManager.StoreProvider.CloseConnection();
                return subItems;
            }
        }

    }
}
