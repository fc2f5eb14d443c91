using System;
using System.Collections;
using System.IO;
using System.Xml;

namespace prileno.vCCCommonLib.Configuration
{
    /// <summary>
    /// The start configuration: which environment (instance) the program works with, read from
    /// the configuration file in the user's folder, and the flags the program start sets.
    /// An instance names its database connection (vCCDbConnection), "Offline" for file mode, where
    /// the preferences come from the settings file (SettingsFile).
    /// <code>
    /// &lt;vCCConfiguration&gt;
    ///   &lt;Instance Name="Local"&gt;&lt;vCCConnection&gt;Local&lt;/vCCConnection&gt;&lt;vCCDbConnection&gt;Offline&lt;/vCCDbConnection&gt;&lt;SettingsFile&gt;vCCSettings.xml&lt;/SettingsFile&gt;&lt;/Instance&gt;
    /// &lt;/vCCConfiguration&gt;
    /// </code>
    /// </summary>
    public static class GetXmlConfiguration
    {
        private const string FILEMODE_CONNECTION = "Offline";
        private const string DEFAULT_SETTINGSFILE = "vCCSettings.xml";

        #region flags set by the program start

        public static bool FileMode { get; set; }
        public static bool OfflineMode { get; set; }
        public static bool RemoteDesktop { get; set; }
        public static bool BetaBuild { get; set; }
        public static bool ShowTreeNodeInfo { get; set; }
        public static bool NoVideoRecording { get; set; }
        public static bool UpgradeSilent { get; set; }
        public static bool OnlyOneInstance { get; set; }

        #endregion

        #region files and folders

        public static string ApplicationName
        {
            get { return GetResources.Res("ApplicationName"); }
        }

        public static string ConfigurationFolderUser
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "prileno", "vRD2012"); }
        }

        public static string ConfigurationFolderAll
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "prileno", "vRD2012"); }
        }

        /// <summary>
        /// Configuration file given on the command line; empty for the one in the user's folder.
        /// </summary>
        public static string CustomizedConfigurationFile { get; set; } = string.Empty;

        public static string ConfigurationFile
        {
            get
            {
                return string.IsNullOrEmpty(CustomizedConfigurationFile)
                    ? Path.Combine(ConfigurationFolderUser, "vCCConfiguration.xml") : CustomizedConfigurationFile;
            }
        }

        /// <summary>
        /// Settings file given on the command line; empty for the one the instance names.
        /// </summary>
        public static string CustomizedSettingsFilePath { get; set; } = string.Empty;

        public static string SettingsFilePath
        {
            get
            {
                if (!string.IsNullOrEmpty(CustomizedSettingsFilePath))
                {
                    return CustomizedSettingsFilePath;
                }
                string name = GetValueAsString("SettingsFile");
                return Path.Combine(ConfigurationFolderUser, string.IsNullOrEmpty(name) ? DEFAULT_SETTINGSFILE : name);
            }
        }

        /// <summary>
        /// The settings file while it is being changed; null otherwise.
        /// </summary>
        public static XmlDocument SettingsFile { get; set; }

        #endregion

        #region values

        /// <summary>
        /// Values of the loaded instance, by name.
        /// </summary>
        public static Hashtable ConfigValues { get; set; } = new Hashtable();

        public static string GetValueAsString(string key)
        {
            object value = ConfigValues[key];
            return value == null ? string.Empty : value.ToString();
        }

        public static bool GetValueAsBoolean(string key)
        {
            bool value;
            return bool.TryParse(GetValueAsString(key), out value) && value;
        }

        /// <summary>
        /// Loads the instance of the configuration file with the given name, or its first instance
        /// when the name is empty or unknown. Without a configuration file the program works in
        /// file mode with the settings file in the user's folder.
        /// </summary>
        public static void LoadConfiguration(string instanceName)
        {
            Hashtable values = new Hashtable();
            if (File.Exists(ConfigurationFile))
            {
                XmlDocument doc = new XmlDocument();
                doc.Load(ConfigurationFile);
                XmlElement instance = null;
                foreach (XmlElement element in doc.DocumentElement.SelectNodes("Instance"))
                {
                    if (instance == null || element.GetAttribute("Name") == instanceName)
                    {
                        instance = element;
                    }
                }
                if (instance != null)
                {
                    foreach (XmlNode value in instance.ChildNodes)
                    {
                        if (value is XmlElement)
                        {
                            values[value.Name] = value.InnerText;
                        }
                    }
                }
            }
            else
            {
                values["vCCConnection"] = FILEMODE_CONNECTION;
                values["vCCDbConnection"] = FILEMODE_CONNECTION;
                values["SettingsFile"] = DEFAULT_SETTINGSFILE;
            }
            ConfigValues = values;
        }

        /// <summary>
        /// Loads an instance given directly: type "Offline" takes the name of a settings file,
        /// any other type ("Database", "API") a database connection string.
        /// </summary>
        public static void LoadConfiguration(string value, string type)
        {
            Hashtable values = new Hashtable();
            values["vCCConnection"] = type == FILEMODE_CONNECTION ? value : type;
            if (type == FILEMODE_CONNECTION)
            {
                values["vCCDbConnection"] = FILEMODE_CONNECTION;
                values["SettingsFile"] = value;
            }
            else
            {
                values["vCCDbConnection"] = value;
            }
            ConfigValues = values;
        }

        #endregion
    }
}
