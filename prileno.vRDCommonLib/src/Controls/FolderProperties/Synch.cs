/*
 * Lets a user view and edit a folder's synchronization settings and start a sync from Active
 * Directory, VMware or a CSV file. The FolderParams setter loads the values into the controls, and
 * its getter writes the control values back into the same object. The type combo box decides which
 * rows are shown and which sync fields can be chosen. Its index order (0 none, 1 Active Directory,
 * 2 VMware, 3 CSV) is cast directly to and from FolderSyncType. The Active Directory and VMware
 * syncs run on the UI thread. The CSV sync runs as two background workers in a row, reading the
 * file and then creating items, and both report to one shared progress dialog.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCAPI;
using DevComponents.AdvTree;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Configuration;
using prileno.vRDCommonLib.Params;
using prileno.vCCCommonLib.Security;
using prileno.CommonLib.License;
using System.IO;
using System.Threading;
using prileno.vRDCommonLib.Helper;
using prileno.CommonLib.Helper;
using prileno.vRDCommonLib.Dialogs;

namespace prileno.vRDCommonLib.Controls.FolderProperties
{
    public partial class Synch : UserControl
    {
        /// <summary>
        /// Stored only when ReadOnly is set to true.
        /// </summary>
        private bool m_ReadOnly;
        /// <summary>
        /// The params object that both the getter and the setter of FolderParams work on. It must
        /// be assigned before ReadOnly is set, because the permission checks read its Id.
        /// </summary>
        private FolderParams m_FolderParams;
        private TreeNodeCollection credTreeNodes;
        /// <summary>
        /// Counts progress events, not file lines. It is reset to 0 before each worker phase and
        /// used as the running number in the progress text.
        /// </summary>
        private int m_ReadLine;
        /// <summary>
        /// Number of items read from the CSV. It is the divisor for the creation phase's
        /// percentage.
        /// </summary>
        private int m_ItemListCount;
        /// <summary>
        /// One progress dialog shared by both CSV phases. It is reset to null at the start of each
        /// sync and after completion, so the first progress event of a run opens a new dialog.
        /// </summary>
        private DialogProgessInfo m_ProgressInfo = null;
        /// <summary>
        /// Worker for the CSV read phase. The previous instance is disposed and replaced on each
        /// CSV sync.
        /// </summary>
        private BackgroundWorker bgReadCSV;
        private BackgroundWorker bgCreateFromCSV;
        /// <summary>
        /// Created anew for each CSV sync. Its methods are the DoWork handlers of both workers, so
        /// one instance carries a run from the read phase into the creation phase.
        /// </summary>
        private FolderSyncHelper m_SynchHelper;
        /// <summary>
        /// Used only to choose the tree node to refresh after a sync. It is cast to the concrete
        /// TreeNodeItem, so another ITreeNodeItem implementation would throw there.
        /// </summary>
        private ITreeNodeItem m_CurrentTreeNodeItem;
        /// <summary>
        /// When true, SetSynchSecurityOptions keeps the sync-now button disabled.
        /// </summary>
        private bool m_CreateItem;

        public bool CreateItem
        {
            get { return m_CreateItem; }
            set { m_CreateItem = value; }
        }

        public ITreeNodeItem CurrentTreeNodeItem
        {
            get { return m_CurrentTreeNodeItem; }
            set { m_CurrentTreeNodeItem = value; }
        }
        
        /// <summary>
        /// The combo box items are filled before the handlers are wired, and the focus handlers are
        /// attached once to every control that exists after InitializeComponent.
        /// </summary>
        public Synch()
        {
            InitializeComponent();
            ReadResources();

            comboBoxExType.SelectedIndexChanged += new EventHandler(comboBoxExType_SelectedIndexChanged);
            this.comboTreeCreds.SelectionChanging += new AdvTreeNodeCancelEventHandler(comboTreeCreds_SelectionChanging);

            RegisterFocusLostHandlers(this.Controls);
        }

        /// <summary>
        /// Acts only on true; assigning false changes nothing. Users without the FolderSynchEdit
        /// permission get the edit controls disabled. The sync-now button is then re-evaluated
        /// separately against FolderSynchRun.
        /// </summary>
        public bool ReadOnly
        {
            set
            {
                if (value == true)
                {
                    m_ReadOnly = value;
                    if (!SecurityAccessor.IsAllowedForSecurityIdent(m_FolderParams.Id, prileno.vCCAPI.ObjectTypes.VRDFolder, "FolderSynchEdit"))
                    {
                        this.labelType.Enabled = false;
                        this.labelSource.Enabled = false;
                        this.labelCredentials.Enabled = false;
                        this.labelDeleteOptions.Enabled = false;
                        this.labelSynchField.Enabled = false;
                        this.checkBoxSynchSubFolders.Enabled = false;
                        this.textBoxSource.Enabled = false;
                        this.comboBoxExDeleteOptions.Enabled = false;
                        this.comboBoxExSynchField.Enabled = false;
                        this.comboBoxExType.Enabled = false;
                        this.comboTreeCreds.Enabled = false;
                        this.buttonXBrowse.Enabled = false;
                    }
                    SetSynchSecurityOptions();
                }
            }
        }

        /// <summary>
        /// The button is enabled only when both conditions hold: the control is not in create mode
        /// and the user has FolderSynchRun for this folder. In every other case it is disabled.
        /// </summary>
        private void SetSynchSecurityOptions()
        {
            if (!m_CreateItem && SecurityAccessor.IsAllowedForSecurityIdent(m_FolderParams.Id, prileno.vCCAPI.ObjectTypes.VRDFolder, "FolderSynchRun"))
            {
                this.buttonXSynchNow.Enabled = true;
            }
            else
            {
                this.buttonXSynchNow.Enabled = false;
            }
        }

        /// <summary>
        /// Cancels any attempt to select a credential folder node, so only a credential entry or
        /// the None entry can be picked, and the FolderParams getter reads a credential Id from the
        /// tag.
        /// </summary>
        private void comboTreeCreds_SelectionChanging(object sender, AdvTreeNodeCancelEventArgs e)
        {
            if (e.Node != null && e.Node.Tag is ITreeNodeItem && ((ITreeNodeItem)e.Node.Tag).ObjectType == ObjectTypes.VRDCredFolder)
            {
                e.Cancel = true;
                return;
            }
        }

        /// <summary>
        /// Walks the control tree depth first, attaching the handler to each nested child before
        /// its parent, so every control at any depth raises ValueChanged when it loses focus.
        /// </summary>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control control in controls)
            {
                RegisterFocusLostHandlers(control.Controls);
                control.LostFocus += new System.EventHandler(this.ValueChanged);
            }
        }

        /// <summary>
        /// Reading FolderParams here runs its getter, which copies the current control values into
        /// m_FolderParams.
        /// </summary>
        private void ValueChanged(object sender, EventArgs e)
        {
            if (FolderParams != null)
            {
            }
        }

        /// <summary>
        /// The order in which items are added is the contract. Each list's index is cast to an
        /// enum: type to FolderSyncType, delete options to FolderSyncDeleteOptions and mapping to
        /// FolderADSyncNameMapping. Reordering these lines changes which option gets saved.
        /// </summary>
        private void ReadResources()
        {
            labelGeneral.Text = prileno.vRDCommonLib.Properties.Resources.FolderProperties_LabelGeneral;

            labelSynchField.Text = prileno.vRDCommonLib.Properties.Resources.FolderADSynch_LabelSynchField;
            labelDeleteOptions.Text = prileno.vRDCommonLib.Properties.Resources.FolderADSynch_LabelSynchDeleteOptions;
            labelCredentials.Text = prileno.vRDCommonLib.Properties.Resources.FolderADSynch_LabelCredentials;
            labelType.Text = prileno.vRDCommonLib.Properties.Resources.FolderADSynch_LabelType;
            labelXOptions.Text = prileno.vRDCommonLib.Properties.Resources.FolderADSynch_LabelOptions;
            labelXSource.Text = prileno.vRDCommonLib.Properties.Resources.FolderADSynch_LabelSource;
            checkBoxSynchSubFolders.Text = prileno.vRDCommonLib.Properties.Resources.FolderADSynch_CheckBoxSynchSubFolders;
            buttonXSynchNow.Text = prileno.vRDCommonLib.Properties.Resources.FolderADSynch_ButtonSynchNow;
            labelSourceExcludes.Text = prileno.vRDCommonLib.Properties.Resources.FolderSynch_LabelSourceExcludes;
            labelSyncMapping.Text = prileno.vRDCommonLib.Properties.Resources.FolderSynch_LabelSyncMapping;

            comboBoxExSyncMapping.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderSynch_ADSyncMapping_NameName);
            comboBoxExSyncMapping.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderSynch_ADSyncMapping_NameFQDN);
            comboBoxExSyncMapping.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderSynch_ADSyncMapping_FQDNFQDN);

            comboBoxExType.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderProperties_NoSynch);
            comboBoxExType.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderProperties_ActiveDirectory);
            comboBoxExType.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderProperties_VMWare);
            comboBoxExType.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderProperties_CSVFile);

            comboBoxExDeleteOptions.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderProperties_DeleteOptionDelete);
            comboBoxExDeleteOptions.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderProperties_DeleteOptionIgnore);
            comboBoxExDeleteOptions.Items.Add(prileno.vRDCommonLib.Properties.Resources.FolderProperties_DeleteOptionShowDeleteIcon);
        
        }

        /// <summary>
        /// Rebuilds the credential tree combo box. The None entry always comes first at index 0,
        /// which the CSV type relies on. The Active Directory credential tree follows, copied from
        /// the administration tree. Finally the folder's saved credential is selected.
        /// </summary>
        private void FillCredLists() 
        {
            vCCCommonLib.Factory.NodeObjectTypeCollection noc = vCCCommonLib.ModuleAccess.ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Administration);

            ObjectTypes credObjectType = ObjectTypes.ADCred;
            int credImageIndex = noc.GetItem(credObjectType).ImageIndex;

            vCCCommonLib.Helper.TreeNodeHelper treeNodeHelper = new vCCCommonLib.Helper.TreeNodeHelper(TopicTypes.Administration);
            treeNodeHelper.InitializeTreeForCopy(new List<ObjectTypes>() { credObjectType });

            // The saved credential Id is also copied to DefaultCredId before the list is filled,
            // and it is the value used to select the entry at the end.
            int defaultcredId = m_FolderParams.SyncParams.CredId;

            // Cleared so that repeated FolderParams assignments do not add duplicate nodes.
            this.comboTreeCreds.Nodes.Clear();
            m_FolderParams.DefaultCredId = defaultcredId;
            // The image list is assigned before nodes are added, so their ImageIndex values
            // resolve against it.
            this.comboTreeCreds.ImageList = noc.Images;

            Node noneNode = new Node(prileno.vRDCommonLib.Properties.Resources.ComboBox_None_Text);
            noneNode.ImageIndex = credImageIndex;
            noneNode.Tag = new vCCCommonLib.Factory.TreeNodeItem();

            this.comboTreeCreds.Nodes.Add(noneNode);

            // Returns null when there is no credential tree. In that case the combo holds only the
            // None entry.
            TreeNode rootTreeNode = treeNodeHelper.GetTreeNodeCopyFromInternalTree(0, credObjectType);
            if (rootTreeNode != null)
            {
                credTreeNodes = rootTreeNode.Nodes;
            
                NodeCollection na = vCCCommonLib.Helper.DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection(credTreeNodes);

                foreach (Node node in na)
                {                  
                    this.comboTreeCreds.Nodes.Add(node);
                }
            }

            vCCCommonLib.Helper.DotNetBarTreeNodeHelper.SelectItemInComboTree(m_FolderParams.DefaultCredId, this.comboTreeCreds);
        }

        /// <summary>
        /// Index 0 (no sync) hides every sync control. The other indexes show them and then adjust
        /// labels, rows and the field list for their type. Each branch refills comboBoxExSynchField
        /// and selects index 0, so a later FindStringExact in the FolderParams setter can only
        /// match a field of the current type.
        /// </summary>
        void comboBoxExType_SelectedIndexChanged(object sender, EventArgs e)
        {
            bool showSynchOptions = (this.comboBoxExType.SelectedIndex == 0) ? false : true;

            this.buttonXSynchNow.Visible = showSynchOptions;
            this.labelXSource.Visible = showSynchOptions;
            this.labelSource.Visible = showSynchOptions;
            this.labelSynchField.Visible = showSynchOptions;
            this.labelXOptions.Visible = showSynchOptions;
            this.labelCredentials.Visible = showSynchOptions;
            this.textBoxSource.Visible = showSynchOptions;
            this.buttonXBrowse.Visible = showSynchOptions;
            this.comboBoxExSynchField.Visible = showSynchOptions;
            this.comboTreeCreds.Visible = showSynchOptions;
            this.labelDeleteOptions.Visible = showSynchOptions;
            this.checkBoxSynchSubFolders.Visible = showSynchOptions;
            this.comboBoxExDeleteOptions.Visible = showSynchOptions;
            this.labelSourceExcludes.Visible = showSynchOptions;
            this.textBoxExcludes.Visible = showSynchOptions;
            this.buttonXSourceExcludes.Visible = showSynchOptions;
            this.labelSyncMapping.Visible = showSynchOptions;
            this.comboBoxExSyncMapping.Visible = showSynchOptions;

            // These are reset to enabled before the branches run, so switching away from CSV
            // undoes the disabling done by the CSV branch.
            comboBoxExSynchField.Enabled = true;
            checkBoxSynchSubFolders.Enabled = true;
            comboTreeCreds.Enabled = true;
            labelCredentials.Enabled = true;

            if (this.comboBoxExType.SelectedIndex == 1)
            {
                this.labelSource.Text = prileno.vRDCommonLib.Properties.Resources.FolderSynch_LabelOU;
                // With a span of 1, column 4 stays free for the browse button. The VMware branch
                // spans 2 because its browse button is hidden.
                this.tableLayoutPanel1.SetColumnSpan(this.textBoxSource, 1);
                this.buttonXBrowse.Visible = true;
                // Row 4 holds the excludes controls and row 8 holds the name mapping controls. A
                // height of 27 shows them for Active Directory, and the other types set the height
                // to 0 to collapse those rows.
                tableLayoutPanel1.RowStyles[4].Height = 27;
                tableLayoutPanel1.RowStyles[8].Height = 27;

                comboBoxExSynchField.Items.Clear();
                // Enum values are added as items. The getter stores SelectedItem.ToString() and
                // the setter matches it with FindStringExact, so the saved Field is the member
                // name, for example "Name".
                comboBoxExSynchField.Items.Add(prileno.vRDCommonLib.Params.FolderADSyncField.objectSid);
                comboBoxExSynchField.Items.Add(prileno.vRDCommonLib.Params.FolderADSyncField.Name);
                this.comboBoxExSynchField.SelectedIndex = 0;
            }
            else if (this.comboBoxExType.SelectedIndex == 2)
            {
                this.labelSource.Text = prileno.vRDCommonLib.Properties.Resources.FolderSynch_LabelVMWare;
                this.tableLayoutPanel1.SetColumnSpan(this.textBoxSource, 2);
                this.buttonXBrowse.Visible = false;
                tableLayoutPanel1.RowStyles[4].Height = 0;
                tableLayoutPanel1.RowStyles[8].Height = 0;

                comboBoxExSynchField.Items.Clear();
                comboBoxExSynchField.Items.Add(prileno.vRDCommonLib.Params.FolderVMSyncField.moID);

                this.comboBoxExSynchField.SelectedIndex = 0;
            }
            else if (this.comboBoxExType.SelectedIndex == 3)
            {
                this.labelSource.Text = prileno.vRDCommonLib.Properties.Resources.FolderSynch_LabelCSVFile;
                this.tableLayoutPanel1.SetColumnSpan(this.textBoxSource, 1);
                this.buttonXBrowse.Visible = true;
                tableLayoutPanel1.RowStyles[4].Height = 0;
                tableLayoutPanel1.RowStyles[8].Height = 0;
                // Selects the None entry, which FillCredLists always puts first, and then locks
                // the credential picker because the CSV type uses no credentials.
                this.comboTreeCreds.SelectedIndex = 0;
                comboTreeCreds.Enabled = false;
                labelCredentials.Enabled = false;

                comboBoxExSynchField.Items.Clear();
                comboBoxExSynchField.Items.Add(prileno.vRDCommonLib.Params.FolderCSVSyncField.ConnectionName);

                this.comboBoxExSynchField.SelectedIndex = 0;
                // The CSV sync always uses the folder structure, so the box is forced to checked
                // and locked.
                checkBoxSynchSubFolders.Checked = true;
                checkBoxSynchSubFolders.Enabled = false;
            }

        }

        /// <summary>
        /// Both directions rely on the enum casts matching the item order set in ReadResources.
        /// </summary>
        public FolderParams FolderParams
        {
            // Every read copies the control values into m_FolderParams and returns that same
            // object, so reading the property changes the stored params.
            get
            {
                m_FolderParams.SyncParams.DeleteOption = (FolderSyncDeleteOptions)this.comboBoxExDeleteOptions.SelectedIndex;
                m_FolderParams.SyncParams.Type = (FolderSyncType)this.comboBoxExType.SelectedIndex;
                m_FolderParams.SyncParams.FolderStructure = this.checkBoxSynchSubFolders.Checked;
                m_FolderParams.SyncParams.Source = this.textBoxSource.Text;
                m_FolderParams.SyncParams.Excludes = this.textBoxExcludes.Text;
                m_FolderParams.SyncParams.NameMapping = (FolderADSyncNameMapping)this.comboBoxExSyncMapping.SelectedIndex;
                if (this.comboBoxExSynchField.SelectedItem != null)
                    m_FolderParams.SyncParams.Field = this.comboBoxExSynchField.SelectedItem.ToString();
                else
                    m_FolderParams.SyncParams.Field = string.Empty;

                // Both the None entry and the real credentials carry an ITreeNodeItem tag, so the
                // credential Id is whatever that tag's Id holds. Only a missing selection or tag
                // yields 0.
                if (this.comboTreeCreds.SelectedNode != null && this.comboTreeCreds.SelectedNode.Tag is ITreeNodeItem)
                    m_FolderParams.SyncParams.CredId = ((ITreeNodeItem)this.comboTreeCreds.SelectedNode.Tag).Id;
                else
                    m_FolderParams.SyncParams.CredId = 0;

                return m_FolderParams;
            }
            // Credentials are filled first. The type is set before the field lookup because its
            // SelectedIndexChanged handler refills the field list that FindStringExact searches.
            // If no exact match is found, the field stays at index 0.
            set
            {
                m_FolderParams = value;
                FillCredLists();

                this.comboBoxExType.SelectedIndex = (int)m_FolderParams.SyncParams.Type;
                this.comboBoxExDeleteOptions.SelectedIndex = (int)m_FolderParams.SyncParams.DeleteOption;
                this.checkBoxSynchSubFolders.Checked = m_FolderParams.SyncParams.FolderStructure;
                int fieldIndex = this.comboBoxExSynchField.FindStringExact(m_FolderParams.SyncParams.Field);
                if (fieldIndex >= 0)
                    this.comboBoxExSynchField.SelectedIndex = fieldIndex;
                // The name mapping comes from the user profile key, defaulting to 1, and not from
                // the folder's saved NameMapping.
                this.comboBoxExSyncMapping.SelectedIndex = ProfileData.GetValueAsInt32(ProfileKeys.StdADSyncType, 1);
                this.textBoxSource.Text = m_FolderParams.SyncParams.Source;
                this.textBoxExcludes.Text = m_FolderParams.SyncParams.Excludes;

                // Selects the credential again after the type change, because the CSV branch of
                // the type handler may have moved the selection to None.
                vCCCommonLib.Helper.DotNetBarTreeNodeHelper.SelectItemInComboTree(value.SyncParams.CredId, comboTreeCreds);
                SetSynchSecurityOptions();
            }

        }

        /// <summary>
        /// Checks the license, then pulls the current control values into m_FolderParams and runs
        /// the sync for the selected type. Active Directory and VMware run synchronously and
        /// refresh the tree afterwards. CSV only validates, starts the read worker and returns, and
        /// the completion handlers continue the work. Index 0 performs no sync.
        /// </summary>
        private void buttonXSynchNow_Click(object sender, EventArgs e)
        {
            if (vCCCommonLib.ModuleAccess.ModuleAccessor.License.ProdLicType == CommonLib.License.ProductType.Freeware)
            {
                MessageBox.Show(this, prileno.vRDCommonLib.Properties.Resources.Freeware_NotAllowed, prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.MessageBoxTitle),
                           MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            Cursor.Current = Cursors.WaitCursor;

            TreeNode nodeToRefresh = null;
            m_ProgressInfo = null;
            if (m_CurrentTreeNodeItem != null)
                nodeToRefresh = ((prileno.vCCCommonLib.Factory.TreeNodeItem)m_CurrentTreeNodeItem).TreeNode;

            // Runs the getter so that validation and sync use the values now on screen, not the
            // values that were last loaded.
            m_FolderParams = FolderParams;
            if (this.comboBoxExType.SelectedIndex == 1)
            {
                if (string.IsNullOrEmpty(m_FolderParams.SyncParams.Source))
                {
                    MessageHandler.ShowMessage(prileno.vRDCommonLib.Properties.Resources.FolderSync_NoADSourceSpecified, MessageTypes.Information);
                    return;
                }

                vRDCommonLib.Helper.FolderSyncHelper.SyncADFolder(m_FolderParams);
                if (nodeToRefresh != null)
                    prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Administration, nodeToRefresh);
                else
                    prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Administration);
            }
            else if (this.comboBoxExType.SelectedIndex == 2)
            {
                if (string.IsNullOrEmpty(m_FolderParams.SyncParams.Source))
                {
                    MessageHandler.ShowMessage(prileno.vRDCommonLib.Properties.Resources.FolderSync_NoVMSourceSpecified, MessageTypes.Information);
                    return;
                }

                // The VMware sync needs stored credentials. An Id of 0 (nothing selected) or below
                // is refused before the store is opened.
                if (m_FolderParams.SyncParams.CredId <= 0)
                {
                    MessageHandler.ShowMessage(prileno.vRDCommonLib.Properties.Resources.FolderSync_NoCredsSpecified, MessageTypes.Information);
                    return;
                }

                StoreManager.StoreProvider.OpenConnection();
                CredentialsParams credsParams = StoreManager.StoreProvider.GetCredentials(m_FolderParams.SyncParams.CredId);
                // The connection is only needed for this one lookup and is closed straight after
                // it.
                StoreManager.StoreProvider.CloseConnection();

                if (credsParams == null)
                {
                    MessageHandler.ShowMessage(prileno.vRDCommonLib.Properties.Resources.FolderSync_NoCredsSpecified, MessageTypes.Information);
                    return;
                }

                // Credentials set to prompt for a password are refused, because no password is
                // asked for here.
                if (credsParams.PasswordPrompt)
                {
                    MessageHandler.ShowMessage(prileno.vRDCommonLib.Properties.Resources.FolderSync_CredsWithPasswordPromptSpecified, MessageTypes.Information);
                    return;
                }

                // The tree is refreshed only when the sync reports success.
                if (FolderSyncHelper.SyncVMWareFolder(m_FolderParams, credsParams))
                {
                    if (nodeToRefresh != null)
                        prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Administration, nodeToRefresh);
                    else
                        prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Administration);
                }
            }
            else if (this.comboBoxExType.SelectedIndex == 3)
            {
                // The file must exist when the button is clicked. An empty path or a missing file
                // stops the sync before any worker is created.
                if (string.IsNullOrEmpty(m_FolderParams.SyncParams.Source) || !File.Exists(m_FolderParams.SyncParams.Source))
                {
                    MessageHandler.ShowMessage(prileno.vRDCommonLib.Properties.Resources.FolderSync_NoFileSourceSpecified, MessageTypes.Information);
                    return;
                }

                m_SynchHelper = new FolderSyncHelper();

                // Disposes the worker of an earlier run before a new one replaces it.
                if (bgReadCSV != null)
                    bgReadCSV.Dispose();

                bgReadCSV = new BackgroundWorker();
                bgReadCSV.WorkerReportsProgress = true;
                bgReadCSV.DoWork += new DoWorkEventHandler(m_SynchHelper.backgroundWorkerReadCsv_DoWork);
                bgReadCSV.ProgressChanged += new ProgressChangedEventHandler(bgReadCSV_ProgressChanged);
                bgReadCSV.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorkerReadCsv_RunWorkerCompleted);
                bgReadCSV.WorkerSupportsCancellation = true;


                // Reset before the worker starts, so the line count in the progress text starts at
                // 1.
                m_ReadLine = 0;

                // This parameter object travels through both phases. It comes back as the read
                // worker's result and is passed on to the creation worker.
                FolderSyncHelper.CSVImportParameter csvPara = new FolderSyncHelper.CSVImportParameter();
                csvPara.StartFolderId = m_FolderParams.Id;
                csvPara.Culture = Thread.CurrentThread.CurrentUICulture;

                csvPara.Filename = m_FolderParams.SyncParams.Source;
                csvPara.bgCSV = bgReadCSV;
                csvPara.SyncParams = m_FolderParams.SyncParams;
                bgReadCSV.RunWorkerAsync(csvPara);
                // Returns before the cursor reset below, leaving the CSV run to the worker event
                // handlers.
                return;
            }

            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Runs on the UI thread for each progress report. The first report creates the progress
        /// dialog and shows it modally, and ShowDialog does not return while the dialog is open.
        /// Later reports are dispatched through the dialog's message loop and take the else branch,
        /// because m_ProgressInfo is already set.
        /// </summary>
        void bgReadCSV_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            m_ReadLine++;

            if (m_ProgressInfo == null)
            {
                Cursor.Current = Cursors.WaitCursor;

                m_ProgressInfo = new DialogProgessInfo();
                // Binding the worker to the dialog lets the dialog act on the running read phase.
                // The binding is switched to the creation worker when the read phase finishes.
                m_ProgressInfo.AssignedBackgroundWorker = bgReadCSV;
                m_ProgressInfo.Title = prileno.vRDCommonLib.Properties.Resources.FolderSynch_StatusSyncOperationTitle;
                m_ProgressInfo.UpdateProgess(string.Format(prileno.vRDCommonLib.Properties.Resources.FolderSynch_StatusSyncReadCSVLine, m_ReadLine), 0);
                m_ProgressInfo.AddProgessItem(prileno.vRDCommonLib.Properties.Resources.FolderSynch_StatusSyncReadCSVFile, ProgressInfoType.Normal);
                m_ProgressInfo.Cursor = Cursors.WaitCursor;
                m_ProgressInfo.ShowDialog();
            }
            else
            {
                m_ProgressInfo.UpdateProgess(string.Format(prileno.vRDCommonLib.Properties.Resources.FolderSynch_StatusSyncReadCSVLine, m_ReadLine), 0);
            }
        }

        /// <summary>
        /// Ends the read phase. It expects e.Result to be the CSVImportParameter returned by the
        /// helper's read handler. On a read error or failure it reports the error, in the dialog if
        /// one is open or otherwise in a message box, and stops. Otherwise it starts the creation
        /// phase with the same parameter object.
        /// </summary>
        private void backgroundWorkerReadCsv_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            FolderSyncHelper.CSVImportParameter csvPara = (FolderSyncHelper.CSVImportParameter)e.Result;

            if (csvPara.ErrorReadingFile == true || csvPara.Succeeded == false)
            {
                if (m_ProgressInfo != null)
                {
                    m_ProgressInfo.AddProgessItem(prileno.vRDCommonLib.Properties.Resources.FolderSynch_ErrorSyncReadCSVFile, ProgressInfoType.Error);
                    m_ProgressInfo.ShowDetails();
                }
                else
                    MessageHandler.ShowMessage(prileno.vRDCommonLib.Properties.Resources.FolderSynch_ErrorSyncReadCSVFile, MessageTypes.Warning);
                return;
            }

            // A non-empty ErrorLine is shown as a warning, but the import continues with the items
            // that were read.
            if (csvPara.ErrorLine != string.Empty)
                MessageHandler.ShowMessage(csvPara.ErrorLine, MessageTypes.Warning);

            if (bgCreateFromCSV != null)
                bgCreateFromCSV.Dispose();

            bgCreateFromCSV = new BackgroundWorker();
            bgCreateFromCSV.DoWork += new DoWorkEventHandler(m_SynchHelper.bgCreateFromCSV_DoWork);
            bgCreateFromCSV.ProgressChanged += new ProgressChangedEventHandler(bgCreateFromCSV_ProgressChanged);
            bgCreateFromCSV.RunWorkerCompleted += new RunWorkerCompletedEventHandler(bgCreateFromCSV_RunWorkerCompleted);
            bgCreateFromCSV.WorkerReportsProgress = true;
            bgCreateFromCSV.WorkerSupportsCancellation = true;

            // Captured before the creation phase starts, so the percentage calculation has its
            // divisor from the first report on.
            m_ItemListCount = csvPara.ImportList.Count;

            if (m_ProgressInfo != null)
                m_ProgressInfo.AssignedBackgroundWorker = bgCreateFromCSV;

            // The same object is reused for the creation phase, with a new ConnectionParams as the
            // source and the new worker stored for reporting.
            csvPara.SourceParams = new ConnectionParams();
            csvPara.bgCSV = bgCreateFromCSV;

            // Reset so the "object n of m" text counts the creation reports from 1 again.
            m_ReadLine = 0;
            bgCreateFromCSV.RunWorkerAsync(csvPara);

        }

        /// <summary>
        /// Ends the creation phase. It sets the dialog to 100 percent and shows the details, then
        /// clears m_ProgressInfo so the next run opens a new dialog. Finally it refreshes the
        /// current node, or the whole administration tree when there is none.
        /// </summary>
        private void bgCreateFromCSV_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (m_ProgressInfo != null)
            {
                m_ProgressInfo.UpdateProgess(prileno.vRDCommonLib.Properties.Resources.FolderSynch_StatusSyncFinished, 100);
                m_ProgressInfo.Cursor = Cursors.Default;
                m_ProgressInfo.ShowDetails();
                m_ProgressInfo = null;
            }

            TreeNode nodeToRefresh = null;
            if (m_CurrentTreeNodeItem != null)
                nodeToRefresh = ((prileno.vCCCommonLib.Factory.TreeNodeItem)m_CurrentTreeNodeItem).TreeNode;

            if (nodeToRefresh != null)
                prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Administration, nodeToRefresh);
            else
                prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface.RefreshTreeView(TopicTypes.Administration);

        }

        /// <summary>
        /// Each report carries an ImportStatusItem. Its Index drives the percentage: with Index 25
        /// of 200 items, 25 / 200 * 100 = 12.5, which the int cast truncates to 12. An Index of 0
        /// leaves the bar unchanged, but the item's name is still added to the details.
        /// </summary>
        void bgCreateFromCSV_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            m_ReadLine++;
            FolderSyncHelper.ImportStatusItem importStatus = (FolderSyncHelper.ImportStatusItem)e.UserState;


            int progressPercent = 0;
            if (importStatus.Index > 0)
                progressPercent = (int)(((float)importStatus.Index / (float)m_ItemListCount) * 100);

            if (m_ProgressInfo != null)
            {
                // The text uses m_ReadLine, the count of reports received, while the bar uses the
                // item's Index, so the two can differ.
                if (importStatus.Index > 0)
                    m_ProgressInfo.UpdateProgess(string.Format(prileno.vRDCommonLib.Properties.Resources.FolderSynch_StatusSyncImportObject, m_ReadLine, m_ItemListCount), (int)progressPercent);
                m_ProgressInfo.AddProgessItem(string.Format(prileno.vRDCommonLib.Properties.Resources.FolderSynch_DetailStatusCreate, importStatus.Name), ProgressInfoType.Info);
            }

        }



        /// <summary>
        /// Only the Active Directory and CSV types have a browse action. The button is hidden for
        /// VMware, and index 0 hides it along with all the other sync controls.
        /// </summary>
        private void buttonXBrowse_Click(object sender, EventArgs e)
        {
            if (this.comboBoxExType.SelectedIndex == 1)
            {
                vCCCommonLib.Dialogs.DialogSelectActiveDirectoryOU dialog = new vCCCommonLib.Dialogs.DialogSelectActiveDirectoryOU();
                // Limits the picker to organizational units, containers and builtInDomain objects.
                dialog.LdapSearchFilter = "(|(objectClass=organizationalUnit)(objectClass=Container)(objectClass=builtInDomain))";

                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    this.textBoxSource.Text = dialog.SelectedDirectoryPath;
                }
            }
            else if (this.comboBoxExType.SelectedIndex == 3)
            {
                OpenFileDialog dialog = new OpenFileDialog();

                dialog.Reset();
                dialog.Filter = "(*.csv) | *.csv";
                dialog.RestoreDirectory = true;
                // Starts browsing in the folder of the path already entered.
                dialog.InitialDirectory = CommonLib.Helper.Files.GetDirectoryFromPath(this.textBoxSource.Text);

                DialogResult dlgResult = dialog.ShowDialog();
                if (dlgResult != DialogResult.OK)
                {
                    // The dialog is disposed on both the cancel path and the OK path.
                    dialog.Dispose();
                    return;
                }

                this.textBoxSource.Text = dialog.FileName;
                dialog.Dispose();
            }
        }

        /// <summary>
        /// Hands the current exclude text to the dialog for editing and writes it back only when
        /// the dialog returns OK, so cancelling keeps the previous list.
        /// </summary>
        private void buttonXSourceExcludes_Click(object sender, EventArgs e)
        {
            SynchADExcludesDialog dlg = new SynchADExcludesDialog();
            dlg.OUList = this.textBoxExcludes.Text;
            
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                this.textBoxExcludes.Text = dlg.OUList;
            }
        }


    }
}
