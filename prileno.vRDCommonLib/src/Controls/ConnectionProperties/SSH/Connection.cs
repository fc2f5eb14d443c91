using System.Collections.Generic;
using System.Web;
using System.Windows.Forms;
using Microsoft.Win32;
using PlugInSSHTelnet.Controls;
using PlugInSSHTelnet.DataObjects;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.SSH
{
    /// <summary>
    /// Edits the SSH settings of a connection: the SSH page of the SSH/Telnet plug-in, on the SSH
    /// params of the connection. Its log file settings have no place in those params and stay
    /// hidden; its multi-edit check boxes carry the keys StoreManager reads.
    /// </summary>
    public class Connection : SSHConnectionPropertiesControl
    {
        private static readonly Dictionary<string, string> MultiEditKeys = new Dictionary<string, string>
        {
            { "MultiEdit:SshPort", "MultiEdit:SSHPort" },
            { "MultiEdit:SshSession", "MultiEdit:SSHPuTTYSession" },
            { "MultiEdit:SshCompression", "MultiEdit:SSHCompression" }
        };

        private ConnectionSSHParams m_Params = new ConnectionSSHParams();
        private bool m_MultiEdit;
        private bool m_CsvMode;

        public Connection()
        {
            foreach (Control c in Descendants(this))
            {
                string tag = c.Tag as string;
                if (tag != null && tag.StartsWith("MultiEdit:"))
                    c.Tag = MultiEditKeys.ContainsKey(tag) ? MultiEditKeys[tag] : null;
                if (c.Name == "labelXLogSettings" || c.Name == "labelLogFile" || c.Name == "textBoxLogFile" || c.Name == "checkBoxAppendLog" || c.Name == "buttonXBrowseLogfile")
                    c.Visible = false;
            }
            Params = m_Params;
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = Params; });
        }

        private static IEnumerable<Control> Descendants(Control parent)
        {
            foreach (Control c in parent.Controls)
            {
                yield return c;
                foreach (Control d in Descendants(c))
                    yield return d;
            }
        }

        /// <summary>
        /// A list of PuTTY's "Default Settings" and the sessions saved in PuTTY; another name can
        /// be typed.
        /// </summary>
        internal static ComboBox CreatePuTTYSessionList()
        {
            ComboBox sessions = new ComboBox();
            sessions.Items.Add(new ConnectionSSHParams().PuTTYSession);
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(@"Software\SimonTatham\PuTTY\Sessions"))
            {
                if (key != null)
                {
                    foreach (string name in key.GetSubKeyNames())
                    {
                        if (!sessions.Items.Contains(HttpUtility.UrlDecode(name)))
                            sessions.Items.Add(HttpUtility.UrlDecode(name));
                    }
                }
            }
            return sessions;
        }

        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                m_MultiEdit = value;
                MultiEditHelper.SetMultiEditCheckBoxes(this, value);
            }
        }

        /// <summary>
        /// In CSV mode the port comes from the imported file, so it is not edited here.
        /// </summary>
        public bool CsvMode
        {
            get { return m_CsvMode; }
            set
            {
                m_CsvMode = value;
                Controls.Find("textBoxPort", true)[0].Enabled = !value;
            }
        }

        /// <summary>
        /// The getter writes the page into the params it returns; the setter keeps the caller's
        /// object. The plug-in's "none" session is PuTTY's default settings.
        /// </summary>
        public ConnectionSSHParams Params
        {
            get
            {
                SSHConnectionProperties properties = (SSHConnectionProperties)Properties;
                m_Params.Port = properties.Port;
                m_Params.Compression = properties.Compression;
                m_Params.PuTTYSession = properties.PuTTYSession.Length > 0 ? properties.PuTTYSession : new ConnectionSSHParams().PuTTYSession;
                return m_Params;
            }
            set
            {
                m_Params = value;
                Properties = new SSHConnectionProperties { Port = value.Port, Compression = value.Compression, PuTTYSession = value.PuTTYSession };
            }
        }
    }
}
