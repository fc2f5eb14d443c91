/*
 * A Windows Forms dialog that creates or edits a credentials folder. It hosts a folder property
 * control, checks the entered values through an injected validator and, when editing, writes
 * changes back to the store. The parameterless constructor opens it in create mode with empty
 * folder parameters. The four-argument constructor opens it in edit mode for one tree item plus an
 * optional list of items that the previous and next buttons step through. Callers set
 * ValidateNewData (and TopicTreeView for image changes) and then call StartDialog, which loads the
 * folder, wires handlers and resources and shows the form modally. Every OK or navigation step
 * validates first; in create mode nothing is stored here, and the entered values reach the caller
 * through NewData.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Text;
using System.Windows.Forms;
using System.Reflection;

using prileno.vRDControls.TabPages;

using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.Helper;

using static prileno.vRDCommonLib.StoreManager;
using prileno.vRDCommonLib.Params;

using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib;
using prileno.vCCCommonLib.Helper;

namespace prileno.vRDControls.Dialogs
{
    public class CredFolderDialog : Form, ICustomNewDialog
    {
        // NewDialogData contains all data that give INewDialog.Validate the data for checking
        private NewDialogData m_NewData = null;

        private INodeObjectType m_NodeObjectType = null;

        private ITreeNodeItem m_CurrentTreeNodeItem = null;

        private ValidateNewData m_ValidateNewData = null;

        private ITopicTreeView m_TopicTreeView = null;

        /// <summary>
        /// Used only when a save changes the folder image, to redraw that item's icon, so it must
        /// be set before such an edit is confirmed.
        /// </summary>
        public ITopicTreeView TopicTreeView
        {
            get
            {
                return m_TopicTreeView;
            }
            set
            {
                m_TopicTreeView = value;
            }
        }

        /// <summary>
        /// Snapshot taken each time a folder is loaded; SaveData compares against it to skip
        /// unchanged folders, to decide which tree node properties to refresh, and to log the old
        /// name.
        /// </summary>
        private FolderParams m_OldParams = null;
        private FolderParams m_FolderParams = null;
        /// <summary>
        /// Ordered items that the previous and next buttons walk through; if it is null or has
        /// fewer than two entries, both buttons are disabled.
        /// </summary>
        private List<ITreeNodeItem> m_IdList = null;
        /// <summary>
        /// True only when built by the parameterless constructor. In that mode the edit permission
        /// check is bypassed and SaveData never writes to the store.
        /// </summary>
        private bool m_CreateItem;

        /// <summary>
        /// Passed on to the property control. For a folder whose Id is -1, it also makes
        /// InternalConstruct give the folder the default localized name.
        /// </summary>
        private bool m_RootFolder = false;
        private int m_ParentFolderId;

        private System.ComponentModel.IContainer components = null;
        private prileno.vRDCommonLib.Controls.CredFolderPropertiesControl m_folderPropertiesControl;
        private System.Windows.Forms.Button m_bCancel;
        private System.Windows.Forms.Button m_bOK;
        private System.Windows.Forms.Button buttonNext;
        private System.Windows.Forms.Button buttonPrevious;
        private System.Windows.Forms.CheckBox checkBoxSaveWithoutConfirm;
        private System.Windows.Forms.Panel panel1;

        /// <summary>
        /// Create mode starts from fresh FolderParams and the "new" title; the tree item and item
        /// list stay null.
        /// </summary>
        public CredFolderDialog()
        {
            InitializeComponent();

            m_FolderParams = new FolderParams();
            m_CreateItem = true;
            m_RootFolder = false;

            Text = Properties.Resources.DialogFolder_TitleNew;
        }

        /// <summary>
        /// Edit mode: m_CreateItem keeps its default of false, and m_FolderParams stays null until
        /// StartDialog reads the folder of currTreeNodeItem from the store.
        /// </summary>
        public CredFolderDialog(bool rootFolder, int parentFolderId, ITreeNodeItem currTreeNodeItem, List<ITreeNodeItem> idList)
        {
            InitializeComponent();

            m_IdList = idList;
            m_CurrentTreeNodeItem = currTreeNodeItem;

            m_RootFolder = rootFolder;
            m_ParentFolderId = parentFolderId;
        }

        /// <summary>
        /// Runs from StartDialog after the property control is initialized. It wires help and
        /// navigation handlers, applies the default root name, passes the root and parent settings
        /// to the control, then sets button resources and loads the parameters into the control.
        /// </summary>
        private void InternalConstruct(FolderParams folderParams, bool rootFolder, int parentFolderId)
        {
            HelpButtonClicked += new CancelEventHandler(CredFolderDialog_HelpButtonClicked);
            HelpRequested += new HelpEventHandler(CredFolderDialog_HelpRequested);

            buttonPrevious.Click += new EventHandler(buttonPrevious_Click);
            buttonNext.Click += new EventHandler(buttonNext_Click);

            // An Id of -1 marks a folder not yet stored. Only such a folder that is also a root
            // has its name overwritten with the entry read from the ModulResources table in
            // vRDResources.dll.
            if (folderParams.Id == -1)
            {
                if (rootFolder)
                {
                    ResourceManager resmanModulResources = new ResourceManager(
                        "prileno.vRDResources.ModulResources",
                        Assembly.LoadFrom("vRDResources.dll"));
                    folderParams.Name = resmanModulResources.GetString("RemoteDesktop.Credentials.Text");
                }
            }

            m_folderPropertiesControl.RootFolder = rootFolder;
            m_folderPropertiesControl.ParentFolderId = parentFolderId;

            m_folderPropertiesControl.DisplayNameChanged += new prileno.vRDCommonLib.Controls.CredFolderProperties.General.DisplayNameEventHandler(CredFolderPropertiesControl_DisplayNameChanged);

            LoadResources();
            LoadData(folderParams);
        }

        /// <summary>
        /// Updates the main title of the dialog when the name changes
        /// </summary>
        /// <param name="newName">The new name</param>
        void CredFolderPropertiesControl_DisplayNameChanged(string newName)
        {
            Text = prileno.vRDControls.Properties.Resources.FolderDialog_Title_Text + " - " + newName;
        }

        /// <summary>
        /// Reload used after navigation: reads the folder of m_CurrentTreeNodeItem inside its own
        /// open/close connection pair, selects and scrolls to that item's tree node so the tree
        /// matches the dialog, then shows the folder through the overload below.
        /// </summary>
        private void LoadData(int id)
        {
            StoreProvider.OpenConnection();
            FolderParams folderParams = StoreProvider.GetFolder(m_CurrentTreeNodeItem.Id);
            StoreProvider.CloseConnection();

            if (m_CurrentTreeNodeItem != null)
            {
                TreeNode node = ((TreeNodeItem)(m_CurrentTreeNodeItem)).TreeNode;
                node.TreeView.SelectedNode = node;
                node.TreeView.SelectedNode.EnsureVisible();
            }

            LoadData(folderParams);
        }

        /// <summary>
        /// Shows one folder: resets both navigation buttons, sets the control's read-only state,
        /// hands it the parameters, snapshots them for change detection, then disables the buttons
        /// that have no item to move to.
        /// </summary>
        private void LoadData(FolderParams folderParams)
        {
            buttonPrevious.Enabled = true;
            buttonNext.Enabled = true;

            // Editing is allowed in create mode or when the current user holds the "_Edit_" right
            // on this folder for the Credentials object type; otherwise the control is read-only.
            if (m_CreateItem
                || SecurityAccessor.IsAllowedForSecurityIdent(folderParams.Id, ObjectTypes.Credentials, "_Edit_"))
            {
                m_folderPropertiesControl.ReadOnly = false;
            }
            else
            {
                m_folderPropertiesControl.ReadOnly = true;
            }

            m_folderPropertiesControl.FolderParams = folderParams;

            m_OldParams = (FolderParams)folderParams.Clone();

            if (m_IdList == null || m_IdList.Count < 2)
            {
                buttonPrevious.Enabled = false;
                buttonNext.Enabled = false;
                return;
            }

            // Example: with three items, index 0 disables only Previous, index 2 disables only
            // Next, and index 1 leaves both enabled.
            int index = m_IdList.IndexOf(m_CurrentTreeNodeItem);
            if (index == 0)
            {
                buttonPrevious.Enabled = false;
            }
            if (index == m_IdList.Count - 1)
            {
                buttonNext.Enabled = false;
            }
        }

        /// <summary>
        /// Moves forward only after the shown folder passes validation and has been saved if it
        /// changed. Example: with three items and the second shown, the third is loaded and Next
        /// becomes disabled.
        /// </summary>
        void buttonNext_Click(object sender, EventArgs e)
        {
            if (!ValidateData(m_folderPropertiesControl.FolderParams))
            {
                return;
            }

            SaveData(m_folderPropertiesControl.FolderParams);

            m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) + 1];

            LoadData(m_CurrentTreeNodeItem.Id);
        }

        /// <summary>
        /// Mirror of buttonNext_Click: validate, save if changed, then load the item one position
        /// earlier in m_IdList.
        /// </summary>
        void buttonPrevious_Click(object sender, EventArgs e)
        {
            if (!ValidateData(m_folderPropertiesControl.FolderParams))
            {
                return;
            }

            SaveData(m_folderPropertiesControl.FolderParams);

            m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) - 1];

            LoadData(m_CurrentTreeNodeItem.Id);
        }

        /// <summary>
        /// F1 is routed to the same handler with null arguments, so both paths open help topic
        /// 8908.
        /// </summary>
        void CredFolderDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            CredFolderDialog_HelpButtonClicked(null, null);
        }

        void CredFolderDialog_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            HelpFileCaller.OpenHelpTopic(8908);

            // The event args are present only on the title-bar help button; cancelling them stops
            // WinForms from switching to its context-help cursor.
            if (e != null)
            {
                e.Cancel = true;
            }
        }

        #region Resources
        /// <summary>
        /// The navigation buttons lose their designer text so that only the arrow icons show; OK
        /// and Cancel take the shared localized standard strings.
        /// </summary>
        private void LoadResources()
        {
            buttonNext.Text = string.Empty;
            buttonPrevious.Text = string.Empty;

            buttonNext.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vWinCommonModule,
                                                                   "prileno.vRDResources.Icons.arrow_right_blue.ico");
            buttonPrevious.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vWinCommonModule,
                                                                   "prileno.vRDResources.Icons.arrow_left_blue.ico");

            m_bOK.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Ok);
            m_bCancel.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel);
        }
        #endregion


        #region INewDialog Member
        /// <summary>
        /// Order matters: in edit mode the folder is read first, the control is initialized before
        /// InternalConstruct assigns it parameters, and the modal result is returned to the caller.
        /// </summary>
        public DialogResult StartDialog()
        {
            if (m_CurrentTreeNodeItem != null && !m_CreateItem)
            {
                StoreProvider.OpenConnection();
                m_FolderParams = StoreProvider.GetFolder(m_CurrentTreeNodeItem.Id);
                StoreProvider.CloseConnection();
            }
            
            m_folderPropertiesControl.InitializeData();

            InternalConstruct(m_FolderParams, m_RootFolder, m_ParentFolderId);

            return ShowDialog();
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
                m_NodeObjectType = value;
            }
        }

        public ITreeNodeItem CurrentTreeNodeItem
        {
            get
            {
                return m_CurrentTreeNodeItem;
            }
            set
            {
                m_CurrentTreeNodeItem = value;
            }
        }

        public ValidateNewData ValidateNewData
        {
            get
            {
                return m_ValidateNewData;
            }
            set
            {
                m_ValidateNewData = value;
            }
        }
        #endregion

        /// <summary>
        /// The designer gives this button DialogResult.OK, so the form would close on click; this
        /// handler overrides that result when validation fails.
        /// </summary>
        private void m_bOK_Click(object sender, EventArgs e)
        {
            // Moving focus to the button makes the editing control lose focus, and DoEvents
            // handles pending messages, before the values are read.
            m_bOK.Focus();
            System.Windows.Forms.Application.DoEvents();

            if (ValidateData(m_folderPropertiesControl.FolderParams))
            {
                SaveData(m_folderPropertiesControl.FolderParams);
                DialogResult = DialogResult.OK;
            }
            else
            {
                // Setting None keeps the dialog open so the user can correct the input.
                DialogResult = DialogResult.None;
            }
        }

        /// <summary>
        /// Rebuilds m_NewData from the given parameters on every call, so after OK it holds the
        /// last validated values. Returns true only when the validator reports OK; it needs
        /// ValidateNewData to be set.
        /// </summary>
        private bool ValidateData(FolderParams folderParams)
        {
            m_NewData = new NewDialogData();

            m_NewData.NewText = folderParams.Name;
            m_NewData.NewDescription = folderParams.Description;
            m_NewData.NewExtensionObject = folderParams;

            // Without a node object type, the data is validated as a Credentials object.
            m_NewData.ObjectType = m_NodeObjectType != null ? m_NodeObjectType.ObjectType : ObjectTypes.Credentials;
            // The item being edited is published on MenuHandler before the validator runs.
            MenuHandler.ValidationItem = m_CurrentTreeNodeItem;
            ValidateResults result = ValidateNewData.Validate(m_NewData);

            if (result == ValidateResults.OK)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Persists an edited folder and keeps the tree in step with it. It does nothing in create
        /// mode or when the parameters equal the snapshot from the last load.
        /// </summary>
        private void SaveData(FolderParams folderParams)
        {
            if (m_CreateItem)
            {
                return;
            }
            if (m_OldParams.Equals(folderParams))
            {
                return;
            }

            StoreProvider.OpenConnection();
            StoreProvider.SetFolder(m_CurrentTreeNodeItem.Id, folderParams);
            StoreProvider.CloseConnection();

            // Example: for item 42 with the name "Servers" and the description "Prod", the entry
            // is logged under the old name with the text "42|", a newline, "Name=Servers", a
            // newline and "Description=Prod".
            string identifier = m_CurrentTreeNodeItem.Id.ToString();
            string description = Environment.NewLine +
                                 "Name=" + folderParams.Name + Environment.NewLine +
                                 "Description=" + folderParams.Description;

            ChangeLogAccessor.ChangeLog.InsertChangeLog(
                m_OldParams.Name,
                TopicTypes.CredFolder,
                ModuleTypes.vWinCommonModule,
                ChangeLogActions.Update,
                "ChangeLogActions_CredFolder_Update",
                identifier + "|" + description);

            // Only the fields that changed are pushed to the tree item and its TreeNode: the name
            // becomes the node text and the description becomes the tooltip.
            if (m_OldParams.Name != folderParams.Name)
            {
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).Text = folderParams.Name;
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).TreeNode.Text = folderParams.Name;
            }

            if (m_OldParams.Description != folderParams.Description)
            {
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).Description = folderParams.Description;
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).TreeNode.ToolTipText = folderParams.Description;
            }


            // The image id is stored as a string on the item, and then the tree view is asked to
            // redraw that item's icon.
            if (m_OldParams.ImageId != folderParams.ImageId)
            {
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).ExtendedImageString = folderParams.ImageId.ToString();
                m_TopicTreeView.RefreshImageOfItem(((TreeNodeItem)(m_CurrentTreeNodeItem)));
            }
        }


        /// <summary>
        /// Frees the designer component container when disposing managed resources, then lets the
        /// Form base class dispose its controls.
        /// </summary>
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.m_bCancel = new System.Windows.Forms.Button();
            this.m_bOK = new System.Windows.Forms.Button();
            this.buttonPrevious = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.checkBoxSaveWithoutConfirm = new System.Windows.Forms.CheckBox();
            this.m_folderPropertiesControl = new prileno.vRDCommonLib.Controls.CredFolderPropertiesControl();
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
            this.panel1.Size = new System.Drawing.Size(679, 32);
            this.panel1.TabIndex = 0;
            // 
            // m_bCancel
            // 
            this.m_bCancel.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_bCancel.Location = new System.Drawing.Point(596, 1);
            this.m_bCancel.Name = "m_bCancel";
            this.m_bCancel.Size = new System.Drawing.Size(75, 23);
            this.m_bCancel.TabIndex = 5;
            this.m_bCancel.Text = "Cancel";
            // 
            // m_bOK
            // 
            this.m_bOK.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_bOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_bOK.Location = new System.Drawing.Point(515, 1);
            this.m_bOK.Name = "m_bOK";
            this.m_bOK.Size = new System.Drawing.Size(75, 23);
            this.m_bOK.TabIndex = 4;
            this.m_bOK.Text = "OK";
            this.m_bOK.Click += new System.EventHandler(this.m_bOK_Click);
            // 
            // buttonPrevious
            // 
            this.buttonPrevious.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonPrevious.Location = new System.Drawing.Point(8, 1);
            this.buttonPrevious.Name = "buttonPrevious";
            this.buttonPrevious.Size = new System.Drawing.Size(50, 23);
            this.buttonPrevious.TabIndex = 1;
            this.buttonPrevious.Text = "<<";
            this.buttonPrevious.UseVisualStyleBackColor = true;
            // 
            // buttonNext
            // 
            this.buttonNext.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonNext.Location = new System.Drawing.Point(64, 1);
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.Size = new System.Drawing.Size(50, 23);
            this.buttonNext.TabIndex = 2;
            this.buttonNext.Text = ">>";
            this.buttonNext.UseVisualStyleBackColor = true;
            // 
            // checkBoxSaveWithoutConfirm
            // 
            this.checkBoxSaveWithoutConfirm.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.checkBoxSaveWithoutConfirm.AutoSize = true;
            this.checkBoxSaveWithoutConfirm.Location = new System.Drawing.Point(120, 0);
            this.checkBoxSaveWithoutConfirm.Name = "checkBoxSaveWithoutConfirm";
            this.checkBoxSaveWithoutConfirm.Size = new System.Drawing.Size(148, 17);
            this.checkBoxSaveWithoutConfirm.TabIndex = 3;
            this.checkBoxSaveWithoutConfirm.Text = "Save without confirmation";
            this.checkBoxSaveWithoutConfirm.UseVisualStyleBackColor = true;
            this.checkBoxSaveWithoutConfirm.Visible = false;
            // 
            // m_folderPropertiesControl
            // 
            this.m_folderPropertiesControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_folderPropertiesControl.Location = new System.Drawing.Point(0, 0);
            this.m_folderPropertiesControl.Name = "m_folderPropertiesControl";
            this.m_folderPropertiesControl.Padding = new System.Windows.Forms.Padding(8);
            this.m_folderPropertiesControl.Size = new System.Drawing.Size(679, 413);
            this.m_folderPropertiesControl.TabIndex = 0;
            // 
            // CredFolderDialog
            // 
            this.AcceptButton = this.m_bOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.m_bCancel;
            this.ClientSize = new System.Drawing.Size(679, 436);
            this.Controls.Add(this.m_folderPropertiesControl);
            this.Controls.Add(this.panel1);
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CredFolderDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.FormBorderStyle = FormBorderStyle.Sizable;
            this.Text = "CredFolderDialog";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
