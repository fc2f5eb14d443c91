// Stand-in for the maker's shared library prileno.CommonLib (XmlNode reading extensions); written from the callers in this program.
using System;
using System.Xml;

namespace prileno.CommonLib.Helper
{
    /// <summary>
    /// Reads the text of a node's child element. A missing or empty child gives an empty
    /// string, 0 or false.
    /// </summary>
    public static class XmlNodeExtensions
    {
        public static string GetStringFromXmlChild(this XmlNode node, string childName)
        {
            XmlNode child = node[childName];
            return child == null ? string.Empty : child.InnerText;
        }

        public static int GetInt32FromXmlChild(this XmlNode node, string childName)
        {
            string text = node.GetStringFromXmlChild(childName).Trim();
            return text.Length == 0 ? 0 : Convert.ToInt32(text);
        }

        public static bool GetBoolFromXmlChild(this XmlNode node, string childName)
        {
            string text = node.GetStringFromXmlChild(childName).Trim();
            return text == "1" || string.Equals(text, bool.TrueString, StringComparison.OrdinalIgnoreCase);
        }
    }
}
