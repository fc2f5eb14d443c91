/*
 * Shows a form for creating or editing one stored credentials record and, when editing, lets the
 * user step through a list of tree items, saving each before moving on. The parameterless
 * constructor defers building the form until StartDialog, so NodeObjectType can be set first. The
 * other two constructors build it at once, either for a new item or for the credentials loaded for
 * a tree item. LoadData fills the properties control and keeps a cloned snapshot in m_OldParams.
 * ValidateData and SaveData compare against that snapshot, write any change to the store, record
 * it in the change log and push the new user name and password to the sessions of connections that
 * use these credentials.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;

using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCCommonLib;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.Helper;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Params;
using static prileno.vRDCommonLib.StoreManager;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.Helper;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// Holds the tree item being edited and its neighbour list, so the previous and next buttons
    /// can move between items while the dialog stays open.
    /// </summary>
    public class CredentialsDialog : Form, ICustomNewDialog, ICredentialsForm
    {
        private System.ComponentModel.IContainer components = null;
        private CredentialsPropertiesControl m_credentialsPropertiesControl;
        private Button m_bCancel;
        private Button m_bOK;
        private Button buttonNext;
        private Button buttonPrevious;
        private CheckBox checkBoxSaveWithoutConfirm;
        private Panel panel1;

        private NewDialogData            m_NewData;
        private INodeObjectType         m_NodeObjectType;
        private ITreeNodeItem           m_CurrentTreeNodeItem;
        private ValidateNewData          m_ValidateNewData;
        /// <summary>
        /// True only after the parameterless constructor, until StartDialog has run
        /// InternalConstruct once.
        /// </summary>
        private bool                     m_RunSpecialConstructor;
        /// <summary>
        /// Clone of the values as loaded; SaveData writes nothing when the edited values still
        /// equal it.
        /// </summary>
        private CredentialsParams       m_OldParams;

        private ITopicTreeView          m_TopicTreeView;

        /// <summary>
        /// Items the previous and next buttons walk through; null or fewer than two entries
        /// disables both buttons.
        /// </summary>
        private List<ITreeNodeItem>    m_IdList;

        /// <summary>
        /// True for a new item: the form stays editable, keeps the "new" title and SaveData never
        /// writes, because the result is handed back through NewData instead.
        /// </summary>
        private bool m_CreateItem;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// The designer texts of the arrow and OK/Cancel buttons are replaced in LoadResources, and
        /// the save-without-confirmation box starts hidden.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.m_bCancel = new System.Windows.Forms.Button();
            this.m_bOK = new System.Windows.Forms.Button();
            this.buttonPrevious = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.checkBoxSaveWithoutConfirm = new System.Windows.Forms.CheckBox();
            this.m_credentialsPropertiesControl = new prileno.vRDCommonLib.Controls.CredentialsPropertiesControl();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.m_bCancel);
            this.panel1.Controls.Add(this.m_bOK);
            this.panel1.Controls.Add(this.buttonPrevious);
            this.panel1.Controls.Add(this.buttonNext);
            this.panel1.Controls.Add(this.checkBoxSaveWithoutConfirm);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 356);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(656, 32);
            this.panel1.TabIndex = 0;
            // 
            // m_bCancel
            // 
            this.m_bCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_bCancel.Location = new System.Drawing.Point(573, 1);
            this.m_bCancel.Name = "m_bCancel";
            this.m_bCancel.Size = new System.Drawing.Size(75, 23);
            this.m_bCancel.TabIndex = 2;
            this.m_bCancel.Text = "Cancel";
            // 
            // m_bOK
            // 
            this.m_bOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_bOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_bOK.Location = new System.Drawing.Point(492, 1);
            this.m_bOK.Name = "m_bOK";
            this.m_bOK.Size = new System.Drawing.Size(75, 23);
            this.m_bOK.TabIndex = 1;
            this.m_bOK.Text = "OK";
            this.m_bOK.Click += new System.EventHandler(this.m_bOK_Click);
            // 
            // buttonNext
            // 
            this.buttonNext.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonNext.Location = new System.Drawing.Point(64, 1);
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.Size = new System.Drawing.Size(50, 23);
            this.buttonNext.TabIndex = 4;
            this.buttonNext.Text = ">>";
            this.buttonNext.UseVisualStyleBackColor = true;
            // 
            // buttonPrevious
            // 
            this.buttonPrevious.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonPrevious.Location = new System.Drawing.Point(8, 1);
            this.buttonPrevious.Name = "buttonPrevious";
            this.buttonPrevious.Size = new System.Drawing.Size(50, 23);
            this.buttonPrevious.TabIndex = 3;
            this.buttonPrevious.Text = "<<";
            this.buttonPrevious.UseVisualStyleBackColor = true;
            // 
            // checkBoxSaveWithoutConfirm
            // 
            this.checkBoxSaveWithoutConfirm.AutoSize = true;
            this.checkBoxSaveWithoutConfirm.Location = new System.Drawing.Point(120, 0);
            this.checkBoxSaveWithoutConfirm.Name = "checkBoxSaveWithoutConfirm";
            this.checkBoxSaveWithoutConfirm.Size = new System.Drawing.Size(148, 17);
            this.checkBoxSaveWithoutConfirm.TabIndex = 5;
            this.checkBoxSaveWithoutConfirm.Text = "Save without confirmation";
            this.checkBoxSaveWithoutConfirm.UseVisualStyleBackColor = true;
            this.checkBoxSaveWithoutConfirm.Visible = false;
            // 
            // m_credentialsPropertiesControl
            // 
            this.m_credentialsPropertiesControl.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.m_credentialsPropertiesControl.m_pageGeneralCredentials.AutoFillUserName = false;
            this.m_credentialsPropertiesControl.CredentialsCanOK = null;
            this.m_credentialsPropertiesControl.Location = new System.Drawing.Point(8, 8);
            this.m_credentialsPropertiesControl.Name = "m_credentialsPropertiesControl";
            this.m_credentialsPropertiesControl.Size = new System.Drawing.Size(640, 390);
            this.m_credentialsPropertiesControl.TabIndex = 0;
            // 
            // CredentialsDialog
            // 
            this.AcceptButton = this.m_bOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.m_bCancel;
            this.ClientSize = new System.Drawing.Size(656, 436);
            this.Controls.Add(this.m_credentialsPropertiesControl);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CredentialsDialog";
            this.ShowInTaskbar = false;
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "CredentialsDialog";
            this.ResumeLayout(false);
        }

        #endregion

        public ITopicTreeView TopicTreeView
        {
            get { return m_TopicTreeView; }
            set { m_TopicTreeView = value; }
        }

        public CredentialsDialog()
        {
            m_RunSpecialConstructor = true;
        }

        /// <summary>
        /// Builds a form for a new record whose public or private flag is given by the caller.
        /// </summary>
        public CredentialsDialog(bool initPrivate)
        {
            CredentialsParams credsParams = new CredentialsParams();
            credsParams.Private = initPrivate;
            m_CreateItem = true;
            InternalConstruct(credsParams, false);
            this.Text                                                   = Properties.Resources.CredentialsDialog_Title_New;
            m_credentialsPropertiesControl.m_pageGeneralCredentials.AutoFillUserName = true;
        }

        /// <summary>
        /// Loads the stored credentials of the given item for editing; idList supplies the items
        /// for previous/next navigation.
        /// </summary>
        public CredentialsDialog(ITreeNodeItem treeNodeItem, List<ITreeNodeItem> idList)
        {
            m_CurrentTreeNodeItem = treeNodeItem;
            m_IdList = idList;

            StoreProvider.OpenConnection();
            CredentialsParams credsParams = StoreProvider.GetCredentials(m_CurrentTreeNodeItem.Id);
            StoreProvider.CloseConnection();

            InternalConstruct(credsParams, true);
        }

        private void InternalConstruct(CredentialsParams credsParams, bool bModify)
        {
            // Must run first, because every later step uses the controls it creates.
            InitializeComponent();

            m_credentialsPropertiesControl.Modify = bModify;
            m_credentialsPropertiesControl.m_pageGeneralCredentials.m_tbName.TextChanged += new EventHandler(m_tbName_TextChanged);
            LoadResources();
            LoadData(credsParams);
            // Called once by hand with null arguments so the edit title is set before the user
            // types anything.
            m_tbName_TextChanged(null, null);

            m_credentialsPropertiesControl.CredentialsCanOK += new CredentialsControlCanOK(CredentialsCanOK);

            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(CredentialsDialog_HelpButtonClicked);
            this.HelpRequested += new HelpEventHandler(CredentialsDialog_HelpRequested);

            this.buttonPrevious.Click += new EventHandler(buttonPrevious_Click);
            this.buttonNext.Click += new EventHandler(buttonNext_Click);
        }

        void m_tbName_TextChanged(object sender, EventArgs e)
        {
            // In create mode the title stays the fixed "new" text, so only edits show the current
            // name.
            if (!m_CreateItem)
                this.Text = Properties.Resources.CredentialsDialog_Title_Edit + m_credentialsPropertiesControl.m_pageGeneralCredentials.m_tbName.Text;
        }

        /// <summary>
        /// Reads the credentials by the Id of m_CurrentTreeNodeItem, selects and scrolls to that
        /// node in its tree view, then reuses the other LoadData overload.
        /// </summary>
        private void LoadData(int id)
        {
            StoreProvider.OpenConnection();
            CredentialsParams credsParams = StoreProvider.GetCredentials(m_CurrentTreeNodeItem.Id);
            StoreProvider.CloseConnection();

            if (m_CurrentTreeNodeItem != null)
            {
                TreeNodeItem treeNodeItem = m_CurrentTreeNodeItem as TreeNodeItem;
                treeNodeItem.TreeNode.TreeView.SelectedNode = treeNodeItem.TreeNode;
                treeNodeItem.TreeNode.TreeView.SelectedNode.EnsureVisible();
            }

            LoadData(credsParams);
        }

        /// <summary>
        /// Both buttons start enabled and are then switched off as needed. Example: with three
        /// items, position 0 disables previous, position 2 disables next and position 1 leaves both
        /// on.
        /// </summary>
        private void LoadData(CredentialsParams credParams)
        {
            buttonPrevious.Enabled = true;
            buttonNext.Enabled = true;

            // New items are always editable; existing ones are read-only unless the security check
            // grants "_Edit_" for the private or public credentials type, chosen by the Private
            // flag.
            if ((m_CreateItem) || (SecurityAccessor.IsAllowedForSecurityIdent(credParams.Id, credParams.Private == true ? (ObjectTypes)ObjectTypes.Private_Credentials : (ObjectTypes)ObjectTypes.Public_Credentials, "_Edit_")))
            {
                m_credentialsPropertiesControl.ReadOnly = false;
            }
            else
            {
                m_credentialsPropertiesControl.ReadOnly = true;
            }
            m_credentialsPropertiesControl.CredentialsParams = credParams;

            // A clone, so the snapshot stays apart from the object given to the control.
            m_OldParams = (CredentialsParams)credParams.Clone();

            CustomizePublicPrivate();

            if ((m_IdList == null) || (m_IdList.Count < 2))
            {
                this.buttonPrevious.Enabled = false;
                this.buttonNext.Enabled = false;
                return;
            }

            int pos = m_IdList.IndexOf(m_CurrentTreeNodeItem);

            if (pos == 0)
                this.buttonPrevious.Enabled = false;

            if (pos == (m_IdList.Count - 1))
                this.buttonNext.Enabled = false;
        }

        /// <summary>
        /// Validates and saves the current values before moving one step forward; a failed
        /// validation keeps the user on the current item. The button is disabled on the last item,
        /// so the index stays in range.
        /// </summary>
        void buttonNext_Click(object sender, EventArgs e)
        {
            if (!ValidateData(m_credentialsPropertiesControl.CredentialsParams))
                return;

            SaveData(m_credentialsPropertiesControl.CredentialsParams);

            m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) + 1];
            LoadData(m_CurrentTreeNodeItem.Id);
        }

        void buttonPrevious_Click(object sender, EventArgs e)
        {
            if (!ValidateData(m_credentialsPropertiesControl.CredentialsParams))
                return;

            SaveData(m_credentialsPropertiesControl.CredentialsParams);

            m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) - 1];
            LoadData(m_CurrentTreeNodeItem.Id);
        }

        /// <summary>
        /// Sets the title text and icon for private or public credentials; only the public branch
        /// also lets the properties control adjust itself.
        /// </summary>
        private void CustomizePublicPrivate()
        {
            if (m_credentialsPropertiesControl.IsPrivate)
            {
                this.m_credentialsPropertiesControl.lblTitle.Text = Properties.Resources.CredentialsDialog_Title_Private_Text;
                this.m_credentialsPropertiesControl.TitleImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.id_card2.ico");
            }
            else
            {
                this.m_credentialsPropertiesControl.lblTitle.Text = Properties.Resources.CredentialsDialog_Title_Public_Text;
                this.m_credentialsPropertiesControl.TitleImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.id_card.ico");
                this.m_credentialsPropertiesControl.CustomizePublicPrivate();
            }
        }

        /// <summary>
        /// Wired to the properties control so it can enable or disable OK as its input changes.
        /// </summary>
        private void CredentialsCanOK(bool bCanOK)
        {
            m_bOK.Enabled = bCanOK;
        }

        private void CredentialsDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 uses the same help topic as the title bar help button.
            CredentialsDialog_HelpButtonClicked(null, null);
        }

        private void CredentialsDialog_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
        {
            HelpFileCaller.OpenHelpTopic(8901);

            // Cancelling stops the form from entering its built-in help mode after the topic is
            // opened; e is null when called from the F1 handler.
            if (e != null)
                e.Cancel = true;
        }

        private void LoadResources()
        {
            this.buttonNext.Text = string.Empty;
            this.buttonPrevious.Text = string.Empty;

            buttonNext.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.arrow_right_blue.ico");
            buttonPrevious.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.arrow_left_blue.ico");

            this.m_bOK.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.OK);
            this.m_bCancel.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel);
        }

        #region ICustomNewDialog Members

        /// <summary>
        /// Used with the parameterless constructor: on the first call it builds a new-item form
        /// whose private flag follows NodeObjectType, which must therefore be set beforehand. The
        /// flag is cleared so later calls only show the form again.
        /// </summary>
        public DialogResult StartDialog()
        {
            if (m_RunSpecialConstructor == true)
            {
                CredentialsParams credsParams = new CredentialsParams();
                credsParams.Private = m_NodeObjectType.ObjectType == ObjectTypes.Private_Credentials ? true : false;
                m_CreateItem = true;
                InternalConstruct(credsParams, false);
                this.Text = Properties.Resources.CredentialsDialog_Title_New;
                m_credentialsPropertiesControl.m_pageGeneralCredentials.AutoFillUserName = true;
                m_RunSpecialConstructor = false;
            }
            return this.ShowDialog();
        }

        public NewDialogData NewData
        {
            get
            {
                return m_NewData;
            }
            set
            {
                m_NewData = value;
            }
        }

        public INodeObjectType NodeObjectType
        {
            get
            {
                return m_NodeObjectType;
            }
            set
            {
                this.m_NodeObjectType = value;
            }
        }

        public ITreeNodeItem CurrentTreeNodeItem
        {
            get
            {
                return this.m_CurrentTreeNodeItem;
            }
            set
            {
                this.m_CurrentTreeNodeItem = value;
            }
        }

        public ValidateNewData ValidateNewData
        {
            get
            {
                return this.m_ValidateNewData;
            }
            set
            {
                this.m_ValidateNewData = value;
            }
        }

        #endregion

        private void m_bOK_Click(object sender, EventArgs e)
        {
            // Moving focus to OK and pumping messages lets the previously focused control finish
            // its leave handling before the values are read.
            this.m_bOK.Focus();
            Application.DoEvents();
            if (this.ValidateData(m_credentialsPropertiesControl.CredentialsParams))
            {
                this.SaveData(m_credentialsPropertiesControl.CredentialsParams);
                this.DialogResult = DialogResult.OK;
            }
            else
                this.DialogResult = DialogResult.None;
        }

        /// <summary>
        /// Wraps the values in a fresh NewDialogData, which also becomes the NewData result, and
        /// passes it to the ValidateNewData delegate; that delegate must be set before OK or
        /// navigation is used. Without a NodeObjectType the object type defaults to private
        /// credentials.
        /// </summary>
        private bool ValidateData(CredentialsParams credParams)
        {
            m_NewData = new NewDialogData();
            m_NewData.NewText = credParams.DisplayName;
            m_NewData.NewDescription = credParams.Description;
            m_NewData.NewExtensionObject = credParams;
            m_NewData.ObjectType = (this.m_NodeObjectType != null) ? this.m_NodeObjectType.ObjectType : ObjectTypes.Private_Credentials;

            // Set before Validate runs, so the shared validation item names the node being edited.
            prileno.vRDControls.TabPages.MenuHandler.ValidationItem = m_CurrentTreeNodeItem;
            ValidateResults validate = this.ValidateNewData.Validate(m_NewData);

            if (validate == ValidateResults.OK)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Marks the current tree item as public and refreshes its icon when both the tree view and
        /// the item are known, then switches title and icon to the public form.
        /// </summary>
        public void MakePublic()
        {
            if (m_TopicTreeView != null && m_CurrentTreeNodeItem != null)
            {
                ((TreeNodeItem)m_CurrentTreeNodeItem).ObjectType = ObjectTypes.Public_Credentials;
                m_TopicTreeView.RefreshImageOfItem(m_CurrentTreeNodeItem);
            }
            this.CustomizePublicPrivate();
        }

        /// <summary>
        /// Does nothing for new items or when the values equal the loaded snapshot; otherwise it
        /// updates the tree node's text and tooltip, writes to the store and logs the change.
        /// </summary>
        private void SaveData(CredentialsParams credParams)
        {
            if (m_CreateItem)
                return;

            if (m_OldParams.Equals(credParams))
                return;

            if (m_CurrentTreeNodeItem != null)
            {
                TreeNodeItem currentTreeNodeItem = m_CurrentTreeNodeItem as TreeNodeItem;

                currentTreeNodeItem.Text = credParams.DisplayName;
                currentTreeNodeItem.TreeNode.Text = credParams.DisplayName;

                currentTreeNodeItem.Description = credParams.Description;
                currentTreeNodeItem.TreeNode.ToolTipText = credParams.Description;
            }

            StoreProvider.OpenConnection();
            StoreProvider.SetCredentials(m_CurrentTreeNodeItem.Id, credParams);
            StoreProvider.CloseConnection();

            // The log entry lists name, description, user name, domain, prompt flag and private
            // flag on separate lines; the password is not included.
            string newValues = Environment.NewLine +
                  "Name=" + credParams.Name + Environment.NewLine +
                  "Description=" + credParams.Description + Environment.NewLine +
                  "UserName=" + credParams.UserName + Environment.NewLine +
                  "Domain=" + credParams.Domain + Environment.NewLine +
                  "PasswordPrompt=" + credParams.PasswordPrompt + Environment.NewLine +
                  "Private=" + credParams.Private;
           
            ChangeLogAccessor.ChangeLog.InsertChangeLog(m_OldParams.DisplayName, TopicTypes.Data, ModuleTypes.RemoteDesktop,
                ChangeLogActions.Update, "ChangeLogActions_Credentials_Update", (m_CurrentTreeNodeItem.Id + "|" + newValues));

            if (!GetXmlConfiguration.OfflineMode)
            {
                StoreProvider.OpenConnection();
                List<int> conIDList = StoreProvider.GetConnectionsOfCredentials(credParams.Id);
                StoreProvider.CloseConnection();
                foreach (int conID in conIDList)
                {
                    SessionWatcher.Instance.SetUserNamePassword(conID, credParams.Domain + ((credParams.Domain != "") ? "\\" : "") + credParams.UserName, credParams.Password);
                }
            }
        }
    }
}
