/*
 * Edits the PuTTY session name and port of a ConnectionTelnetParams object. The session box comes
 * from SSH.Connection.CreatePuTTYSessionList, which offers the default session plus the
 * URL-decoded names saved under PuTTY's registry key. The Params setter fills both boxes and keeps
 * the caller's object, and the getter writes them back into it.
 */
using System.Windows.Forms;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.Telnet
{
    /// <summary>
    /// Edits the Telnet settings: the PuTTY session to start from and the port.
    /// </summary>
    public class Connection : UserControl
    {
        private TableLayoutPanel tableLayoutPanel1;
        private ComboBox cbSession;
        private TextBox txtPort;
        private ConnectionTelnetParams m_Params = new ConnectionTelnetParams();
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
            this.cbSession = SSH.Connection.CreatePuTTYSessionList();
            this.txtPort = new TextBox();
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionTelnetProperties_GroupBoxPuTTYSession_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "TelnetPuTTYSession", null, this.cbSession);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionTelnetProperties_GroupBoxConnection_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "TelnetPort", Resources.ConnectionTelnetProperties_LabelTelnetPort_Text, this.txtPort);
            this.Name = "Connection";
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

        public ConnectionTelnetParams Params
        {
            get
            {
                // Uses Text rather than SelectedItem, so a name typed by hand that is not in the
                // list is stored as is.
                m_Params.PuTTYSession = cbSession.Text;
                m_Params.Port = txtPort.Text;
                return m_Params;
            }
            set
            {
                m_Params = value;
                // Setting Text keeps a session name even when it is missing from the list, such as
                // one no longer saved in PuTTY.
                cbSession.Text = value.PuTTYSession;
                txtPort.Text = value.Port;
            }
        }
    }
}
