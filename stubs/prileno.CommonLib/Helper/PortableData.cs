// Stand-in for the maker's shared library prileno.CommonLib (settings of a portable installation); written from the callers in this program.
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace prileno.CommonLib.Helper
{
    /// <summary>
    /// Values of a portable installation, read from portable.xml beside the executable
    /// (&lt;Portable&gt;&lt;Name&gt;value&lt;/Name&gt;...&lt;/Portable&gt;).
    /// </summary>
    public class PortableData
    {
        private readonly XmlDocument m_Document = new XmlDocument();

        /// <param name="load">read the file now, if it exists</param>
        public PortableData(bool load)
        {
            PortableFileName = Path.Combine(Application.StartupPath, "portable.xml");
            if (load && File.Exists(PortableFileName))
            {
                m_Document.Load(PortableFileName);
            }
        }

        public string PortableFileName { get; private set; }

        /// <summary>
        /// The value stored under the name, or an empty string.
        /// </summary>
        public string GetValueAsString(string name)
        {
            XmlElement value = m_Document.DocumentElement == null ? null : m_Document.DocumentElement[name];
            return value == null ? string.Empty : value.InnerText;
        }
    }
}
