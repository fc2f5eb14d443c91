using System;
using System.Collections;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCCommonLib.Factory.Preferences
{
    /// <summary>
    /// The preferences (licence, security and view options): from the configuration table of
    /// the database, or in file mode from the settings file, one element per PreferencesTypes name.
    /// </summary>
    public static class GetPreferences
    {
        public static Hashtable ConfigValues { get; set; } = new Hashtable();

        /// <summary>
        /// Loads the preferences of the current instance; false when its settings file (file mode)
        /// cannot be read.
        /// </summary>
        public static bool LoadConfigurationFromDatabase()
        {
            if (GetXmlConfiguration.FileMode)
            {
                string path = GetXmlConfiguration.SettingsFilePath;
                Hashtable values = new Hashtable();
                // A fresh file-mode start has no settings file in the user's folder yet: it starts
                // with no values, and the first saved value creates the file
                // (ConfigDb.SaveToSettingsFile). A settings file given on the command line must exist.
                if (!File.Exists(path))
                {
                    if (!string.IsNullOrEmpty(GetXmlConfiguration.CustomizedSettingsFilePath))
                    {
                        return false;
                    }
                    ConfigValues = values;
                    return true;
                }
                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.Load(path);
                    foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                    {
                        if (node is XmlElement)
                        {
                            values[node.Name] = node.InnerText;
                        }
                    }
                }
                catch (Exception)
                {
                    return false;
                }
                ConfigValues = values;
                return true;
            }
            ConfigValues = ConfigDb.LoadConfiguration(ConfigDb.CurrentUserName);
            return true;
        }

        public static void UpdateConfigValue(string key, string value)
        {
            ConfigValues[key] = value;
        }

        public static string GetValueAsString(PreferencesTypes key)
        {
            object value = ConfigValues[KeyNames.Of(key)];
            return value == null ? string.Empty : value.ToString();
        }

        /// <param name="reload">read the value from its store again first</param>
        public static string GetValueAsString(PreferencesTypes key, bool reload)
        {
            if (reload && !GetXmlConfiguration.FileMode && !GetXmlConfiguration.OfflineMode)
            {
                ConfigValues[KeyNames.Of(key)] = ConfigDb.LoadConfigurationValue(KeyNames.Of(key), ConfigDb.CurrentUserName);
            }
            return GetValueAsString(key);
        }

        public static int GetValueAsInt32(PreferencesTypes key)
        {
            return GetValueAsInt32(key, 0);
        }

        public static int GetValueAsInt32(PreferencesTypes key, int defaultValue)
        {
            int value;
            return int.TryParse(GetValueAsString(key), out value) ? value : defaultValue;
        }

        public static bool GetValueAsBoolean(PreferencesTypes key)
        {
            return GetValueAsBoolean(key, false);
        }

        public static bool GetValueAsBoolean(PreferencesTypes key, bool defaultValue)
        {
            bool value;
            return bool.TryParse(GetValueAsString(key), out value) ? value : defaultValue;
        }

        /// <summary>
        /// The value deserialized from XML into the given type; null when it is empty or no such XML.
        /// </summary>
        public static object GetValueAsObject(PreferencesTypes key, Type type, bool reload)
        {
            string xml = GetValueAsString(key, reload);
            if (string.IsNullOrEmpty(xml))
            {
                return null;
            }
            try
            {
                using (StringReader reader = new StringReader(xml))
                {
                    return new XmlSerializer(type).Deserialize(reader);
                }
            }
            catch (InvalidOperationException)
            {
                return null;
            }
        }
    }
}
