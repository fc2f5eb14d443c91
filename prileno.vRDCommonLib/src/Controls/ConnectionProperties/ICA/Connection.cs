/*
 * Edits the ICA port and encryption level of a ConnectionICAParams object. The Params setter fills
 * the port box and picks the encryption entry by the enum's integer value. The Params getter
 * writes both back into the same held object, turning the selected position back into the enum.
 */
using System.Windows.Forms;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.ICA
{
    /// <summary>
    /// Edits the connection settings of ICA: port and encryption.
    /// </summary>
    public class Connection : UserControl
    {
        private TableLayoutPanel tableLayoutPanel1;
        private TextBox txtPort;
        private ComboBox cbEncryption;
        private ConnectionICAParams m_Params = new ConnectionICAParams();
        private bool m_MultiEdit;
        private bool m_CsvMode;

        public Connection()
        {
            InitializeComponent();
            // Reading Params copies the controls into m_Params; the value itself is thrown away.
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = Params; });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = PropertyPageLayout.Create(this);
            this.txtPort = new TextBox();
            // The order is that of ICAEncryption.
            this.cbEncryption = PropertyPageLayout.CreateList(Resources.ConnectionICAProperties_Encryption_Basic_Text,
                                                              Resources.ConnectionICAProperties_Encryption_128BitLogon_Text,
                                                              Resources.ConnectionICAProperties_Encryption_40Bit_Text,
                                                              Resources.ConnectionICAProperties_Encryption_56Bit_Text,
                                                              Resources.ConnectionICAProperties_Encryption_128Bit_Text);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionICAProperties_GroupBoxConnection_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ICAPort", Resources.ConnectionICAProperties_LabelICAPort_Text, this.txtPort);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ICAEncryption", Resources.ConnectionICAProperties_LabelEncryption_Text, this.cbEncryption);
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

        public ConnectionICAParams Params
        {
            get
            {
                m_Params.Port = txtPort.Text;
                // The list position is cast straight to the enum, so entry 3 becomes
                // (ICAEncryption)3.
                m_Params.Encryption = (ICAEncryption)cbEncryption.SelectedIndex;
                return m_Params;
            }
            set
            {
                m_Params = value;
                txtPort.Text = value.Port;
                // The list holds five entries, so a ComboBox throws ArgumentOutOfRangeException
                // for any value outside -1 to 4.
                cbEncryption.SelectedIndex = (int)value.Encryption;
            }
        }
    }
}
