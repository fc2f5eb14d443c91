/*
 * Edits one external application's start command and its integrate and exit wait times. The getter
 * copies every field into the stored params object and returns it, and the setter stores the given
 * object and fills the fields from it. Reading the property is also wired to lost focus, so the
 * stored object follows the fields. Display-name edits are passed on through DisplayNameChanged.
 */
using System;
using System.Windows.Forms;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ExtAppProperties
{
    /// <summary>
    /// Edits an external application: what it starts and how the program waits for it.
    /// </summary>
    public class General : UserControl
    {
        public delegate void DisplayNameEventHandler(string newName);
        public event DisplayNameEventHandler DisplayNameChanged;

        private TableLayoutPanel tableLayoutPanel1;
        private TextBox m_tbDisplayName;
        private TextBox m_tbFileName;
        private TextBox m_tbArguments;
        private TextBox m_tbWorkDir;
        private CheckBox m_cbShellExecute;
        private CheckBox m_cbTryToIntegrate;
        private NumericUpDown m_numWaitMinimum;
        private NumericUpDown m_numWaitMaximum;
        private CheckBox m_cbWaitForExit;
        private NumericUpDown m_numWaitExit;
        private ExternalAppParams m_Params = new ExternalAppParams();

        public General()
        {
            InitializeComponent();
            // The delegate reads ExternalAppParams only so that the getter copies the fields into
            // m_Params.
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = ExternalAppParams; });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = PropertyPageLayout.Create(this);
            this.m_tbDisplayName = new TextBox();
            this.m_tbFileName = new TextBox();
            this.m_tbArguments = new TextBox();
            this.m_tbWorkDir = new TextBox();
            this.m_cbShellExecute = new CheckBox { Text = Resources.DialogExternalApps_ShellExecute };
            this.m_cbTryToIntegrate = new CheckBox { Text = Resources.DialogExternalApps_TryToIntegrate };
            this.m_numWaitMinimum = new NumericUpDown { Maximum = int.MaxValue };
            this.m_numWaitMaximum = new NumericUpDown { Maximum = int.MaxValue };
            this.m_cbWaitForExit = new CheckBox { Text = Resources.DialogExternalApps_WaitForExit };
            this.m_numWaitExit = new NumericUpDown { Maximum = int.MaxValue };
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ExtAppProperties_TabPageExtApp_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "DisplayName", Resources.DialogExternalApps_Displayname, this.m_tbDisplayName);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "FileName", Resources.DialogExternalApps_Filename, this.m_tbFileName);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "Arguments", Resources.DialogExternalApps_Arguments, this.m_tbArguments);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "WorkDir", Resources.DialogExternalApps_WorkDir, this.m_tbWorkDir);
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.DialogExternalApps_Options);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "UseShellExecute", null, this.m_cbShellExecute);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "TryToIntegrate", null, this.m_cbTryToIntegrate);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "MinimumWaitIntegrate", Resources.DialogExternalApps_WaitMinimum, this.m_numWaitMinimum);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "MaximumWaitIntegrate", Resources.DialogExternalApps_WaitMaximum, this.m_numWaitMaximum);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "WaitForExit", null, this.m_cbWaitForExit);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "MaximumWaitExit", Resources.DialogExternalApps_WaitMaximum, this.m_numWaitExit);
            this.m_tbDisplayName.TextChanged += new EventHandler(m_tbDisplayName_TextChanged);
            this.m_cbTryToIntegrate.CheckedChanged += delegate { SetWaitEnabled(); };
            this.m_cbWaitForExit.CheckedChanged += delegate { SetWaitEnabled(); };
            this.Name = "General";
        }

        private void m_tbDisplayName_TextChanged(object sender, EventArgs e)
        {
            if (DisplayNameChanged != null)
                DisplayNameChanged(m_tbDisplayName.Text);
        }

        /// <summary>
        /// The waiting times count only while their option is on.
        /// </summary>
        private void SetWaitEnabled()
        {
            // For example, with TryToIntegrate on and WaitForExit off, both integrate times are
            // enabled and the exit time is disabled.
            m_numWaitMinimum.Enabled = m_numWaitMaximum.Enabled = m_cbTryToIntegrate.Checked;
            m_numWaitExit.Enabled = m_cbWaitForExit.Checked;
        }

        public bool ReadOnly
        {
            set { UIHelper.SetControlsOfPageReadOnly(this, value); }
        }

        /// <summary>
        /// Empties the fields before an application is loaded.
        /// </summary>
        public void InitializeData()
        {
            // With a fresh object, later reads no longer write into the params that were loaded
            // before.
            ExternalAppParams = new ExternalAppParams();
        }

        /// <summary>
        /// The getter writes the fields into the params it returns; the setter keeps the caller's
        /// object.
        /// </summary>
        public ExternalAppParams ExternalAppParams
        {
            get
            {
                m_Params.DisplayName = m_tbDisplayName.Text;
                m_Params.FileName = m_tbFileName.Text;
                m_Params.Arguments = m_tbArguments.Text;
                m_Params.WorkDir = m_tbWorkDir.Text;
                m_Params.UseShellExecute = m_cbShellExecute.Checked;
                m_Params.TryToIntegrate = m_cbTryToIntegrate.Checked;
                // Every spinner has a Maximum of int.MaxValue and the default Minimum of 0, so
                // these casts stay within int.
                m_Params.MinimumWaitIntegrate = (int)m_numWaitMinimum.Value;
                m_Params.MaximumWaitIntegrate = (int)m_numWaitMaximum.Value;
                m_Params.WaitForExit = m_cbWaitForExit.Checked;
                m_Params.MaximumWaitExit = (int)m_numWaitExit.Value;
                return m_Params;
            }
            set
            {
                // Setting Value outside 0 to int.MaxValue throws ArgumentOutOfRangeException, so
                // negative wait times in the params fail below. Setting the display name raises
                // DisplayNameChanged.
                m_Params = value;
                m_tbDisplayName.Text = value.DisplayName;
                m_tbFileName.Text = value.FileName;
                m_tbArguments.Text = value.Arguments;
                m_tbWorkDir.Text = value.WorkDir;
                m_cbShellExecute.Checked = value.UseShellExecute;
                m_cbTryToIntegrate.Checked = value.TryToIntegrate;
                m_numWaitMinimum.Value = value.MinimumWaitIntegrate;
                m_numWaitMaximum.Value = value.MaximumWaitIntegrate;
                m_cbWaitForExit.Checked = value.WaitForExit;
                m_numWaitExit.Value = value.MaximumWaitExit;
                // Checked raises CheckedChanged only when its value changes, so this call sets the
                // enabled states even when both options keep their values.
                SetWaitEnabled();
            }
        }
    }
}
