/*
 * Shows a folder's name and description in two text boxes laid out through PropertyPageLayout, and
 * copies them back into a FolderParams instance. Loading goes through the FolderParams setter.
 * Each read of the getter writes the current text into the held instance, and the constructor's
 * delegate makes such a read. Edits to the name are forwarded at once through DisplayNameChanged.
 */
using System;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.AppFolderProperties
{
    /// <summary>
    /// Edits the name and description of a folder of external applications.
    /// </summary>
    public class General : UserControl
    {
        public delegate void DisplayNameEventHandler(string newName);
        public event DisplayNameEventHandler DisplayNameChanged;

        private TableLayoutPanel tableLayoutPanel1;
        private TextBox m_tbName;
        private TextBox m_tbDescription;
        private FolderParams m_FolderParams = new FolderParams();

        public General()
        {
            InitializeComponent();
            // The read's result is discarded. It is made only so that the getter copies both text
            // boxes into m_FolderParams.
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = FolderParams; });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = PropertyPageLayout.Create(this);
            this.m_tbName = new TextBox();
            this.m_tbDescription = new TextBox { Multiline = true, Height = 120, ScrollBars = ScrollBars.Vertical };
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.FolderProperties_TabPageFolder_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "Name", Resources.FolderProperties_LabelName_Text, this.m_tbName);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "Description", Resources.FolderProperties_LabelDescription_Text, this.m_tbDescription);
            this.m_tbName.TextChanged += new EventHandler(m_tbName_TextChanged);
            this.Name = "General";
        }

        private void m_tbName_TextChanged(object sender, EventArgs e)
        {
            if (DisplayNameChanged != null)
                DisplayNameChanged(m_tbName.Text);
        }

        /// <summary>
        /// The name of a root folder is not changed.
        /// </summary>
        public bool RootFolder
        {
            // Only the box is disabled; the getter still copies its text into Name.
            set { m_tbName.Enabled = !value; }
        }

        public bool ReadOnly
        {
            set { UIHelper.SetControlsOfPageReadOnly(this, value); }
        }

        /// <summary>
        /// Empties the fields before a folder is loaded.
        /// </summary>
        public void InitializeData()
        {
            // Clearing a name that is not already empty raises DisplayNameChanged with an empty
            // string.
            m_tbName.Text = string.Empty;
            m_tbDescription.Text = string.Empty;
        }

        /// <summary>
        /// The getter writes the fields into the params it returns; the setter keeps the caller's
        /// object.
        /// </summary>
        public FolderParams FolderParams
        {
            get
            {
                m_FolderParams.Name = m_tbName.Text;
                m_FolderParams.Description = m_tbDescription.Text;
                return m_FolderParams;
            }
            set
            {
                m_FolderParams = value;
                // Assigning the name raises TextChanged when the text differs, so loading a folder
                // also fires DisplayNameChanged with its name.
                m_tbName.Text = value.Name;
                m_tbDescription.Text = value.Description;
            }
        }
    }
}
