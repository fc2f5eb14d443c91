using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using prileno.CommonLib.Provider.Database;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory.Preferences;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// The configuration table: preference values, global or per user. In file mode the values
    /// are kept in the settings file instead.
    /// </summary>
    public static class ConfigDb
    {
        /// <summary>
        /// User the per-user values are read and written for.
        /// </summary>
        public static string CurrentUserName { get; set; } = string.Empty;

        /// <summary>
        /// Every value for the user: the global ones, overlaid by the user's own.
        /// </summary>
        public static Hashtable LoadConfiguration(string userName)
        {
            Hashtable values = new Hashtable();
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectConfiguration");
                provider.AddParameter("@Username", DbType.String, 150, userName ?? string.Empty);
                provider.ExecuteReader();
                while (provider.ReadNextRow())
                {
                    string key = provider.GetStringFromReader("ConfigKey");
                    if (!values.ContainsKey(key) || !string.IsNullOrEmpty(provider.GetStringFromReader("Username")))
                    {
                        values[key] = provider.GetStringFromReader("ConfigValue");
                    }
                }
            }
            finally
            {
                provider.CloseConnection();
            }
            return values;
        }

        /// <summary>
        /// One value for the user (empty name: the global value); empty when there is none.
        /// </summary>
        public static string LoadConfigurationValue(string key, string userName)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectConfigValue");
                provider.AddParameter("@ConfigKey", DbType.String, 100, key);
                provider.AddParameter("@Username", DbType.String, 150, userName ?? string.Empty);
                provider.ExecuteReader();
                return provider.ReadNextRow() ? provider.GetStringFromReader("ConfigValue") : string.Empty;
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        public static void SaveConfigurationValue(PreferencesTypes key, string value)
        {
            SaveConfigurationValue(key, value, PreferencesPageTypes.Global);
        }

        /// <summary>
        /// Stores the value (user pages for the current user, the others globally) and updates the
        /// loaded preferences.
        /// </summary>
        public static void SaveConfigurationValue(PreferencesTypes key, string value, PreferencesPageTypes pageType)
        {
            GetPreferences.UpdateConfigValue(KeyNames.Of(key), value);
            if (GetXmlConfiguration.FileMode)
            {
                SaveToSettingsFile(KeyNames.Of(key), value);
                return;
            }
            if (GetXmlConfiguration.OfflineMode)
            {
                return;
            }
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSaveConfigValue");
                provider.AddParameter("@ConfigKey", DbType.String, 100, KeyNames.Of(key));
                provider.AddParameter("@ConfigValue", DbType.String, int.MaxValue, value ?? string.Empty);
                provider.AddParameter("@Username", DbType.String, 150, pageType == PreferencesPageTypes.User ? CurrentUserName : string.Empty);
                provider.ExecuteNonQuery();
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        public static void SaveConfigurationValue(PreferencesTypes key, object value, Type type)
        {
            SaveConfigurationValue(key, value, type, PreferencesPageTypes.Global);
        }

        /// <summary>
        /// Stores the value serialized to XML.
        /// </summary>
        public static void SaveConfigurationValue(PreferencesTypes key, object value, Type type, PreferencesPageTypes pageType)
        {
            using (StringWriter writer = new StringWriter())
            {
                new XmlSerializer(type).Serialize(writer, value);
                SaveConfigurationValue(key, writer.ToString(), pageType);
            }
        }

        /// <summary>
        /// Stores a new licence text.
        /// </summary>
        public static void UpdateLicense(string license, bool userSpecific)
        {
            SaveConfigurationValue(PreferencesTypes.CoreLicense, license, userSpecific ? PreferencesPageTypes.User : PreferencesPageTypes.Global);
        }

        private static void SaveToSettingsFile(string key, string value)
        {
            XmlValueFile file = GetXmlConfiguration.SettingsFile != null
                ? new XmlValueFile(GetXmlConfiguration.SettingsFilePath, GetXmlConfiguration.SettingsFile)
                : new XmlValueFile(GetXmlConfiguration.SettingsFilePath, "vCCSettings");
            file.SetValue(key, value);
            file.Save();
        }

        /// <summary>
        /// Current date and time of the database server (of this machine in file mode).
        /// </summary>
        public static DateTime GetCurrentDBDate()
        {
            if (GetXmlConfiguration.FileMode)
            {
                return DateTime.Now;
            }
            return GetDate("vConsoleGetCurrentDate");
        }

        /// <summary>
        /// Creation date of the configuration table, which a trial licence is bound to.
        /// </summary>
        public static DateTime GetConfigTableDate()
        {
            return GetDate("vConsoleGetConfigTableDate");
        }

        private static DateTime GetDate(string procedure)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand(procedure);
                DataTable table = provider.ExecuteDataSet().Tables[0];
                return Convert.ToDateTime(table.Rows[0][0]);
            }
            finally
            {
                provider.CloseConnection();
            }
        }
    }
}
