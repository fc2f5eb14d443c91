/*
 * Stores per-user settings and each user's saved topic-tree state. A setting is a row keyed by
 * user name and UserSettingTypes, made of three ints, a string and a DateTime. Tree state is a
 * List<TreeStateItem> converted to XML by Serialize and Deserialize; that XML is kept per user and
 * TopicTypes in the database, or in a file in the user's configuration folder in offline mode. The
 * setting methods do nothing in file or offline mode. The tree-state database methods check no
 * mode, so callers must choose between them and the offline pair.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Xml.Serialization;
using prileno.CommonLib.Provider.Database;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// Per-user settings (UserSettingTypes) and the saved expand/selection state of the topic
    /// trees, in the database; offline, the tree state goes to a file in the user's folder.
    /// </summary>
    public static class UserSettingsDb
    {
        /// <summary>
        /// The file sits under ConfigurationFolderUser, so each user has a separate offline tree
        /// state.
        /// </summary>
        private static string OfflineTreeStateFile
        {
            get { return Path.Combine(GetXmlConfiguration.ConfigurationFolderUser, "vCCTreeState.xml"); }
        }

        /// <summary>
        /// The user's setting of the type; UserSettingExists is false when none is stored.
        /// </summary>
        public static UserSetting GetUserSettings(string userName, UserSettingTypes settingType)
        {
            // This new object is returned as it was created in file or offline mode and when no
            // row is found; it is filled only from a row.
            UserSetting setting = new UserSetting();
            if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
            {
                return setting;
            }
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectUserSettings");
                provider.AddParameter("@Username", DbType.String, 150, userName);
                provider.AddParameter("@SettingType", DbType.Int32, 4, (int)settingType);
                provider.ExecuteReader();
                // Only the first row is read.
                if (provider.ReadNextRow())
                {
                    setting.UserSettingExists = true;
                    setting.UserSetting1 = provider.GetInt32FromReader("UserSetting1");
                    setting.UserSetting2 = provider.GetInt32FromReader("UserSetting2");
                    setting.UserSetting3 = provider.GetInt32FromReader("UserSetting3");
                    setting.UserSetting4 = provider.GetStringFromReader("UserSetting4");
                    setting.UserSetting5 = provider.GetDateTimeFromReader("UserSetting5");
                }
            }
            finally
            {
                provider.CloseConnection();
            }
            return setting;
        }

        public static void SaveUserSettings(string userName, UserSettingTypes settingType, UserSetting setting)
        {
            if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
            {
                return;
            }
            // In file or offline mode the method has already returned, so nothing is saved; a null
            // UserSetting4 is sent as an empty string.
            DataItemsDb.Execute("vConsoleSaveUserSettings", p =>
            {
                p.AddParameter("@Username", DbType.String, 150, userName);
                p.AddParameter("@SettingType", DbType.Int32, 4, (int)settingType);
                p.AddParameter("@UserSetting1", DbType.Int32, 4, setting.UserSetting1);
                p.AddParameter("@UserSetting2", DbType.Int32, 4, setting.UserSetting2);
                p.AddParameter("@UserSetting3", DbType.Int32, 4, setting.UserSetting3);
                p.AddParameter("@UserSetting4", DbType.String, 4000, setting.UserSetting4 ?? string.Empty);
                p.AddParameter("@UserSetting5", DbType.DateTime, 8, setting.UserSetting5);
            });
        }

        public static List<TreeStateItem> GetUserTreeStateItems(string userName, TopicTypes topicType)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectUserTreeState");
                provider.AddParameter("@Username", DbType.String, 150, userName);
                provider.AddParameter("@TopicType", DbType.Int32, 4, (int)topicType);
                provider.ExecuteReader();
                // With no row, or with empty stored XML (handled in Deserialize), the caller gets
                // an empty list rather than null.
                return provider.ReadNextRow() ? Deserialize(provider.GetStringFromReader("TreeState")) : new List<TreeStateItem>();
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        public static void SaveUserTreeState(string userName, TopicTypes topicType, List<TreeStateItem> states)
        {
            DataItemsDb.Execute("vConsoleSaveUserTreeState", p =>
            {
                p.AddParameter("@Username", DbType.String, 150, userName);
                p.AddParameter("@TopicType", DbType.Int32, 4, (int)topicType);
                // The size int.MaxValue leaves the XML text without a length limit.
                p.AddParameter("@TreeState", DbType.String, int.MaxValue, Serialize(states));
            });
        }

        public static List<TreeStateItem> GetUserTreeStateItemsOffline()
        {
            // A missing file gives an empty list; a file that exists but holds bad XML makes
            // XmlSerializer throw.
            return File.Exists(OfflineTreeStateFile) ? Deserialize(File.ReadAllText(OfflineTreeStateFile)) : new List<TreeStateItem>();
        }

        public static void SaveUserTreeStateOffline(List<TreeStateItem> states)
        {
            // Creates the folder first so that WriteAllText works on first use; CreateDirectory
            // does nothing when the folder already exists.
            Directory.CreateDirectory(GetXmlConfiguration.ConfigurationFolderUser);
            File.WriteAllText(OfflineTreeStateFile, Serialize(states));
        }

        private static string Serialize(List<TreeStateItem> states)
        {
            using (StringWriter writer = new StringWriter())
            {
                // A null list is written as an empty list, so the stored XML can always be read
                // back.
                new XmlSerializer(typeof(List<TreeStateItem>)).Serialize(writer, states ?? new List<TreeStateItem>());
                return writer.ToString();
            }
        }

        private static List<TreeStateItem> Deserialize(string xml)
        {
            // Null or empty text gives an empty list instead of an XmlSerializer exception.
            if (string.IsNullOrEmpty(xml))
            {
                return new List<TreeStateItem>();
            }
            using (StringReader reader = new StringReader(xml))
            {
                return (List<TreeStateItem>)new XmlSerializer(typeof(List<TreeStateItem>)).Deserialize(reader);
            }
        }
    }
}
