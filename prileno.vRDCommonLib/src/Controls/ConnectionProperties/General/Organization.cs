/*
 * Keeps one multiline description box under a Miscellaneous heading in step with a
 * ConnectionGeneralParams object, copying between the box and that object in both directions.
 */
using System.Windows.Forms;
using prileno.vCCCommonLib.Helper;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.General
{
    /// <summary>
    /// Edits the description of a connection.
    /// </summary>
    public class Organization : UserControl
    {
        private TableLayoutPanel tableLayoutPanel1;
        private TextBox txtDescription;
        /// <summary>
        /// Starts as a fresh object so the getter works before any caller assigns Params.
        /// </summary>
        private ConnectionGeneralParams m_Params = new ConnectionGeneralParams();
        private bool m_MultiEdit;

        public Organization(TreeNodeHelper treeNodeHelper)
        {
            InitializeComponent();
            // The delegate only reads Params, which copies the box text into m_Params as a side
            // effect; the returned value is discarded.
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = Params; });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = PropertyPageLayout.Create(this);
            this.txtDescription = new TextBox { Multiline = true, Height = 120, ScrollBars = ScrollBars.Vertical };
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.PropertiesLabel_Miscellaneous);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "Description", Resources.ConnectionGeneralProperties_LabelDescription_Text, this.txtDescription);
            this.Name = "Organization";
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
        /// The getter writes the control into the params it returns; the setter keeps the
        /// caller's object.
        /// </summary>
        public ConnectionGeneralParams Params
        {
            get
            {
                m_Params.Description = txtDescription.Text;
                return m_Params;
            }
            set
            {
                m_Params = value;
                txtDescription.Text = value.Description;
            }
        }
    }
}
