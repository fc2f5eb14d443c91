/*
 * Shows a modal dialog that either creates a new external application entry or edits an existing
 * one, hosting an ExtAppPropertiesControl above a bottom button panel. The parameterless
 * constructor selects create mode with fresh params; the folder/item/list constructor selects edit
 * mode, and StartDialog then reads the record from StoreProvider, wires events through
 * InternalConstruct and shows the form. OK and the arrow buttons run the ValidateNewData delegate,
 * which must be set first. SaveData writes to the store only in edit mode and only when the params
 * differ from the clone taken at load time.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib;
using static prileno.vRDCommonLib.Controls.ExtAppProperties.General;
using prileno.vRDCommonLib.Params;
using static prileno.vRDCommonLib.StoreManager;
using prileno.vRDControls.TabPages;

namespace prileno.vRDControls.Dialogs
{

    /// <summary>
    /// Dialog for creating and editing external applications.
    /// </summary>
    public class ExternalAppsDialog : Form, ICustomNewDialog
    {
        #region Private members
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components;
        private prileno.vRDCommonLib.Controls.ExtAppPropertiesControl m_ExtAppPropertiesControl;
        private Button buttonCancel;
        private Button buttonOK;
        private Button buttonNext;
        private Button buttonPrevious;
        private CheckBox checkBoxSaveWithoutConfirm;
        private Panel panel1;

        private NewDialogData m_NewData;
        private INodeObjectType m_NodeObjectType;
        private ITreeNodeItem m_CurrentTreeNodeItem;
        ValidateNewData m_Validate = null;
        /// <summary>
        /// Clone of the params as loaded; SaveData compares against it to skip unchanged saves and
        /// uses its DisplayName and ImageId as the before-values.
        /// </summary>
        ExternalAppParams m_OldParams = null;
        ExternalAppParams m_ExternalApplicationParams = null;
        ITopicTreeView m_TopicTreeView = null;
        /// <summary>
        /// Ordered items that the arrow buttons step through; the current item's position in this
        /// list decides which arrows are enabled.
        /// </summary>
        List<ITreeNodeItem> m_IdList;
        int m_ParentFolderId;
        /// <summary>
        /// True only when the parameterless constructor was used; it skips the store read in
        /// StartDialog, the edit-permission check and every write in SaveData.
        /// </summary>
        bool m_CreateItem;

        #endregion


        #region Construction and destruction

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

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonPrevious = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.checkBoxSaveWithoutConfirm = new System.Windows.Forms.CheckBox();
            this.m_ExtAppPropertiesControl = new prileno.vRDCommonLib.Controls.ExtAppPropertiesControl();
            this.SuspendLayout();
            //
            // panel1
            //
            this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.buttonCancel,
            this.buttonOK,
            this.buttonPrevious,
            this.buttonNext,
            this.checkBoxSaveWithoutConfirm});
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 356);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(675, 32);
            this.panel1.TabIndex = 0;
            //
            // buttonCancel
            //
            this.buttonCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(592, 1);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 5;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            //
            // buttonOK
            //
            this.buttonOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.buttonOK.Location = new System.Drawing.Point(511, 1);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(75, 23);
            this.buttonOK.TabIndex = 4;
            this.buttonOK.Text = "OK";
            this.buttonOK.UseVisualStyleBackColor = true;
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            //
            // buttonPrevious
            //
            this.buttonPrevious.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.buttonPrevious.Location = new System.Drawing.Point(8, 1);
            this.buttonPrevious.Name = "buttonPrevious";
            this.buttonPrevious.Size = new System.Drawing.Size(50, 23);
            this.buttonPrevious.TabIndex = 1;
            this.buttonPrevious.Text = "<<";
            this.buttonPrevious.UseVisualStyleBackColor = true;
            //
            // buttonNext
            //
            this.buttonNext.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.buttonNext.Location = new System.Drawing.Point(64, 1);
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.Size = new System.Drawing.Size(50, 23);
            this.buttonNext.TabIndex = 2;
            this.buttonNext.Text = ">>";
            this.buttonNext.UseVisualStyleBackColor = true;
            //
            // checkBoxSaveWithoutConfirm
            //
            this.checkBoxSaveWithoutConfirm.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxSaveWithoutConfirm.AutoSize = true;
            this.checkBoxSaveWithoutConfirm.Location = new System.Drawing.Point(124, 2);
            this.checkBoxSaveWithoutConfirm.Name = "checkBoxSaveWithoutConfirm";
            this.checkBoxSaveWithoutConfirm.Size = new System.Drawing.Size(148, 17);
            this.checkBoxSaveWithoutConfirm.TabIndex = 3;
            this.checkBoxSaveWithoutConfirm.Text = "Save without confirmation";
            this.checkBoxSaveWithoutConfirm.UseVisualStyleBackColor = true;
            this.checkBoxSaveWithoutConfirm.Visible = false;
            //
            // m_ExtAppPropertiesControl
            //
            this.m_ExtAppPropertiesControl.Anchor = System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Top |
                System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.m_ExtAppPropertiesControl.Location = new System.Drawing.Point(0, 0);
            this.m_ExtAppPropertiesControl.Name = "m_folderPropertiesControl";
            this.m_ExtAppPropertiesControl.Padding = new System.Windows.Forms.Padding(8);
            this.m_ExtAppPropertiesControl.Size = new System.Drawing.Size(675, 413);
            this.m_ExtAppPropertiesControl.TabIndex = 0;
            //
            // ExternalAppsDialog
            //
            this.AcceptButton = this.buttonOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(675, 440);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.m_ExtAppPropertiesControl);
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ExternalAppsDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "ExternalAppsDialog";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        #endregion

        #region Public interface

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
        /// Create mode: starts from an empty ExternalAppParams, and m_IdList stays null, so
        /// LoadData disables both arrows.
        /// </summary>
        public ExternalAppsDialog()
        {
            InitializeComponent();
            m_CreateItem = true;
            m_ExternalApplicationParams = new ExternalAppParams();
			this.Text = Properties.Resources.DialogExternalApps_TitleNew;
        }

        /// <summary>
        /// Edit mode: m_CreateItem keeps its default false, and the params are read later in
        /// StartDialog from treeNodeItem.Id.
        /// </summary>
        public ExternalAppsDialog(
            int parentFolderId,             
            ITreeNodeItem treeNodeItem,
            List<ITreeNodeItem> idList)
        {
            InitializeComponent();

            m_CurrentTreeNodeItem = treeNodeItem;
            m_ParentFolderId = parentFolderId;
            m_IdList = idList;
        }

        /// <summary>
        /// Runs once per StartDialog call, after the control's InitializeData. ParentFolderId and
        /// the handlers are set before LoadData hands the params to the control.
        /// </summary>
        private void InternalConstruct(ExternalAppParams param)
        {
            this.HelpButtonClicked += new CancelEventHandler(ExternalAppsDialog_HelpButtonClicked);
            this.HelpRequested += new HelpEventHandler(ExternalAppsDialog_HelpRequested);
            this.buttonPrevious.Click += new EventHandler(buttonPrevious_Click);
            this.buttonNext.Click += new EventHandler(buttonNext_Click);
            m_ExtAppPropertiesControl.ParentFolderId = m_ParentFolderId;
            m_ExtAppPropertiesControl.DisplayNameChanged += new DisplayNameEventHandler(ExtAppPropertiesControl_DisplayNameChanged);

            LoadResources();
            LoadData(param);
        }

        void ExtAppPropertiesControl_DisplayNameChanged(string newName)
        {
            this.Text = Properties.Resources.ExtAppDialog_Title_Text + " - " + newName;
            
            // An empty name disables OK, so the dialog cannot be accepted without a display name.
            if (newName.Length == 0)
            {                
                this.buttonOK.Enabled = false;                
            }
            else
            {
                this.buttonOK.Enabled = true;
            }            
        }

        /// <summary>
        /// Used by the arrow buttons: fetches the newly selected record, retitles the dialog and
        /// selects its node so the tree follows the navigation.
        /// </summary>
        private void LoadData(int id)
        {
            //read external application params
            StoreProvider.OpenConnection();
            ExternalAppParams prm = StoreProvider.GetExternalApplication(id);
            StoreProvider.CloseConnection();

            this.Text = Properties.Resources.DialogExternalApps_TitleProperties + prm.DisplayName;

            if (m_CurrentTreeNodeItem != null)
            {
                TreeNode selNode = ((TreeNodeItem)m_CurrentTreeNodeItem).TreeNode;
                selNode.TreeView.SelectedNode = selNode;
                selNode.TreeView.SelectedNode.EnsureVisible();
            }

            LoadData(prm);
        }

        private void LoadData(ExternalAppParams appParams)
        {
            // enable prev/next button
            buttonPrevious.Enabled = true;
            buttonNext.Enabled = true; 

            // New items are always editable; existing ones need the "_Edit_" right on their id,
            // otherwise the control becomes read-only.
            if (m_CreateItem || SecurityAccessor.IsAllowedForSecurityIdent(appParams.Id, ObjectTypes.ExternalApps, "_Edit_"))
            {
                m_ExtAppPropertiesControl.ReadOnly = false;
            }
            else
            {
                m_ExtAppPropertiesControl.ReadOnly = true; 
            }

            m_ExtAppPropertiesControl.ExternalAppParams = appParams;            
            // The clone is taken after the params are handed to the control, so later edits in the
            // control do not change this baseline.
            m_OldParams = (ExternalAppParams)appParams.Clone();

            // Navigation needs at least two items; with a null list or a single item both arrows
            // stay off.
            if(m_IdList == null || m_IdList.Count < 2)
            {
                buttonPrevious.Enabled = false;
                buttonNext.Enabled = false;
                return;
            }

            int index = m_IdList.IndexOf(m_CurrentTreeNodeItem);

            // Example: with three items, index 0 disables Previous, index 2 disables Next, and
            // index 1 leaves both enabled.
            if(index == 0)
            { 
                buttonPrevious.Enabled = false;
            }

            if(index == (m_IdList.Count - 1))
            {
                buttonNext.Enabled = false;
            }
        }

        private void buttonNext_Click(object sender, EventArgs e)
        {
            // Invalid data blocks navigation. Valid data is saved before moving on, so edits are
            // not lost when the next record replaces the control's params.
            if (!ValidateData(m_ExtAppPropertiesControl.ExternalAppParams))
            {
                return;
            }
            SaveData(m_ExtAppPropertiesControl.ExternalAppParams);
            // The index stays in range because LoadData disables Next on the last item.
            m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) + 1];
            LoadData(m_CurrentTreeNodeItem.Id);
        }

        private void buttonPrevious_Click(object sender, EventArgs e)
        {
            if (!ValidateData(m_ExtAppPropertiesControl.ExternalAppParams))
            {
                return;
            }
            SaveData(m_ExtAppPropertiesControl.ExternalAppParams);
            // Mirrors Next; Previous is disabled at index 0, so index minus one stays
            // non-negative.
            m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) -1];
            LoadData(m_CurrentTreeNodeItem.Id);
        }

        private void LoadResources()
		{
			buttonNext.Text = string.Empty;
			buttonPrevious.Text = string.Empty;

			// Arrow images replace the "<<" and ">>" captions set in the designer, so the text is
			// cleared first.
			buttonNext.Image = ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRDResources, "prileno.vRDResources.Icons.arrow_right_blue.ico");
			buttonPrevious.Image = ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRDResources, "prileno.vRDResources.Icons.arrow_left_blue.ico");
            buttonCancel.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel);
            buttonOK.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OkButton);
        }

       
        #endregion

        #region EventHandling

        void ExternalAppsDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 reuses the help-button path; null arguments are why the handler checks e before
            // using it.
            this.ExternalAppsDialog_HelpButtonClicked(null, null);
        }

        void ExternalAppsDialog_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            HelpFileCaller.OpenHelpTopic(8912);
            if (e != null)
            {
                // Cancelling stops WinForms from entering its help-cursor mode after the topic has
                // been opened.
                e.Cancel = true;
            }
        }

        #endregion

        #region  ICustomNewDialog Members

        public DialogResult StartDialog()
        {
            // Edit mode always reloads from the store rather than trusting params passed in;
            // create mode keeps the empty params from the constructor.
            if (m_CurrentTreeNodeItem != null && m_CreateItem == false)
            {
                //read external application params
                StoreProvider.OpenConnection();
                m_ExternalApplicationParams = StoreProvider.GetExternalApplication(m_CurrentTreeNodeItem.Id);
                StoreProvider.CloseConnection();
            }

            m_ExtAppPropertiesControl.InitializeData();
            InternalConstruct(m_ExternalApplicationParams);
            // Blocks until the form closes; OK sets DialogResult.OK only after a successful
            // validate-and-save.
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
                return m_Validate;
            }
            set
            {
                m_Validate = value;
            }
        }
        #endregion

        #region  Button events

        private void buttonOK_Click(object sender, EventArgs e)
        {
            // Moving focus to OK raises the leave and validation events of the field being edited,
            // and DoEvents processes queued messages before the params are read.
            buttonOK.Focus();
            Application.DoEvents();

            ExternalAppParams appParams = m_ExtAppPropertiesControl.ExternalAppParams;

            // minimum wait value must not exceed maximum wait value
            if(appParams.MaximumWaitIntegrate > 0 && // max = zero -> infinite
               appParams.MinimumWaitIntegrate > appParams.MaximumWaitIntegrate)
            {
                MessageHandler.ShowMessage(Properties.Resources.MessageBox_MinGreaterMax_Warning, MessageTypes.Warning);
                // OK has no designer DialogResult, so None keeps the form open and lets the user
                // correct the values.
                this.DialogResult = DialogResult.None;
                return;
            }

            if (ValidateData(appParams))
            {
                SaveData(appParams);
                this.DialogResult = DialogResult.OK;
                return;
            }            
            this.DialogResult = DialogResult.None;
        }

        private bool ValidateData(ExternalAppParams appParams)
        {
            // A fresh NewDialogData is built on every call, replacing anything a caller assigned
            // to NewData; after a successful OK it holds the final name and params.
            m_NewData = new NewDialogData();
            m_NewData.NewText = appParams.DisplayName;
            m_NewData.NewExtensionObject = appParams;
            // Without a node object type, the data is validated as an external application.
            m_NewData.ObjectType = m_NodeObjectType != null ? m_NodeObjectType.ObjectType : ObjectTypes.ExternalApps;

            MenuHandler.ValidationItem = m_CurrentTreeNodeItem;
            // Only ValidateResults.OK counts as valid; every other result is treated as failure.
            ValidateResults result = ValidateNewData.Validate(m_NewData);
            if (result == ValidateResults.OK)
            {
                return true;
            }

            return false;
        }


        private void SaveData(ExternalAppParams appParams)
        {
            // save only on edit
            if (m_CreateItem)
            {
                return;
            }

            bool changed = false;
            // Equals on the load-time clone decides whether anything changed; unchanged params
            // cause no store write, no change-log entry and no tree update.
            if (!((ExternalAppParams)m_OldParams).Equals(appParams))
            {
                changed = true;
            }

            if (changed == false)
            {
                return;
            }

            // The tree label is updated before the store write, so the node shows the new name
            // right away.
            if (m_CurrentTreeNodeItem != null)
            {
                ((TreeNodeItem)m_CurrentTreeNodeItem).Text = appParams.DisplayName;
                ((TreeNodeItem)m_CurrentTreeNodeItem).TreeNode.Text = appParams.DisplayName;
            }
            StoreProvider.OpenConnection();
            StoreProvider.SetExternalApplication(
                m_CurrentTreeNodeItem.Id, appParams);
            StoreProvider.CloseConnection();

            // The change-log detail is the id, a '|' and then one "key=value" line per field.
            // Example: for id 42 named Calc it starts "42|" followed by a newline and "Name=Calc".
            string changeLogParams = Environment.NewLine +
                "Name=" + appParams.DisplayName + Environment.NewLine +
                "Filename=" + appParams.FileName + Environment.NewLine +
                "Arguments=" + appParams.Arguments + Environment.NewLine +
                "Working Directory=" + appParams.WorkDir;

            // The old display name identifies the entry in the log, while the detail text carries
            // the new values.
            ChangeLogAccessor.ChangeLog.InsertChangeLog(
                m_CurrentTreeNodeItem.Id,
                m_OldParams.DisplayName, (int)ObjectTypes.ExternalApps,
                "", // parent name -> not needed for update
                TopicTypes.ExternalApplication, prileno.vCCAPI.Modules.ModuleTypes.vRDResources,
                ChangeLogActions.Update,
                "ChangeLogActions_ExtApp_Update", 
                m_CurrentTreeNodeItem.Id.ToString()+"|"+changeLogParams);

            // The tree image is refreshed only when the image id changed, by storing the new id on
            // the item and asking the TopicTreeView to redraw it.
            if (m_OldParams.ImageId != appParams.ImageId)
            {
                ((TreeNodeItem)m_CurrentTreeNodeItem).ExtendedImageString = appParams.ImageId.ToString();
                m_TopicTreeView.RefreshImageOfItem(m_CurrentTreeNodeItem);
            }
        }

        #endregion
    }
}
