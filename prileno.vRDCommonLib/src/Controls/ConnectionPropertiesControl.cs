/*
 * Edits one connection's settings through a tree of page names on the left and a content panel on
 * the right. The constructor builds the designer layout, loads localized node texts and root
 * icons, and creates one page object per tree leaf; the pages are created once and reused for the
 * life of the control. Assigning ConnectionParams clones the input and hands its sub-parameter
 * objects to the pages, while the getter returns that clone and reads back only the security
 * page's group assignments. Selecting a node swaps the matching page into the panel, and the
 * general connection page raises events that expand or jump to the chosen protocol's branch. Mode
 * properties such as MultiEdit, ReadOnly and CsvMode forward their value to the pages.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using prileno.vRDCommonLib.Controls.ConnectionProperties.General;
using prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials;
using prileno.vRDCommonLib.Controls.ConnectionProperties.RDP;
using prileno.vRDCommonLib.Controls.ConnectionProperties.ICA;
using prileno.vRDCommonLib.Controls.ConnectionProperties.VNC;
using prileno.vRDCommonLib.Controls.ConnectionProperties.SSH;
using prileno.vRDCommonLib.Controls.ConnectionProperties.Telnet;
using prileno.vRDCommonLib.Controls.ConnectionProperties.ExtApp;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;
using DevComponents.AdvTree;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCAPI;
using prileno.vCCAPI.Modules;


namespace prileno.vRDCommonLib.Controls
{
    public partial class ConnectionPropertiesControl : UserControl
    {
        /// <summary>
        /// Backing field for MultiEdit; the setter also pushes the value to every page.
        /// </summary>
        private bool m_MultiEdit;
        /// <summary>
        /// Starts as an empty ConnectionParams from the constructor and is replaced by a clone on
        /// each assignment to ConnectionParams; its sub-parameter objects are the ones passed to
        /// the pages.
        /// </summary>
        private ConnectionParams m_ConnectionParams;
        /// <summary>
        /// Security page shown for nodeSecurity; it is not a protocol page and gets its data
        /// through InitItem and GroupAssignments rather than a Params property.
        /// </summary>
        private ItemSecurity m_PageSecurity;
        /// <summary>
        /// One helper shared by every page that takes one in its constructor; it is prepared for
        /// copying before any page receives it.
        /// </summary>
        private TreeNodeHelper m_TreeNodeHelper;
        /// <summary>
        /// Each page field is filled once in CreateConfigPages and shown by SwitchContent; full
        /// namespaces are needed because several protocols have page classes with the same short
        /// name, such as Connection, Experience and LocalResources.
        /// </summary>
        private prileno.vRDCommonLib.Controls.ConnectionProperties.General.Connection m_pageGeneralConnection;
        private Display m_pageGeneralDisplay;
        private Organization m_pageGeneralOrganization;
        private General m_pageCredentialsGeneral;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.RDP.Connection m_pageRdpConnection;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.RDP.Experience m_pageRdpExperience;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.RDP.LocalResources m_pageRdpResources;
        private Programs m_pageRdpPrograms;
        private TsGateway m_pageRdpGateway;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.ICA.Connection m_pageIcaConnection;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.ICA.Experience m_pageIcaExperience;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.ICA.LocalResources m_pageIcaResources;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.VNC.Connection m_pageVncConnection;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.VNC.Experience m_pageVncExperience;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.VNC.LocalResources m_pageVncResources;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.SSH.Connection m_pageSshConnection;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.Telnet.Connection m_pageTelnetConnection;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.ExtApp.Connection m_pageExtAppConnection;
        /// <summary>
        /// When true, DefaultProtocolChanged returns at once, so neither the general page's
        /// protocol event nor assigning ConnectionParams collapses or expands any protocol branch.
        /// </summary>
        public bool DontChangeProtocolSelection { get; set; }


        #region " Events / Event delegates"

        /// <summary>
        /// Raised with the new name whenever the general connection page reports a display name
        /// change.
        /// </summary>
        public event prileno.vRDCommonLib.Controls.ConnectionProperties.General.Connection.DisplayNameEventHandler DisplayNameChanged;

        #endregion


        /// <summary>
        /// The order matters: designer controls must exist before LoadResources and
        /// CreateConfigPages touch nodes and pages, and the pages must exist before any property
        /// setter forwards to them.
        /// </summary>
        public ConnectionPropertiesControl()
        {
            // The helper is restricted to the two connection and folder object types for copying
            // before it is handed to the pages.
            m_TreeNodeHelper = new TreeNodeHelper(TopicTypes.RemoteDesktop);
            m_TreeNodeHelper.InitializeTreeForCopy(new List<ObjectTypes>() {ObjectTypes.RdConnection, ObjectTypes.RdFolder});
            // This call is required by the Windows Form Designer.
            InitializeComponent();
            // Replaces the designer's fixed English node texts with localized resources and sets
            // the root icons.
            LoadResources();

            // Initialize parameters
            m_ConnectionParams = new ConnectionParams();

            UIHelper.CustomizeSecurityNode(nodeSecurity);
            
            // Create the configuration pages
            CreateConfigPages();

            // Overrides the designer's expanded General root so that only the Credentials branch
            // starts open; a protocol branch is opened later when parameters are assigned.
            treeNav.CollapseAll();
            nodeRootCreds.Expand();

            // The security node is shown only outside file mode; the ProfileMode setter can later
            // change this again.
            if (!GetXmlConfiguration.FileMode)
            {
                nodeSecurity.Visible = true;
            }
            else
            {
                nodeSecurity.Visible = false;
            }
        }


        #region " Properties "

        /// <summary>
        /// Switching multi-edit on or off is forwarded to every page, the security page included.
        /// </summary>
        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                m_MultiEdit = value;
                SetMultiEdit(m_MultiEdit);
            }
        }


        /// <summary>
        /// Write-only; hides the security node in profile mode and shows it otherwise, overriding
        /// the file-mode choice made in the constructor.
        /// </summary>
        public bool ProfileMode
        {
            set
            {
                nodeSecurity.Visible = !value;
                m_pageGeneralConnection.ProfileMode = value;
            }
        }

        #endregion


        #region " Private methods "

        /// <summary>
        /// Node texts are indented here to mirror the tree hierarchy; several leaves under
        /// different protocols share the same Connection, Experience or Resources string.
        /// </summary>
        private void LoadResources()
        {
            nodeRootGeneral.Text = Resources.ConnectionProperties_LabelGeneral_Text;
                nodeGeneralConnection.Text = Resources.ConnectionProperties_TabPageConnection_Text;
                nodeGeneralDisplay.Text = Resources.ConnectionProperties_TabPageDisplay_Text;
                nodeGeneralOrganization.Text = Resources.ConnectionProperties_TabPageMiscellaneous_Text;
                nodeSecurity.Text = Resources.ConnectionProperties_Security_Text;
            nodeRootCreds.Text = Resources.ConnectionProperties_TabPageSecurity_Text;
                nodeCredsGeneral.Text = Resources.ConnectionProperties_TabPageGeneral_Text;
            nodeRootRdp.Text = Resources.ConnectionProperties_TabPageRDP_Text;
                nodeRdpConnection.Text = Resources.ConnectionProperties_TabPageConnection_Text;
                nodeRdpExperience.Text = Resources.ConnectionProperties_TabPageExperience_Text;
                nodeRdpResources.Text = Resources.ConnectionProperties_TabPageResources_Text;
                nodeRdpStartProgram.Text = Resources.ConnectionProperties_TabPagePrograms_Text;
                nodeRdpGateway.Text = Resources.ConnectionRDPAdvancedProperties_GroupBoxTSGateway_Text;
            nodeRootIca.Text = Resources.ConnectionProperties_TabPageICA_Text;
                nodeIcaConnection.Text = Resources.ConnectionProperties_TabPageConnection_Text;
                nodeIcaExperience.Text = Resources.ConnectionProperties_TabPageExperience_Text;
                nodeIcaResources.Text = Resources.ConnectionProperties_TabPageResources_Text;
            nodeRootVnc.Text = Resources.ConnectionProperties_TabPageVNC_Text;
                nodeVncConnection.Text = Resources.ConnectionProperties_TabPageConnection_Text;
                nodeVncExperience.Text = Resources.ConnectionProperties_TabPageExperience_Text;
                nodeVncResources.Text = Resources.ConnectionProperties_TabPageResources_Text;
            nodeRootSsh.Text = Resources.ConnectionProperties_TabPageSSH_Text;
                nodeSshConnection.Text = Resources.ConnectionProperties_TabPageConnection_Text;
            nodeRootTelnet.Text = Resources.ConnectionProperties_TabPageTelnet_Text;
                nodeTelnetConnection.Text = Resources.ConnectionProperties_TabPageConnection_Text;
            nodeRootExtApp.Text = Resources.ConnectionProperties_TabPageExtApp_Text;
                nodeExtAppConnection.Text = Resources.ConnectionProperties_TabPageConnection_Text;

            // Icons are set only on root nodes; SetActiveContent uses the root's icon as the title
            // icon for both a root and its children.
            nodeRootGeneral.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.server.ico");
            nodeRootCreds.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.id_card2.ico");
            nodeRootRdp.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.rdp.ico"); ;
            nodeRootIca.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.ica.ico");
            nodeRootVnc.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.vnc.ico");
            nodeRootSsh.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.ssh.ico");
            nodeRootTelnet.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.telnet.ico");
            nodeRootExtApp.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.application.ico");
        }


        /// <summary>
        /// The returned object is the internal clone, so the caller receives the same instance the
        /// pages were given their parameter objects from.
        /// </summary>
        public ConnectionParams ConnectionParams
        {
            get
            {
                // Security assignments live in the security page, so they are copied into the
                // parameters here each time the property is read.
                if (m_PageSecurity != null)
                {
                    m_ConnectionParams.SecurityParams = m_PageSecurity.GroupAssignments;
                }
                return m_ConnectionParams;
            }
            set
            {
                // Cloning keeps the caller's object separate from the one the pages work on; a
                // null value throws at this call.
                m_ConnectionParams = (ConnectionParams)value.Clone();

                // The three general pages all receive the same GeneralParams object.
                m_pageGeneralConnection.Params = m_ConnectionParams.GeneralParams;
                m_pageGeneralDisplay.Params = m_ConnectionParams.GeneralParams;
                m_pageGeneralOrganization.Params = m_ConnectionParams.GeneralParams;

                // The security page is told which item and parent folder it belongs to before it
                // receives the group assignments.
                m_PageSecurity.InitItem(m_ConnectionParams.Id, ObjectTypes.RdpConnection, m_ConnectionParams.ParentId, ObjectTypes.FolderRDP);
                m_PageSecurity.GroupAssignments = m_ConnectionParams.SecurityParams;

                m_pageCredentialsGeneral.Params = m_ConnectionParams.CredentialsParams;
                // The credentials page also needs the connection id, not just the credential
                // parameters.
                m_pageCredentialsGeneral.ConnectionId = m_ConnectionParams.Id;

                // The RDP connection page receives both the basic and advanced RDP parameters; the
                // other RDP pages receive one of the two each.
                m_pageRdpConnection.RdpParams = m_ConnectionParams.RDPParams;
                m_pageRdpConnection.RdpAdvancedParams = m_ConnectionParams.RDPAdvancedParams;
                m_pageRdpExperience.Params = m_ConnectionParams.RDPParams;
                m_pageRdpPrograms.Params = m_ConnectionParams.RDPAdvancedParams;
                m_pageRdpResources.Params = m_ConnectionParams.RDPParams;
                m_pageRdpGateway.Params = m_ConnectionParams.RDPAdvancedParams;

                m_pageIcaConnection.Params = m_ConnectionParams.ICAParams;
                m_pageIcaExperience.Params = m_ConnectionParams.ICAParams;
                m_pageIcaResources.Params = m_ConnectionParams.ICAParams;

                m_pageVncConnection.Params = m_ConnectionParams.VNCParams;
                m_pageVncExperience.Params = m_ConnectionParams.VNCParams;
                m_pageVncResources.Params = m_ConnectionParams.VNCParams;

                m_pageSshConnection.Params = m_ConnectionParams.SSHParams;

                m_pageTelnetConnection.Params = m_ConnectionParams.TelnetParams;

                m_pageExtAppConnection.Params = m_ConnectionParams.ExtAppParams;

                // Only when nothing is selected, so reassigning parameters keeps the page the user
                // is on; setting SelectedNode raises SelectionChanged and shows the general
                // connection page.
                if (treeNav.SelectedNode == null)
                {
                    // Select the general page when a connection is loaded
                    treeNav.SelectedNode = nodeGeneralConnection;
                }

                // Expands the branch of the loaded connection's default protocol unless
                // DontChangeProtocolSelection is set.
                DefaultProtocolChanged(m_ConnectionParams.GeneralParams.DefaultProtocol);
            }
        }


        /// <summary>
        /// Every selection change, whether from the user or from code setting SelectedNode,
        /// rebuilds the content panel.
        /// </summary>
        private void treeNav_SelectionChanged(object sender, EventArgs e)
        {
            SwitchContent();
        }


        /// <summary>
        /// Creates every page once; only the pages built with the shared tree helper receive it,
        /// and only the general connection page has events wired back to this control.
        /// </summary>
        private void CreateConfigPages()
        {
            // General
            m_pageGeneralConnection = new prileno.vRDCommonLib.Controls.ConnectionProperties.General.Connection(m_TreeNodeHelper);
            // Lets the general connection page drive the tree: a protocol change expands that
            // branch, a jump request selects that protocol's connection page, and name changes are
            // re-raised.
            m_pageGeneralConnection.DefaultProtocolChanged += DefaultProtocolChanged;
            m_pageGeneralConnection.JumpToProtocol += JumpToProtocol;
            m_pageGeneralConnection.DisplayNameChanged += GeneralPage_DisplayNameChanged;
            m_pageGeneralDisplay = new Display(m_TreeNodeHelper);
            m_pageGeneralOrganization = new Organization(m_TreeNodeHelper);
            // The security page is set to fill its container and is created without the tree
            // helper.
            m_PageSecurity = new ItemSecurity();
            m_PageSecurity.Dock = DockStyle.Fill;

            // Credentials
            m_pageCredentialsGeneral = new prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials.General(m_TreeNodeHelper);

            // RDP
            m_pageRdpConnection = new prileno.vRDCommonLib.Controls.ConnectionProperties.RDP.Connection(m_TreeNodeHelper);
            m_pageRdpExperience = new prileno.vRDCommonLib.Controls.ConnectionProperties.RDP.Experience();
            m_pageRdpResources = new prileno.vRDCommonLib.Controls.ConnectionProperties.RDP.LocalResources();
            m_pageRdpPrograms = new Programs();
            m_pageRdpGateway = new TsGateway(m_TreeNodeHelper);

            // ICA
            m_pageIcaConnection = new prileno.vRDCommonLib.Controls.ConnectionProperties.ICA.Connection();
            m_pageIcaExperience = new prileno.vRDCommonLib.Controls.ConnectionProperties.ICA.Experience();
            m_pageIcaResources = new prileno.vRDCommonLib.Controls.ConnectionProperties.ICA.LocalResources();

            // VNC
            m_pageVncConnection = new prileno.vRDCommonLib.Controls.ConnectionProperties.VNC.Connection(m_TreeNodeHelper);
            m_pageVncExperience = new prileno.vRDCommonLib.Controls.ConnectionProperties.VNC.Experience();
            m_pageVncResources = new prileno.vRDCommonLib.Controls.ConnectionProperties.VNC.LocalResources();

            // SSH
            m_pageSshConnection = new prileno.vRDCommonLib.Controls.ConnectionProperties.SSH.Connection();

            // Telnet
            m_pageTelnetConnection = new prileno.vRDCommonLib.Controls.ConnectionProperties.Telnet.Connection();

            // External Application
            m_pageExtAppConnection = new prileno.vRDCommonLib.Controls.ConnectionProperties.ExtApp.Connection(m_TreeNodeHelper);
        }


        /// <summary>
        /// Maps the selected node to its page. A root node shows the same page as its first child,
        /// so selecting the RDP root shows the RDP connection page. Each node equals at most one
        /// condition, so at most one page is shown; with no selection no condition matches and the
        /// panel is left unchanged.
        /// </summary>
        private void SwitchContent()
        {
                                if (treeNav.SelectedNode == nodeRootGeneral || treeNav.SelectedNode == nodeGeneralConnection) SetActiveContent(m_pageGeneralConnection); 
                                if (treeNav.SelectedNode == nodeGeneralDisplay) SetActiveContent(m_pageGeneralDisplay);
                                if (treeNav.SelectedNode == nodeGeneralOrganization) SetActiveContent(m_pageGeneralOrganization);
                                // The security node is a child of General and maps to the security
                                // page.
                                if (treeNav.SelectedNode == nodeSecurity) SetActiveContent(m_PageSecurity);
                            if (treeNav.SelectedNode == nodeRootCreds || treeNav.SelectedNode == nodeCredsGeneral) SetActiveContent(m_pageCredentialsGeneral);
                            if (treeNav.SelectedNode == nodeRootRdp || treeNav.SelectedNode == nodeRdpConnection) SetActiveContent(m_pageRdpConnection); 
                            if (treeNav.SelectedNode == nodeRdpExperience) SetActiveContent(m_pageRdpExperience);
                            if (treeNav.SelectedNode == nodeRdpResources) SetActiveContent(m_pageRdpResources);
                            if (treeNav.SelectedNode == nodeRdpStartProgram) SetActiveContent(m_pageRdpPrograms);
                            if (treeNav.SelectedNode == nodeRdpGateway) SetActiveContent(m_pageRdpGateway);
                            if (treeNav.SelectedNode == nodeRootIca || treeNav.SelectedNode == nodeIcaConnection) SetActiveContent(m_pageIcaConnection);
                            if (treeNav.SelectedNode == nodeIcaExperience) SetActiveContent(m_pageIcaExperience);
                            if (treeNav.SelectedNode == nodeIcaResources) SetActiveContent(m_pageIcaResources);
                            if (treeNav.SelectedNode == nodeRootVnc || treeNav.SelectedNode == nodeVncConnection) SetActiveContent(m_pageVncConnection);
                            if (treeNav.SelectedNode == nodeVncExperience) SetActiveContent(m_pageVncExperience);
                            if (treeNav.SelectedNode == nodeVncResources) SetActiveContent(m_pageVncResources);
                            if (treeNav.SelectedNode == nodeRootSsh || treeNav.SelectedNode == nodeSshConnection) SetActiveContent(m_pageSshConnection);
                            if (treeNav.SelectedNode == nodeRootTelnet || treeNav.SelectedNode == nodeTelnetConnection) SetActiveContent(m_pageTelnetConnection);
                            if (treeNav.SelectedNode == nodeRootExtApp || treeNav.SelectedNode == nodeExtAppConnection) SetActiveContent(m_pageExtAppConnection);
        }
        

        /// <summary>
        /// Sends the same multi-edit flag to all nineteen pages.
        /// </summary>
        private void SetMultiEdit(bool multiEdit)
        {
            m_pageGeneralConnection.MultiEdit = multiEdit;
            m_pageGeneralDisplay.MultiEdit = multiEdit;
            m_pageGeneralOrganization.MultiEdit = multiEdit;
            m_PageSecurity.MultiEdit = multiEdit;
            m_pageCredentialsGeneral.MultiEdit = multiEdit;
            m_pageRdpConnection.MultiEdit = multiEdit;
            m_pageRdpExperience.MultiEdit = multiEdit;
            m_pageRdpResources.MultiEdit = multiEdit;
            m_pageRdpPrograms.MultiEdit = multiEdit;
            m_pageRdpGateway.MultiEdit = multiEdit;
            m_pageIcaConnection.MultiEdit = multiEdit;
            m_pageIcaExperience.MultiEdit = multiEdit;
            m_pageIcaResources.MultiEdit = multiEdit;
            m_pageVncConnection.MultiEdit = multiEdit;
            m_pageVncExperience.MultiEdit = multiEdit;
            m_pageVncResources.MultiEdit = multiEdit;
            m_pageSshConnection.MultiEdit = multiEdit;
            m_pageTelnetConnection.MultiEdit = multiEdit;
            m_pageExtAppConnection.MultiEdit = multiEdit;
        }


        /// <summary>
        /// Builds a new list on each call and lets every page add the names of the settings the
        /// user marked for change; the list order follows the order of these calls.
        /// </summary>
        public List<string> GetMultiEditProperties()
        {
            List<string> confSettingUses = new List<string>();

            // Get the properties the user wants to change
            MultiEditHelper.GetMultiEditProperties(m_pageGeneralConnection, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageGeneralDisplay, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageGeneralOrganization, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_PageSecurity, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageCredentialsGeneral, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageRdpConnection, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageRdpExperience, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageRdpResources, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageRdpPrograms, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageRdpGateway, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageIcaConnection, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageIcaExperience, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageIcaResources, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageVncConnection, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageVncExperience, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageVncResources, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageSshConnection, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageTelnetConnection, confSettingUses);
            MultiEditHelper.GetMultiEditProperties(m_pageExtAppConnection, confSettingUses);

            return confSettingUses;
        }


        #endregion


        #region " BEvent handler methods "

        /// <summary>
        /// Re-raises the general page's name change as this control's own event.
        /// </summary>
        private void GeneralPage_DisplayNameChanged(string newName)
        {
            // Without subscribers the change is dropped.
            if (DisplayNameChanged != null) DisplayNameChanged(newName);
        }


        /// <summary>
        /// Collapses every protocol root first so that at most one protocol branch is open
        /// afterwards; the General and Credentials roots are left as they are. A protocol without a
        /// case leaves all protocol branches collapsed.
        /// </summary>
        private void DefaultProtocolChanged(ConnectionProtocol protocol)
        {
            if (DontChangeProtocolSelection) return;

            nodeRootRdp.Collapse();
            nodeRootIca.Collapse();
            nodeRootVnc.Collapse();
            nodeRootSsh.Collapse();
            nodeRootTelnet.Collapse();
            nodeRootExtApp.Collapse();

            switch (protocol)
            {
                case ConnectionProtocol.RDP: 
                    nodeRootRdp.Expand();
                    break;
                case ConnectionProtocol.ICA:
                    nodeRootIca.Expand();
                    break;
                case ConnectionProtocol.VNC:
                    nodeRootVnc.Expand();
                    break;
                case ConnectionProtocol.SSH:
                    nodeRootSsh.Expand();
                    break;
                case ConnectionProtocol.Telnet:
                    nodeRootTelnet.Expand();
                    break;
                case ConnectionProtocol.ExtApp:
                    nodeRootExtApp.Expand();
                    break;
            }
        }


        /// <summary>
        /// Selecting a node here raises SelectionChanged, which shows the protocol's connection
        /// page through SwitchContent. Unlike DefaultProtocolChanged this ignores
        /// DontChangeProtocolSelection, and a protocol without a case changes nothing.
        /// </summary>
        private void JumpToProtocol(ConnectionProtocol protocol)
        {
            switch (protocol)
            {
                case ConnectionProtocol.RDP:
                    treeNav.SelectedNode = nodeRdpConnection;
                    break;
                case ConnectionProtocol.ICA:
                    treeNav.SelectedNode = nodeIcaConnection;
                    break;
                case ConnectionProtocol.VNC:
                    treeNav.SelectedNode = nodeVncConnection;
                    break;
                case ConnectionProtocol.SSH:
                    treeNav.SelectedNode = nodeSshConnection;
                    break;
                case ConnectionProtocol.Telnet:
                    treeNav.SelectedNode = nodeTelnetConnection;
                    break;
                case ConnectionProtocol.ExtApp:
                    treeNav.SelectedNode = nodeExtAppConnection;
                    break;
            }
        }

        #endregion


        #region "Eigenschaften "

        /// <summary>
        /// Returns the page currently in the content panel, or null before any page has been shown.
        /// </summary>
        public Control ActiveContent
        {
            get 
            {
                if (panelContent.Controls.Count > 0)
                {
                    return panelContent.Controls[0];
                }
                else
                {
                    return null;
                }
            }
        }


        #endregion


        #region "Private Methoden"


        /// <summary>
        /// Sets the title and icon from the selected node and then replaces the panel's contents
        /// with the given page.
        /// </summary>
        private void SetActiveContent(Control ctrl)
        {
            // A root node has no parent, so the title uses its first child's text; selecting the
            // SSH root gives the title SSH - Connection. Each root built by the designer has at
            // least one child.
            if (treeNav.SelectedNode.Parent == null)
            {
                lblTitle.Text = treeNav.SelectedNode.Text + " - " + treeNav.SelectedNode.Nodes[0].Text;
                pbTitleIcon.Image = treeNav.SelectedNode.Image;
            }
            else
            {
                // For a child node the title is parent text plus own text, such as RDP - Gateway,
                // and the icon comes from the parent because only roots have icons.
                lblTitle.Text = treeNav.SelectedNode.Parent.Text + " - " + treeNav.SelectedNode.Text;
                pbTitleIcon.Image = treeNav.SelectedNode.Parent.Image;
            }

            // Entferne alle Controls aus Panel
            for (int i=0; i<panelContent.Controls.Count; i++)
            {
                // Removed pages are not disposed; they stay in their fields and are added again
                // when their node is selected.
                panelContent.Controls.RemoveAt(i);
            }
       
            // Processes queued window messages, including paints, before the new page is added;
            // this can also run other queued event handlers at this point.
            Application.DoEvents();

            // Positioniere das Control oben links
            ctrl.Location = new System.Drawing.Point(10, 0);
            // The page starts 10 pixels from the left, is 25 pixels narrower than the panel and as
            // tall as it; the anchor below makes it follow later width changes but not height
            // changes.
            ctrl.Size = new System.Drawing.Size(panelContent.Width - 25, panelContent.Height);

            // Füge das Control ins Panel ein.
            ctrl.Anchor = ((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right);            
            // Adding the page makes it the first child, which is what ActiveContent returns.
            panelContent.Controls.Add(ctrl);
        }


        #endregion

        
        #region " Private Variables "

        /// <summary>
        /// Credential callbacks are stored here and also forwarded to the credentials page by their
        /// setters.
        /// </summary>
        private prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials.ConnectionControlNew_CredentialDelegate m_New_Credential;
        private prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials.ConnectionControlEdit_CredentialDelegate m_Edit_Credential;
        /// <summary>
        /// These fields hold the last value given to the matching setters below.
        /// </summary>
        private bool m_AutoFillServerName = false;
        private bool m_Modify = false;
        private bool m_ReadOnly = false;
        private int m_ParentFolderId;
        private bool m_CsvMode;
        private bool m_AdMode;

        #endregion


        #region " Public Properties "

        /// <summary>
        /// Setting the callback forwards it to the credentials page, which is created in the
        /// constructor, so this can be set at any time after construction.
        /// </summary>
        public prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials.ConnectionControlNew_CredentialDelegate New_Credential
        {
            get { return m_New_Credential; }
            set 
            {
                m_New_Credential = value;
                m_pageCredentialsGeneral.New_Credential = m_New_Credential;
            }
        }


        /// <summary>
        /// Forwarded to the credentials page in the same way as New_Credential.
        /// </summary>
        public prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials.ConnectionControlEdit_CredentialDelegate Edit_Credential
        {
            get { return m_Edit_Credential; }
            set 
            {
                m_Edit_Credential = value;
                m_pageCredentialsGeneral.Edit_Credential = m_Edit_Credential;
            }
        }


        /// <summary>
        /// Only the general connection page receives this flag.
        /// </summary>
        public bool AutoFillServerName
        {
            get { return m_AutoFillServerName; }
            set 
            {
                m_AutoFillServerName = value;
                m_pageGeneralConnection.AutoFillServerName = m_AutoFillServerName;
            }
        }


        /// <summary>
        /// Write-only; forwarded to the general connection page alone.
        /// </summary>
        public bool Modify
        {
            set
            {
                m_Modify = value;
                m_pageGeneralConnection.Modify = m_Modify;
            }
        }


        /// <summary>
        /// Write-only; sets every page read-only or editable. The credential checks use the current
        /// connection id, so ConnectionParams should be assigned before setting this to true.
        /// </summary>
        public bool ReadOnly
        {
            set
            {
                m_ReadOnly = value;

                // General
                UIHelper.SetControlsOfPageReadOnly(m_pageGeneralConnection, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageGeneralDisplay, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageGeneralOrganization, value);
                // The security page has its own ReadOnly property instead of the generic helper.
                m_PageSecurity.ReadOnly = value;

                // Credentials
                if (value && (SecurityAccessor.IsAllowedForSecurityIdent(m_ConnectionParams.Id, ObjectTypes.RdpConnection, "ChangeOfCreds")))
                {
                    // The current user can change passwords so clear readOnly property
                    UIHelper.SetControlsOfPageReadOnly(m_pageCredentialsGeneral, false);
                    // Example: read-only is requested and the user holds ChangeOfCreds but not
                    // ChangeOfDefaultCreds, so the credentials page is made editable and then its
                    // default-connection part is locked again.
                    if (!SecurityAccessor.IsAllowedForSecurityIdent(m_ConnectionParams.Id, ObjectTypes.RdpConnection, "ChangeOfDefaultCreds"))
                    {
                        // The current user isn't allowed to change default credentials
                        m_pageCredentialsGeneral.SetReadOnlyForDefaultConnection();
                    }
                }
                else
                {
                    // Reached when read-only is off, or when it is on and the user lacks
                    // ChangeOfCreds; the credentials page then follows the requested value.
                    UIHelper.SetControlsOfPageReadOnly(m_pageCredentialsGeneral, value);
                }

                // RDP
                UIHelper.SetControlsOfPageReadOnly(m_pageRdpConnection, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageRdpExperience, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageRdpResources, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageRdpPrograms, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageRdpGateway, value);

                // ICA
                UIHelper.SetControlsOfPageReadOnly(m_pageIcaConnection, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageIcaExperience, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageIcaResources, value);

                // VNC
                UIHelper.SetControlsOfPageReadOnly(m_pageVncConnection, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageVncExperience, value);
                UIHelper.SetControlsOfPageReadOnly(m_pageVncResources, value);

                // SSH
                UIHelper.SetControlsOfPageReadOnly(m_pageSshConnection, value);

                // Telnet
                UIHelper.SetControlsOfPageReadOnly(m_pageTelnetConnection, value);

                // External Application
                UIHelper.SetControlsOfPageReadOnly(m_pageExtAppConnection, value);
            }
        }


        /// <summary>
        /// Write-only; only the credentials page receives the parent folder id.
        /// </summary>
        public int ParentFolderId
        {
            set 
            {
                m_ParentFolderId = value;
                m_pageCredentialsGeneral.ParentFolderId = m_ParentFolderId;
            }
        }


        /// <summary>
        /// Write-only; sent to the general connection page and the connection pages of RDP, ICA,
        /// VNC, SSH and Telnet, but not to the external application page.
        /// </summary>
        public bool CsvMode
        {
            set
            {
                m_CsvMode = value;
                m_pageGeneralConnection.CsvMode = m_CsvMode;
                m_pageRdpConnection.CsvMode = m_CsvMode;
                m_pageIcaConnection.CsvMode = m_CsvMode;
                m_pageVncConnection.CsvMode = m_CsvMode;
                m_pageSshConnection.CsvMode = m_CsvMode;
                m_pageTelnetConnection.CsvMode = m_CsvMode;
            }
        }


        /// <summary>
        /// Write-only; only the general connection page receives this flag.
        /// </summary>
        public bool AdMode
        {
            set
            {
                m_AdMode = value;
                m_pageGeneralConnection.AdMode = m_AdMode;
            }
        }


        #endregion
    }
}
