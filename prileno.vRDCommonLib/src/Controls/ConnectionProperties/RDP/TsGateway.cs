/*
 * Edits the TS Gateway settings of a ConnectionRDPAdvancedParams object. The constructor builds
 * the controls, loads localized texts and fills the credential combo tree. The Params setter
 * pushes a params object into the controls and refreshes which controls are enabled. The getter
 * copies the controls back into that same held object and returns it. Every control present at
 * construction calls the getter when it loses focus. MultiEdit resizes the first layout column
 * and, when turned on, hands the per-field checkboxes to MultiEditHelper.
 */
using System;
using System.Windows.Forms;
using DevComponents.AdvTree;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.RDP 
{
    public partial class TsGateway : UserControl
    {
        /// <summary>
        /// Default instance until the Params setter replaces it; the getter writes control values
        /// into whatever object is held here.
        /// </summary>
        private ConnectionRDPAdvancedParams m_params;
        /// <summary>
        /// Child nodes of the credential root returned by the copied tree in FillCredLists; set
        /// only when that root was found.
        /// </summary>
        private TreeNodeCollection credTreeNodes;
        private TreeNodeHelper m_TreeNodeHelper;

        public TsGateway(TreeNodeHelper treeNodeHelper)
        {
            m_TreeNodeHelper = treeNodeHelper;

            // InitializeComponent must run first because LoadResources and FillCredLists use the
            // controls it creates. m_params must exist before FillCredLists, which reads its
            // TSGCredentialsId.
            InitializeComponent();
            LoadResources();
            m_params = new ConnectionRDPAdvancedParams();
            FillCredLists();
            // Registered after all controls are added, so every nested control gets the handler.
            RegisterFocusLostHandlers(Controls);
            comboTreeCredentials.SelectionChanging += comboTree_SelectionChanging;
        }

        /// <summary>
        /// Cancels a selection whose node is tagged as a credential folder, so the combo tree can
        /// only settle on a non-folder node.
        /// </summary>
        void comboTree_SelectionChanging(object sender, AdvTreeNodeCancelEventArgs e)
        {
            if(e.Node != null && e.Node.Tag is ITreeNodeItem && ((ITreeNodeItem)e.Node.Tag).ObjectType == ObjectTypes.CredentialFolder)
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Depth-first: a control's children are registered before the control itself, at any
        /// nesting depth.
        /// </summary>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control c in controls)
            {
                RegisterFocusLostHandlers(c.Controls);
                c.LostFocus += ValueChanged;
            }
        }

        /// <summary>
        /// The result is discarded; reading Params only serves to copy the current control values
        /// into m_params on each focus loss.
        /// </summary>
        private void ValueChanged(object sender, EventArgs e)
        {
            ConnectionRDPAdvancedParams p = Params;
        }

        private void LoadResources()
        {
            lblTsGateway.Text = Resources.ConnectionRDPAdvancedProperties_GroupBoxTSGateway_Text;

            m_rbAutoDetectTSG.Text = Resources.ConnectionRDPAdvancedProperties_RadioButtonAutoDetectTSG_Text;
            m_rbUseTheseTSG.Text = Resources.ConnectionRDPAdvancedProperties_RadioButtonUseTheseTSG_Text;
            m_rbDoNotUseTSG.Text = Resources.ConnectionRDPAdvancedProperties_RadioButtonDoNotUseTSG_Text;

            labelServerName.Text = Resources.ConnectionRDPAdvancedProperties_LabelServerName_Text;
            m_cbBypassTSG.Text = Resources.ConnectionRDPAdvancedProperties_CheckBoxBypassTSG_Text;

            labelCredsForTSGateway.Text = Resources.ConnectionRDPAdvancedProperties_TSGCredentials_Text;
            labelLogonMethod.Text = Resources.ConnectionRDPAdvancedProperties_LabelLogonMethod_Text;

            // Item order must match the SelectedIndex mapping in Params: 0 is Auto, 1 is UserPass,
            // 2 is SmartCard.
            m_cbLogonMethod.Items.Add(Resources.ConnectionRDPAdvancedProperties_LogonMethod_Auto);
            m_cbLogonMethod.Items.Add(Resources.ConnectionRDPAdvancedProperties_LogonMethod_Ntlm);
            m_cbLogonMethod.Items.Add(Resources.ConnectionRDPAdvancedProperties_LogonMethod_SmartCard);
        }

        public ConnectionRDPAdvancedParams Params
        {
            get
            {
                // If no radio button is checked, TSGUsageMethod keeps its previous value.
                if (m_rbAutoDetectTSG.Checked)
                {
                    m_params.TSGUsageMethod = TSGUsageMethod.AutoDetect;
                }
                else if (m_rbUseTheseTSG.Checked)
                {
                    m_params.TSGUsageMethod = TSGUsageMethod.UseThese;
                }
                else if (m_rbDoNotUseTSG.Checked)
                {
                    m_params.TSGUsageMethod = TSGUsageMethod.DoNotUse;
                }

                m_params.TSGServerName = m_tbServerName.Text;
                m_params.TSGBypass = m_cbBypassTSG.Checked;
                // The "None" entry carries a fresh TreeNodeItem and the shared-credentials entry
                // carries Id -1, so both map to an Id like real credentials do.
                m_params.TSGCredentialsId = ((ITreeNodeItem) comboTreeCredentials.SelectedNode.Tag).Id;

                // An index outside 0–2, such as -1 when nothing is selected, leaves TSGCredMode
                // unchanged.
                switch (m_cbLogonMethod.SelectedIndex)
                {
                    case 0:
                        m_params.TSGCredMode = TSGCredMode.Auto;
                        break;
                    case 1:
                        m_params.TSGCredMode = TSGCredMode.UserPass;
                        break;
                    case 2:
                        m_params.TSGCredMode = TSGCredMode.SmartCard;
                        break;
                    default:
                        break;
                }

                return m_params;
            }

            set
            {
                // The given object becomes the one later getter calls fill and return.
                m_params = value;

                // A usage method outside the three known values checks no radio button, so the
                // previous selection stays.
                switch (value.TSGUsageMethod)
                {
                    case TSGUsageMethod.AutoDetect:
                        m_rbAutoDetectTSG.Checked = true;
                        break;
                    case TSGUsageMethod.UseThese:
                        m_rbUseTheseTSG.Checked = true;
                        break;
                    case TSGUsageMethod.DoNotUse:
                        m_rbDoNotUseTSG.Checked = true;
                        break;
                    default:
                        break;
                }

                m_tbServerName.Text = value.TSGServerName;
                m_cbBypassTSG.Checked = value.TSGBypass;

                DotNetBarTreeNodeHelper.SelectItemInComboTree(value.TSGCredentialsId, comboTreeCredentials, true);

                switch (value.TSGCredMode)
                {
                    case TSGCredMode.Auto:
                        m_cbLogonMethod.SelectedIndex = 0;
                        break;
                    case TSGCredMode.UserPass:
                        m_cbLogonMethod.SelectedIndex = 1;
                        break;
                    case TSGCredMode.SmartCard:
                        m_cbLogonMethod.SelectedIndex = 2;
                        break;
                    default:
                        break;
                }
                // Setting Checked in code does not raise Click, so the enabled states are
                // refreshed here explicitly.
                rbCommon_Click(null, null);
            }
        }

        /// <summary>
        /// Builds the combo tree in a fixed order: a "None" node, then a shared-credentials node
        /// with Id -1, then the top-level credential nodes converted from a copy of the RDP tree.
        /// Both fixed nodes use the Credential type's image.
        /// </summary>
        private void FillCredLists()
        {
            NodeObjectTypeCollection treeNodeItemData = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Rdp);
            int credFolderImgIdx =
                treeNodeItemData.GetItem(ObjectTypes.Credential).ImageIndex;

            TreeNodeHelper tnHelper = new TreeNodeHelper(TopicTypes.Rdp);
            tnHelper.InitializeTreeForCopy(
                new System.Collections.Generic.List<ObjectTypes> { ObjectTypes.Credential });

            comboTreeCredentials.Nodes.Clear();
            comboTreeCredentials.ImageList = treeNodeItemData.Images;
            
            Node nodeNone = new Node(Resources.ComboBox_None_Text);
            nodeNone.ImageIndex = credFolderImgIdx;
            nodeNone.Tag = new TreeNodeItem();
            comboTreeCredentials.Nodes.Add(nodeNone);

            Node shareCredsWithRDP = new Node(Resources.Connection_TSGateway_ShareCreds_Text);
            shareCredsWithRDP.ImageIndex = credFolderImgIdx;
            TreeNodeItem tnItem = new TreeNodeItem();
            tnItem.Id = -1;
            shareCredsWithRDP.Tag = tnItem;
            comboTreeCredentials.Nodes.Add(shareCredsWithRDP);

            TreeNode node = tnHelper.GetTreeNodeCopyFromInternalTree(0,
                                                                     ObjectTypes.Credential);

            // With no credential root, only the two fixed entries are offered.
            if (node != null)
            {
                credTreeNodes = node.Nodes;
                NodeCollection credentialsTreeNodes = DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection(credTreeNodes);
                foreach (Node n in credentialsTreeNodes)
                {
                    comboTreeCredentials.Nodes.Add(n);
                }
            }

            // At construction this selects the credential Id of the default params, before any
            // caller has set Params.
            DotNetBarTreeNodeHelper.SelectItemInComboTree(m_params.TSGCredentialsId, comboTreeCredentials);
        }

        /// <summary>
        /// Server name, bypass and logon method are enabled only for "use these settings";
        /// credentials are enabled in every mode except "do not use". For example, auto-detect
        /// disables the server fields but keeps credentials enabled.
        /// </summary>
        private void rbCommon_Click(object sender, EventArgs e)
        {
            labelServerName.Enabled = m_rbUseTheseTSG.Checked;
            m_tbServerName.Enabled = m_rbUseTheseTSG.Checked;

            m_cbBypassTSG.Enabled = m_rbUseTheseTSG.Checked;

            labelLogonMethod.Enabled = m_rbUseTheseTSG.Checked;
            m_cbLogonMethod.Enabled = m_rbUseTheseTSG.Checked;

            labelCredsForTSGateway.Enabled = !m_rbDoNotUseTSG.Checked;
            comboTreeCredentials.Enabled = !m_rbDoNotUseTSG.Checked;
        }

        private bool m_MultiEdit;
        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                m_MultiEdit = value;
                // Turning multi-edit off only narrows the first column to 15; the helper is not
                // called in that case. Turning it on widens the column to 25 and passes the
                // control to MultiEditHelper.
                if (!m_MultiEdit)
                {
                    tableLayoutPanel1.ColumnStyles[0].Width = 15f;
                }
                else
                {
                    tableLayoutPanel1.ColumnStyles[0].Width = 25f;
                    MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
                }
            }
        }
    }
}
