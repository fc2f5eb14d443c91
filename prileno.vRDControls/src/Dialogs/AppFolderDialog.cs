/*
 * Shows a modal dialog that creates or edits a remote-desktop folder through an embedded
 * AppFolderPropertiesControl. StartDialog fetches the folder from the store when editing an
 * existing item. InternalConstruct then wires the handlers, and LoadData pushes the parameters
 * into the control and sets read-only and arrow-button state. OK and the arrow buttons run
 * ValidateData through the caller-supplied ValidateNewData delegate before SaveData writes to the
 * store, the change log and the tree node, which it only does when editing. The arrow buttons walk
 * m_IdList, saving the current folder before loading its neighbour.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Text;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.NewDialog;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Params;
using static prileno.vRDCommonLib.StoreManager;
using prileno.vRDControls.Properties;
using prileno.vRDControls.TabPages;

namespace prileno.vRDControls.Dialogs
{
    public class AppFolderDialog : Form, ICustomNewDialog
    {
        private System.ComponentModel.IContainer components;

        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.m_bCancel = new System.Windows.Forms.Button();
            this.m_bOK = new System.Windows.Forms.Button();
            this.buttonPrevious = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.checkBoxSaveWithoutConfirm = new System.Windows.Forms.CheckBox();
            this.m_folderPropertiesControl = new AppFolderPropertiesControl();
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
            this.m_bCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_bCancel.Location = new System.Drawing.Point(596, 1);
            this.m_bCancel.Name = "m_bCancel";
            this.m_bCancel.Size = new System.Drawing.Size(75, 23);
            this.m_bCancel.TabIndex = 5;
            this.m_bCancel.Text = "Cancel";
            // 
            // m_bOK
            // 
            this.m_bOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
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
            this.buttonPrevious.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonPrevious.Location = new System.Drawing.Point(8, 1);
            this.buttonPrevious.Name = "buttonPrevious";
            this.buttonPrevious.Size = new System.Drawing.Size(50, 23);
            this.buttonPrevious.TabIndex = 1;
            this.buttonPrevious.Text = "<<";
            this.buttonPrevious.UseVisualStyleBackColor = true;
            // 
            // buttonNext
            // 
            this.buttonNext.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonNext.Location = new System.Drawing.Point(64, 1);
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.Size = new System.Drawing.Size(50, 23);
            this.buttonNext.TabIndex = 2;
            this.buttonNext.Text = ">>";
            this.buttonNext.UseVisualStyleBackColor = true;
            // 
            // checkBoxSaveWithoutConfirm
            // 
            this.checkBoxSaveWithoutConfirm.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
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
            // AppFolderDialog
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
            this.Name = "AppFolderDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "AppFolderDialog";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creation mode: m_CreateItem is true, so SaveData never writes and LoadData never locks
        /// the control, and a fresh FolderParams is what gets validated and returned through
        /// NewData.
        /// </summary>
        public AppFolderDialog()
        {
            InitializeComponent();

            m_FolderParams = new FolderParams();
            m_CreateItem = true;
            m_RootFolder = false;
            this.Text = Properties.Resources.DialogFolder_TitleNew;
        }

        /// <summary>
        /// Edit mode: m_CreateItem keeps its default false, so StartDialog reloads currTreeNodeItem
        /// from the store, and idList (may be null) drives the arrow buttons.
        /// </summary>
        public AppFolderDialog(bool rootFolder, int parentFolderId, ITreeNodeItem currTreeNodeItem, List<ITreeNodeItem> idList)
        {
            InitializeComponent();

            m_IdList = idList;
            m_CurrentTreeNodeItem = currTreeNodeItem;
            m_RootFolder = rootFolder;
            m_ParentFolderId = parentFolderId;
        }

        #region private methods
        /// <summary>
        /// Runs once per StartDialog, after the control is initialised, so LoadData at the end can
        /// hand it the parameters and set the button state.
        /// </summary>
        private void InternalConstruct (FolderParams folderParams, bool rootFolder, int parentFolderId)
        {
            this.HelpButtonClicked += new CancelEventHandler(this.AppFolderDialog_HelpButtonClicked);
            this.HelpRequested += new HelpEventHandler(this.AppFolderDialog_HelpRequested);

            // Buttons
            buttonPrevious.Click += new EventHandler(buttonPrevious_Click);
            buttonNext.Click     += new EventHandler(buttonNext_Click);

            // When the params carry Id -2 and the dialog is for a root folder, the name is
            // replaced with a string read from the ModulResources resources inside
            // vRDResources.dll, loaded from disk on each call.
            if (folderParams.Id == -2)
                if (rootFolder)
                {
                    ResourceManager rm = new ResourceManager("prileno.vRDResources.ModulResources",
                        System.Reflection.Assembly.LoadFrom("vRDResources.dll"));
                    folderParams.Name = rm.GetString("RemoteDesktop.ExternalApps.Text");
                }

            m_folderPropertiesControl.RootFolder = rootFolder;
            m_folderPropertiesControl.ParentFolderId = parentFolderId;
            m_folderPropertiesControl.DisplayNameChanged += new prileno.vRDCommonLib.Controls.AppFolderProperties.General.DisplayNameEventHandler(this.AppFolderPropertiesControl_DisplayNameChanged);

            LoadData(folderParams);
            LoadResources();
        }

        private void AppFolderPropertiesControl_DisplayNameChanged(string newName)
        {
            // Update the Name of the Folder in the Title
            this.Text = Properties.Resources.FolderDialog_Title_Text + " - " + newName;
        }

        #region Help
        private void AppFolderDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 reuses the help-button handler; passing null arguments makes it skip the Cancel
            // assignment.
            AppFolderDialog_HelpButtonClicked(null, null);
        }

        private void AppFolderDialog_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            HelpFileCaller.OpenHelpTopic(8908);

            // Setting Cancel stops WinForms from switching to its "?" cursor help mode after the
            // topic has been opened.
            if (e != null)
                e.Cancel = true;
        }
        #endregion

        private void LoadResources()
        {
            // The "<<" and ">>" designer texts are cleared so only the 16-pixel arrow icons show.
            buttonNext.Text = string.Empty;
            buttonPrevious.Text = string.Empty;
            buttonNext.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.arrow_right_blue.ico");
            buttonPrevious.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.arrow_left_blue.ico");

            m_bOK.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.OK);
            m_bCancel.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel);
        }
        #endregion

        #region public methods
        public DialogResult StartDialog()
        {
            // Only an existing item being edited is reloaded from the store; in creation mode the
            // constructor's empty FolderParams is used.
            if (m_CurrentTreeNodeItem != null &&
                m_CreateItem == false)              // Obtain from Store (Update)
            {
                StoreProvider.OpenConnection();
                m_FolderParams = StoreProvider.GetFolder(m_CurrentTreeNodeItem.Id);
                StoreProvider.CloseConnection();
            }
            // The control must be initialised before InternalConstruct, because LoadData assigns
            // FolderParams to it.
            m_folderPropertiesControl.InitializeData();
            InternalConstruct(m_FolderParams, m_RootFolder, m_ParentFolderId);

            return this.ShowDialog();
        }
        #endregion

        #region Interface: ICustomNewDialog

        public prileno.vCCAPI.NewDialog.NewDialogData NewData
        {
            get { return this.m_NewData; }
            set { this.m_NewData = value; }
        }

        public prileno.vCCAPI.INodeObjectType NodeObjectType
        {
            get { return this.m_NodeObjectType; }
            set { this.m_NodeObjectType = value; }
        }

        public prileno.vCCAPI.ITreeNodeItem CurrentTreeNodeItem
        {
            get { return this.m_CurrentTreeNodeItem; }
            set { this.m_CurrentTreeNodeItem = value; }
        }

        public prileno.vCCAPI.NewDialog.ValidateNewData ValidateNewData
        {
            get { return this.m_ValidateNewData; }
            set { this.m_ValidateNewData = value; }
        }
        #endregion

        private void m_bOK_Click(object sender, EventArgs e)
        {
            // Moving focus to OK makes the focused editor commit its bound value, and DoEvents
            // lets that happen before FolderParams is read.
            m_bOK.Focus();          // Avoid Databinding problem
            Application.DoEvents();

            if (ValidateData(m_folderPropertiesControl.FolderParams))
            {
                SaveData(m_folderPropertiesControl.FolderParams);
                // The button's designer DialogResult is OK, so the result is set explicitly here
                // and reset to None on failure to keep the form open.
                this.DialogResult = DialogResult.OK;    // Return the result when everything is done otherwise nothing happens!
            }
            else
                this.DialogResult = DialogResult.None;    // Don't close!
        }

        #region Validation handling

        /// <summary>
        /// Packs name, description and the params themselves into a new NewDialogData, which is
        /// also what callers read back through NewData. The result is true only when the delegate
        /// returns 0; any other value blocks OK and both arrow buttons.
        /// </summary>
        private bool ValidateData (FolderParams folderParams)
        {
            // Prepare data for NewDialogData
            m_NewData = new NewDialogData();
            m_NewData.NewText = folderParams.Name;
            m_NewData.NewDescription = folderParams.Description;
            m_NewData.NewExtensionObject = folderParams;
            // Without a node object type supplied by the caller, the data is tagged as a
            // remote-desktop folder.
            if (m_NodeObjectType != null)
                m_NewData.ObjectType = m_NodeObjectType.ObjectType;
            else
                m_NewData.ObjectType = ObjectTypes.RemoteDesktop_Folder;

            // Set "DynamicCheck" to only Validate the "Mouse Over" Nodes
            TabPages.MenuHandler.ValidationItem = this.m_CurrentTreeNodeItem; // "DynamicCheck" included!

            // Validate with standard function of vRemoteDesktop
            if (ValidateNewData.Validate(m_NewData) == 0)
                return true;    // no error => allow create
            else
                return false;    // else: don't create
        }

        #endregion

        #region Handling Page-Browsing

        private void buttonNext_Click(object sender, EventArgs e)
        {
            if (ValidateData(m_folderPropertiesControl.FolderParams) == false)
                return;

            SaveData(m_folderPropertiesControl.FolderParams);

            // The index is assumed to stay in range: LoadData disables Next on the last item, e.g.
            // with 3 items at index 2, so IndexOf+1 never passes the end.
            m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) + 1];
            LoadData(m_CurrentTreeNodeItem.Id);
        }

        private void buttonPrevious_Click(object sender, EventArgs e)
        {
            if (ValidateData(m_folderPropertiesControl.FolderParams) == false)
                return;

            SaveData(m_folderPropertiesControl.FolderParams);

            // The mirror of Next: LoadData disables Previous at index 0, so IndexOf-1 never goes
            // below zero.
            m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) - 1];
            LoadData(m_CurrentTreeNodeItem.Id);
        }
        #endregion

        #region LoadData & SaveData

        /// <summary>
        /// Reads the folder of m_CurrentTreeNodeItem, which both arrow handlers set just before
        /// calling.
        /// </summary>
        private void LoadData(int id)
        {
            StoreProvider.OpenConnection();
            FolderParams folderParams       = StoreProvider.GetFolder(m_CurrentTreeNodeItem.Id);
            StoreProvider.CloseConnection();

            // Update the Selected TreeNode
            if (m_CurrentTreeNodeItem != null)
            {
                // Selecting and scrolling to the tree node keeps the tree in step with the folder
                // now shown in the dialog.
                TreeNode treeNode           = ((TreeNodeItem)m_CurrentTreeNodeItem).TreeNode;
                treeNode.TreeView.SelectedNode = treeNode;      // Doing it this way makes it possible to show the Selection in Debug Mode which enables us to Change it
                treeNode.TreeView.SelectedNode.EnsureVisible();
            }

            LoadData(folderParams);
        }

        /// <summary>
        /// Both arrow buttons are re-enabled first, then disabled below as the position requires,
        /// so stale state from the previous folder never remains.
        /// </summary>
        private void LoadData(FolderParams folderParams)
        {
            buttonPrevious.Enabled = true;
            buttonNext.Enabled = true;

            // ReadOnly
            if (m_CreateItem || SecurityAccessor.IsAllowedForSecurityIdent(folderParams.Id, ObjectTypes.RemoteDesktop_Folder, "_Edit_")) // Possible to update (or create)
                m_folderPropertiesControl.ReadOnly = false;
            else
            {
                m_folderPropertiesControl.ReadOnly = true;
            }

            m_folderPropertiesControl.FolderParams = folderParams;
            // A clone is kept so that edits made through the control do not alter the snapshot
            // SaveData compares against.
            m_OldParams = (FolderParams) folderParams.Clone();

            // Check for the Ends
            if (m_IdList == null ||m_IdList.Count<2)
            {
                buttonPrevious.Enabled = false;
                buttonNext.Enabled = false;
                return;
            }
            // E.g. 3 items: index 0 disables Previous, index 2 disables Next, index 1 leaves both
            // on.
            int index = m_IdList.IndexOf(m_CurrentTreeNodeItem);
            if (index == 0)
                buttonPrevious.Enabled = false;
            if (index == m_IdList.Count - 1)
                buttonNext.Enabled = false;
        }

        /// <summary>
        /// Writes only in edit mode and only when the params differ from the snapshot taken at load
        /// time.
        /// </summary>
        private void SaveData(FolderParams folderParams)
        {
            if (m_CreateItem)       // It will be created as normal (default) when pressing the button "Create" at end
                return;

            #region Check for Changes
            // Relies on FolderParams.Equals comparing values; an unchanged folder causes no store
            // write, no change log entry and no tree update.
            if (m_OldParams.Equals(folderParams))
                return;			// No change
            #endregion

            StoreProvider.OpenConnection();
            StoreProvider.SetFolder(m_CurrentTreeNodeItem.Id, folderParams);
            StoreProvider.CloseConnection();

            #region Changelog
            // The change-log text lists the new values and is keyed under the old name. For folder
            // 12 the stored data is "12|", then a newline, then the Name= and Description= lines.
            string changelog = Environment.NewLine +
                "Name=" + folderParams.Name + Environment.NewLine +
                "Description=" + folderParams.Description;
			prileno.vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(m_OldParams.Name, prileno.vCCAPI.TopicTypes.RemoteDesktopTree, prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop, prileno.vCCAPI.Helper.ChangeLogActions.Update, "ChangeLogActions_AppFolder_Update", m_CurrentTreeNodeItem.Id + "|" + changelog);
            #endregion

            #region Update Tree Node
            // The tree item and its visible node are updated separately, each only for the fields
            // that changed.
            if (m_OldParams.Name != folderParams.Name)
            {
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).Text = folderParams.Name;     // The Text of the Item
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).TreeNode.Text = folderParams.Name;
            }
            if (m_OldParams.Description != folderParams.Description)
            {
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).Description = folderParams.Description;     // The Description of the Item
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).TreeNode.ToolTipText = folderParams.Description;
            }

            // An image change stores the new id as the item's image string and needs TopicTreeView
            // to have been set for the redraw.
            if (m_OldParams.ImageId != folderParams.ImageId)
            {
                ((TreeNodeItem)(m_CurrentTreeNodeItem)).ExtendedImageString = folderParams.ImageId.ToString();
                m_TopicTreeView.RefreshImageOfItem(m_CurrentTreeNodeItem);
            }
            #endregion
        }
        #endregion

        public prileno.vCCAPI.ITopicTreeView TopicTreeView
        {
            get { return this.m_TopicTreeView; }
            set { this.m_TopicTreeView = value; }
        }

        #region private variables
        private prileno.vCCAPI.NewDialog.NewDialogData m_NewData;
        private prileno.vCCAPI.INodeObjectType m_NodeObjectType;
		private prileno.vCCAPI.ITreeNodeItem m_CurrentTreeNodeItem;
		private prileno.vCCAPI.NewDialog.ValidateNewData m_ValidateNewData;
        private prileno.vCCAPI.ITopicTreeView m_TopicTreeView;

        /// <summary>
        /// Snapshot of the folder as loaded, replaced on every LoadData; SaveData uses it for
        /// change detection and the change-log key.
        /// </summary>
        private FolderParams m_OldParams;
        private FolderParams m_FolderParams;

        /// <summary>
        /// Navigation order for the arrow buttons; the current item must be in this list for
        /// IndexOf to find it.
        /// </summary>
        private List<ITreeNodeItem> m_IdList;
        /// <summary>
        /// True only from the parameterless constructor; it switches off store writes and the
        /// edit-rights check.
        /// </summary>
        private Boolean m_CreateItem;
        private Boolean m_RootFolder;
        private int m_ParentFolderId;
        #endregion

        private CheckBox checkBoxSaveWithoutConfirm;
        private Panel panel1;
        private AppFolderPropertiesControl m_folderPropertiesControl;
        private Button m_bCancel;
        private Button m_bOK;
        private Button buttonNext;
        private Button buttonPrevious;
    }
}
