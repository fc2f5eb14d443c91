/*
 * Shows one credentials set under a bold title with an icon, on a credentials tab and, for public
 * credentials outside file mode, a security tab. Assigning CredentialsParams fills both pages and
 * then decides whether the security tab is shown. Reading it takes the credentials page's params
 * and adds the group assignments only while that tab is shown.
 */
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib.Controls.CredentialsProperties;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// The properties of a credentials set under a title: the credentials page, and for public
    /// credentials in the database store the security page.
    /// </summary>
    public class CredentialsPropertiesControl : UserControl
    {
        public Label lblTitle;
        private PictureBox pbTitleIcon;
        private TabControl tabControl;
        private TabPage tabPageCredentials;
        private TabPage tabPageSecurity;
        public General m_pageGeneralCredentials;
        private ItemSecurity m_PageSecurity;
        /// <summary>
        /// Holds the params last assigned or read, so IsPrivate reflects the credentials page only
        /// after the getter has run.
        /// </summary>
        private CredentialsParams m_CredentialsParams = new CredentialsParams();

        public CredentialsPropertiesControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Docked controls are laid out from the last added to the first. The title panel, added
        /// after the tab control, therefore takes the top strip before the tab control fills the
        /// rest, and the icon takes the left edge before the label. The security tab is not added
        /// here.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblTitle = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleLeft, Font = new Font(Control.DefaultFont, FontStyle.Bold) };
            this.pbTitleIcon = new PictureBox { Dock = DockStyle.Left, Width = 24, SizeMode = PictureBoxSizeMode.CenterImage };
            Panel panelTitle = new Panel { Dock = DockStyle.Top, Height = 26 };
            panelTitle.Controls.Add(this.lblTitle);
            panelTitle.Controls.Add(this.pbTitleIcon);
            this.m_pageGeneralCredentials = new General { Dock = DockStyle.Fill };
            this.m_PageSecurity = new ItemSecurity { Dock = DockStyle.Fill };
            this.tabPageCredentials = new TabPage(Resources.CredentialsProperties_TabPageCredentials);
            this.tabPageCredentials.Controls.Add(this.m_pageGeneralCredentials);
            this.tabPageSecurity = new TabPage(Resources.ConnectionProperties_Security_Text);
            this.tabPageSecurity.Controls.Add(this.m_PageSecurity);
            this.tabControl = new TabControl { Dock = DockStyle.Fill };
            this.tabControl.TabPages.Add(this.tabPageCredentials);
            this.Controls.Add(this.tabControl);
            this.Controls.Add(panelTitle);
            this.Name = "CredentialsPropertiesControl";
            this.Size = new Size(640, 390);
        }

        public Image TitleImage
        {
            get { return pbTitleIcon.Image; }
            set { pbTitleIcon.Image = value; }
        }

        public bool IsPrivate
        {
            get { return m_CredentialsParams.Private; }
        }

        public bool Modify
        {
            set { m_pageGeneralCredentials.Modify = value; }
        }

        public bool ReadOnly
        {
            set
            {
                m_pageGeneralCredentials.ReadOnly = value;
                m_PageSecurity.ReadOnly = value;
            }
        }

        public CredentialsControlCanOK CredentialsCanOK
        {
            get { return m_pageGeneralCredentials.CredentialsCanOK; }
            set { m_pageGeneralCredentials.CredentialsCanOK = value; }
        }

        /// <summary>
        /// Public credentials of the database store have security settings; private ones and
        /// those of the file mode store do not.
        /// </summary>
        public void CustomizePublicPrivate()
        {
            // Private is read from the stored params, so the setter must store them before calling
            // this. The Contains check keeps the security tab from being added twice.
            bool showSecurity = !m_CredentialsParams.Private && !GetXmlConfiguration.FileMode;
            if (showSecurity && !tabControl.TabPages.Contains(tabPageSecurity))
                tabControl.TabPages.Add(tabPageSecurity);
            else if (!showSecurity)
                tabControl.TabPages.Remove(tabPageSecurity);
        }

        public CredentialsParams CredentialsParams
        {
            get
            {
                m_CredentialsParams = m_pageGeneralCredentials.CredentialsParams;
                // Without the tab, the params keep the SecurityParams the credentials page
                // returned.
                if (tabControl.TabPages.Contains(tabPageSecurity))
                    m_CredentialsParams.SecurityParams = m_PageSecurity.GroupAssignments;
                return m_CredentialsParams;
            }
            set
            {
                m_CredentialsParams = value;
                m_pageGeneralCredentials.CredentialsParams = value;
                // The security page is bound to this credential and its parent folder before its
                // assignments are loaded. The tab visibility is decided last, from the new params.
                m_PageSecurity.InitItem(value.Id, ObjectTypes.vRDCredential, value.ParentId, ObjectTypes.VRDCredFolder);
                m_PageSecurity.GroupAssignments = value.SecurityParams;
                CustomizePublicPrivate();
            }
        }
    }
}
