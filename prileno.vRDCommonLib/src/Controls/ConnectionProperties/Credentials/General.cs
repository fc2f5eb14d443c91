/*
 * Lets the user pick how a connection gets its credentials: inherited from the parent folder, a
 * default credential, or a personal credential, each option being one radio button. The two combo
 * trees are filled from the credentials tree in FillCredLists, and the Params property moves state
 * in both directions between the controls and a ConnectionCredentialsParams held in m_Params. The
 * radio handlers call each other and end in SetCredButtons, so the enabled state of the combos and
 * the New and Edit buttons follows the checked option, the selected personal credential and the
 * security checks. Every control's LostFocus re-reads Params, so m_Params keeps pace with the UI
 * while the user edits.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DevComponents.AdvTree;
using prileno.vCCAPI;
using prileno.vCCCommonLib;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;
using Configuration = prileno.vCCCommonLib.Configuration;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials
{
    public partial class General : UserControl
    {
        /// <summary>
        /// Shared with callers: the Params getter writes into this instance and returns it, and the
        /// setter replaces it with the caller's object.
        /// </summary>
        private ConnectionCredentialsParams m_Params = null;
        /// <summary>
        /// Callback that creates a credential; btnNew_Click expects a non-zero id for the new item
        /// and treats 0 as nothing created.
        /// </summary>
        private event ConnectionControlNew_CredentialDelegate m_New_Credential;
        /// <summary>
        /// Callback that edits the credential with the given id and returns whether anything
        /// changed, which decides if the lists are rebuilt.
        /// </summary>
        private event ConnectionControlEdit_CredentialDelegate m_Edit_Credential;
        /// <summary>
        /// Set once by SetReadOnlyForDefaultConnection and read only in rbDefault_CheckedChanged,
        /// where it keeps the default combo disabled.
        /// </summary>
        private bool m_ReadOnlyForDefaultConnection = false;

        private TreeNodeCollection credTreeNodesDefault = null;

        private TreeNodeCollection credTreeNodesPersonal = null; 
        private TreeNodeHelper m_TreeNodeHelper;

        /// <summary>
        /// Security object id used to check the "ChangeOfDefaultCreds" permission when the default
        /// option is chosen.
        /// </summary>
        private int m_ConnectionId = 0;

        private bool m_MultiEdit = false;

       
        private bool m_SelectedPersonalPrivate = true;

        /// <summary>
        /// Order matters: controls must exist before LoadResources and FillCredLists touch them,
        /// and the selection handlers are attached only after the lists are filled. m_Params is
        /// fresh here, so the first fill selects id 0, the None entry, until Params is set.
        /// </summary>
        public General( TreeNodeHelper treeNodeHelper )
        {
            m_TreeNodeHelper = treeNodeHelper;
            InitializeComponent();

            LoadResources();

            m_Params = new ConnectionCredentialsParams();

            // In file mode the default-credential option is hidden, and the designer tag
            // "MultiEdit:DefaultCredId" on its multi-edit check box is replaced.
            if ( Configuration.GetXmlConfiguration.FileMode )
            {
                rbDefault.Visible = false;
                comboTreeDefaultCreds.Visible = false;
                checkBoxX2.Tag = "TEST";
            }

            FillCredLists( );
            RegisterFocusLostHandlers( Controls );

            comboTreeDefaultCreds.SelectionChanging += new DevComponents.AdvTree.AdvTreeNodeCancelEventHandler( comboTree_SelectionChanging );
            comboTreePersonalCreds.SelectionChanging += new DevComponents.AdvTree.AdvTreeNodeCancelEventHandler( comboTree_SelectionChanging );
            comboTreePersonalCreds.SelectionChanged += new DevComponents.AdvTree.AdvTreeNodeEventHandler( comboTreePersonalCreds_SelectionChanged );

        }

       

        /// <summary>
        /// A new personal selection can change whether Edit is allowed, so the button logic of the
        /// personal option is rerun.
        /// </summary>
        private void comboTreePersonalCreds_SelectionChanged( object sender,
                                                              DevComponents.AdvTree.AdvTreeNodeEventArgs e )
        {
            rbPersonal_CheckedChanged( null, null );
        }


        /// <summary>
        /// Cancels any attempt to select a credentials folder node, so either combo can only end on
        /// a credential entry or on the None entry.
        /// </summary>
        private void comboTree_SelectionChanging( object sender,
                                                  DevComponents.AdvTree.AdvTreeNodeCancelEventArgs e )
        {
            if ( e.Node != null )
            {
                if ( e.Node.Tag is ITreeNodeItem )
                {
                    if ( ( ( ITreeNodeItem ) e.Node.Tag ).ObjectType == ObjectTypes.CredFolder )
                    {
                        e.Cancel = true;
                    }
                }
            }
        }

        /// <summary>
        /// Children are registered before their parent, and each control at every depth gets the
        /// handler.
        /// </summary>
        private void RegisterFocusLostHandlers( System.Windows.Forms.Control.ControlCollection controls )
        {
            foreach ( Control control in controls )
            {
                //    Will die Kinder beim Einsammeln der Werte trotzdem mit zu berücksichtigen
                RegisterFocusLostHandlers( control.Controls );

                control.LostFocus += ValueChanged;
            }
        }

        /// <summary>
        /// The Params getter is called for its side effect: it copies the radio state and both
        /// selected ids into m_Params. The returned value is not needed.
        /// </summary>
        private void ValueChanged( object sender,
                                   EventArgs e )
        {
            var c = Params;
        }

        /// <summary>
        /// Rebuilds both combo trees from a fresh TreeNodeHelper limited to StdCreds, each list
        /// starting with a None entry whose tag is an empty TreeNodeItem, then reselects the ids
        /// held in m_Params.
        /// </summary>
        private void FillCredLists( )
        {
            NodeObjectTypeCollection nodeObjectTypeCollection =
                ModuleAccessor.GetNodeObjectTypeCollection( TopicTypes.Credentials );

            int imageIndex = nodeObjectTypeCollection.GetItem( ObjectTypes.StdCreds ).ImageIndex;
            TreeNodeHelper treeNodeHelper = new TreeNodeHelper( TopicTypes.Credentials );
            treeNodeHelper.InitializeTreeForCopy( new List<ObjectTypes>( ) {ObjectTypes.StdCreds} );

            // The id is read before Clear and written back after it, so the reselect further down
            // uses the id that was held before the rebuild.
            int credSelNodeId = m_Params.DefaultCredId;
            comboTreeDefaultCreds.Nodes.Clear( );
            m_Params.DefaultCredId = credSelNodeId;

            comboTreeDefaultCreds.ImageList = nodeObjectTypeCollection.Images;

            Node noneCredTreeNode = new Node( Resources.ComboBox_None_Text );
            noneCredTreeNode.ImageIndex = imageIndex;
            noneCredTreeNode.Tag = new TreeNodeItem( );
            comboTreeDefaultCreds.Nodes.Add( noneCredTreeNode );

            TreeNode treeNodeCopyFromInternalTree = treeNodeHelper.GetTreeNodeCopyFromInternalTree( 0,
                                                                                                   ObjectTypes.StdCreds );
            if ( treeNodeCopyFromInternalTree != null )
            {
                credTreeNodesDefault = treeNodeCopyFromInternalTree.Nodes;
                // The default list drops every node of type PersonalCredentials, including
                // everything below it.
                RemovePrivateCreds( credTreeNodesDefault );
                NodeCollection items = DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection( credTreeNodesDefault );
                foreach ( Node credNode in items )
                {
                    comboTreeDefaultCreds.Nodes.Add( credNode );
                }
            }

            // Select selected item
            DotNetBarTreeNodeHelper.SelectItemInComboTree( m_Params.DefaultCredId, comboTreeDefaultCreds );

            // Same save and restore as for the default list. After btnNew_Click this is how the
            // new credential's id ends up selected.
            credSelNodeId = m_Params.CredentialsId;
            comboTreePersonalCreds.Nodes.Clear( );
            m_Params.CredentialsId = credSelNodeId;

            comboTreePersonalCreds.ImageList = nodeObjectTypeCollection.Images;

            noneCredTreeNode = new Node( Resources.ComboBox_None_Text );
            noneCredTreeNode.ImageIndex = imageIndex;
            noneCredTreeNode.Tag = new TreeNodeItem( );
            comboTreePersonalCreds.Nodes.Add( noneCredTreeNode );

            // Fetched again rather than reusing credTreeNodesDefault, whose personal credentials
            // were removed above. The personal list keeps them.
            treeNodeCopyFromInternalTree = treeNodeHelper.GetTreeNodeCopyFromInternalTree( 0,
                                                                                           ObjectTypes.StdCreds );
            if ( treeNodeCopyFromInternalTree != null )
            {
                credTreeNodesPersonal = treeNodeCopyFromInternalTree.Nodes;
                NodeCollection items = DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection( credTreeNodesPersonal );
                foreach ( Node credNode in items )
                {
                    comboTreePersonalCreds.Nodes.Add( credNode );
                }
            }

            DotNetBarTreeNodeHelper.SelectItemInComboTree( m_Params.CredentialsId, comboTreePersonalCreds );
        }


        /// <summary>
        /// Walks the tree depth first. A matched node is removed with its subtree, so its children
        /// are not searched, while any other node, tagged or not, is searched further.
        /// </summary>
        private void RemovePrivateCreds( TreeNodeCollection nodes )
        {
            List<TreeNode> privateCreds = new List<TreeNode>( );
            foreach ( TreeNode node in nodes )
            {
                if ( node.Tag is ITreeNodeItem )
                {
                    ITreeNodeItem item = ( ITreeNodeItem ) node.Tag;
                    if ( item.ObjectType == ObjectTypes.PersonalCredentials )
                    {
                        privateCreds.Add( node );
                    }
                    else if ( node.Nodes != null && node.Nodes.Count > 0 )
                    {
                        RemovePrivateCreds( node.Nodes );
                    }
                }
                else if ( node.Nodes != null && node.Nodes.Count > 0 )
                {
                    RemovePrivateCreds( node.Nodes );
                }
            }
            // Removal waits until the loop has ended, so the collection is not changed while it is
            // being enumerated.
            foreach ( TreeNode node in privateCreds )
            {
                nodes.Remove( node );
            }
        }

        /// <summary>
        /// Sets Edit from the selected personal credential. An id of 0, the None entry or no
        /// selection, disables it. Otherwise the credential is loaded to decide whether the
        /// "_Edit_" check runs against PersonalCredentials or StandardCredentials.
        /// </summary>
        private void SetCredButtons()
        {
            int nodeId = 0;
            if ( comboTreePersonalCreds.SelectedNode != null )
            {
                nodeId = ( comboTreePersonalCreds.SelectedNode.Tag as ITreeNodeItem ).Id;
            }
            if ( nodeId > 0 )
            {
                // The store connection is opened only around this single read and closed straight
                // after it.
                StoreManager.StoreProvider.OpenConnection( );
                CredentialsParams credParams = StoreManager.StoreProvider.GetCredentials( nodeId );
                StoreManager.StoreProvider.CloseConnection( );

                ObjectTypes objectType;
                if ( credParams.Private )
                    objectType = ObjectTypes.PersonalCredentials;
                else
                    objectType = ObjectTypes.StandardCredentials;

                btnEdit.Enabled = SecurityAccessor.IsAllowedForSecurityIdent( nodeId, objectType, "_Edit_" );
            }
            else
            {
                btnEdit.Enabled = false;
            }

            // Offline mode always wins for New, overriding whatever rbPersonal_CheckedChanged
            // enabled before calling this method.
            if ( Configuration.GetXmlConfiguration.OfflineMode )
            {
                btnNew.Enabled = false;
            }
        }

        /// <summary>
        /// Replaces the designer texts with resource strings. The used-credentials label stays
        /// empty until ParentFolderId is set.
        /// </summary>
        private void LoadResources( )
        {
            lblAssignedCredentials.Text = Resources.ConnectionSecurityProperties_LabelAssignedCredentials_Text;
            
            rbInherited.Text = Resources.ConnectionSecurityProperties_InheritCredentials_Text;

            rbPersonal.Text = Resources.ConnectionSecurityProperties_LabelPersonalCreds_Text;
            
            rbDefault.Text = Resources.ConnectionSecurityProperties_LabelDefaultCreds_Text;

            btnNew.Text = Resources.ConnectionSecurityProperties_ButtonNew_Text;
            
            btnEdit.Text = Resources.ConnectionSecurityProperties_ButtonEdit_Text;

            lblUsedCreds.Text = "";
        }

        public int ConnectionId
        {
            get { return m_ConnectionId; }
            set { m_ConnectionId = value; }
        }

        public ConnectionControlNew_CredentialDelegate New_Credential
        {
            get { return m_New_Credential; }
            set { m_New_Credential = value; }
        }

        public ConnectionControlEdit_CredentialDelegate Edit_Credential
        {
            get { return m_Edit_Credential; }
            set { m_Edit_Credential = value; }
        }

        /// <summary>
        /// Write-only. -1 leaves the label unchanged; any other value shows the name of the
        /// credentials that GetCredentialsFromHost finds for that id, or the None text if it
        /// returns null.
        /// </summary>
        public int ParentFolderId
        {
            set
            {
                if ( value != -1 )
                {
                    CredentialsParams credParams = StoreManager.GetCredentialsFromHost( value, false );
                    if ( credParams != null )
                        lblUsedCreds.Text = credParams.Name;
                    else
                        lblUsedCreds.Text = Resources.ComboBox_None_Text;
                }
            }
        }

        /// <summary>
        /// Column 0 holds the hidden multi-edit check boxes (rows 1, 4 and 6). It is narrowed to 15
        /// when multi-edit is off. Only turning multi-edit on calls SetMultiEditCheckBoxes, so
        /// turning it off does not reset the check boxes.
        /// </summary>
        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                m_MultiEdit = value;
                
                if ( !m_MultiEdit )
                {
                    tableLayoutPanel1.ColumnStyles[ 0 ].Width = 15;
                }
                else
                {
                    tableLayoutPanel1.ColumnStyles[ 0 ].Width = 25;
                    MultiEditHelper.SetMultiEditCheckBoxes( this, m_MultiEdit );
                }
            }
        }

        /// <summary>
        /// Reads the UI into m_Params and returns that same instance.
        /// </summary>
        public ConnectionCredentialsParams Params
        {
            get
            {
                // If no radio button is checked, CredentialsUsage keeps its earlier value.
                if ( rbInherited.Checked )
                {
                    m_Params.CredentialsUsage = CredentialsUsage.Inherit;
                }
                else if ( rbDefault.Checked )
                {
                    m_Params.CredentialsUsage = CredentialsUsage.Default;
                }
                else if ( rbPersonal.Checked )
                {
                    m_Params.CredentialsUsage = CredentialsUsage.Personal;
                }

                // A missing selection or a tag that is not an ITreeNodeItem yields id 0.
                if ( comboTreeDefaultCreds.SelectedNode != null && comboTreeDefaultCreds.SelectedNode.Tag is ITreeNodeItem )
                    m_Params.DefaultCredId = ( ( ITreeNodeItem ) comboTreeDefaultCreds.SelectedNode.Tag ).Id;
                else
                    m_Params.DefaultCredId = 0;

                if ( comboTreePersonalCreds.SelectedNode != null && comboTreePersonalCreds.SelectedNode.Tag is ITreeNodeItem )
                    m_Params.CredentialsId = ( ( ITreeNodeItem ) comboTreePersonalCreds.SelectedNode.Tag ).Id;
                else
                    m_Params.CredentialsId = 0;

                return m_Params;
            }
            // value must not be null, since its CredentialsUsage is read straight away. Checking a
            // radio button fires its CheckedChanged handler, so the combo and button states update
            // as part of this assignment.
            set
            {
                m_Params = value;

                if ( value.CredentialsUsage == CredentialsUsage.Inherit )
                {
                    rbInherited.Checked = true;
                }
                else if ( value.CredentialsUsage == CredentialsUsage.Default )
                {
                    rbDefault.Checked = true;
                }
                else if ( value.CredentialsUsage == CredentialsUsage.Personal )
                {
                    rbPersonal.Checked = true;
                }

                DotNetBarTreeNodeHelper.SelectItemInComboTree( value.DefaultCredId, comboTreeDefaultCreds );
                DotNetBarTreeNodeHelper.SelectItemInComboTree( value.CredentialsId, comboTreePersonalCreds );

                // A usage of None is resolved from the ids, personal first. For example,
                // CredentialsId 0 and DefaultCredId 7 checks rbDefault, and both ids 0 checks
                // rbInherited.
                if ( m_Params.CredentialsUsage == CredentialsUsage.None )
                {
                    if ( value.CredentialsId > 0 )
                        rbPersonal.Checked = true;
                    else if ( value.DefaultCredId > 0 )
                        rbDefault.Checked = true;
                    else
                        rbInherited.Checked = true;
                }
            }
        }

        /// <summary>
        /// Does nothing if no New_Credential callback was set. The argument true is passed to the
        /// callback unchanged.
        /// </summary>
        private void btnNew_Click( object sender,
                                   EventArgs e )
        {
            if ( m_New_Credential != null )
            {
                int id = m_New_Credential(true);
                if ( id != 0 )
                {
                    // Stored before FillCredLists, which keeps this id across its Clear and then
                    // selects it. For example, a returned id of 42 leaves node 42 selected in the
                    // personal combo.
                    m_Params.CredentialsId = id;
                    m_TreeNodeHelper.InitializeTreeForCopy(
                        new List<ObjectTypes>
                            {
                                ObjectTypes.StdCreds,
                                ObjectTypes.PersonalCreds
                            } );

                    FillCredLists( );
                }
            }
        }

        /// <summary>
        /// Uses the selected personal node's id. Edit is only enabled by SetCredButtons when a node
        /// with id &gt; 0 is selected.
        /// </summary>
        private void btnEdit_Click( object sender,
                                    EventArgs e )
        {
            if ( m_Edit_Credential != null )
            {
                bool edited =
                    m_Edit_Credential( ( ( ITreeNodeItem ) comboTreePersonalCreds.SelectedNode.Tag ).Id );
                if ( edited )
                {
                    FillCredLists( );
                }
            }
        }

        /// <summary>
        /// Disables both combos, then runs the personal handler. Because rbPersonal is now
        /// unchecked, that handler disables New and Edit before SetCredButtons recomputes Edit.
        /// </summary>
        private void rbInherit_CheckedChanged( object sender,
                                               EventArgs e )
        {
            if ( rbInherited.Checked )
            {
                rbDefault.Checked = false;
                rbPersonal.Checked = false;
                comboTreePersonalCreds.Enabled = false;
                comboTreeDefaultCreds.Enabled = false;
                rbPersonal_CheckedChanged( null, null );
            }
        }

        private void rbDefault_CheckedChanged( object sender,
                                               EventArgs e )
        {
            if ( rbDefault.Checked )
            {
                rbPersonal.Checked = false;
                rbInherited.Checked = false;
                comboTreePersonalCreds.Enabled = false;
                // The default combo stays locked when the control was made read-only for the
                // default connection or when this connection lacks the "ChangeOfDefaultCreds"
                // permission.
                if ( m_ReadOnlyForDefaultConnection ||
                     !SecurityAccessor.IsAllowedForSecurityIdent( m_ConnectionId, ObjectTypes.Credential,
                                                                  "ChangeOfDefaultCreds" ) )
                {
                    comboTreeDefaultCreds.Enabled = false;
                }
                else
                    comboTreeDefaultCreds.Enabled = true;

                rbPersonal_CheckedChanged( null, null );
            }
        }

        /// <summary>
        /// Also called with null arguments from the other radio handlers and from the personal
        /// selection handler, so it must not use sender or e.
        /// </summary>
        private void rbPersonal_CheckedChanged( object sender,
                                                EventArgs e )
        {
            if ( rbPersonal.Checked )
            {
                rbDefault.Checked = false;
                rbInherited.Checked = false;
                comboTreePersonalCreds.Enabled = true;
                comboTreeDefaultCreds.Enabled = false;

                // The -1 id checks the right to create personal credentials in general, not on a
                // specific item.
                if ( SecurityAccessor.IsAllowedForSecurityIdent( -1, ObjectTypes.PersonalCredentials,
                                                                 "_CreateSubItems_" ) )
                {
                    btnNew.Enabled = true;
                }

                int credId = 0;
                if ( comboTreePersonalCreds.SelectedNode != null )
                {
                    credId = ( comboTreePersonalCreds.SelectedNode.Tag as ITreeNodeItem ).Id;
                }

                if ( credId > 0 )
                {
                    StoreManager.StoreProvider.OpenConnection( );
                    CredentialsParams credParams = StoreManager.StoreProvider.GetCredentials( credId );
                    StoreManager.StoreProvider.CloseConnection( );

                    ObjectTypes objectType;
                    if ( credParams.Private )
                        objectType = ObjectTypes.PersonalCredentials;
                    else
                        objectType = ObjectTypes.StandardCredentials;

                    if ( SecurityAccessor.IsAllowedForSecurityIdent( credId, objectType, "_Edit_" ) )
                    {
                        btnEdit.Enabled = true;
                    }
                }
            }
            else
            {
                btnNew.Enabled = false;
                btnEdit.Enabled = false;
            }

            // Runs whichever option is checked, so the final Edit state depends only on the
            // selected personal credential and the "_Edit_" permission. New stays as set above
            // unless offline mode disables it.
            SetCredButtons( );
        }

        /// <summary>
        /// One-way switch with no reset. It takes effect on the next check of rbDefault and does
        /// not change the combo if the default option is already checked.
        /// </summary>
        internal void SetReadOnlyForDefaultConnection( )
        {
            m_ReadOnlyForDefaultConnection = true;
        }
    }
}
