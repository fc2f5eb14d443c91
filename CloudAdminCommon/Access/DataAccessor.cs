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
        /// True when the session works on the offline copy of an environment; a file environment is
        /// its own copy, so it has no other.
        /// </summary>
        public static bool Offline;

        /// <summary>
        /// True while the login runs for the first time in the session.
        /// </summary>
        public static bool TryFirstLogin;

        /// <summary>
        /// True when the password of a protected environment couldn't be read (never, in a file environment).
        /// </summary>
        public static bool PwdReadError;

        /// <summary>
        /// A file environment has no offline copy besides its file.
        /// </summary>
        public static bool ExistOfflineFile()
        {
            return false;
        }

        /// <summary>
        /// A file environment reads its offline data with Initialize.
        /// </summary>
        public static void InitializeOfflineData()
        {
        }

        /// <summary>
        /// Opens a password-protected environment; false when the password is wrong.
        /// </summary>
        public static bool InitializeWithPassword(string password)
        {
            PwdReadError = false;
            return Initialize() && EnvironmentAccessor.CurrentEnvironment.PasswordHash == CloudAdminConsole.Helper.EnvironmentLogin.GetPasswordHash(password);
        }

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

        #region Transactions

        private static List<BaseItem> m_TransactionItems;
        private static List<PropertiesItemData> m_TransactionProperties;

        /// <summary>
        /// Keeps the items and properties as they are, so that EndTransaction(false) can restore them.
        /// </summary>
        public static void StartTransaction()
        {
            m_TransactionItems = new List<BaseItem>(Items);
            m_TransactionProperties = new List<PropertiesItemData>(EnvironmentAccessor.CurrentEnvironment.Properties);
        }

        /// <summary>
        /// Keeps the changes since StartTransaction, or rolls them back.
        /// </summary>
        public static void EndTransaction(bool commit)
        {
            if (!commit && m_TransactionItems != null)
            {
                EnvironmentAccessor.CurrentEnvironment.Items = m_TransactionItems;
                EnvironmentAccessor.CurrentEnvironment.Properties = m_TransactionProperties;
                EnvironmentAccessor.Save();
            }
            m_TransactionItems = null;
            m_TransactionProperties = null;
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
        /// A file environment grants the global rights to the user logged in.
        /// </summary>
        public static bool SecurityItemIsAllowedForIdent(string securityIdent)
        {
            return true;
        }

        public static bool UserDelete(Guid userId)
        {
            return EnvironmentAccessor.CurrentEnvironment.Users.RemoveAll(u => u.Id == userId) > 0 && EnvironmentAccessor.Save();
        }

        /// <summary>
        /// Clears the password of an internal user: the user can't log in until a new password is set.
        /// </summary>
        public static bool UserResetPwd(Guid userId)
        {
            ConsoleUser user = EnvironmentAccessor.CurrentEnvironment.Users.Find(u => u.Id == userId);
            if (user == null)
                return false;
            user.PasswordHash = string.Empty;
            return EnvironmentAccessor.Save();
        }

        public static List<CloudAdminAPI.Security.SecurityGroup> SecurityGroupGetAll()
        {
            return new List<CloudAdminAPI.Security.SecurityGroup>(EnvironmentAccessor.CurrentEnvironment.SecurityGroups);
        }

        /// <summary>
        /// Creates the group, or updates its name and description; its members are kept.
        /// </summary>
        public static bool SecurityGroupSet(CloudAdminAPI.Security.SecurityGroup group)
        {
            var groups = EnvironmentAccessor.CurrentEnvironment.SecurityGroups;
            var stored = groups.Find(g => g.GroupId == group.GroupId);
            if (stored == null)
                groups.Add(stored = new CloudAdminAPI.Security.SecurityGroup { GroupId = group.GroupId, BuiltInGroup = group.BuiltInGroup });
            stored.Groupname = group.Groupname;
            stored.Description = group.Description;
            return Log(new LogItem { LogType = LogTypes.Security, Action = "Security group set", ItemName = group.Groupname, Status = "Success" });
        }

        /// <summary>
        /// Removes the group with its members and rights.
        /// </summary>
        public static bool SecurityGroupRemove(Guid groupId)
        {
            EnvironmentAccessor.CurrentEnvironment.SecurityAssignments.RemoveAll(a => a.GroupId == groupId);
            return EnvironmentAccessor.CurrentEnvironment.SecurityGroups.RemoveAll(g => g.GroupId == groupId) > 0
                && Log(new LogItem { LogType = LogTypes.Security, Action = "Security group removed", Status = "Success" });
        }

        public static bool SecurityGroupUsersAdd(CloudAdminAPI.Security.SecurityGroupUsers user)
        {
            var group = EnvironmentAccessor.CurrentEnvironment.SecurityGroups.Find(g => g.GroupId == user.GroupId);
            if (group == null || group.GroupUsers.Contains(user))
                return false;
            group.GroupUsers.Add(user);
            return Log(new LogItem { LogType = LogTypes.Security, Action = "Security group user added", ItemName = group.Groupname, Details = user.Username, Status = "Success" });
        }

        public static bool SecurityGroupUsersRemove(CloudAdminAPI.Security.SecurityGroupUsers user)
        {
            var group = EnvironmentAccessor.CurrentEnvironment.SecurityGroups.Find(g => g.GroupId == user.GroupId);
            return group != null && group.GroupUsers.Remove(user)
                && Log(new LogItem { LogType = LogTypes.Security, Action = "Security group user removed", ItemName = group.Groupname, Details = user.Username, Status = "Success" });
        }

        /// <summary>
        /// Replaces the rights of the group on the item.
        /// </summary>
        public static bool SecurityIdentsOfGroupSet(CloudAdminAPI.Security.SecurityGroupAssignments assignments)
        {
            var all = EnvironmentAccessor.CurrentEnvironment.SecurityAssignments;
            all.RemoveAll(a => a.GroupId == assignments.GroupId && a.ItemId == assignments.ItemId);
            all.Add(assignments);
            return Log(new LogItem { LogType = LogTypes.Security, Action = "Security rights set", ItemName = assignments.GroupName, Status = "Success" });
        }

        /// <summary>
        /// Returns the rights of the group on the item (Guid.Empty: global rights).
        /// </summary>
        public static List<string> SecurityAssignmentsGroupItemGet(Guid groupId, Guid itemId)
        {
            var found = EnvironmentAccessor.CurrentEnvironment.SecurityAssignments.Find(a => a.GroupId == groupId && a.ItemId == itemId);
            return found == null ? new List<string>() : new List<string>(found.SecurityIdents);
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
