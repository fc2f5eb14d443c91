using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using static CloudAdminAPI.BaseIds;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.DataObjects;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.User;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// Items, properties, users and logs of the current environment: the items and their properties in the
    /// program's store, what the program doesn't hold in the environment file. Every change is logged in the change log.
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

        private static IItemStore m_Items;
        private static bool m_ItemsOpen;

        /// <summary>
        /// The program's store, opened at first use after Initialize or ClearCache.
        /// </summary>
        private static IItemStore Items
        {
            get
            {
                if (m_Items == null)
                    m_Items = (IItemStore)Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(typeof(DataAccessor).Assembly.Location), "CloudAdminStore.dll"))
                        .CreateInstance("CloudAdminCommon.Access.ProgramItemStore");
                if (!m_ItemsOpen)
                    m_Items.Open();
                m_ItemsOpen = true;
                return m_Items;
            }
        }

        /// <summary>
        /// The id of an item of the store: its store id and its object type, the rest zero.
        /// </summary>
        public static Guid ToItemId(int id, int objectType)
        {
            return new Guid(id, (short)objectType, 0, new byte[8]);
        }

        /// <summary>
        /// False when the id is no id of an item of the store.
        /// </summary>
        public static bool FromItemId(Guid itemId, out int id, out ObjectTypes objectType)
        {
            byte[] bytes = itemId.ToByteArray();
            id = BitConverter.ToInt32(bytes, 0);
            objectType = (ObjectTypes)BitConverter.ToInt16(bytes, 4);
            for (int i = 6; i < bytes.Length; i++)
                if (bytes[i] != 0)
                    return false;
            return objectType != ObjectTypes.All;
        }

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
        /// Opens the environment named by StartEnvironment as the program opens an instance of its
        /// configuration: file mode or database, with its preferences and its change log.
        /// </summary>
        public static bool Initialize()
        {
            GetXmlConfiguration.LoadConfiguration(StartEnvironment);
            GetXmlConfiguration.FileMode = GetXmlConfiguration.GetValueAsString("vCCDbConnection") == "Offline";
            ChangeLogAccessor.ChangeLog = new ChangeLogHelper();
            try
            {
                if (!GetPreferences.LoadConfigurationFromDatabase())
                    return false;
            }
            catch (Exception ex)
            {
                MessagesAccessor.Messages.AddMessage(null, CloudAdminAPI.Access.MessageTypes.Error, StartEnvironment, ex);
                return false;
            }
            m_ItemsOpen = false;
            return EnvironmentAccessor.Load(StartEnvironment);
        }

        /// <summary>
        /// Drops what is held in memory: the store is read again at the next use.
        /// </summary>
        public static void ClearCache()
        {
            m_ItemsOpen = false;
            EnvironmentAccessor.Load(EnvironmentAccessor.CurrentEnvironment.EnvironmentName);
        }

        /// <summary>
        /// Returns the root folders of the store.
        /// </summary>
        public static List<IBaseItem> GetRootItems()
        {
            return BaseItemGetChilds(Guid.Empty);
        }

        /// <summary>
        /// The store reads the properties with its items, so there is nothing more to load.
        /// </summary>
        public static void LoadProperties()
        {
        }

        #endregion

        #region Items

        /// <summary>
        /// Returns the item, or null when it doesn't exist.
        /// </summary>
        public static IBaseItem BaseItemGet(Guid itemId)
        {
            return Items.Get(itemId);
        }

        /// <summary>
        /// Returns the children (Guid.Empty: the root items), or null when the parent doesn't exist.
        /// </summary>
        public static List<IBaseItem> BaseItemGetChilds(Guid parentItemId)
        {
            return Items.GetChilds(parentItemId);
        }

        /// <summary>
        /// Returns the item at the path of texts (separated by \ or /) below the parent (null: below the roots).
        /// </summary>
        public static IBaseItem GetBaseItemByName(IBaseItem parentItem, string itemPath)
        {
            IBaseItem item = parentItem;
            foreach (string text in itemPath.Split(new[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                List<IBaseItem> childs = BaseItemGetChilds(item == null ? Guid.Empty : item.ItemId);
                item = childs == null ? null : childs.Find(i => string.Equals(i.Text, text, StringComparison.OrdinalIgnoreCase));
                if (item == null)
                    return null;
            }
            return item == parentItem ? null : item;
        }

        /// <summary>
        /// Updates the item when its id exists, else creates it in its parent folder with the id the store
        /// gives it, written back into the item.
        /// </summary>
        public static bool BaseItemSet(IBaseItem item)
        {
            bool exists = BaseItemGet(item.ItemId) != null;
            return Items.Set(item) && Log(item, exists ? "Changed" : "Created");
        }

        /// <summary>
        /// Removes the item with all items below it; root folders stay.
        /// </summary>
        public static bool BaseItemRemove(Guid itemId)
        {
            IBaseItem item = BaseItemGet(itemId);
            if (item == null || !Items.Remove(itemId))
                return false;
            EnvironmentAccessor.CurrentEnvironment.Properties.RemoveAll(p => p.ItemId == itemId);
            return Log(item, "Removed");
        }

        #endregion

        #region Properties

        /// <summary>
        /// Returns the shared properties XML of the item's role, or an empty string when none are stored.
        /// The store holds those of connections, credentials and applications; the environment file the rest.
        /// </summary>
        public static string PropertiesGet(Guid itemId, Guid nodeTypeId, Guid propertiesId, PropertiesUsageTypes usageType = PropertiesUsageTypes.Undefined)
        {
            PropertiesItemData data = EnvironmentAccessor.CurrentEnvironment.Properties.Find(p => p.ItemId == itemId && p.PropertiesId == propertiesId && p.UserId == Guid.Empty);
            string xmlData = data == null ? string.Empty : data.XmlData;
            return Items.PropertiesGet(itemId, propertiesId, xmlData) ?? xmlData;
        }

        /// <summary>
        /// Stores the properties of an existing item, or of the environment's settings.
        /// </summary>
        public static bool PropertiesSet(PropertiesItemData data)
        {
            IBaseItem item = data.ItemId == ConnectionManager.ID_SETTINGS ? new BaseItem { ItemId = data.ItemId, Text = "Settings" } : BaseItemGet(data.ItemId);
            if (item == null)
                return false;
            string rest = Items.PropertiesSet(data);
            List<PropertiesItemData> properties = EnvironmentAccessor.CurrentEnvironment.Properties;
            properties.RemoveAll(p => p.ItemId == data.ItemId && p.PropertiesId == data.PropertiesId && p.UserId == data.UserId);
            if (rest != string.Empty)
                properties.Add(rest == null ? data : new PropertiesItemData { ItemId = data.ItemId, PropertiesId = data.PropertiesId, UserId = data.UserId, XmlData = rest });
            return Log(item, "Properties changed");
        }

        #endregion

        #region Transactions

        private static List<PropertiesItemData> m_TransactionProperties;

        /// <summary>
        /// Holds the changes until EndTransaction, which keeps them or rolls them back.
        /// </summary>
        public static void StartTransaction()
        {
            Items.StartTransaction();
            m_TransactionProperties = new List<PropertiesItemData>(EnvironmentAccessor.CurrentEnvironment.Properties);
        }

        /// <summary>
        /// Keeps the changes since StartTransaction, or rolls them back.
        /// </summary>
        public static void EndTransaction(bool commit)
        {
            if (m_TransactionProperties == null)
                return;
            Items.EndTransaction(commit);
            if (!commit)
            {
                EnvironmentAccessor.CurrentEnvironment.Properties = m_TransactionProperties;
                EnvironmentAccessor.Save();
            }
            m_TransactionProperties = null;
        }

        #endregion

        #region Users, security and logs

        /// <summary>
        /// The user the program logged in (UserLogin), the members of the program's security groups (a
        /// database keeps them), and the internal users of the environment.
        /// </summary>
        public static List<ConsoleUser> ConsoleUserGetAll()
        {
            var users = new List<ConsoleUser>(EnvironmentAccessor.CurrentEnvironment.Users);
            if (!GetXmlConfiguration.FileMode)
                foreach (var group in SecurityDb.GetAllSecurityGroups())
                    foreach (var member in group.GroupUsers)
                        if (!users.Exists(u => u.Username == member.Username && u.Domain == member.Domain))
                            users.Add(new ConsoleUser
                            {
                                Id = ToUserId(member.SID + member.Domain + "\\" + member.Username), Username = member.Username, Domain = member.Domain, Sid = member.SID,
                                UserType = (CloudAdminAPI.Security.SecurityUserTypes)(int)member.UserType
                            });
            string[] name = ConfigDb.CurrentUserName.Split('\\');
            if (name[0].Length > 0 && !users.Exists(u => u.Username == name[name.Length - 1] && u.Domain == (name.Length > 1 ? name[0] : string.Empty)))
                users.Insert(0, new ConsoleUser
                {
                    Id = ToUserId(ConfigDb.CurrentUserName), Username = name[name.Length - 1],
                    Domain = name.Length > 1 ? name[0] : string.Empty, Sid = UserLogin.LastSid, UserType = CloudAdminAPI.Security.SecurityUserTypes.Domain
                });
            return users;
        }

        /// <summary>
        /// The program names its users by SID or name: the same name gives the same id.
        /// </summary>
        private static Guid ToUserId(string name)
        {
            using (MD5 md5 = MD5.Create())
                return new Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(name)));
        }

        /// <summary>
        /// A file environment has no security groups: every right is granted on an existing item.
        /// </summary>
        public static bool SecurityItemIsAllowedForIdent(Guid itemId, string securityIdent)
        {
            return BaseItemGet(itemId) != null;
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
        /// Returns the logs of the type in the time range; empty filters match all. A database keeps the
        /// program's logs (changes, errors, logins), and its store the connection history and the server logbooks;
        /// file mode keeps none, so they are in the environment file.
        /// </summary>
        public static List<LogItem> LogsGet(LogTypes logType, Guid itemId, DateTime from, DateTime to, string itemName, string username, string computer)
        {
            List<LogItem> logs = EnvironmentAccessor.CurrentEnvironment.Logs;
            if (!GetXmlConfiguration.FileMode)
            {
                logs = new List<LogItem>();
                if (logType <= LogTypes.Security)
                    foreach (DataRow row in LogsDb.GetLogs((LogsDb.LogTypes)logType).Rows)
                        logs.Add(new LogItem
                        {
                            LogType = logType, LogId = ToItemId(Convert.ToInt32(row["LogId"]), 0), Timestamp = Convert.ToDateTime(row["LogDate"]),
                            Username = row["Username"].ToString(), Computer = row["Machine"].ToString(),
                            ItemId = ToItemId(row["DataId"] as int? ?? 0, row["ObjectType"] as int? ?? 0), ItemName = row["ItemName"].ToString(),
                            Action = logType == LogTypes.Security ? ((SecurityLogActions)Convert.ToInt32(row["Action"])).ToString() : row["ResourceKey"].ToString(),
                            Status = row["Successful"] is bool successful && !successful ? "Failed" : "Success",
                            ErrorType = row["Source"].ToString(), Message = row["Message"].ToString(), Details = row["Details"].ToString()
                        });
                else
                    logs = Items.LogsGet(logType, itemId);
            }
            // The store hands back the logbooks of a folder's connections for the folder's id.
            return logs.FindAll(l => l.LogType == logType && (itemId == Guid.Empty || l.ItemId == itemId || logType == LogTypes.Computer)
                && l.Timestamp >= from && l.Timestamp <= to
                && Matches(itemName, l.ItemName) && Matches(username, l.Username) && Matches(computer, l.Computer));
        }

        internal static bool Matches(string filter, string value)
        {
            return string.IsNullOrEmpty(filter) || string.Equals(filter, value, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Writes a log entry: a database into the program's logs (logins into its security log, the rest into
        /// its change log), file mode into the environment file. The environment file is saved in both modes.
        /// </summary>
        internal static bool Log(LogItem logItem)
        {
            logItem.LogId = Guid.NewGuid();
            logItem.Timestamp = DateTime.Now;
            logItem.Username = CurrentUsername;
            logItem.Computer = Environment.MachineName;
            if (GetXmlConfiguration.FileMode)
            {
                EnvironmentAccessor.CurrentEnvironment.Logs.Add(logItem);
                return EnvironmentAccessor.Save();
            }
            int id;
            ObjectTypes type;
            if (!FromItemId(logItem.ItemId, out id, out type))
                id = (int)(type = ObjectTypes.All);
            if (logItem.LogType == LogTypes.Security && logItem.Action == "Login")
                LogsDb.InsertSecurityLog(logItem.Username, SecurityLogActions.Logon, logItem.Status == "Success");
            else
                ChangeLogAccessor.ChangeLog.InsertChangeLog(id, logItem.ItemName, (int)type, string.Empty, TopicTypes.Connection, ModuleTypes.RemoteDesktop,
                    logItem.Action == "Created" ? ChangeLogActions.Add : logItem.Action == "Removed" ? ChangeLogActions.Delete : ChangeLogActions.Update, logItem.Action, logItem.Details);
            return EnvironmentAccessor.Save();
        }

        private static bool Log(IBaseItem item, string action)
        {
            return Log(new LogItem { LogType = LogTypes.Change, ItemId = item.ItemId, ItemName = item.Text, Action = action });
        }

        #endregion
    }
}
