/*
 * Edits RDP options held in two params objects. The port, console and five option check boxes
 * belong to ConnectionRDPParams, while the authentication level belongs to
 * ConnectionRDPAdvancedParams. Each object has its own property: the setter fills that object's
 * controls and keeps the caller's instance, and the getter copies those controls back into the
 * instance. The two properties touch separate controls, so they can be set in either order.
 */
using System.Windows.Forms;
using prileno.vCCCommonLib.Helper;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.RDP
{
    /// <summary>
    /// Edits the connection settings of RDP: port, console session, connection options and the
    /// authentication of the server.
    /// </summary>
    public class Connection : UserControl
    {
        private TableLayoutPanel tableLayoutPanel1;
        private TextBox txtPort;
        private CheckBox chkConsole;
        private CheckBox chkCompression;
        private CheckBox chkMultimon;
        private CheckBox chkDisableCredSsp;
        private CheckBox chkConnectionBar;
        private CheckBox chkReconnect;
        private ComboBox cbAuthentication;
        private ConnectionRDPParams m_RdpParams = new ConnectionRDPParams();
        /// <summary>
        /// Kept apart from m_RdpParams, so a caller must read or assign both properties to cover
        /// every control on this page.
        /// </summary>
        private ConnectionRDPAdvancedParams m_RdpAdvancedParams = new ConnectionRDPAdvancedParams();
        private bool m_MultiEdit;
        private bool m_CsvMode;

        public Connection(TreeNodeHelper treeNodeHelper)
        {
            InitializeComponent();
            // Both getters are read because each writes only its own controls; reading just one
            // would leave the other object stale.
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = RdpParams; var a = RdpAdvancedParams; });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = PropertyPageLayout.Create(this);
            this.txtPort = new TextBox();
            this.chkConsole = new CheckBox { Text = Resources.ConnectionRDPProperties_CheckBoxConsole_Text };
            this.chkCompression = new CheckBox { Text = Resources.ConnectionRDPProperties_CheckBoxCompression_Text };
            this.chkMultimon = new CheckBox { Text = Resources.ConnectionRDPProperties_CheckBoxMultiMonitor_Text };
            this.chkDisableCredSsp = new CheckBox { Text = Resources.ConnectionRDPProperties_CheckBoxDisableCredSspSupport_Text };
            this.chkConnectionBar = new CheckBox { Text = Resources.ConnectionRDPProperties_ConnectionBar_Text };
            this.chkReconnect = new CheckBox { Text = Resources.ConnectionRDPProperties_CheckBoxReconnectIfDropped_Text };
            // The order is that of AuthenticationLevel.
            this.cbAuthentication = PropertyPageLayout.CreateList(Resources.ConnectionRDPAdvancedProperties_Authentication_NoAuth_Text,
                                                                  Resources.ConnectionRDPAdvancedProperties_Authentication_RequireAuth_Text,
                                                                  Resources.ConnectionRDPAdvancedProperties_Authentication_AttemptAuth_Text);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionRDPProperties_GroupBoxConnection_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "RDPPort", Resources.ConnectionRDPProperties_LabelRDPPort_Text, this.txtPort);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "RDPConnectToConsole", null, this.chkConsole);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionRDPProperties_GroupBoxOptions_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "RDPCompression", null, this.chkCompression);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "RDPMultimon", null, this.chkMultimon);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "DisableCredSspSupport", null, this.chkDisableCredSsp);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "RDPDisplayConnBar", null, this.chkConnectionBar);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "RDPReconnect", null, this.chkReconnect);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionRDPAdvancedProperties_GroupBoxSecurity_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "RDPAuthentication", Resources.ConnectionRDPAdvancedProperties_LabelAuthentication_Text, this.cbAuthentication);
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

        public ConnectionRDPParams RdpParams
        {
            get
            {
                // The port is stored as the raw box text with no number check, so an empty box or
                // letters pass through as typed.
                m_RdpParams.Port = txtPort.Text;
                m_RdpParams.Console = chkConsole.Checked;
                m_RdpParams.Compression = chkCompression.Checked;
                m_RdpParams.UseMultimon = chkMultimon.Checked;
                m_RdpParams.DisableCredSspSupport = chkDisableCredSsp.Checked;
                m_RdpParams.DisplayConnectionBar = chkConnectionBar.Checked;
                m_RdpParams.ReconnectIfDropped = chkReconnect.Checked;
                return m_RdpParams;
            }
            set
            {
                m_RdpParams = value;
                txtPort.Text = value.Port;
                chkConsole.Checked = value.Console;
                chkCompression.Checked = value.Compression;
                chkMultimon.Checked = value.UseMultimon;
                chkDisableCredSsp.Checked = value.DisableCredSspSupport;
                chkConnectionBar.Checked = value.DisplayConnectionBar;
                chkReconnect.Checked = value.ReconnectIfDropped;
            }
        }

        public ConnectionRDPAdvancedParams RdpAdvancedParams
        {
            get
            {
                // The selected position is cast straight to AuthenticationLevel, so entry 1
                // becomes (AuthenticationLevel)1.
                m_RdpAdvancedParams.AuthenticationLevel = (AuthenticationLevel)cbAuthentication.SelectedIndex;
                return m_RdpAdvancedParams;
            }
            set
            {
                m_RdpAdvancedParams = value;
                // Only 0 to 2 (or -1) fit the three-entry list; other values make the ComboBox
                // throw ArgumentOutOfRangeException.
                cbAuthentication.SelectedIndex = (int)value.AuthenticationLevel;
            }
        }
    }
}
