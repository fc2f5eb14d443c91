/*
 * Previews connections read from a CSV file and then creates them under the wizard's current tree
 * node, with two BackgroundWorkers doing the slow work. Once page activation finishes, the file is
 * read on one worker; each parsed row arrives through ProgressChanged and becomes a list row whose
 * Tag holds its ConnectionImportParams, and completion stores the parsed list, drops duplicates
 * and turns navigation back on. CreateItems then takes the Tags of the remaining rows and runs the
 * import on a freshly built second worker, which reports to a modal progress dialog and refreshes
 * the tree when it ends. In both phases the wizard's Next, Back and Cancel buttons stay disabled
 * while a worker runs, which requires WizardTemplate to be a DialogWizardTemplate.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;

using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Factory;
using prileno.vCCAPI.Wizard;
using static prileno.vCCAPI.Common.DesktopAccessor;
using prileno.vCCAPI.Resources;

using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Helper;

using prileno.vRDControls.Properties;

namespace prileno.vRDControls.Dialogs
{
    public class ConnectionWizardPage3 : System.Windows.Forms.UserControl, IWizardUserControl, IWizardUserControlAccessParent, IWizardUserControlActivateFinished
    {
        System.ComponentModel.IContainer components;
        private ConnectionWizard m_ConnectionWizard;
        private IDialogWizardTemplate m_WizardTemplate = null;
        /// <summary>
        /// Parsed rows from the read worker; cmdDelete_Click removes entries by list row index, so
        /// it relies on this list and the list view having the same order.
        /// </summary>
        private List<ConnectionImportParams> m_ImportList;
        /// <summary>
        /// Supplies the DoWork handlers for both workers; this page only starts them and handles
        /// their progress and completion on the UI thread.
        /// </summary>
        private FolderSyncHelper m_Synch;
        /// <summary>
        /// Created on the first progress report of an import and cleared again only after a
        /// successful import.
        /// </summary>
        private DialogProgessInfo m_ProgressInfo = null;
        
        private int m_ReadLine;
        /// <summary>
        /// Row count taken when the import starts, used as the denominator of the progress
        /// percentage.
        /// </summary>
        private int m_ItemListCount;

        #region Constructor, init
        /// <summary>
        /// Konstruktorusage of C#
        /// </summary>
        public ConnectionWizardPage3(ConnectionWizard connectionWizard)
        {
            InitializeComponent();
            
            // define columns for preview list
            this.listView.Columns.Add(Resources.ConnectionWizardPage3_ColTitleConnectionName, 105, HorizontalAlignment.Left);
            this.listView.Columns.Add(Resources.ConnectionWizardPage3_ColTitleServerName, 105, HorizontalAlignment.Left);
            this.listView.Columns.Add(Resources.ConnectionWizardPage3_ColTitleMACAddress, 85, HorizontalAlignment.Left);
            this.listView.Columns.Add(Resources.ConnectionWizardPage3_ColTitleMgmtBoardUrl, 130, HorizontalAlignment.Left);
            this.listView.Columns.Add(Resources.ConnectionWizardPage3_ColTitleProtocol, 60, HorizontalAlignment.Left);
            this.listView.Columns.Add(Resources.ConnectionWizardPage3_ColTitlePort, 70, HorizontalAlignment.Left);
            this.listView.Columns.Add(Resources.ConnectionWizardPage3_ColTitleFolder, 120, HorizontalAlignment.Left);
            
            LoadResources();
            m_ConnectionWizard = connectionWizard;
            
            m_Synch = new FolderSyncHelper();
            // The read worker's DoWork lives in FolderSyncHelper, while progress and completion
            // come back to this control.
            this.backgroundWorkerReadCsv.DoWork += new DoWorkEventHandler(m_Synch.backgroundWorkerReadCsv_DoWork);
            this.backgroundWorkerReadCsv.ProgressChanged += new ProgressChangedEventHandler(this.backgroundWorkerReadCsv_ProgressChanged);
            this.backgroundWorkerReadCsv.RunWorkerCompleted += new RunWorkerCompletedEventHandler(this.backgroundWorkerReadCsv_RunWorkerCompleted);
            }
            #endregion

        // load data from csv file
        private void LoadCSVFile()
        {
            // Navigation stays locked until backgroundWorkerReadCsv_RunWorkerCompleted turns it
            // back on, so the user cannot leave the page during the read.
            Cursor.Current = Cursors.WaitCursor;
            ((DialogWizardTemplate)m_WizardTemplate).buttonNext.Enabled = false;
            ((DialogWizardTemplate)m_WizardTemplate).buttonBack.Enabled = false;
            ((DialogWizardTemplate)m_WizardTemplate).buttonCancel.Enabled = false;

            // Clearing first lets the preview rebuild from scratch each time the page is
            // activated.
            this.listView.Items.Clear();
            
            // initial read
            FolderSyncHelper.CSVImportParameter para = new FolderSyncHelper.CSVImportParameter();
            
            // The UI culture is captured here on the calling thread and handed to the worker
            // inside the parameter object.
            para.Culture = System.Threading.Thread.CurrentThread.CurrentUICulture;
            para.Filename = m_ConnectionWizard.CSVFilePath;
            // DoWork receives its own worker through the parameter object so that it can report
            // each parsed row.
            para.bgCSV = this.backgroundWorkerReadCsv;
            this.backgroundWorkerReadCsv.RunWorkerAsync(para);
        }

        private void backgroundWorkerReadCsv_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {           
            // Each progress report carries one parsed row, so the preview fills in and scrolls as
            // the file is read.
            ConnectionImportParams item = (ConnectionImportParams)e.UserState;

            ListViewItem listItem = new ListViewItem(new string[] 
                                        { item.ConnectionName, item.ServerName, item.MACAddress, item.MgmtBoardUrl, item.Protocol, item.Port, item.Folder });
            listItem.Tag = item;
            listItem = this.listView.Items.Add(listItem);

            this.listView.EnsureVisible(listItem.Index);
        }

        private void backgroundWorkerReadCsv_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            FolderSyncHelper.CSVImportParameter para = (FolderSyncHelper.CSVImportParameter)e.Result;

            // On failure the preview is emptied, but the parsed list from the result is still
            // stored below.
            if (!para.Succeeded)
            {
                this.listView.Items.Clear();
                MessageHandler.ShowMessage(Resources.MessageBox_AddServersFromCSV_Error, MessageTypes.Error);
            }

            m_ImportList = para.ImportList;
            this.cmdDelete.Enabled = this.listView.SelectedItems.Count > 0;

            ((DialogWizardTemplate)m_WizardTemplate).buttonNext.Enabled = true;
            ((DialogWizardTemplate)m_WizardTemplate).buttonBack.Enabled = !m_ConnectionWizard.CSVImp;
            ((DialogWizardTemplate)m_WizardTemplate).buttonCancel.Enabled = true;
            Cursor.Current = Cursors.Default;

            // Removes duplicates from what was just read and decides whether Next becomes enabled.
            InternalValidateDetails();
        }

        private void LoadResources()
        {
            this.cmdDelete.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Remove);
        }

        public string HeaderTitle
        {
            get
            {
                return Resources.ConnectionWizardPage3_HeaderTitle;
            }
        }

        public string HeaderDescription
        {
            get
            {
                return Resources.ConnectionWizardPage3_HeaderDescription;
            }
        }

        public bool WelcomePage
        {
            get { return false; }
        }

        /// <summary>
        /// Turns Next off, and back on only if at least one row remains; with zero rows it returns
        /// false and Next stays disabled. Rows match when both name and folder are equal ignoring
        /// case, and the first occurrence is kept. For example, with names A, B, a in the same
        /// folder: at i = 1, B against a does not match; at i = 0, A against a matches and row 2 is
        /// removed. Removing at index n only shifts rows above n, so the indices the loops still
        /// have to visit remain valid.
        /// </summary>
        private bool InternalValidateDetails()
        {
            ((DialogWizardTemplate)m_WizardTemplate).buttonNext.Enabled = false;
            
            if (listView.Items.Count > 0)
            {
                List<string> listBuffer = new List<string>(listView.Items.Count);
                List<string> folderBuffer = new List<string>(listView.Items.Count);

                for (int i = 0; i < listView.Items.Count; i++)
                {
                    listBuffer.Insert(i, listView.Items[i].SubItems[0].Text.ToUpper());
                    folderBuffer.Insert(i, listView.Items[i].SubItems[6].Text.ToUpper());
                }

                bool modify = false;
                for (int i = listView.Items.Count - 2; i >= 0; i--)
                {
                    for (int n = listView.Items.Count - 1; n >= i+1; n--)
                    {
                        if (listBuffer[i] == listBuffer[n] && folderBuffer[i] == folderBuffer[n])
                        {
                            listBuffer.RemoveAt(n);
                            folderBuffer.RemoveAt(n);
                            listView.Items.RemoveAt(n);
                            modify = true;
                        }
                    }
                }

                if (modify)
                {
                    // The user is told once, after all duplicates are removed, and only if at
                    // least one was found.
                    MessageHandler.ShowMessage(Resources.MessageBox_DuplicatedItemsRemoved, MessageTypes.Error);
                }

                ((DialogWizardTemplate)m_WizardTemplate).buttonNext.Enabled = true;
                return  true;
            }
            return false;
        }

        /// <summary>
        /// Locks the wizard buttons and starts the import asynchronously, so the call returns
        /// before any connection exists; only the completion handler restores the cursor.
        /// </summary>
        public void CreateItems(ConnectionParams sourceParams)
        {
            Cursor.Current = Cursors.WaitCursor;
            ((DialogWizardTemplate)m_WizardTemplate).buttonNext.Enabled = false;
            ((DialogWizardTemplate)m_WizardTemplate).buttonBack.Enabled = false;
            ((DialogWizardTemplate)m_WizardTemplate).buttonCancel.Enabled = false;

            m_ReadLine = 0;

            // A new worker is built for every run so each run attaches its handlers once; the
            // previous worker, including the designer-created one, is disposed first.
            if (backgroundWorkerCreateCsv != null)
            {
                backgroundWorkerCreateCsv.Dispose();
            }

            backgroundWorkerCreateCsv = new System.ComponentModel.BackgroundWorker();
            backgroundWorkerCreateCsv.DoWork += new System.ComponentModel.DoWorkEventHandler(m_Synch.bgCreateFromCSV_DoWork);
            backgroundWorkerCreateCsv.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(bgCreateFromCSV_ProgressChanged);
            backgroundWorkerCreateCsv.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorkerCreateCsv_RunWorkerCompleted);
            backgroundWorkerCreateCsv.WorkerReportsProgress = true;

            // Taken before the run starts, so the percentage uses the row count at this moment.
            m_ItemListCount = listView.Items.Count;

            // initial import
            FolderSyncHelper.CSVImportParameter para = new FolderSyncHelper.CSVImportParameter();
            para.SourceParams = sourceParams;

            para.StartFolderId = m_ConnectionWizard.CurrentTreeNodeItem.Id;
            para.bgCSV = this.backgroundWorkerCreateCsv;
            para.Culture = System.Threading.Thread.CurrentThread.CurrentUICulture;
            para.ImportList = new List<ConnectionImportParams>();

            // folder structure needed
            para.SyncParams = new FolderSyncParams();
            para.SyncParams.DeleteOption = FolderSyncDeleteOptions.DeleteFirst;
            para.SyncParams.FolderStructure = true;	
            para.SyncParams.Type = FolderSyncType.CSV;	
            para.SyncParams.Field = FolderCSVSyncField.IPAddress.ToString();
                                    
            // What gets imported comes from the Tags of the rows still in the list, so removals
            // and duplicate removal decide the result.
            foreach (ListViewItem item in listView.Items)
            {
                para.ImportList.Add((ConnectionImportParams) item.Tag);
            }

            this.backgroundWorkerCreateCsv.RunWorkerAsync(para);
        }

        private void backgroundWorkerCreateCsv_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            FolderSyncHelper.CSVImportParameter para = (FolderSyncHelper.CSVImportParameter)e.Result;

            // update user dialog
            if (m_ProgressInfo != null)
            {                
                m_ProgressInfo.UpdateProgess(Resources.CSVImport_StatusFinished, 100);
                m_ProgressInfo.Cursor = Cursors.Default; 

                if (para.Succeeded)
                {
                    m_ProgressInfo.Close();
                    m_ProgressInfo = null;
                }
                else
                {
                    m_ProgressInfo.ShowDetails();                    
                }
            }

            // The tree refresh covers only the current node's TreeNode when there is one, and
            // otherwise the whole vRDClient tree.
            System.Windows.Forms.TreeNode refreshTreeNode = null;
            if (m_ConnectionWizard.CurrentTreeNodeItem != null)
            {
                refreshTreeNode = ((TreeNodeItem)m_ConnectionWizard.CurrentTreeNodeItem).TreeNode;
            }
            if (refreshTreeNode != null)
            {
                DesktopInterface.RefreshTreeView(prileno.vCCAPI.TopicTypes.vRDClient, refreshTreeNode);
            }
            else
            {
                DesktopInterface.RefreshTreeView(prileno.vCCAPI.TopicTypes.vRDClient);
            }

            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Progress is Index divided by the row count, taken as a percentage; for example, Index 3
        /// of 12 gives (3 / 12) * 100 = 25, and an Index of 0 or less gives 0.
        /// </summary>
        private void bgCreateFromCSV_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            FolderSyncHelper.ImportStatusItem item = (FolderSyncHelper.ImportStatusItem)e.UserState;
            int progress = 0;
            if (item.Index > 0)
            {
                progress = (int)(((float)item.Index / m_ItemListCount) * 100);
            }
            
            // The first report opens the dialog with a read-line status. m_ProgressInfo is
            // assigned before ShowDialog, so reports that arrive while the modal dialog runs take
            // the else branch.
            if (m_ProgressInfo == null)
            {
                Cursor.Current = Cursors.WaitCursor;
                m_ProgressInfo = new DialogProgessInfo();
                m_ProgressInfo.AssignedBackgroundWorker = backgroundWorkerCreateCsv;
                m_ProgressInfo.Title = Resources.CSVImport_StatusTitle;
                m_ProgressInfo.UpdateProgess(string.Format(Resources.CSVImport_StatusReadCSVLine, item.Index), progress);
                m_ProgressInfo.Cursor = Cursors.WaitCursor;
                m_ProgressInfo.ShowDialog();
            }
            else
            {
                if (item.Index > 0)
                {
                    m_ProgressInfo.UpdateProgess(string.Format(Resources.CSVImport_StatusImportObject, item.Index, m_ItemListCount), progress);
                }
                // Every later report adds one success line that names the created item; the first
                // report is not added as a line.
                m_ProgressInfo.AddProgessItem(string.Format(Resources.CSVImport_DetailStatusCreate, item.Name), ProgressInfoType.Success);
                m_ProgressInfo.Refresh();          
                
                // Lets the dialog repaint and handle input between reports.
                Application.DoEvents();
            }
        }

        public bool ValidateDetails()
        {
            return InternalValidateDetails();
        }

        public IDialogWizardTemplate WizardTemplate
        {
            get
            {
                return m_WizardTemplate;
            }
            set
            {
                m_WizardTemplate = value;
            }
        }

        /// <summary>
        /// The CSV file is loaded when activation has finished, which is when WizardTemplate's
        /// buttons can be disabled.
        /// </summary>
        public void UserControlActivateFinished()
        {
            ((DialogWizardTemplate)m_WizardTemplate).HelpTopicId = 8904;
            LoadCSVFile();
        }

		private void cmdDelete_Click(object sender, System.EventArgs e)
		{
            // Each entry is removed from m_ImportList before its row leaves the list view, because
            // after removal the row's Index no longer points into the list.
            foreach (ListViewItem item in this.listView.SelectedItems)
            {
                m_ImportList.RemoveAt(item.Index);
                this.listView.Items.Remove(item);
            }

			// Runs the check again so Next is disabled when the last row is gone.
			InternalValidateDetails();
		}

        private void listView_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.cmdDelete.Enabled = this.listView.SelectedItems.Count > 0;
        }

        #region Component Designer generated code
        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.listView = new System.Windows.Forms.ListView();
            this.panel3 = new System.Windows.Forms.Panel();
            this.cmdDelete = new System.Windows.Forms.Button();
            this.backgroundWorkerReadCsv = new System.ComponentModel.BackgroundWorker();
            this.backgroundWorkerCreateCsv = new System.ComponentModel.BackgroundWorker();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel5.SuspendLayout();
            this.panel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.panel2);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Padding = new System.Windows.Forms.Padding(8, 8, 0, 8);
            this.panel1.Size = new System.Drawing.Size(530, 265);
            this.panel1.TabIndex = 0;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.panel5);
            this.panel2.Controls.Add(this.panel3);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(8, 8);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(522, 249);
            this.panel2.TabIndex = 1;
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.listView);
            this.panel5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel5.Location = new System.Drawing.Point(0, 0);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(431, 249);
            this.panel5.TabIndex = 1;
            // 
            // listView
            // 
            this.listView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView.FullRowSelect = true;
            this.listView.HideSelection = false;
            this.listView.Location = new System.Drawing.Point(0, 0);
            this.listView.Name = "listView";
            this.listView.Size = new System.Drawing.Size(431, 249);
            this.listView.TabIndex = 0;
            this.listView.UseCompatibleStateImageBehavior = false;
            this.listView.View = System.Windows.Forms.View.Details;
            this.listView.SelectedIndexChanged += new System.EventHandler(this.listView_SelectedIndexChanged);
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.cmdDelete);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel3.Location = new System.Drawing.Point(431, 0);
            this.panel3.Name = "panel3";
            this.panel3.Padding = new System.Windows.Forms.Padding(8, 0, 8, 8);
            this.panel3.Size = new System.Drawing.Size(91, 249);
            this.panel3.TabIndex = 0;
            // 
            // cmdDelete
            // 
            this.cmdDelete.Dock = System.Windows.Forms.DockStyle.Top;
            this.cmdDelete.Location = new System.Drawing.Point(8, 0);
            this.cmdDelete.Name = "cmdDelete";
            this.cmdDelete.Size = new System.Drawing.Size(75, 23);
            this.cmdDelete.TabIndex = 2;
            this.cmdDelete.Text = "Remove";
            this.cmdDelete.UseVisualStyleBackColor = true;
            this.cmdDelete.Click += new System.EventHandler(this.cmdDelete_Click);
            // 
            // backgroundWorkerReadCsv
            // 
            this.backgroundWorkerReadCsv.WorkerReportsProgress = true;
            // 
            // ConnectionWizardPage3
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Controls.Add(this.panel1);
            this.Name = "ConnectionWizardPage3";
            this.Size = new System.Drawing.Size(530, 265);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel5.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

        #region Private vars
        private Panel panel1;
        private Panel panel2;
        private Panel panel3;
        private Button cmdDelete;
        private Panel panel5;
        private ListView listView;
        /// <summary>
        /// Receives the DoWork handler in the constructor; the designer sets it to report progress.
        /// </summary>
        private BackgroundWorker backgroundWorkerReadCsv;
        /// <summary>
        /// Replaced by a new worker on each CreateItems call.
        /// </summary>
        private BackgroundWorker backgroundWorkerCreateCsv;
        #endregion
    }
}
