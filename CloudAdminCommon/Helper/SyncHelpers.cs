using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using CloudAdminAPI.Access;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CommonHelper.Helper;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminCommon.Helper
{
    /// <summary>
    /// How a sync treats the items of the target.
    /// </summary>
    public class SyncOptions
    {
        /// <summary>
        /// What happens to items the source no longer holds.
        /// </summary>
        public enum SyncDeleteOptions
        {
            Delete,
            ShowDeleteIcon,
            Ignore
        }

        public SyncDeleteOptions DeleteOption;
        /// <summary>Matches items by their external id (else by name).</summary>
        public bool SyncExternalId = true;
        /// <summary>Only adds new items: existing ones are neither changed nor removed.</summary>
        public bool ImportOnly;
        /// <summary>Reports every item created as a message.</summary>
        public bool MessageImport;
    }

    /// <summary>
    /// The columns a sync source provides: only these are written to existing items.
    /// </summary>
    public class SyncColumns
    {
        public bool ConnectionId, ConnectionName, ConnectionDestination, ConnectionDescription, ConnectionPort, ConnectionProtocol,
            ConnectionUrl, ConnectionMACAddress, ConnectionIpAddress, ConnectionExternalId, ConnectionImageId;
        public bool FolderId, FolderName, FolderDescription, FolderExternalId;

        public static SyncColumns GetADSyncColumns()
        {
            return new SyncColumns
            {
                ConnectionName = true, ConnectionDestination = true, ConnectionDescription = true, ConnectionProtocol = true, ConnectionExternalId = true,
                FolderName = true, FolderDescription = true, FolderExternalId = true
            };
        }

        public static SyncColumns GetVMSyncColumns()
        {
            return new SyncColumns
            {
                ConnectionName = true, ConnectionDestination = true, ConnectionDescription = true, ConnectionMACAddress = true, ConnectionIpAddress = true,
                ConnectionExternalId = true, FolderName = true, FolderExternalId = true
            };
        }
    }

    /// <summary>
    /// Header names of the columns of a CSV sync file.
    /// </summary>
    public static class CsvColumns
    {
        public const string ConnectionId = "ConnectionId";
        public const string ConnectionName = "ConnectionName";
        public const string ConnectionDestination = "ConnectionDestination";
        public const string ConnectionDescription = "ConnectionDescription";
        public const string ConnectionPort = "ConnectionPort";
        public const string ConnectionProtocol = "ConnectionProtocol";
        public const string ConnectionUrl = "ConnectionUrl";
        public const string ConnectionMACAddress = "ConnectionMACAddress";
        public const string ConnectionIpAddress = "ConnectionIpAddress";
        public const string ConnectionExternalId = "ConnectionExternalId";
        public const string ConnectionImageId = "ConnectionImageId";
        public const string FolderId = "FolderId";
        public const string FolderName = "FolderName";
        public const string FolderDescription = "FolderDescription";
        public const string FolderExternalId = "FolderExternalId";
    }

    /// <summary>
    /// Applies a tree of sync parameters below an item.
    /// </summary>
    public static class CommonSyncHelper
    {
        public static void SyncSubObjects(IWin32Window owner, IBaseItem parent, List<SyncParameter> source, SyncOptions options, SyncColumns columns, ref Dictionary<Guid, string> specialParams)
        {
            SyncSubObjects(owner, parent, source, options, columns, null, ref specialParams);
        }

        /// <summary>
        /// Creates the folders and connections of the source that the parent lacks, updates the
        /// columns the source provides on those it has, and deletes or marks the rest by the delete
        /// option; folders are synced recursively. specialParams collects, by item id, the console and
        /// host identifiers of the connections synced ("console|host").
        /// </summary>
        public static void SyncSubObjects(IWin32Window owner, IBaseItem parent, List<SyncParameter> source, SyncOptions options, SyncColumns columns, BackgroundWorker bgw, ref Dictionary<Guid, string> specialParams)
        {
            if (specialParams == null)
                specialParams = new Dictionary<Guid, string>();
            List<IBaseItem> existing = DataAccessor.BaseItemGetChilds(parent.ItemId) ?? new List<IBaseItem>();
            var matched = new List<IBaseItem>();

            foreach (SyncParameter sp in source ?? new List<SyncParameter>())
            {
                if (bgw != null && bgw.CancellationPending)
                    return;
                IBaseItem item = existing.Find(i => i.NodeTypeId == sp.NodeTypeId && !matched.Contains(i)
                    && (options.SyncExternalId && !string.IsNullOrEmpty(sp.ExternalIdentifier) ? i.ExternalId == sp.ExternalIdentifier : i.Text == sp.Name));
                bool isFolder = sp.NodeTypeId != NodeTypeIds.Connection;
                if (item == null)
                {
                    item = new BaseItem
                    {
                        ItemId = Guid.NewGuid(), ParentItemId = parent.ItemId, NodeTypeId = sp.NodeTypeId, Text = sp.Name, Description = sp.Description,
                        ExternalId = sp.ExternalIdentifier, ImageId = sp.ImageId != Guid.Empty ? sp.ImageId : isFolder ? ImageIds.Folder : ImageIds.Connection
                    };
                    DataAccessor.BaseItemSet(item);
                    if (!isFolder)
                        SetConnectionProperties(item, sp, null, null);
                    if (options.MessageImport)
                        MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, item.Text);
                }
                else
                {
                    matched.Add(item);
                    if (!options.ImportOnly)
                    {
                        if (isFolder ? columns.FolderName : columns.ConnectionName) item.Text = sp.Name;
                        if (isFolder ? columns.FolderDescription : columns.ConnectionDescription) item.Description = sp.Description;
                        if (isFolder ? columns.FolderExternalId : columns.ConnectionExternalId) item.ExternalId = sp.ExternalIdentifier;
                        if (!isFolder && columns.ConnectionImageId && sp.ImageId != Guid.Empty) item.ImageId = sp.ImageId;
                        DataAccessor.BaseItemSet(item);
                        if (!isFolder)
                            SetConnectionProperties(item, sp, columns,
                                (ConnectionProperties)SerializerFunctions.GetObjectFromXmlString(typeof(ConnectionProperties),
                                    DataAccessor.PropertiesGet(item.ItemId, item.NodeTypeId, NodeRolePropertyIds.ConnectionProperties)));
                    }
                }
                if (isFolder)
                    SyncSubObjects(owner, item, sp.Childs, options, columns, bgw, ref specialParams);
                else
                    specialParams[item.ItemId] = sp.ConsoleIdentifier + "|" + sp.HostIdentifier;
            }

            if (options.ImportOnly || options.DeleteOption == SyncOptions.SyncDeleteOptions.Ignore)
                return;
            foreach (IBaseItem item in existing)
            {
                if (matched.Contains(item))
                    continue;
                if (options.DeleteOption == SyncOptions.SyncDeleteOptions.Delete)
                    DataAccessor.BaseItemRemove(item.ItemId);
                else
                {
                    item.ImageId = ImageIds.Deleted;
                    DataAccessor.BaseItemSet(item);
                }
            }
        }

        /// <summary>
        /// Writes the connection properties of the item from the parameter: all of them for a new item, else the columns given.
        /// </summary>
        private static void SetConnectionProperties(IBaseItem item, SyncParameter sp, SyncColumns columns, ConnectionProperties props)
        {
            if (props == null)
                props = new ConnectionProperties();
            if (columns == null || columns.ConnectionDestination) props.Destination = sp.ComputerName;
            if (columns == null || columns.ConnectionProtocol) props.Protocol = sp.Protocol;
            if (columns == null || columns.ConnectionIpAddress) props.IpAddress = sp.IPv4;
            if (columns == null || columns.ConnectionMACAddress) props.MacAddress = sp.MACAddress;
            if (columns == null || columns.ConnectionUrl) props.Url = sp.Url;
            if (columns == null || columns.ConnectionPort) props.Port = sp.Port;
            DataAccessor.PropertiesSet(new PropertiesItemData
            {
                ItemId = item.ItemId, PropertiesId = NodeRolePropertyIds.ConnectionProperties,
                XmlData = SerializerFunctions.GetXmlStringForObject(typeof(ConnectionProperties), props)
            });
        }

        /// <summary>
        /// Shows the time of the last sync (stored in UTC) in local time, or nothing before the first sync.
        /// </summary>
        public static void SetLastSyncLabel(Label label, DateTime lastSync)
        {
            label.Text = lastSync == DateTime.MinValue ? string.Empty : lastSync.ToLocalTime().ToString();
        }
    }

    /// <summary>
    /// Reads standard items with their properties.
    /// </summary>
    public static class StandardItemHelper
    {
        /// <summary>
        /// Returns the credential item with its properties, or null when it doesn't exist.
        /// </summary>
        public static CredentialsParameter GetCredentials(Guid itemId)
        {
            IBaseItem item = DataAccessor.BaseItemGet(itemId);
            if (item == null)
                return null;
            var props = (CredentialsProperties)SerializerFunctions.GetObjectFromXmlString(typeof(CredentialsProperties),
                DataAccessor.PropertiesGet(itemId, item.NodeTypeId, NodeRolePropertyIds.CredentialProperties));
            return new CredentialsParameter { CredentialsProperties = props ?? new CredentialsProperties() };
        }
    }
}
