/*
 * A user control for editing VNC connection settings: it fills its combo boxes with localized
 * items, loads the credentials tree into a combo tree, and maps between the controls and a
 * ConnectionVNCParams object through the Params property. Setting Params pushes the object's
 * values into the controls, and reading Params copies the control values back into that same
 * stored object. Because every nested control's LostFocus reads Params, the stored object follows
 * edits as focus moves. Combo box indexes are cast straight to enum values, so the item order in
 * LoadResources has to match the enum order.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using DotNetBarTreeNodeHelper = prileno.vCCCommonLib.Helper.DotNetBarTreeNodeHelper;
using prileno.vCCCommonLib.Factory;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.VNC
{
    public partial class Connection : UserControl
    {
        #region private Variables

        /// <summary>
        /// Written to by the Params getter and replaced by the Params setter, so callers that hold
        /// the object see later edits.
        /// </summary>
        private ConnectionVNCParams m_Params;
        /// <summary>
        /// Last port text that passed the 1..65535 check; txtPort_TextChanged puts it back when the
        /// text becomes invalid.
        /// </summary>
        private string m_previousVNCPort;
        private TreeNodeCollection credTreeNodes;
        private TreeNodeHelper m_TreeNodeHelper;

        #endregion

        #region public Variables

        private bool m_MultiEdit;

        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            // Turning MultiEdit off only narrows column 0 to 15 and returns early without calling
            // MultiEditHelper. Turning it on widens the column to 25 to make room for the
            // checkboxes in that column.
            set
            {
                m_MultiEdit = value;

                if (m_MultiEdit == false){

                    this.tableLayoutPanel1.ColumnStyles[0].Width = 15f;
                    return;
                }

                // resize column 0
                this.tableLayoutPanel1.ColumnStyles[0].Width = 25f;

                // check or uncheck all checkboxes
                MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);

            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// InitializeComponent must run before LoadResources because that method fills controls the
        /// designer creates. m_Params must exist before FillCredLists, which reads its
        /// ProxyCredentialsId.
        /// </summary>
        public Connection(TreeNodeHelper treeNodeHelper)
        {
            this.m_TreeNodeHelper = treeNodeHelper;
            
            this.InitializeComponent();
            this.LoadResources();

            this.m_Params = new ConnectionVNCParams();

            this.FillCredLists();            
            this.RegisterFocusLostHandlers(this.Controls);

	        this.comboTreeCredentials.SelectionChanging += this.comboTree_SelectionChanging;
        }

        /// <summary>
        /// Cancels the selection of group nodes, so only a credential or the None entry can become
        /// SelectedNode.
        /// </summary>
        void comboTree_SelectionChanging(object sender, DevComponents.AdvTree.AdvTreeNodeCancelEventArgs e)
        {
	        if (e.Node != null && e.Node.Tag is ITreeNodeItem && ((ITreeNodeItem)e.Node.Tag).ObjectType == ObjectTypes.Group) {
	            e.Cancel = true;
	        }
        }

        /// <summary>
        /// Recurses into children before hooking the control itself, so controls at every depth get
        /// ValueChanged on LostFocus.
        /// </summary>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (var ctrl in controls)
            {
                this.RegisterFocusLostHandlers(((Control)ctrl).Controls);
                ((Control)ctrl).LostFocus += this.ValueChanged;
            }
        }
        /// <summary>
        /// Only the getter's side effect matters here: it copies the current control values into
        /// m_Params.
        /// </summary>
        private void ValueChanged(object sender, EventArgs e)
        {
            var dummy = this.Params;
        }

        #endregion
        #region Private Methods

        private void LoadResources()
        {
        	// General
            this.lblGeneral.Text = Properties.Resources.ConnectionProperties_LabelGeneral_Text;
            this.lblPort.Text = Properties.Resources.ConnectionProperties_LabelPort_Text;
            this.lblAuthMode.Text = Properties.Resources.ConnectionVNCProperties_LabelAuthentication_Text;

            // Each list is cleared before it is filled so that a second call does not add
            // duplicates. Index 0 maps to the first enum value, index 1 to the second, and so on.
            this.cbAuthMode.Items.Clear();
            this.cbAuthMode.Items.Add(Properties.Resources.ConnectionVNCProperties_Authentication_VNC_Text);
            this.cbAuthMode.Items.Add(Properties.Resources.ConnectionVNCProperties_Authentication_MSWIN_Text);

            this.lblEncoding.Text = Properties.Resources.ConnectionVNCProperties_LabelEncoding_Text;
            this.cbEncoding.Items.Clear();
            this.cbEncoding.Items.Add(Properties.Resources.ConnectionVNCProperties_Encoding_RAW_Text);
            this.cbEncoding.Items.Add(Properties.Resources.ConnectionVNCProperties_Encoding_RRE_Text);
            this.cbEncoding.Items.Add(Properties.Resources.ConnectionVNCProperties_Encoding_CORRE_Text);
            this.cbEncoding.Items.Add(Properties.Resources.ConnectionVNCProperties_Encoding_HEXTILE_Text);
            this.cbEncoding.Items.Add(Properties.Resources.ConnectionVNCProperties_Encoding_ZLIB_Text);
            this.cbEncoding.Items.Add(Properties.Resources.ConnectionVNCProperties_Encoding_TIGHT_Text);
            this.cbEncoding.Items.Add(Properties.Resources.ConnectionVNCProperties_Encoding_ZLIBHEX_Text);
            this.cbEncoding.Items.Add(Properties.Resources.ConnectionVNCProperties_Encoding_ZRLE_Text);

            this.chkCopyRect.Text = Properties.Resources.ConnectionVNCProperties_CheckBoxCopyRect_Text;
            this.chkSharedConnection.Text = Properties.Resources.ConnectionVNCProperties_CheckBoxSharedConnection_Text;

            // proxy
            this.cbProxyType.Items.Clear();
            // Index 0 is the None entry; cbProxyType_SelectedIndexChanged disables the proxy
            // fields when it is selected.
            this.cbProxyType.Items.Add(Properties.Resources.ConnectionVNCProperties_ProxyType_None_Text);
            this.cbProxyType.Items.Add(Properties.Resources.ConnectionVNCProperties_ProxyType_SOCKS5_Text);
            this.cbProxyType.Items.Add(Properties.Resources.ConnectionVNCProperties_ProxyType_HTTP_Text);
            this.cbProxyType.Items.Add(Properties.Resources.ConnectionVNCProperties_ProxyType_ULTRAVNC_Text);

            this.lblProxy.Text = Properties.Resources.ConnectionVNCProperties_GroupBoxProxySettings_Text;
            this.lblCreds.Text = Properties.Resources.ConnectionVNCProperties_LabelProxyCredentials_Text;
            this.lblProxyType.Text = Properties.Resources.ConnectionVNCProperties_LabelProxyType_Text;
            this.lblProxyIp.Text = Properties.Resources.ConnectionVNCProperties_LabelProxyIPAdress_Text;
            this.lblProxyPort.Text = Properties.Resources.ConnectionVNCProperties_LabelProxyPort_Text;
        }

        private void FillCredLists()
        {
            // Every node in the combo tree, including the None entry, uses the Credential image.
            var collection = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Credentials);
            var credImage = collection.GetItem(ObjectTypes.Credential).ImageIndex;
            
            TreeNodeHelper credHelper = new TreeNodeHelper(TopicTypes.Credentials);
            credHelper.InitializeTreeForCopy(new List<ObjectTypes> { ObjectTypes.Credential });

	        this.comboTreeCredentials.Nodes.Clear();
            this.comboTreeCredentials.ImageList = collection.Images;

            //add empry item
            var noCred = new DevComponents.AdvTree.Node(prileno.vRDCommonLib.Properties.Resources.ComboBox_None_Text);
            noCred.ImageIndex = credImage;
            // A fresh TreeNodeItem gives the None entry an Id for the Params getter to read when
            // no credential is chosen.
            noCred.Tag = new TreeNodeItem();
            this.comboTreeCredentials.Nodes.Add(noCred);
            
            // If no copy of the credential tree comes back, the combo tree holds only the None
            // entry.
            var internalCredTree = credHelper.GetTreeNodeCopyFromInternalTree(0, ObjectTypes.Credential);
            if (internalCredTree != null)
            {
                credTreeNodes = internalCredTree.Nodes;
                var credTree = DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection(credTreeNodes);
                foreach (DevComponents.AdvTree.Node item in credTree)
                {
                    this.comboTreeCredentials.Nodes.Add(item);
                }
            }
            // At construction m_Params is a new object, so this selects whatever matches its
            // default ProxyCredentialsId.
            DotNetBarTreeNodeHelper.SelectItemInComboTree(m_Params.ProxyCredentialsId, this.comboTreeCredentials, true);
        }

        #endregion

        #region public Methods

        public bool CsvMode
        {
            set
            {
                // In CSV mode the port cannot be edited; every other field stays editable.
                this.txtPort.Enabled = !value;
            }
        }

        public ConnectionVNCParams Params
        {
            get
            {
                // Reading Params overwrites every field of m_Params with the current control
                // values.
                this.m_Params.Port = this.txtPort.Text;
                this.m_Params.Authentication = (VNCAuthentication)this.cbAuthMode.SelectedIndex;
                this.m_Params.Encoding = (VNCEncoding)this.cbEncoding.SelectedIndex;
                this.m_Params.CopyRect = this.chkCopyRect.Checked;
                this.m_Params.SharedConnection = this.chkSharedConnection.Checked;

                this.m_Params.ProxyType = (VNCProxyType)this.cbProxyType.SelectedIndex;
                int proxyPort;
                // If the proxy port text does not parse, for example an empty box, m_Params keeps
                // its earlier ProxyPort.
                if (int.TryParse(this.txtProxyPort.Text, out proxyPort))
                {
                    this.m_Params.ProxyPort = proxyPort;
                }
                this.m_Params.ProxyIP = this.txtProxyIp.Text;

                // This expects a selected node whose Tag is an ITreeNodeItem. The None entry and
                // the credential nodes from FillCredLists supply one.
                this.m_Params.ProxyCredentialsId = ((ITreeNodeItem)this.comboTreeCredentials.SelectedNode.Tag).Id;

                return this.m_Params;
            }
            set
            {
                // The object is stored by reference, so later reads of Params write into the
                // caller's instance.
                this.m_Params = value;

                this.txtPort.Text = value.Port;
                // This seeds the fallback value that invalid port input reverts to.
                this.m_previousVNCPort = value.Port;

                this.cbAuthMode.SelectedIndex = (int)value.Authentication;
                this.cbEncoding.SelectedIndex = (int)value.Encoding;
                this.chkCopyRect.Checked = value.CopyRect;
                this.chkSharedConnection.Checked = value.SharedConnection;
                // Setting the index raises cbProxyType_SelectedIndexChanged, which enables or
                // disables the proxy fields to match.
                this.cbProxyType.SelectedIndex = (int)value.ProxyType;
                this.txtProxyPort.Text = value.ProxyPort.ToString();
                this.txtProxyIp.Text = value.ProxyIP;

                DotNetBarTreeNodeHelper.SelectItemInComboTree(value.ProxyCredentialsId, this.comboTreeCredentials, true);
            }
        }

        #endregion

        #region Event Methods

        private void txtPort_TextChanged(object sender, EventArgs e)
        {
            // Mono shows the box's text with its prompt characters while the text changes; they
            // stand for digits not typed yet.
            string port = this.txtPort.Text.Replace(this.txtPort.PromptChar, ' ').Trim();
            // An empty box is accepted without touching m_previousVNCPort.
            if (port == string.Empty) { return; }

            var tmpValue = 0;
            try
            {
                // Non-numeric text makes Convert throw, and the previous port is restored.
                tmpValue = Convert.ToInt32(port);
            }
            catch (Exception)
            {
                this.txtPort.Text = this.m_previousVNCPort;
                return;
            }

            // The mask "09999" allows up to five digits, so values such as 70000 or 0 can be
            // typed. For example, "70000" fails the check and the text goes back to the stored
            // value, such as "5900".
            if (tmpValue > 65535 || tmpValue < 1)
            {
                this.txtPort.Text = this.m_previousVNCPort;
                return;
            }

            // The trimmed text is stored, so a later revert puts back the digits without prompt
            // characters.
            this.m_previousVNCPort = port;

        }
        private void txtPort_KeyDown(object sender, KeyEventArgs e)
        {
            // Stopps the space from entereing into the textbox
            if ((e.KeyCode.ToString() == "Space") )
            {
                e.SuppressKeyPress = true;
            }
        }

        #endregion

        private void cbProxyType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Any choice other than the None entry at index 0 enables the proxy fields. The type
            // label is disabled too, while the type combo box stays enabled so the user can pick
            // another type.
            bool show = this.cbProxyType.SelectedIndex != 0;

            this.lblProxyIp.Enabled = show;
            this.lblProxyPort.Enabled = show;
            this.lblProxyType.Enabled = show;
            this.lblCreds.Enabled = show;
            this.txtProxyIp.Enabled = show;
            this.txtProxyPort.Enabled = show;
            this.comboTreeCredentials.Enabled = show;
        }
    }
}
