using System.Web;
using System.Windows.Forms;
using Microsoft.Win32;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.SSH
{
    /// <summary>
    /// Edits the SSH settings: the PuTTY session to start from, the port and compression.
    /// </summary>
    public class Connection : UserControl
    {
        private TableLayoutPanel tableLayoutPanel1;
        private ComboBox cbSession;
        private TextBox txtPort;
        private CheckBox chkCompression;
        private ConnectionSSHParams m_Params = new ConnectionSSHParams();
        private bool m_MultiEdit;
        private bool m_CsvMode;

        public Connection()
        {
            InitializeComponent();
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = Params; });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = PropertyPageLayout.Create(this);
            this.cbSession = CreatePuTTYSessionList();
            this.txtPort = new TextBox();
            this.chkCompression = new CheckBox { Text = Resources.ConnectionSSHProperties_CheckBoxCompression_Text };
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionSSHProperties_GroupBoxPuTTYSession_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "SSHPuTTYSession", null, this.cbSession);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionSSHProperties_GroupBoxConnection_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "SSHPort", Resources.ConnectionSSHProperties_LabelSSHPort_Text, this.txtPort);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "SSHCompression", null, this.chkCompression);
            this.Name = "Connection";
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
                PropertyPageLayout.SetMultiEdit(this.tableLayoutPanel1, value);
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
                txtPort.Enabled = !value;
            }
        }

        public ConnectionSSHParams Params
        {
            get
            {
                m_Params.PuTTYSession = cbSession.Text;
                m_Params.Port = txtPort.Text;
                m_Params.Compression = chkCompression.Checked;
                return m_Params;
            }
            set
            {
                m_Params = value;
                cbSession.Text = value.PuTTYSession;
                txtPort.Text = value.Port;
                chkCompression.Checked = value.Compression;
            }
        }
    }
}
