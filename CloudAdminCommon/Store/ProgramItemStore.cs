/*
 * Presents the vRD store behind StoreManager as the generic item tree of IItemStore. Reads turn
 * folder, connection, credential and external application records into BaseItem objects and
 * property XML. Writes copy BaseItem fields and parsed property XML back into those records. Each
 * record is reached through an item id that DataAccessor.ToItemId builds from its store id and
 * object type, and FromItemId decodes it again, so the object type chooses the record kind in each
 * switch. Open must run before the other members, which reach the provider through StoreManager.
 * Each store access runs inside Call, which opens the connection and closes it again even when the
 * access throws.
 */
using System;
using System.Collections.Generic;
using CloudAdminAPI.Access;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.DataObjects;
using CommonHelper.Helper;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// The items of the vRD module's store (StoreManager): folders, connections, credentials and external
    /// applications. An item id holds the store id and the object type (DataAccessor.ToItemId); the three
    /// root folders are the roots of the store.
    /// </summary>
    public class ProgramItemStore : IItemStore
    {
        /// <summary>
        /// Both arrays are indexed by the numeric FolderTypes value, and Item, GetFolder, GetChilds
        /// and Add convert between index and enum. Their order must therefore match each other and
        /// that enum, or folder kinds, object types and node types get mixed up.
        /// </summary>
        private static readonly ObjectTypes[] FolderObjectTypes = { ObjectTypes.vRD_Folder, ObjectTypes.vRD_CredentialsFolder, ObjectTypes.vRD_ExternalApplicationsFolder };
        private static readonly Guid[] FolderNodeTypes = { NodeTypeIds.FolderConnections, NodeTypeIds.FolderCredentials, NodeTypeIds.FolderApplications };

        private static IStoreProvider Store
        {
            // Read from StoreManager on each use, not cached here, so after Open runs again (as
            // EndTransaction does) later calls use what StoreManager then holds.
            get { return StoreManager.StoreProvider; }
        }

        /// <summary>
        /// The store the vRD module opens: the XML store in file mode, else the database.
        /// </summary>
        public void Open()
        {
            // GetXmlConfiguration.FileMode selects the XML file store; otherwise the SQL database
            // store is used. ConnectionParams and StoreManager receive the same provider instance.
            IStoreProvider storeProvider = GetXmlConfiguration.FileMode ? (IStoreProvider)new XMLStoreProvider() : new SQLStoreProvider();
            ConnectionParams.Initialize(storeProvider);
            StoreManager.Initialize(storeProvider, "Connections", "Credentials", "Applications");
        }

        private static T Call<T>(Func<IStoreProvider, T> call)
        {
            // Opened before the call and closed in finally, so a throwing call still releases the
            // connection, and the exception passes on to the caller.
            Store.OpenConnection();
            try
            {
                return call(Store);
            }
            finally
            {
                Store.CloseConnection();
            }
        }

        private static void Call(Action<IStoreProvider> call)
        {
            // Wraps the action with a dummy true result so that one open and close path serves
            // both forms.
            Call(s => { call(s); return true; });
        }

        #region Items

        private static BaseItem Item(FolderParams f)
        {
            ObjectTypes type = FolderObjectTypes[(int)f.FolderType];
            return new BaseItem
            {
                ItemId = DataAccessor.ToItemId(f.Id, (int)type), ParentItemId = f.Id == f.ParentId ? Guid.Empty : DataAccessor.ToItemId(f.ParentId, (int)type),
                NodeTypeId = FolderNodeTypes[(int)f.FolderType], ImageId = Image(f.ImageId, ImageIds.Folder), Text = f.Name, Description = f.Description, ExternalId = f.ExternalIdent
            };
        }

        private static BaseItem Item(ConnectionParams c)
        {
            return new BaseItem
            {
                ItemId = DataAccessor.ToItemId(c.Id, (int)ObjectTypes.vRD_Connection), ParentItemId = DataAccessor.ToItemId(c.ParentId, (int)ObjectTypes.vRD_Folder),
                NodeTypeId = NodeTypeIds.Connection, ImageId = Image(c.GeneralParams.IconId, ImageIds.Connection), Text = c.GeneralParams.ConnectionName, Description = c.GeneralParams.Description,
                ExternalId = c.GeneralParams.ExternalIdent, Private = c.GeneralParams.Private
            };
        }

        private static BaseItem Item(CredentialsParams c)
        {
            return new BaseItem
            {
                ItemId = DataAccessor.ToItemId(c.Id, (int)ObjectTypes.vRD_CredentialsPublic), ParentItemId = DataAccessor.ToItemId(c.ParentId, (int)ObjectTypes.vRD_CredentialsFolder),
                NodeTypeId = NodeTypeIds.Credential, ImageId = ImageIds.Credential, Text = c.Name, Description = c.Description, Private = c.Private
            };
        }

        private static BaseItem Item(ExternalAppParams a)
        {
            return new BaseItem
            {
                ItemId = DataAccessor.ToItemId(a.Id, (int)ObjectTypes.vRD_ExternalApplications), ParentItemId = DataAccessor.ToItemId(a.ParentId, (int)ObjectTypes.vRD_ExternalApplicationsFolder),
                NodeTypeId = NodeTypeIds.Application, ImageId = Image(a.ImageId, ImageIds.Application), Text = a.DisplayName
            };
        }

        /// <summary>
        /// The store names an icon by its id, "0" for the type's own.
        /// </summary>
        private static Guid Image(string imageId, Guid typeImageId)
        {
            Guid id;
            // Any text that is not a GUID, such as "0", yields typeImageId, so a record with the
            // default icon maps back to its type's image.
            return Guid.TryParse(imageId, out id) ? id : typeImageId;
        }

        private static string Image(Guid imageId, Guid typeImageId)
        {
            // Inverse of the method above: the type's own image or Guid.Empty is stored as "0", so
            // ImageIds.Folder written for a folder reads back as ImageIds.Folder.
            return imageId == typeImageId || imageId == Guid.Empty ? "0" : imageId.ToString();
        }

        /// <summary>
        /// The folder of the id and type; null for another type, or for a root that doesn't exist (the store
        /// would report a missing root).
        /// </summary>
        private static FolderParams GetFolder(IStoreProvider s, int id, ObjectTypes type)
        {
            // The index is -1 for any non-folder object type, which is rejected below.
            int folderType = Array.IndexOf(FolderObjectTypes, type);
            // Positive ids always pass. Zero or negative ids pass only as the root of their own
            // kind, whose id is minus the folder index: 0 for index 0, -1 for index 1, -2 for
            // index 2. So id -1 with vRD_CredentialsFolder is accepted, while id -1 with
            // vRD_Folder is not.
            if (folderType < 0 || (id <= 0 && id != -folderType))
                return null;
            FolderParams f = s.GetFolder(id);
            // This also rejects a folder of another kind under the same id, so a credential
            // folder's id asked for as a connection folder gives null.
            return f != null && (int)f.FolderType == folderType ? f : null;
        }

        public IBaseItem Get(Guid itemId)
        {
            int id;
            ObjectTypes type;
            // An id that does not decode returns null before the store connection is opened.
            if (!DataAccessor.FromItemId(itemId, out id, out type))
                return null;
            return Call<IBaseItem>(s =>
            {
                switch (type)
                {
                    case ObjectTypes.vRD_Connection:
                        ConnectionParams c = s.GetConnection(id);
                        return c == null ? null : Item(c);
                    case ObjectTypes.vRD_CredentialsPublic:
                        CredentialsParams cred = s.GetCredentials(id);
                        return cred == null ? null : Item(cred);
                    case ObjectTypes.vRD_ExternalApplications:
                        ExternalAppParams a = s.GetExternalApplication(id);
                        return a == null ? null : Item(a);
                    // Folder types and any other type land here; GetFolder returns null for
                    // non-folder types, so such ids read as missing.
                    default:
                        FolderParams f = GetFolder(s, id, type);
                        return f == null ? null : Item(f);
                }
            });
        }

        public List<IBaseItem> GetChilds(Guid parentItemId)
        {
            var childs = new List<IBaseItem>();
            if (parentItemId == Guid.Empty)
                return new List<IBaseItem> { Get(ConnectionManager.ID_CONNECTIONS_ROOT), Get(ConnectionManager.ID_CREDENTIALS_ROOT), Get(ConnectionManager.ID_APPLICATIONS_ROOT) };
            int id;
            ObjectTypes type;
            // The folder check runs inside Call, because GetFolder reads the store directly.
            if (!DataAccessor.FromItemId(parentItemId, out id, out type) || Call(s => GetFolder(s, id, type)) == null)
                return Get(parentItemId) == null ? null : childs;
            FolderTypes folderType = (FolderTypes)Array.IndexOf(FolderObjectTypes, type);
            // Subfolders are listed before the items of the folder; StoreManager supplies each
            // group already sorted.
            childs.AddRange(StoreManager.GetSubFoldersSorted(id, folderType).ConvertAll<IBaseItem>(Item));
            if (folderType == FolderTypes.ConnectionFolder)
                childs.AddRange(StoreManager.GetSubConnectionsSorted(id, true).ConvertAll<IBaseItem>(Item));
            else if (folderType == FolderTypes.CredFolder)
                childs.AddRange(StoreManager.GetSubCredentialsSorted(id).ConvertAll<IBaseItem>(Item));
            else
                childs.AddRange(StoreManager.GetSubExternalAppsSorted(id).ConvertAll<IBaseItem>(Item));
            return childs;
        }

        public bool Set(IBaseItem item)
        {
            int id;
            ObjectTypes type;
            // An item whose id is unknown or missing is created instead; Add then replaces
            // item.ItemId with the new record's id.
            if (Get(item.ItemId) == null)
                return Add(item);
            // The result is not checked: Get above succeeded, which needs the id to decode.
            DataAccessor.FromItemId(item.ItemId, out id, out type);
            // Each case reads the stored record, copies the BaseItem fields, stamps LastUpdate and
            // LastUpdateBy, and writes the record back. Fields that BaseItem lacks keep their
            // stored values, and no case writes ParentItemId, so Set never moves an item.
            Call(s =>
            {
                switch (type)
                {
                    case ObjectTypes.vRD_Connection:
                        ConnectionParams c = s.GetConnection(id);
                        c.GeneralParams.ConnectionName = item.Text;
                        c.GeneralParams.Description = item.Description;
                        c.GeneralParams.ExternalIdent = item.ExternalId;
                        c.GeneralParams.Private = item.Private;
                        // Passes through Image so that the type's default icon is stored as "0".
                        c.GeneralParams.IconId = Image(item.ImageId, ImageIds.Connection);
                        Stamp(c);
                        s.SetConnection(id, c);
                        break;
                    case ObjectTypes.vRD_CredentialsPublic:
                        CredentialsParams cred = s.GetCredentials(id);
                        cred.Name = item.Text;
                        cred.Description = item.Description;
                        cred.Private = item.Private;
                        cred.LastUpdate = DateTime.Now;
                        cred.LastUpdateBy = ConfigDb.CurrentUserName;
                        s.SetCredentials(id, cred);
                        break;
                    case ObjectTypes.vRD_ExternalApplications:
                        ExternalAppParams a = s.GetExternalApplication(id);
                        a.DisplayName = item.Text;
                        a.ImageId = Image(item.ImageId, ImageIds.Application);
                        a.LastUpdate = DateTime.Now;
                        a.LastUpdateBy = ConfigDb.CurrentUserName;
                        s.SetExternalApplication(id, a);
                        break;
                    default:
                        FolderParams f = s.GetFolder(id);
                        f.Name = item.Text;
                        f.Description = item.Description;
                        f.ExternalIdent = item.ExternalId;
                        f.ImageId = Image(item.ImageId, ImageIds.Folder);
                        f.LastUpdate = DateTime.Now;
                        f.LastUpdateBy = ConfigDb.CurrentUserName;
                        s.SetFolder(id, f);
                        break;
                }
            });
            return true;
        }

        /// <summary>
        /// Shared by Set and Add, so both record the current user and local time on connections.
        /// </summary>
        private static void Stamp(ConnectionParams c)
        {
            c.LastUpdate = DateTime.Now;
            c.LastUpdateBy = ConfigDb.CurrentUserName;
        }

        /// <summary>
        /// Creates the item in its parent folder, when the folder's type allows the item's type.
        /// </summary>
        private bool Add(IBaseItem item)
        {
            IBaseItem parent = Get(item.ParentItemId);
            // The parent must exist and its node type must list the item's node type as an allowed
            // child; otherwise nothing is written and false is returned.
            if (parent == null || !NodeTypesAccessor.GetNodeType(parent.NodeTypeId).Childs.Exists(t => t.NodeTypeId == item.NodeTypeId))
                return false;
            int parentId;
            ObjectTypes parentType;
            DataAccessor.FromItemId(item.ParentItemId, out parentId, out parentType);
            // A folder node type maps through the parallel arrays; for example,
            // NodeTypeIds.FolderCredentials at index 1 gives vRD_CredentialsFolder and FolderType
            // 1. Connection and Credential map to their own types, and any other allowed node type
            // becomes an external application.
            int folderType = Array.IndexOf(FolderNodeTypes, item.NodeTypeId);
            ObjectTypes type = folderType >= 0 ? FolderObjectTypes[folderType] : item.NodeTypeId == NodeTypeIds.Connection ? ObjectTypes.vRD_Connection
                : item.NodeTypeId == NodeTypeIds.Credential ? ObjectTypes.vRD_CredentialsPublic : ObjectTypes.vRD_ExternalApplications;
            // Each Add* call returns the store id of the new record.
            int id = Call(s =>
            {
                switch (type)
                {
                    case ObjectTypes.vRD_Connection:
                        ConnectionParams c = new ConnectionParams();
                        c.GeneralParams.ConnectionName = item.Text;
                        c.GeneralParams.Description = item.Description;
                        c.GeneralParams.ExternalIdent = item.ExternalId;
                        c.GeneralParams.Private = item.Private;
                        c.GeneralParams.IconId = Image(item.ImageId, ImageIds.Connection);
                        Stamp(c);
                        return s.AddNewConnection(parentId, c);
                    case ObjectTypes.vRD_CredentialsPublic:
                        // a new item has the default properties: an empty password, no prompt for it
                        return s.AddNewCredential(parentId, new CredentialsParams
                        {
                            Name = item.Text, Description = item.Description, Private = item.Private, PasswordPrompt = false, Password = new byte[0], LastUpdate = DateTime.Now, LastUpdateBy = ConfigDb.CurrentUserName
                        });
                    case ObjectTypes.vRD_ExternalApplications:
                        // Only the name, icon and LastUpdateBy are set here; start settings such
                        // as the file name are written through PropertiesSet with
                        // ExtAppProperties.
                        return s.AddNewExternalApplication(parentId, new ExternalAppParams { DisplayName = item.Text, ImageId = Image(item.ImageId, ImageIds.Application), LastUpdateBy = ConfigDb.CurrentUserName });
                    default:
                        return s.AddNewFolder(parentId, new FolderParams { Name = item.Text, Description = item.Description, ExternalIdent = item.ExternalId, ImageId = Image(item.ImageId, ImageIds.Folder), FolderType = (FolderTypes)folderType, LastUpdateBy = ConfigDb.CurrentUserName });
                }
            });
            // The caller's item now carries the id of the new record; any id it had before is
            // replaced.
            item.ItemId = DataAccessor.ToItemId(id, (int)type);
            return true;
        }

        public bool Remove(Guid itemId)
        {
            IBaseItem item = Get(itemId);
            int id;
            ObjectTypes type;
            // Roots (no parent) and ids that are missing or don't decode return false, and nothing
            // is deleted.
            if (item == null || item.ParentItemId == Guid.Empty || !DataAccessor.FromItemId(itemId, out id, out type))
                return false;
            Call(s =>
            {
                if (type == ObjectTypes.vRD_Connection)
                    s.DeleteConnection(id);
                else if (type == ObjectTypes.vRD_CredentialsPublic)
                    s.DeleteCredentials(id);
                else if (type == ObjectTypes.vRD_ExternalApplications)
                    s.DeleteExternalApplication(id);
                else
                    s.DeleteFolder(id);
            });
            // The database removes the items below a folder, its cache doesn't.
            StoreManager.ClearCache();
            return true;
        }

        #endregion

        #region Properties

        private static T Read<T>(string xmlData) where T : new()
        {
            // An empty or null string yields a new instance with default values, so a connection
            // with no stored XML still reads.
            return string.IsNullOrEmpty(xmlData) ? new T() : (T)SerializerFunctions.GetObjectFromXmlString(typeof(T), xmlData);
        }

        private static string Write<T>(T properties)
        {
            return SerializerFunctions.GetXmlStringForObject(typeof(T), properties);
        }

        /// <summary>
        /// The protocol of the same value; None is the store's Default.
        /// </summary>
        private static ConnectionProtocol ToProtocol(ConnectionProtocols protocol)
        {
            // Converts by numeric value, so both enums must give the same number to each protocol.
            return (ConnectionProtocol)(int)protocol;
        }

        private static ConnectionProtocols ToProtocols(ConnectionProtocol protocol)
        {
            // A store value that has no counterpart in ConnectionProtocols reads as None instead
            // of an undefined enum value.
            return Enum.IsDefined(typeof(ConnectionProtocols), (int)protocol) ? (ConnectionProtocols)(int)protocol : ConnectionProtocols.None;
        }

        public string PropertiesGet(Guid itemId, Guid propertiesId, string xmlData)
        {
            int id;
            ObjectTypes type;
            if (!DataAccessor.FromItemId(itemId, out id, out type))
                return null;
            // The properties id must fit the item's type; any other combination falls through and
            // returns null.
            if (propertiesId == NodeRolePropertyIds.ConnectionProperties && type == ObjectTypes.vRD_Connection)
            {
                ConnectionParams c = Call(s => s.GetConnection(id));
                if (c == null)
                    return null;
                // The store holds no IP address: it comes from the XML.
                ConnectionProperties p = Read<ConnectionProperties>(xmlData);
                // The values the store holds override whatever the passed XML had for them, so
                // only the IP address survives from xmlData.
                p.Destination = c.GeneralParams.ServerName;
                p.Protocol = ToProtocols(c.GeneralParams.DefaultProtocol);
                p.MacAddress = c.GeneralParams.MACAddress;
                p.Url = c.GeneralParams.MgmtBoardUrl;
                // The store keeps a port per protocol, and ConnProtocol chooses which one Port
                // reads, so it is set to the default protocol first. This changes only the record
                // in memory; nothing is written back.
                c.ConnProtocol = c.GeneralParams.DefaultProtocol;
                p.Port = c.Port;
                return Write(p);
            }
            if (propertiesId == NodeRolePropertyIds.CredentialProperties && type == ObjectTypes.vRD_CredentialsPublic)
            {
                CredentialsParams c = Call(s => s.GetCredentials(id));
                return c == null ? null : Write(new CredentialsProperties
                {
                    Username = c.UserName, Domain = c.Domain, Password = c.Password, AlwaysPromptForPassword = c.PasswordPrompt, UseLocalComputer = c.UseLocalComputer
                });
            }
            if (propertiesId == NodeRolePropertyIds.ExtAppProperties && type == ObjectTypes.vRD_ExternalApplications)
            {
                ExternalAppParams a = Call(s => s.GetExternalApplication(id));
                return a == null ? null : Write(new ExtAppProperties
                {
                    Filename = a.FileName, WorkingDir = a.WorkDir, Arguments = a.Arguments, WaitForExit = a.WaitForExit, TryToIntegrate = a.TryToIntegrate,
                    StartAsShellProcess = a.UseShellExecute, MaxWaitTimeExit = a.MaximumWaitExit, MinWaitTimeIntegrate = a.MinimumWaitIntegrate, MaxWaitTimeIntegrate = a.MaximumWaitIntegrate
                });
            }
            return null;
        }

        public string PropertiesSet(PropertiesItemData data)
        {
            int id;
            ObjectTypes type;
            if (!DataAccessor.FromItemId(data.ItemId, out id, out type))
                return null;
            if (data.PropertiesId == NodeRolePropertyIds.ConnectionProperties && type == ObjectTypes.vRD_Connection)
            {
                // The XML is parsed before the connection opens; an empty string gives default
                // values.
                ConnectionProperties p = Read<ConnectionProperties>(data.XmlData);
                return Call(s =>
                {
                    ConnectionParams c = s.GetConnection(id);
                    if (c == null)
                        return null;
                    // The port read with the properties is the one of the protocol before a change.
                    c.ConnProtocol = c.GeneralParams.DefaultProtocol;
                    // This is the port of the old default protocol, read before DefaultProtocol is
                    // overwritten and used for the comparison below.
                    int port = c.Port;
                    c.GeneralParams.ServerName = p.Destination;
                    c.GeneralParams.DefaultProtocol = ToProtocol(p.Protocol);
                    c.GeneralParams.MACAddress = p.MacAddress;
                    c.GeneralParams.MgmtBoardUrl = p.Url;
                    // Writes the port only when one is given and it differs from the old one. For
                    // example, with an old port of 22: p.Port 0 or 22 leaves the ports unchanged,
                    // even after a protocol change, while 2222 is stored for the new default
                    // protocol.
                    if (p.Port > 0 && p.Port != port)
                    {
                        // The store keeps a port per protocol: this one is the connection's own protocol's.
                        c.ConnProtocol = c.GeneralParams.DefaultProtocol;
                        c.Port = p.Port;
                    }
                    Stamp(c);
                    s.SetConnection(id, c);
                    // Returns XML holding only the IP address, the value the store doesn't keep;
                    // PropertiesGet expects this back as its xmlData.
                    return Write(new ConnectionProperties { IpAddress = p.IpAddress });
                });
            }
            if (data.PropertiesId == NodeRolePropertyIds.CredentialProperties && type == ObjectTypes.vRD_CredentialsPublic)
            {
                CredentialsProperties p = Read<CredentialsProperties>(data.XmlData);
                return Call(s =>
                {
                    CredentialsParams c = s.GetCredentials(id);
                    if (c == null)
                        return null;
                    c.UserName = p.Username;
                    c.Domain = p.Domain;
                    c.Password = p.Password;
                    c.PasswordPrompt = p.AlwaysPromptForPassword;
                    c.UseLocalComputer = p.UseLocalComputer;
                    c.LastUpdate = DateTime.Now;
                    c.LastUpdateBy = ConfigDb.CurrentUserName;
                    s.SetCredentials(id, c);
                    // Credential and application writes return an empty string on success; null
                    // means the record was missing.
                    return string.Empty;
                });
            }
            if (data.PropertiesId == NodeRolePropertyIds.ExtAppProperties && type == ObjectTypes.vRD_ExternalApplications)
            {
                ExtAppProperties p = Read<ExtAppProperties>(data.XmlData);
                return Call(s =>
                {
                    ExternalAppParams a = s.GetExternalApplication(id);
                    if (a == null)
                        return null;
                    a.FileName = p.Filename;
                    a.WorkDir = p.WorkingDir;
                    a.Arguments = p.Arguments;
                    a.WaitForExit = p.WaitForExit;
                    a.TryToIntegrate = p.TryToIntegrate;
                    a.UseShellExecute = p.StartAsShellProcess;
                    a.MaximumWaitExit = p.MaxWaitTimeExit;
                    a.MinimumWaitIntegrate = p.MinWaitTimeIntegrate;
                    a.MaximumWaitIntegrate = p.MaxWaitTimeIntegrate;
                    a.LastUpdate = DateTime.Now;
                    a.LastUpdateBy = ConfigDb.CurrentUserName;
                    s.SetExternalApplication(id, a);
                    return string.Empty;
                });
            }
            // Also null for an id that does not decode or a property id that does not fit the
            // type.
            return null;
        }

        #endregion

        #region Logs

        /// <summary>
        /// The database store keeps the history of the connections opened and closed, and a logbook of each
        /// server; the XML store keeps neither.
        /// </summary>
        public List<LogItem> LogsGet(LogTypes logType, Guid itemId)
        {
            var logs = new List<LogItem>();
            // The XML store is not an SQLStoreProvider, so it falls through both branches and
            // returns an empty list.
            SQLStoreProvider store = Store as SQLStoreProvider;
            // History ignores itemId and lists all rows, each with a new Guid as LogId, so the ids
            // differ between reads. Any other log type reads logbooks below the item, and
            // Guid.Empty stands for the connections root and so for the whole connection tree.
            if (store != null && logType == LogTypes.History)
                foreach (HistoryParams h in Call(s => store.GetHistory()))
                    logs.Add(new LogItem
                    {
                        LogType = logType, LogId = Guid.NewGuid(), Timestamp = h.ConnectionDate, Username = h.ConsoleUser, Computer = h.ClientName,
                        ItemId = DataAccessor.ToItemId(h.Id, (int)ObjectTypes.vRD_Connection), ItemName = h.ConnectionName,
                        Action = h.Disconnect ? "Disconnect" : "Connect", Protocol = h.Protocol.ToString(), Destination = h.ServerName, UsedCred = h.UserName
                    });
            else if (store != null)
                AddLogbook(logs, store, Get(itemId == Guid.Empty ? ConnectionManager.ID_CONNECTIONS_ROOT : itemId));
            return logs;
        }

        /// <summary>
        /// Adds the logbook of the connection, or of every connection below the folder.
        /// </summary>
        private void AddLogbook(List<LogItem> logs, SQLStoreProvider store, IBaseItem item)
        {
            int id;
            ObjectTypes type;
            // A missing item or an id that does not decode adds nothing.
            if (item == null || !DataAccessor.FromItemId(item.ItemId, out id, out type))
                return;
            // Anything other than a connection recurses through GetChilds, so a folder collects
            // the logbooks of all connections below it, and credentials and applications add
            // nothing. Logbook ids become Guids through ToItemId with type 0.
            if (type != ObjectTypes.vRD_Connection)
                GetChilds(item.ItemId).ForEach(child => AddLogbook(logs, store, child));
            else
                foreach (ServerLogData l in store.GetServerLogEntries(id))
                    logs.Add(new LogItem
                    {
                        LogType = LogTypes.Computer, LogId = DataAccessor.ToItemId(l.LogId, 0), Timestamp = l.ServerLogDate, Username = l.Username, Details = l.Details,
                        ItemId = item.ItemId, ItemName = item.Text
                    });
        }

        #endregion

        #region Transactions

        public void StartTransaction()
        {
            // Opens the connection and leaves it open until EndTransaction.
            Store.OpenConnection();
        }

        /// <summary>
        /// The XML store writes the changes when the connection closes; opening it again drops them.
        /// </summary>
        public void EndTransaction(bool commit)
        {
            // The database store closes its connection whether or not commit is set; only the XML
            // store without commit reopens through Open.
            if (commit || !GetXmlConfiguration.FileMode)
                Store.CloseConnection();
            else
                Open();
        }

        #endregion
    }
}
