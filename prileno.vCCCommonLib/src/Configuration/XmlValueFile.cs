using System;
using System.IO;
using System.Xml;

namespace prileno.vCCCommonLib.Configuration
{
    /// <summary>
    /// A flat XML file of named values (&lt;root&gt;&lt;Key&gt;value&lt;/Key&gt;...&lt;/root&gt;), used for the
    /// profile, the portable file and the settings file of file mode.
    /// </summary>
    internal class XmlValueFile
    {
        public XmlValueFile(string fileName, string rootName)
        {
            FileName = fileName;
            Document = new XmlDocument();
            if (File.Exists(fileName))
            {
                Document.Load(fileName);
            }
            else
            {
                Document.AppendChild(Document.CreateElement(rootName));
            }
        }

        /// <summary>
        /// A file already loaded (the settings file while it is being changed).
        /// </summary>
        public XmlValueFile(string fileName, XmlDocument document)
        {
            FileName = fileName;
            Document = document;
        }

        public string FileName { get; private set; }
        public XmlDocument Document { get; private set; }

        public string GetValue(string key)
        {
            XmlElement element = Document.DocumentElement[key];
            return element == null ? null : element.InnerText;
        }

        public void SetValue(string key, string value)
        {
            XmlElement element = Document.DocumentElement[key];
            if (element == null)
            {
                element = (XmlElement)Document.DocumentElement.AppendChild(Document.CreateElement(key));
            }
            element.InnerText = value ?? string.Empty;
        }

        public void DeleteValue(string key)
        {
            XmlElement element = Document.DocumentElement[key];
            if (element != null)
            {
                Document.DocumentElement.RemoveChild(element);
            }
        }

        public void Save()
        {
            string folder = Path.GetDirectoryName(Path.GetFullPath(FileName));
            Directory.CreateDirectory(folder);
            Document.Save(FileName);
        }
    }

    /// <summary>
    /// Name a key is stored under: the first name its enum declares for the value, since later
    /// names of the same value are other parts' spellings of it.
    /// </summary>
    internal static class KeyNames
    {
        public static string Of(Enum key)
        {
            foreach (System.Reflection.FieldInfo field in key.GetType().GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
            {
                if (field.GetValue(null).Equals(key))
                {
                    return field.Name;
                }
            }
            return key.ToString();
        }
    }
}
