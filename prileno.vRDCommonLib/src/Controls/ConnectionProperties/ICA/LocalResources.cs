/*
 * Edits the device redirection flags and audio quality of a ConnectionICAParams object. Four check
 * boxes map one-to-one onto LocalDrives, Printer, LPTPort and COMPort, and the audio list position
 * maps onto ICARemoteAudio. The Params setter fills the controls and keeps the caller's object,
 * and the getter writes the controls back into it.
 */
using System.Windows.Forms;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.ICA
{
    /// <summary>
    /// Edits which local devices an ICA session uses, and its sound.
    /// </summary>
    public class LocalResources : UserControl
    {
        private TableLayoutPanel tableLayoutPanel1;
        private CheckBox chkLocalDrives;
        private CheckBox chkPrinter;
        private CheckBox chkLPTPort;
        private CheckBox chkCOMPort;
        private ComboBox cbRemoteAudio;
        /// <summary>
        /// Replaced by the setter, so after Params is assigned, the getter and the focus-lost
        /// delegate write into the caller's object.
        /// </summary>
        private ConnectionICAParams m_Params = new ConnectionICAParams();
        private bool m_MultiEdit;

        public LocalResources()
        {
            InitializeComponent();
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = Params; });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = PropertyPageLayout.Create(this);
            this.chkLocalDrives = new CheckBox { Text = Resources.ConnectionICAProperties_CheckBoxLocalDrives_Text };
            this.chkPrinter = new CheckBox { Text = Resources.ConnectionICAProperties_CheckBoxPrinter_Text };
            this.chkLPTPort = new CheckBox { Text = Resources.ConnectionICAProperties_CheckBoxLPTPort_Text };
            this.chkCOMPort = new CheckBox { Text = Resources.ConnectionICAProperties_CheckBoxCOMPort_Text };
            // The order is that of ICARemoteAudio.
            this.cbRemoteAudio = PropertyPageLayout.CreateList(Resources.ConnectionICAProperties_RemoteAudio_High_Text,
                                                               Resources.ConnectionICAProperties_RemoteAudio_Medium_Text,
                                                               Resources.ConnectionICAProperties_RemoteAudio_Low_Text,
                                                               Resources.ConnectionICAProperties_RemoteAudio_None_Text);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionProperties_TabPageResources_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ICALocalDrives", null, this.chkLocalDrives);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ICAPrinter", null, this.chkPrinter);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ICALPTPort", null, this.chkLPTPort);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ICACOMPort", null, this.chkCOMPort);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionICAProperties_GroupBoxAudio_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ICARemoteAudio", null, this.cbRemoteAudio);
            this.Name = "LocalResources";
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

        public ConnectionICAParams Params
        {
            get
            {
                m_Params.LocalDrives = chkLocalDrives.Checked;
                m_Params.Printer = chkPrinter.Checked;
                m_Params.LPTPort = chkLPTPort.Checked;
                m_Params.COMPort = chkCOMPort.Checked;
                m_Params.RemoteAudio = (ICARemoteAudio)cbRemoteAudio.SelectedIndex;
                return m_Params;
            }
            set
            {
                m_Params = value;
                chkLocalDrives.Checked = value.LocalDrives;
                chkPrinter.Checked = value.Printer;
                chkLPTPort.Checked = value.LPTPort;
                chkCOMPort.Checked = value.COMPort;
                // The list has four entries, so only values 0 to 3 (or -1) are accepted; any other
                // integer makes the ComboBox throw.
                cbRemoteAudio.SelectedIndex = (int)value.RemoteAudio;
            }
        }
    }
}
