using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Resources;
using System.Windows.Forms;

namespace prileno.vCCCommonLib.Configuration
{
    /// <summary>
    /// The program's texts: Res for the user interface, ResError for messages, both from the
    /// resource managers the start loads. A key without a text is returned as it is.
    /// </summary>
    public static class GetResources
    {
        private static ResourceManager m_Strings;
        private static ResourceManager m_Errors;

        public static void LoadResourceManager(ResourceManager strings, ResourceManager errors)
        {
            m_Strings = strings;
            m_Errors = errors;
        }

        public static string Res(string key)
        {
            return Lookup(m_Strings, key);
        }

        public static string ResError(string key)
        {
            return Lookup(m_Errors, key);
        }

        /// <summary>
        /// User interface text used as a file dialog filter.
        /// </summary>
        public static string ResX(string key)
        {
            return Res(key);
        }

        private static string Lookup(ResourceManager manager, string key)
        {
            string text = null;
            if (manager != null)
            {
                try
                {
                    text = manager.GetString(key);
                }
                catch (MissingManifestResourceException)
                {
                }
            }
            return text ?? key;
        }

        /// <summary>
        /// The neutral culture and every culture with a satellite resource folder beside the program.
        /// </summary>
        public static List<CultureInfo> GetAllInstalledLanguages()
        {
            List<CultureInfo> languages = new List<CultureInfo>();
            languages.Add(new CultureInfo(1033));
            foreach (string folder in Directory.GetDirectories(Application.StartupPath))
            {
                try
                {
                    CultureInfo culture = new CultureInfo(Path.GetFileName(folder));
                    if (!languages.Contains(culture) && Directory.GetFiles(folder, "*.resources.dll").Length > 0)
                    {
                        languages.Add(culture);
                    }
                }
                catch (CultureNotFoundException)
                {
                }
            }
            return languages;
        }
    }
}
