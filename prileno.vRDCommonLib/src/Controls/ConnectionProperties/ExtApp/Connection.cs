/*
 * Property page for choosing the one external application a connection starts and the port to hand
 * on, from 0 to 65535. The constructor builds the layout through PropertyPageLayout and fills the
 * application tree with a None entry, then the application folders. It also registers a focus-lost
 * callback that reads Params. The Params setter keeps the caller's instance and shows its app id
 * and port. Each getter read writes the current selection and port back into that same instance.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using DevComponents.DotNetBar.Controls;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.ExtApp
{
    /// <summary>
    /// Edits which external application a connection starts, and the port it hands on.
    /// </summary>
    public class Connection : UserControl
    {
        private TableLayoutPanel tableLayoutPanel1;
        private ComboTree comboTreeExtApp;
        private NumericUpDown numPort;
        private ConnectionExtAppParams m_Params = new ConnectionExtAppParams();
        private bool m_MultiEdit;

        public Connection(TreeNodeHelper treeNodeHelper)
        {
            InitializeComponent();
            FillExtAppList();
            // The callback reads Params only for its side effect: the getter copies the selected
            // app and the port into m_Params.
            PropertyPageLayout.WriteOnFocusLost(this, delegate { var p = Params; });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = PropertyPageLayout.Create(this);
            this.comboTreeExtApp = new ComboTree();
            this.numPort = new NumericUpDown { Maximum = 65535 };
            PropertyPageLayout.AddHeading(this.tableLayoutPanel1, Resources.ConnectionProperties_TabPageExtApp_Text);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ExtAppId", Resources.ConnectionExtAppProperties_LabelExtApp_Text, this.comboTreeExtApp);
            PropertyPageLayout.AddRow(this.tableLayoutPanel1, "ExtAppPort", Resources.ConnectionExtAppProperties_LabelPort_Text, this.numPort);
            this.Name = "Connection";
        }

        /// <summary>
        /// None first, then the application folders and applications, as the general page lists
        /// them for the applications started before and after a connection.
        /// </summary>
        private void FillExtAppList()
        {
            NodeObjectTypeCollection ntypes = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Debug);
            TreeNodeHelper treeNodeHelper = new TreeNodeHelper(TopicTypes.Debug);
            treeNodeHelper.InitializeTreeForCopy(new List<ObjectTypes> { ObjectTypes.Impl_vRDObjectType_vRDComputerFolder });
            comboTreeExtApp.Nodes.Clear();
            comboTreeExtApp.ImageList = ntypes.Images;
            DevComponents.AdvTree.Node noneNode = new DevComponents.AdvTree.Node(Resources.ComboBox_None_Text);
            noneNode.ImageIndex = ntypes.GetItem(ObjectTypes.Impl_vRDObjectType_vRDComputerFolder).ImageIndex;
            // None carries a fresh TreeNodeItem as its Tag, and the Params getter takes the id
            // from the selected node's Tag.
            noneNode.Tag = new TreeNodeItem();
            comboTreeExtApp.Nodes.Add(noneNode);
            // A null root leaves None as the only entry in the tree.
            TreeNode appRoot = treeNodeHelper.GetTreeNodeCopyFromInternalTree(0, ObjectTypes.Impl_vRDObjectType_vRDComputerFolder);
            if (appRoot != null)
            {
                foreach (DevComponents.AdvTree.Node node in DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection(appRoot.Nodes))
                    comboTreeExtApp.Nodes.Add(node);
            }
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

        public ConnectionExtAppParams Params
        {
            get
            {
                // Without a selected node whose Tag is an ITreeNodeItem, ExternalAppId keeps its
                // previous value, such as the one passed to the setter.
                if (comboTreeExtApp.SelectedNode != null && comboTreeExtApp.SelectedNode.Tag is ITreeNodeItem)
                    m_Params.ExternalAppId = ((ITreeNodeItem)comboTreeExtApp.SelectedNode.Tag).Id;
                m_Params.Port = (int)numPort.Value;
                return m_Params;
            }
            set
            {
                m_Params = value;
                DotNetBarTreeNodeHelper.SelectItemInComboTree(value.ExternalAppId, comboTreeExtApp);
                // The NumericUpDown accepts 0 to 65535, so a stored port outside that range throws
                // when it is assigned here.
                numPort.Value = value.Port;
            }
        }
    }
}
