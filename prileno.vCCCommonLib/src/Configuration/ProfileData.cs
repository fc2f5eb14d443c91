/*
 * Reads and writes the current user's profile values through one cached XmlValueFile with root
 * "Profile", storing each ProfileKeys value under the name KeyNames.Of gives it. The typed getters
 * parse the stored text and return the default when the element is missing or does not parse. Each
 * write or delete saves the whole file at once.
 */
using System;
using System.IO;

namespace prileno.vCCCommonLib.Configuration
{
    /// <summary>
    /// Values of the current user's profile (window position, last logon, view options), kept in
    /// an XML file in the user's configuration folder unless ProfileFilePath names another.
    /// </summary>
    public static class ProfileData
    {
        private static string m_ProfileFilePath;
        private static XmlValueFile m_File;

        public static string ProfileFilePath
        {
            get
            {
                if (string.IsNullOrEmpty(m_ProfileFilePath))
                {
                    return Path.Combine(GetXmlConfiguration.ConfigurationFolderUser, "vCCProfile.xml");
                }
                return m_ProfileFilePath;
            }
            set
            {
                m_ProfileFilePath = value;
                // Dropping the cached file makes the next access load from the new path instead of
                // serving values read from the old one.
                m_File = null;
            }
        }

        private static XmlValueFile File
        {
            get
            {
                // Reloads whenever the effective path differs from the cached file's name, so
                // reads never come from a file at another path.
                if (m_File == null || m_File.FileName != ProfileFilePath)
                {
                    m_File = new XmlValueFile(ProfileFilePath, "Profile");
                }
                return m_File;
            }
        }

        public static string GetValueAsString(ProfileKeys key)
        {
            return GetValueAsString(key, string.Empty);
        }

        public static string GetValueAsString(ProfileKeys key, string defaultValue)
        {
            return File.GetValue(KeyNames.Of(key)) ?? defaultValue;
        }

        public static int GetValueAsInt32(ProfileKeys key)
        {
            return GetValueAsInt32(key, 0);
        }

        public static int GetValueAsInt32(ProfileKeys key, int defaultValue)
        {
            int value;
            // A missing element yields null, which TryParse rejects, so an absent key returns
            // defaultValue; stored text such as "abc" does the same.
            return int.TryParse(File.GetValue(KeyNames.Of(key)), out value) ? value : defaultValue;
        }

        public static bool GetValueAsBoolean(ProfileKeys key)
        {
            return GetValueAsBoolean(key, false);
        }

        public static bool GetValueAsBoolean(ProfileKeys key, bool defaultValue)
        {
            bool value;
            return bool.TryParse(File.GetValue(KeyNames.Of(key)), out value) ? value : defaultValue;
        }

        public static void SetValue(ProfileKeys key, object value)
        {
            // Invariant formatting stores values in a form the parsers above read back, e.g. true
            // is written as "True", which bool.TryParse accepts.
            File.SetValue(KeyNames.Of(key), Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture));
            File.Save();
        }

        public static void DeleteKey(ProfileKeys key)
        {
            File.DeleteValue(KeyNames.Of(key));
            File.Save();
        }
    }
}
