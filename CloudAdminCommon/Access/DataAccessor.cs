using System;
using System.Collections.Generic;
using static CloudAdminAPI.BaseIds;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.DataObjects;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// Items, properties, users and logs of the current environment. Every change is written to the
    /// environment file at once and logged in the change log.
    /// </summary>
    public static class DataAccessor
    {
        #region Start arguments

        /// <summary>
        /// Name of the environment to open.
        /// </summary>
        public static string StartEnvironment = string.Empty;

        /// <summary>
        /// Log in with the Windows account running the session.
        /// </summary>
        public static bool StartPassThrough;

        /// <summary>
        /// The pass-through login was asked for by argument.
        /// </summary>
        public static bool StartPassThroughArgs;

        /// <summary>
        /// Name of the user logged in, written into the logs.
        /// </summary>
        public static string CurrentUsername = Environment.UserName;

        #endregion

        private static List<BaseItem> Items => EnvironmentAccessor.CurrentEnvironment.Items;

        #region Environment

        /// <summary>
        /// Opens the environment named by StartEnvironment.
        /// </summary>
        public static bool Initialize()
        {
            return EnvironmentAccessor.Load(StartEnvironment);
        }

        /// <summary>
        /// Drops what is held in memory and reads the environment file again.
        /// </summary>
        public static void ClearCache()
        {
            EnvironmentAccessor.Load(EnvironmentAccessor.CurrentEnvironment.EnvironmentName);
        }

        /// <summary>
        /// Returns the four root items, creating those the environment lacks.
        /// </summary>
        public static List<IBaseItem> GetRootItems()
        {
            AddRootItem(ConnectionManager.ID_CONNECTIONS_ROOT, NodeTypeIds.FolderConnections, "Connections");
            AddRootItem(ConnectionManager.ID_APPLICATIONS_ROOT, NodeTypeIds.FolderApplications, "Applications");
            AddRootItem(ConnectionManager.ID_CREDENTIALS_ROOT, NodeTypeIds.FolderCredentials, "Credentials");
            AddRootItem(ConnectionManager.ID_FAVORITES_ROOT, NodeTypeIds.FavoritesFolder, "Favorites");
            return BaseItemGetChilds(Guid.Empty);
        }

        private static void AddRootItem(Guid itemId, Guid nodeTypeId, string text)
        {
            if (Find(itemId) == null)
                BaseItemSet(new BaseItem { ItemId = itemId, NodeTypeId = nodeTypeId, ImageId = ImageIds.Folder, Text = text });
        }

        /// <summary>
        /// A file environment reads the properties with its items, so there is nothing more to load.
        /// </summary>
        public static void LoadProperties()
        {
        }

        #endregion

        #region Items

        private static BaseItem Find(Guid itemId)
        {
            return Items.Find(i => i.ItemId == itemId);
        }

        private static BaseItem Copy(IBaseItem item)
        {
            return new BaseItem
            {
                ItemId = item.ItemId, ParentItemId = item.ParentItemId, UserId = item.UserId, NodeTypeId = item.NodeTypeId, ImageId = item.ImageId,
                Text = item.Text, Description = item.Description, Private = item.Private, ExternalId = item.ExternalId
            };
        }

        /// <summary>
        /// Returns a copy of the item, or null when it doesn't exist.
        /// </summary>
        public static IBaseItem BaseItemGet(Guid itemId)
        {
            BaseItem item = Find(itemId);
            return item == null ? null : Copy(item);
        }

        /// <summary>
        /// Returns copies of the children (Guid.Empty: the root items), or null when the parent doesn't exist.
        /// </summary>
        public static List<IBaseItem> BaseItemGetChilds(Guid parentItemId)
        {
            if (parentItemId != Guid.Empty && Find(parentItemId) == null)
                return null;
            return Items.FindAll(i => i.ParentItemId == parentItemId).ConvertAll<IBaseItem>(Copy);
        }

        /// <summary>
        /// Returns the item at the path of texts (separated by \ or /) below the parent (null: below the roots).
        /// </summary>
        public static IBaseItem GetBaseItemByName(IBaseItem parentItem, string itemPath)
        {
            Guid parentId = parentItem == null ? Guid.Empty : parentItem.ItemId;
            BaseItem item = null;
            foreach (string text in itemPath.Split(new[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                item = Items.Find(i => i.ParentItemId == parentId && string.Equals(i.Text, text, StringComparison.OrdinalIgnoreCase));
                if (item == null)
                    return null;
                parentId = item.ItemId;
            }
            return item == null ? null : Copy(item);
        }

        /// <summary>
        /// Creates the item, or updates it when its id exists; a new item needs an existing parent.
        /// </summary>
        public static bool BaseItemSet(IBaseItem item)
        {
            BaseItem stored = Find(item.ItemId);
            if (stored == null)
            {
                if (item.ParentItemId != Guid.Empty && Find(item.ParentItemId) == null)
                    return false;
                Items.Add(Copy(item));
                return Log(item, "Created");
            }
            Items[Items.IndexOf(stored)] = Copy(item);
            return Log(item, "Changed");
        }

        /// <summary>
        /// Removes the item with all items below it and their properties.
        /// </summary>
        public static bool BaseItemRemove(Guid itemId)
        {
            BaseItem item = Find(itemId);
            if (item == null)
                return false;
            foreach (IBaseItem child in BaseItemGetChilds(itemId))
                BaseItemRemove(child.ItemId);
            Items.Remove(item);
            EnvironmentAccessor.CurrentEnvironment.Properties.RemoveAll(p => p.ItemId == itemId);
            return Log(item, "Removed");
        }

        #endregion

        #region Properties

        /// <summary>
        /// Returns the shared properties XML of the item's role, or an empty string when none are stored.
        /// </summary>
        public static string PropertiesGet(Guid itemId, Guid nodeTypeId, Guid propertiesId, PropertiesUsageTypes usageType = PropertiesUsageTypes.Undefined)
        {
            PropertiesItemData data = EnvironmentAccessor.CurrentEnvironment.Properties.Find(p => p.ItemId == itemId && p.PropertiesId == propertiesId && p.UserId == Guid.Empty);
            return data == null ? string.Empty : data.XmlData;
        }

        /// <summary>
        /// Stores the properties of an existing item.
        /// </summary>
        public static bool PropertiesSet(PropertiesItemData data)
        {
            BaseItem item = Find(data.ItemId);
            if (item == null)
                return false;
            List<PropertiesItemData> properties = EnvironmentAccessor.CurrentEnvironment.Properties;
            properties.RemoveAll(p => p.ItemId == data.ItemId && p.PropertiesId == data.PropertiesId && p.UserId == data.UserId);
            properties.Add(data);
            return Log(item, "Properties changed");
        }

        #endregion

        #region Users, security and logs

        public static List<ConsoleUser> ConsoleUserGetAll()
        {
            return new List<ConsoleUser>(EnvironmentAccessor.CurrentEnvironment.Users);
        }

        /// <summary>
        /// A file environment has no security groups: every right is granted on an existing item.
        /// </summary>
        public static bool SecurityItemIsAllowedForIdent(Guid itemId, string securityIdent)
        {
            return Find(itemId) != null;
        }

        /// <summary>
        /// Returns the logs of the type in the time range; empty filters match all.
        /// </summary>
        public static List<LogItem> LogsGet(LogTypes logType, Guid itemId, DateTime from, DateTime to, string itemName, string username, string computer)
        {
            return EnvironmentAccessor.CurrentEnvironment.Logs.FindAll(l => l.LogType == logType && (itemId == Guid.Empty || l.ItemId == itemId)
                && l.Timestamp >= from && l.Timestamp <= to
                && Matches(itemName, l.ItemName) && Matches(username, l.Username) && Matches(computer, l.Computer));
        }

        internal static bool Matches(string filter, string value)
        {
            return string.IsNullOrEmpty(filter) || string.Equals(filter, value, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Writes a log entry and saves the environment.
        /// </summary>
        internal static bool Log(LogItem logItem)
        {
            logItem.LogId = Guid.NewGuid();
            logItem.Timestamp = DateTime.Now;
            logItem.Username = CurrentUsername;
            logItem.Computer = Environment.MachineName;
            EnvironmentAccessor.CurrentEnvironment.Logs.Add(logItem);
            return EnvironmentAccessor.Save();
        }

        private static bool Log(IBaseItem item, string action)
        {
            return Log(new LogItem { LogType = LogTypes.Change, ItemId = item.ItemId, ItemName = item.Text, Action = action });
        }

        #endregion
    }
}
