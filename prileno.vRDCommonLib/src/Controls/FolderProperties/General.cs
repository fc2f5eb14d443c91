/*
 * Edits one folder's general settings and credential choice, and writes the edited values back
 * into a FolderParams object. The FolderParams setter fills every control from a params object,
 * and the getter copies the controls back into that same object and returns it. A LostFocus hook
 * on every nested control calls the getter, so the held object follows the UI as focus moves. The
 * three credential radio buttons uncheck one another and enable the two credential trees and the
 * New/Edit buttons. New and Edit call delegates supplied by the host and then rebuild both trees.
 * A reentrancy flag keeps colour changes made in code from switching the tab colour style to
 * Custom.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;
using prileno.vCCCommonLib.Configuration;
using System.Drawing;


namespace prileno.vRDCommonLib.Controls.FolderProperties
{
    public partial class General : UserControl
    {
        /// <summary>
        /// Signature of DisplayNameChanged; it receives the name box's current text.
        /// </summary>
        public delegate void DisplayNameEventHandler(string newName);

        /// <summary>
        /// Shared params object: the getter writes into it and returns this same instance, and the
        /// setter replaces it with the caller's object.
        /// </summary>
        private FolderParams m_FolderParams;
        /// <summary>
        /// Set only by the ReadOnly setter; when true, choosing default credentials leaves the
        /// default tree disabled.
        /// </summary>
        private bool m_ReadOnlyForDefaultCred;
        /// <summary>
        /// True while code changes the picker colour, so that
        /// colorPickerButtonTabStyle_SelectedColorChanged does not treat the change as a user
        /// choice of Custom.
        /// </summary>
        private bool m_ColorSetByCode = false;
        /// <summary>
        /// Last credential tree copy used for the default list, after private credentials were
        /// removed from it.
        /// </summary>
        private TreeNodeCollection credTreeNodesDefault;
        private TreeNodeCollection credTreeNodesPersonal;

        public General()
        {
            InitializeComponent();

            // Items go in Inherit, Custom, Random order because the getter casts SelectedIndex to
            // TabColorStyle, the setter casts it back, and the index handler treats 0 as inherit
            // and 2 as random.
            comboBoxTabColorStyle.Items.Clear();
            comboBoxTabColorStyle.Items.Add(Resources.TabColorStyle_Inherit);
            comboBoxTabColorStyle.Items.Add(Resources.TabColorStyle_Custom);
            comboBoxTabColorStyle.Items.Add(Resources.TabColorStyle_Random);

            m_FolderParams = new FolderParams();

            // In file mode the default-credential radio and its tree (rows 8 and 9 of the layout)
            // are hidden, and their rows shrink to zero height so no gap remains.
            if (GetXmlConfiguration.FileMode)
            {
                radioButtonDefault.Visible = false;
                comboTreeDefaultCreds.Visible = false;
                tableLayoutPanel1.RowStyles[8].Height = 0;
                tableLayoutPanel1.RowStyles[9].Height = 0;
            }

            comboBoxTabColorStyle.SelectedIndexChanged += comboBoxTabColorStyle_SelectedIndexChanged;
            colorPickerButtonTabStyle.SelectedColorChanged += colorPickerButtonTabStyle_SelectedColorChanged;
            colorPickerButtonTabStyle.LocalizeString += colorPickerButtonTabStyle_LocalizeString;
            // Both trees share one SelectionChanging handler, which blocks the selection of
            // configuration nodes.
            comboTreeDefaultCreds.SelectionChanging += comboTree_SelectionChanging;
            comboTreePersonalCreds.SelectionChanging += comboTree_SelectionChanging;

            comboTreePersonalCreds.SelectionChanged += comboTreePersonalCreds_SelectionChanged;

            radioButtonDefault.CheckedChanged += radioButtonDefault_CheckedChanged;
            radioButtonInherit.CheckedChanged += radioButtonInherit_CheckedChanged;
            radioButtonPersonal.CheckedChanged += radioButtonPersonal_CheckedChanged;

            m_tbName.TextChanged += new EventHandler(m_tbName_TextChanged);
            m_bEdit.Click += m_bEdit_Click;
            m_bNew.Click += m_bNew_Click;


            LoadResources();
            // Walks the whole control tree, so this must run after InitializeComponent has created
            // every child control.
            RegisterFocusLostHandlers(Controls);
        }

        /// <summary>
        /// Called by the New button with true; it returns the new credential id, or 0 when nothing
        /// was created. When null, New does nothing.
        /// </summary>
        public FolderControlNew_CredentialDelegate New_Credential
        {
            get { return m_New_Credential; }
            set { m_New_Credential = value; }
        }

        private FolderControlNew_CredentialDelegate m_New_Credential;

        /// <summary>
        /// Called by the Edit button with the selected personal credential id; a true result makes
        /// the trees rebuild. When null, Edit does nothing.
        /// </summary>
        public FolderControlEdit_CredentialDelegate Edit_Credential
        {
            get { return m_Edit_Credential; }
            set { m_Edit_Credential = value; }
        }

        private FolderControlEdit_CredentialDelegate m_Edit_Credential;

        /// <summary>
        /// Write-only, and only true has an effect. With the "ChangeOfCreds" right, only the name,
        /// description, colour and image controls are locked and the credential controls stay
        /// usable. Without that right, the whole control is disabled. Checks run against
        /// m_FolderParams.Id, so set FolderParams first.
        /// </summary>
        public bool ReadOnly
        {
            set
            {
                if (value)
                {
                    if (SecurityAccessor.IsAllowedForSecurityIdent(m_FolderParams.Id,
                                                                               ObjectTypes.Folder,
                                                                               "ChangeOfCreds"))
                    {
                        m_tbName.Enabled = false;
                        m_tbDescription.Enabled = false;
                        colorPickerButtonTabStyle.Enabled = false;
                        comboBoxTabColorStyle.Enabled = false;
                        comboBoxExImage.Enabled = false;
                        labelDescription.Enabled = false;
                        labelName.Enabled = false;
                        labelTabColor.Enabled = false;

                        // Records whether the default-credential tree may still be enabled later,
                        // when radioButtonDefault_CheckedChanged runs.
                        if (SecurityAccessor.IsAllowedForSecurityIdent(m_FolderParams.Id,
                                                                       ObjectTypes.Folder,
                                                                       "ChangeOfDefaultCreds"))
                        {
                            m_ReadOnlyForDefaultCred = false;
                        }
                        else
                        {
                            m_ReadOnlyForDefaultCred = true;
                        }
                    }
                    else
                    {
                        Enabled = false;
                    }
                }
            }
        }

        /// <summary>
        /// Write-only; true locks the name, the image and the inherit option, and false changes
        /// nothing.
        /// </summary>
        public bool RootFolder
        {
            set
            {
                if (value)
                {
                    m_tbName.Enabled = false;
                    radioButtonInherit.Enabled = false;
                    comboBoxExImage.Enabled = false;
                }
            }
        }

        /// <summary>
        /// -1 leaves the label as it is (empty after LoadResources). Any other id shows the name of
        /// the credentials looked up for that parent, or the "none" text when the lookup gives
        /// null.
        /// </summary>
        public int ParentFolderId
        {
            set
            {
                if (value != -1)
                {
                    var creds = StoreManager.GetCredentialsFromHost(value, false);
                    labelUsedCred.Text = creds != null ? creds.Name : Resources.ComboBox_None_Text;
                }
            }
        }

        /// <summary>
        /// The getter reads the controls into m_FolderParams and returns that same object, so
        /// callers that keep the reference see later edits. The setter rebuilds the image list and
        /// both credential trees before it fills the controls.
        /// </summary>
        public FolderParams FolderParams
        {
            get
            {
                m_FolderParams.Name = m_tbName.Text;
                m_FolderParams.Description = m_tbDescription.Text;
                // Needs a selected image item. The setter makes sure of one by falling back to
                // index 0.
                m_FolderParams.ImageId = ((DevComponents.Editors.ComboItem)comboBoxExImage.SelectedItem).Tag.ToString();


                // If no radio is checked, CredentialsUsage keeps whatever value it already had.
                if (radioButtonInherit.Checked)
                {
                    m_FolderParams.CredentialsUsage = CredentialsUsage.Inherit;
                }
                else if (radioButtonDefault.Checked)
                {
                    m_FolderParams.CredentialsUsage = CredentialsUsage.Default;
                }
                else if (radioButtonPersonal.Checked)
                {
                    m_FolderParams.CredentialsUsage = CredentialsUsage.Personal;
                }

                // A missing selection, or a node whose Tag is not an ITreeNodeItem, is stored as
                // id 0.
                if ((comboTreeDefaultCreds.SelectedNode != null) && (comboTreeDefaultCreds.SelectedNode.Tag is ITreeNodeItem))
                {
                    m_FolderParams.DefaultCredId = ((ITreeNodeItem)comboTreeDefaultCreds.SelectedNode.Tag).Id;
                }
                else
                {
                    m_FolderParams.DefaultCredId = 0;

                }

                if ((comboTreePersonalCreds.SelectedNode != null) && (comboTreePersonalCreds.SelectedNode.Tag is ITreeNodeItem))
                {
                    m_FolderParams.CredentialsId = ((ITreeNodeItem)comboTreePersonalCreds.SelectedNode.Tag).Id;
                }
                else
                {
                    m_FolderParams.CredentialsId = 0;
                }

                // Casts the combo position straight to the enum, so it relies on the item order
                // set in the constructor.
                m_FolderParams.TabColorStyle = (TabColorStyle)comboBoxTabColorStyle.SelectedIndex;
                m_FolderParams.TabColor = System.Drawing.ColorTranslator.ToHtml(colorPickerButtonTabStyle.SelectedColor);
                

              
                m_FolderParams.SortAlpha = checkBoxSort.Checked;

                
                
                return m_FolderParams;
            }

            // Order matters: m_FolderParams must be assigned before FillCredLists, because that
            // method reads the ids from it. The colour is set under m_ColorSetByCode so the style
            // is not forced to Custom.
            set
            {
                comboBoxExImage.Items.Clear();
                ImagesForTypeHelper.GetImageListForType(comboBoxExImage, ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Remote), ObjectTypes.Folder);

                m_FolderParams = value;

                FillCredLists();

                m_tbName.Text = m_FolderParams.Name;
                m_tbDescription.Text = m_FolderParams.Description;
                m_ColorSetByCode = true;
                // With an inherited style the picker shows the parent's colour. "Random" has no
                // fixed colour, and FromHtml of an empty string gives Color.Empty, which clears
                // the picker.
                if (m_FolderParams.TabColorStyle == TabColorStyle.Inherit)
                {
                    if (m_FolderParams.InheritedTabColor != "Random")
                    {
                        colorPickerButtonTabStyle.SelectedColor = System.Drawing.ColorTranslator.FromHtml(m_FolderParams.InheritedTabColor);
                    }
                    else
                    {
                        colorPickerButtonTabStyle.SelectedColor = System.Drawing.ColorTranslator.FromHtml(string.Empty);
                    }
                }
                else
                {
                    colorPickerButtonTabStyle.SelectedColor = System.Drawing.ColorTranslator.FromHtml(m_FolderParams.TabColor);

                }

                // Setting the index raises comboBoxTabColorStyle_SelectedIndexChanged, which for
                // Inherit and Random sets the picker colour again under its own flag.
                comboBoxTabColorStyle.SelectedIndex = (int)m_FolderParams.TabColorStyle;
                m_ColorSetByCode = false;



                // Each radio's CheckedChanged handler unchecks the other two and updates the trees
                // and buttons, so checking one is enough.
                if (value.CredentialsUsage == CredentialsUsage.Inherit)
                {
                    radioButtonInherit.Checked = true;
                }
                else if (value.CredentialsUsage == CredentialsUsage.Default)
                {
                    radioButtonDefault.Checked = true;
                }
                else if (value.CredentialsUsage == CredentialsUsage.Personal)
                {
                    radioButtonPersonal.Checked = true;
                }

                // Reselects the stored ids. The radio handlers above may have changed the tree
                // selection state while running.
                DotNetBarTreeNodeHelper.SelectItemInComboTree(value.DefaultCredId, comboTreeDefaultCreds);
                DotNetBarTreeNodeHelper.SelectItemInComboTree(value.CredentialsId, comboTreePersonalCreds);


                // Image items are matched by comparing their Tag as a string with ImageId.
                foreach (DevComponents.Editors.ComboItem item in comboBoxExImage.Items)
                {
                    if (item.Tag.ToString() == m_FolderParams.ImageId)
                    {
                        comboBoxExImage.SelectedItem = item;
                        break;
                    }
                }

                // When no item matches ImageId, the first image is used, so the getter always
                // finds a selection.
                if (comboBoxExImage.SelectedIndex < 0)
                {
                    comboBoxExImage.SelectedIndex = 0;

                }
                // When no usage was stored, it is taken from the ids. A personal id above 0 wins,
                // then a default id above 0, else inherit. For example, CredentialsId 0 with
                // DefaultCredId 5 checks the default radio.
                if (m_FolderParams.CredentialsUsage == CredentialsUsage.None)
                {
                    if (value.CredentialsId > 0)
                    {
                        radioButtonPersonal.Checked = true;
                    }
                    else
                    {
                        if (value.DefaultCredId > 0)
                        {
                            radioButtonDefault.Checked = true;
                        }
                        else
                        {
                            radioButtonInherit.Checked = true;
                        }
                    }
                }

                checkBoxSort.Checked = value.SortAlpha;
            }
        }

        /// <summary>
        /// Recurses depth-first, so controls nested in the table layout are hooked too, not only
        /// the direct children.
        /// </summary>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control control in controls)
            {
                RegisterFocusLostHandlers(control.Controls);
                control.LostFocus += ValueChanged;
            }
        }


        /// <summary>
        /// Reading the getter copies the current control values into the shared m_FolderParams. The
        /// returned value itself is not needed.
        /// </summary>
        private void ValueChanged(object sender, EventArgs e)
        {
            FolderParams temp = FolderParams;
        }

        private void LoadResources()
        {
            labelGeneral.Text = Resources.FolderProperties_LabelGeneral;
            labelName.Text = Resources.FolderProperties_LabelName_Text;
            labelDescription.Text = Resources.FolderProperties_LabelDescription_Text;
            labelCredentials.Text = Resources.FolderProperties_GroupBoxCredentials_Text;
            radioButtonInherit.Text = Resources.FolderProperties_InheritCredentials_Text;
            radioButtonPersonal.Text = Resources.ConnectionSecurityProperties_LabelPersonalCreds_Text;
            radioButtonDefault.Text = Resources.ConnectionSecurityProperties_LabelDefaultCreds_Text;
            m_bNew.Text = Resources.FolderProperties_ButtonNew_Text;
            m_bEdit.Text = Resources.FolderProperties_ButtonEdit_Text;
            labelTabColor.Text = Resources.FolderProperties_LabelTabColor_Text;
            
            // Left empty until ParentFolderId supplies the inherited credential name.
            labelUsedCred.Text = string.Empty;
        }

        /// <summary>
        /// Rebuilds both credential trees, each starting with a "none" node, from a copy of the
        /// credential-group tree rooted at id 0. The default tree leaves out private credentials
        /// and the personal tree keeps them. Both are then set to the ids stored in m_FolderParams.
        /// </summary>
        private void FillCredLists()
        {
            var imageCollection = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Remote);
            int credImage = imageCollection.GetItem(ObjectTypes.CredentialsGroup).ImageIndex;
            var credTreeHelper = new TreeNodeHelper(TopicTypes.Remote);
            credTreeHelper.InitializeTreeForCopy(new System.Collections.Generic.List<ObjectTypes> { ObjectTypes.CredentialsGroup });

            // The id is saved before the tree is cleared and written back afterwards, so it stays
            // what it was before the clear even if code that runs during the clear resets it.
            int credId = m_FolderParams.DefaultCredId;
            comboTreeDefaultCreds.Nodes.Clear();
            m_FolderParams.DefaultCredId = credId;

            comboTreeDefaultCreds.ImageList = imageCollection.Images;

            var treeNodeItemNone = new DevComponents.AdvTree.Node(Resources.ComboBox_None_Text) { ImageIndex = credImage };
            // The "none" entry gets an empty TreeNodeItem so that code casting Tag to
            // ITreeNodeItem also works on it.
            treeNodeItemNone.Tag = new TreeNodeItem();
            comboTreeDefaultCreds.Nodes.Add(treeNodeItemNone);
            

            var treeNode = credTreeHelper.GetTreeNodeCopyFromInternalTree(0, ObjectTypes.CredentialsGroup);
            if (treeNode != null)
            {
                credTreeNodesDefault = treeNode.Nodes;
                // Prunes this copy in place, so the personal list below fetches a fresh, unpruned
                // copy instead of reusing it.
                RemovePrivateCreds(credTreeNodesDefault);

                var nodes = DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection(credTreeNodesDefault);

                foreach (DevComponents.AdvTree.Node node in nodes)
                {
                    comboTreeDefaultCreds.Nodes.Add(node);
                }
            }

            DotNetBarTreeNodeHelper.SelectItemInComboTree(m_FolderParams.DefaultCredId, comboTreeDefaultCreds);

            credId = m_FolderParams.CredentialsId;

            comboTreePersonalCreds.Nodes.Clear();
            m_FolderParams.CredentialsId = credId;

            comboTreePersonalCreds.ImageList = imageCollection.Images;

            var tnil = new DevComponents.AdvTree.Node(Resources.ComboBox_None_Text) { ImageIndex = credImage };
            tnil.Tag = new TreeNodeItem();
            comboTreePersonalCreds.Nodes.Add(tnil);

            treeNode = credTreeHelper.GetTreeNodeCopyFromInternalTree(0, ObjectTypes.CredentialsGroup);
            if (treeNode != null)
            {
                credTreeNodesPersonal = treeNode.Nodes;


                var nodes = DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection(credTreeNodesPersonal);

                foreach (DevComponents.AdvTree.Node node in nodes)
                {
                    comboTreePersonalCreds.Nodes.Add(node);
                }
            }

            DotNetBarTreeNodeHelper.SelectItemInComboTree(m_FolderParams.CredentialsId, comboTreePersonalCreds);
        }

        /// <summary>
        /// Removes private-credential nodes at any depth. Children of a removed node go with it, so
        /// recursion only enters nodes that are kept.
        /// </summary>
        private void RemovePrivateCreds(TreeNodeCollection nodes)
        {
            var nodesToRemove = new System.Collections.Generic.List<TreeNode>();
            foreach (TreeNode node in nodes)
            {
                if ((node.Tag is ITreeNodeItem) && (((ITreeNodeItem)node.Tag).ObjectType == ObjectTypes.PrivateCredentials))
                {
                    nodesToRemove.Add(node);
                }
                else if ((node.Nodes != null) && (node.Nodes.Count > 0))
                {
                    RemovePrivateCreds(node.Nodes);
                }
            }
            // Removal waits until the loop has ended, so the collection is not changed while it is
            // being enumerated.
            foreach (var node in nodesToRemove)
            {
                nodes.Remove(node);
            }
        }


        /// <summary>
        /// Enables Edit only when the personal tree has a credential selected (id above 0) and the
        /// user holds "_Edit_" on it. The right is checked against the private or user credential
        /// type, taken from the stored record. Offline mode always disables New.
        /// </summary>
        private void SetCredButtons()
        {

            int credentialsId = 0;
            if (comboTreePersonalCreds.SelectedNode != null)
            {
                credentialsId = ((ITreeNodeItem)comboTreePersonalCreds.SelectedNode.Tag).Id;
            }

            if (credentialsId > 0)
            {
                // Opens the store connection just for this single read and closes it again right
                // after.
                StoreManager.StoreProvider.OpenConnection();
                var creds = StoreManager.StoreProvider.GetCredentials(credentialsId);
                StoreManager.StoreProvider.CloseConnection();


                if (SecurityAccessor.IsAllowedForSecurityIdent(credentialsId,
                                                               creds.Private
                                                               ? ObjectTypes.PrivateCredentials
                                                               : ObjectTypes.UserCredentials, "_Edit_"))
                {
                    m_bEdit.Enabled = true;
                }
                else
                {
                    m_bEdit.Enabled = false;
                }
            }
            else
            {
                m_bEdit.Enabled = false;
            }

            if (GetXmlConfiguration.OfflineMode)
            {
                m_bNew.Enabled = false;
            }
        }

        private bool m_SelectedPersonalPrivate = true;

        public event DisplayNameEventHandler DisplayNameChanged;

        /// <summary>
        /// Raised on every keystroke, so listeners receive each intermediate name.
        /// </summary>
        private void m_tbName_TextChanged(object sender, EventArgs e)
        {
            if (DisplayNameChanged != null)
            {
                DisplayNameChanged(m_tbName.Text);
            }
        }

        private void m_bNew_Click(object sender, EventArgs e)
        {
            if (m_New_Credential != null)
            {
                // A returned 0 means no credential was created, and the current state is kept.
                int credId = m_New_Credential(true);
                if (credId != 0)
                {
                    // The new id is stored first, so FillCredLists selects the new credential in
                    // the rebuilt personal tree.
                    m_FolderParams.CredentialsId = credId;
                    FillCredLists();
                }
            }
        }

        private void m_bEdit_Click(object sender, EventArgs e)
        {
            // Relies on Edit being enabled only when a personal node is selected, since
            // SelectedNode is read without a null check.
            if ((m_Edit_Credential != null) && (m_Edit_Credential(((ITreeNodeItem)comboTreePersonalCreds.SelectedNode.Tag).Id)))
            {
                FillCredLists();
            }
        }

        private void m_cbInheritCredentials_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonInherit.Checked)
            {
                comboTreePersonalCreds.Enabled = false;
                m_bNew.Enabled = false;
                m_bEdit.Enabled = false;
                labelUsedCred.Visible = true;
            }
            else
            {


                comboTreePersonalCreds.Enabled = true;
                m_bNew.Enabled = true;
                m_bEdit.Enabled = true;
                labelUsedCred.Visible = false;
            }


            SetCredButtons();
        }

        /// <summary>
        /// Inherit disables both trees. The personal handler then runs with the personal radio
        /// unchecked, which resets New and Edit.
        /// </summary>
        private void radioButtonInherit_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonInherit.Checked)
            {
                radioButtonDefault.Checked = false;
                radioButtonPersonal.Checked = false;
                comboTreePersonalCreds.Enabled = false;
                comboTreeDefaultCreds.Enabled = false;
                radioButtonPersonal_CheckedChanged(null, null);
            }

        }
        /// <summary>
        /// The default tree becomes editable only when the ReadOnly setter left
        /// m_ReadOnlyForDefaultCred false and the "ChangeOfDefaultCreds" right also holds for this
        /// folder.
        /// </summary>
        private void radioButtonDefault_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonDefault.Checked)
            {
                radioButtonPersonal.Checked = false;
                radioButtonInherit.Checked = false;
                comboTreePersonalCreds.Enabled = false;
                if (m_ReadOnlyForDefaultCred || !SecurityAccessor.IsAllowedForSecurityIdent(m_FolderParams.Id, ObjectTypes.Folder, "ChangeOfDefaultCreds"))
                {
                    comboTreeDefaultCreds.Enabled = false;
                }
                else
                {
                    comboTreeDefaultCreds.Enabled = true;
                }
                radioButtonPersonal_CheckedChanged(null, null);
            }
        }
        /// <summary>
        /// Also called directly with null arguments by the other radio handlers and by the personal
        /// tree's SelectionChanged, so that New and Edit are worked out again.
        /// </summary>
        private void radioButtonPersonal_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonPersonal.Checked)
            {
                radioButtonDefault.Checked = false;
                radioButtonInherit.Checked = false;
                comboTreePersonalCreds.Enabled = true;
                comboTreeDefaultCreds.Enabled = false;
                // Checked with id -1, meaning the right to create private credentials in general
                // rather than for one item.
                if (SecurityAccessor.IsAllowedForSecurityIdent(-1, ObjectTypes.PrivateCredentials, "_CreateSubItems_"))
                {
                    m_bNew.Enabled = true;
                }

                

                int credId = 0;
                if (comboTreePersonalCreds.SelectedNode != null)
                {
                    credId = ((ITreeNodeItem)comboTreePersonalCreds.SelectedNode.Tag).Id;
                }

                if (credId > 0)
                {
                    StoreManager.StoreProvider.OpenConnection();
                    var creds = StoreManager.StoreProvider.GetCredentials(credId);
                    StoreManager.StoreProvider.CloseConnection();

                    if (SecurityAccessor.IsAllowedForSecurityIdent(credId,
                                                                   creds.Private ? ObjectTypes.PrivateCredentials : ObjectTypes.UserCredentials, "_Edit_"))
                    {
                        m_bEdit.Enabled = true;
                    }
                }

                
            }
            else
            {
                m_bNew.Enabled = false;
                m_bEdit.Enabled = false;
            }

            // Runs after the branch above, so its Edit decision, based only on the personal tree's
            // selection, is the one that stays.
            SetCredButtons();
        }


        /// <summary>
        /// Index 0 (Inherit) shows the parent's colour, and index 2 (Random) clears the picker.
        /// Index 1 (Custom) keeps the user's colour. The flag stops the picker handler from
        /// switching the style back to Custom.
        /// </summary>
        private void comboBoxTabColorStyle_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (comboBoxTabColorStyle.SelectedIndex == 0)
            {
                m_ColorSetByCode = true;
                if (m_FolderParams.InheritedTabColor != "Random")
                {
                    colorPickerButtonTabStyle.SelectedColor = System.Drawing.ColorTranslator.FromHtml(m_FolderParams.InheritedTabColor);
                }
                else
                {
                    colorPickerButtonTabStyle.SelectedColor = System.Drawing.ColorTranslator.FromHtml(string.Empty);
                }
                m_ColorSetByCode = false;
            }
            else if (comboBoxTabColorStyle.SelectedIndex == 1)
            {
            }
            else if (comboBoxTabColorStyle.SelectedIndex == 2)
            {
                m_ColorSetByCode = true;
                colorPickerButtonTabStyle.SelectedColor = System.Drawing.ColorTranslator.FromHtml(string.Empty);
                m_ColorSetByCode = false;
            }
        }
        /// <summary>
        /// A colour picked by the user switches the style to Custom. Colour changes made in code
        /// are ignored through m_ColorSetByCode.
        /// </summary>
        private void colorPickerButtonTabStyle_SelectedColorChanged(object sender, EventArgs e)
        {
            if (!m_ColorSetByCode)
            {
                if (comboBoxTabColorStyle.SelectedIndex != 1)
                {
                    comboBoxTabColorStyle.SelectedIndex = 1;
                }
            }
        }

        /// <summary>
        /// A new personal selection changes whether Edit is allowed, so the button states are
        /// worked out again.
        /// </summary>
        private void comboTreePersonalCreds_SelectionChanged(object sender, DevComponents.AdvTree.AdvTreeNodeEventArgs e)
        {
            radioButtonPersonal_CheckedChanged(null, null);
        }

        /// <summary>
        /// Cancels any attempt to select a configuration node in either credential tree, so only
        /// credential entries and groups can be chosen.
        /// </summary>
        private void comboTree_SelectionChanging(object sender, DevComponents.AdvTree.AdvTreeNodeCancelEventArgs e)
        {
            if ((e.Node != null) && (e.Node.Tag is ITreeNodeItem) && (((ITreeNodeItem)e.Node.Tag).ObjectType == ObjectTypes.Configuration))
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Supplies the picker's interface strings from the application resources by key, and marks
        /// them handled so the built-in text is not used.
        /// </summary>
        void colorPickerButtonTabStyle_LocalizeString(object sender, DevComponents.DotNetBar.LocalizeEventArgs e)
        {
            e.LocalizedValue = GetResources.Res(e.Key);
            e.Handled = true;
        }

        }
}
