/*
 * Edits remote-desktop connection parameters in a modal form that has three modes. Quick connect
 * never stores anything. Single edit works on one stored connection and can step through a list
 * with previous and next. Multi-edit applies the properties the user marks to a list of
 * connections, or to an empty list in profile mode. The constructors read parameters from the
 * store and LoadData puts them in the properties control, keeping a clone in m_OldParams. OK, next
 * and previous run ValidateData through the caller-supplied ValidateNewData delegate, then
 * SaveData packs a BGParameter for a BackgroundWorker. The worker stores each item according to
 * its edit rights, writes change-log entries, refreshes changed icons on the tree's thread and
 * updates the session watcher.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials;
using static prileno.vRDCommonLib.Controls.ConnectionProperties.General.Connection;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;
using prileno.vRDControls.TabPages;

namespace prileno.vRDControls.Dialogs
{
	/// <summary>
	/// Implements ICustomNewDialog, so callers set NewData, NodeObjectType, CurrentTreeNodeItem and
	/// ValidateNewData, then call StartDialog. ValidateNewData must be set before any validation
	/// runs, because ValidateData calls it without a null check.
	/// </summary>
	public class ConnectionDialog : Form, ICustomNewDialog
	{
		/// <summary>
		/// Rebuilt on every ValidateData call, so after validation it holds the name, description
		/// and parameters last checked.
		/// </summary>
		private NewDialogData m_NewData;
		private INodeObjectType m_NodeObjectType;
		private ITreeNodeItem m_CurrentTreeNodeItem;
		private ValidateNewData m_ValidateNewData;
		private prileno.vCCCommonLib.Helper.TreeNodeHelper m_TreeNodeHelper;
		/// <summary>
		/// Snapshot taken in LoadData that SaveData compares against to skip unchanged single
		/// edits. The worker overwrites it per item on the full-edit path, and the icon check reads
		/// it.
		/// </summary>
		private ConnectionParams m_OldParams;
		private ITopicTreeView m_TopicTreeView;
		/// <summary>
		/// Items that next and previous step through, and the targets of a multi-edit. A null list
		/// together with multiEdit selects profile mode.
		/// </summary>
		private List<ITreeNodeItem> m_IdList;
		private bool m_QuickConnect;
		private bool m_MultiEdit;
		private bool m_ProfileMode;
		/// <summary>
		/// A new worker is created on every SaveData call.
		/// </summary>
		private BackgroundWorker bgMultiEdit;
		/// <summary>
		/// Created on the first progress report and cleared when the worker completes.
		/// </summary>
		private DialogProgessInfo m_ProgressInfo;

		private IContainer components;
		private ConnectionPropertiesControl m_connectionPropertiesControl;
		private Button m_bOK;
		private Button m_bCancel;
		private Button buttonNext;
		private Button buttonPrevious;
		private CheckBox checkBoxSaveWithoutConfirm;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxXMultiEditInfos;
		private DevComponents.DotNetBar.LabelX labelXMultiEditInfos;
		private Label labelMultiEditListInfos;
		private TextBox textBoxMultiEditNames;
		private Panel panel1;

		public ITopicTreeView TopicTreeView
		{
			get { return m_TopicTreeView; }
			set { m_TopicTreeView = value; }
		}

		/// <summary>
		/// Quick-connect entry with parent folder 0 and no multi-edit. AutoFillServerName is set
		/// after InternalConstruct, so it overrides the false value the designer assigns.
		/// </summary>
		public ConnectionDialog(ConnectionParams connParams, bool quickConnect)
		{
			m_QuickConnect = quickConnect;
			InternalConstruct(connParams, true, 0, false);
			m_connectionPropertiesControl.AutoFillServerName = true;
		}

		/// <summary>
		/// Single edit reads the stored parameters of treeNodeItem. Multi-edit starts from an empty
		/// ConnectionParams, so only the properties the user marks are carried over.
		/// </summary>
		public ConnectionDialog(int parentFolderId, ITreeNodeItem treeNodeItem, List<ITreeNodeItem> idList, bool multiEdit)
		{
			m_IdList = idList;
			m_CurrentTreeNodeItem = treeNodeItem;
			m_MultiEdit = multiEdit;
			if (multiEdit && m_IdList == null)
				m_ProfileMode = true;

			ConnectionParams connParams;
			if (!multiEdit)
			{
				// Store access follows an open, read, close sequence around each call here and in
				// the worker.
				StoreManager.StoreProvider.OpenConnection();
				connParams = StoreManager.StoreProvider.GetConnection(m_CurrentTreeNodeItem.Id);
				StoreManager.StoreProvider.CloseConnection();
			}
			else
			{
				connParams = new ConnectionParams();
			}
			InternalConstruct(connParams, true, parentFolderId, multiEdit);
		}

		/// <summary>
		/// The tree helper is created first, the controls are built by InitializeComponent, and
		/// only then are events wired, since the buttons do not exist before. Modes and the parent
		/// folder are set on the control before LoadData assigns the parameters.
		/// </summary>
		private void InternalConstruct(ConnectionParams connParams, bool bModify, int parentFolderId, bool multiEdit)
		{
			m_TreeNodeHelper = new prileno.vCCCommonLib.Helper.TreeNodeHelper(TopicTypes.RemoteDesktop);
			m_TreeNodeHelper.InitializeTreeForCopy(new List<ObjectTypes>() { ObjectTypes.vRDRootFolder, ObjectTypes.vRDFolder });

			InitializeComponent();

			HelpButtonClicked += new CancelEventHandler(ConnectionDialog_HelpButtonClicked);
			this.HelpRequested += new HelpEventHandler(ConnectionDialog_HelpRequested);
			buttonPrevious.Click += new EventHandler(buttonPrevious_Click);
			buttonNext.Click += new EventHandler(buttonNext_Click);

			m_connectionPropertiesControl.Modify = bModify;
			m_connectionPropertiesControl.MultiEdit = multiEdit;
			m_connectionPropertiesControl.ProfileMode = m_ProfileMode;
			m_connectionPropertiesControl.ParentFolderId = parentFolderId;
			m_connectionPropertiesControl.DisplayNameChanged += new DisplayNameEventHandler(ConnectionPropertiesControl_DisplayNameChanged);

			LoadResources();

			// The orange check box stays disabled and only marks the multi-edit hint next to its
			// label.
			checkBoxXMultiEditInfos.Enabled = false;
			if (multiEdit)
			{
				buttonNext.Visible = false;
				buttonPrevious.Visible = false;
				checkBoxXMultiEditInfos.Visible = true;
				labelXMultiEditInfos.Visible = true;
				if (m_IdList != null)
				{
					labelMultiEditListInfos.Visible = true;
					textBoxMultiEditNames.Visible = true;
					// Grows the form to make room for the list label and the names box, which are
					// docked at the top.
					this.Height += 84;
					foreach (ITreeNodeItem item in m_IdList)
					{
						// Joins the names with a separator, so items "A" and "B" give "A; B".
						if (textBoxMultiEditNames.Text.Length > 0)
							textBoxMultiEditNames.Text += "; ";
						textBoxMultiEditNames.Text += item.Text;
					}
				}
				else
				{
					// Replaces the multi-edit hint text set by LoadResources, which is why
					// LoadResources runs before this block.
					labelXMultiEditInfos.Text = Properties.Resources.PropertiesDialog_MultiEditProfileInfo_Label;
				}
			}
			else
			{
				checkBoxXMultiEditInfos.Visible = false;
				labelXMultiEditInfos.Visible = false;
			}

			LoadData(connParams, false);

			// The credential menu handlers are attached after the first load.
			m_connectionPropertiesControl.New_Credential += new ConnectionControlNew_CredentialDelegate(MenuHandler.OnNew_Credential);
			m_connectionPropertiesControl.Edit_Credential += new ConnectionControlEdit_CredentialDelegate(MenuHandler.OnEdit_Credential);
		}

		/// <summary>
		/// Keeps the title as "&lt;title&gt; - &lt;name&gt;" in single edit. In multi-edit the " -
		/// Multi-Edit" suffix from LoadResources is left alone.
		/// </summary>
		private void ConnectionPropertiesControl_DisplayNameChanged(string newName)
		{
			if (!m_MultiEdit)
				this.Text = Properties.Resources.ConnectionDialog_Title_Text + " - " + newName;
		}

		/// <summary>
		/// Reads the current item's stored parameters, selects and scrolls its tree node into view,
		/// then hands the parameters to the other overload.
		/// </summary>
		private void LoadData(int id, bool nextOrPrev)
		{
			StoreManager.StoreProvider.OpenConnection();
			ConnectionParams connParams = StoreManager.StoreProvider.GetConnection(m_CurrentTreeNodeItem.Id);
			StoreManager.StoreProvider.CloseConnection();

			if (m_CurrentTreeNodeItem != null)
			{
				TreeNode node = ((TreeNodeItem)m_CurrentTreeNodeItem).TreeNode;
				node.TreeView.SelectedNode = node;
				node.TreeView.SelectedNode.EnsureVisible();
			}
			LoadData(connParams, nextOrPrev);
		}

		/// <summary>
		/// Both step buttons start enabled and are disabled only at the ends of the list. With 3
		/// items, index 0 disables previous and index 2 disables next. A null list or a single item
		/// disables both.
		/// </summary>
		private void LoadData(ConnectionParams connParams, bool nextOrPrev)
		{
			buttonPrevious.Enabled = true;
			buttonNext.Enabled = true;

			// While stepping, DontChangeProtocolSelection is raised only around the assignment, so
			// the control keeps its current protocol selection for the next item.
			if (nextOrPrev)
				m_connectionPropertiesControl.DontChangeProtocolSelection = true;
			m_connectionPropertiesControl.ConnectionParams = connParams;
			if (nextOrPrev)
				m_connectionPropertiesControl.DontChangeProtocolSelection = false;

			// The control is editable in multi-edit, in quick connect, or when the connection
			// grants the "_Edit_" right. Otherwise it is read-only.
			if (m_MultiEdit || m_QuickConnect || SecurityAccessor.IsAllowedForSecurityIdent(connParams.Id, ObjectTypes.vRDConnection, "_Edit_"))
				m_connectionPropertiesControl.ReadOnly = false;
			else
				m_connectionPropertiesControl.ReadOnly = true;

			// The clone keeps later edits in the control from changing the snapshot.
			m_OldParams = (ConnectionParams)connParams.Clone();

			if (m_IdList == null || m_IdList.Count < 2)
			{
				buttonPrevious.Enabled = false;
				buttonNext.Enabled = false;
				return;
			}

			int index = m_IdList.IndexOf(m_CurrentTreeNodeItem);
			if (index == 0)
				buttonPrevious.Enabled = false;
			if (index == m_IdList.Count - 1)
				buttonNext.Enabled = false;
		}

		/// <summary>
		/// Saves the shown connection and moves one item forward. It is reachable only while the
		/// button is enabled, that is, while the index is below Count - 1. A failed validation
		/// keeps the current item.
		/// </summary>
		private void buttonNext_Click(object sender, EventArgs e)
		{
			if (!ValidateData(m_connectionPropertiesControl.ConnectionParams))
				return;
			SaveData(m_connectionPropertiesControl.ConnectionParams);
			m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) + 1];
			LoadData(m_CurrentTreeNodeItem.Id, true);
		}

		/// <summary>
		/// Mirror of next: reachable only while the index is above 0.
		/// </summary>
		private void buttonPrevious_Click(object sender, EventArgs e)
		{
			if (!ValidateData(m_connectionPropertiesControl.ConnectionParams))
				return;
			SaveData(m_connectionPropertiesControl.ConnectionParams);
			m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) - 1];
			LoadData(m_CurrentTreeNodeItem.Id, true);
		}

		/// <summary>
		/// F1 goes through the help-button handler with null arguments, which is why that handler
		/// checks e for null.
		/// </summary>
		private void ConnectionDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			ConnectionDialog_HelpButtonClicked(null, null);
		}

		/// <summary>
		/// Picks the help topic by mode. Cancelling the event stops the form's own help-button
		/// handling.
		/// </summary>
		private void ConnectionDialog_HelpButtonClicked(object sender, CancelEventArgs e)
		{
			if (!m_MultiEdit)
				prileno.vCCCommonLib.Helper.HelpFileCaller.OpenHelpTopic(8911);
			else
				prileno.vCCCommonLib.Helper.HelpFileCaller.OpenHelpTopic(8918);

			if (e != null)
				e.Cancel = true;
		}

		private void LoadResources()
		{
			this.Text = Properties.Resources.ConnectionDialog_Title_Text;
			if (m_MultiEdit)
				this.Text += " - Multi-Edit";

			m_bOK.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK);
			m_bCancel.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel);
			checkBoxSaveWithoutConfirm.Text = Properties.Resources.PropertiesDialog_SaveWithoutConfirm_CheckBox;
			labelXMultiEditInfos.Text = Properties.Resources.PropertiesDialog_MultiEditInfos_Label;
			labelMultiEditListInfos.Text = Properties.Resources.PropertiesDialog_MultiEditList_Label;

			// The arrow icons replace the designer's "<<" and ">>" captions.
			buttonNext.Text = string.Empty;
			buttonPrevious.Text = string.Empty;
			buttonNext.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.arrow_right_blue.ico");
			buttonPrevious.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.arrow_left_blue.ico");
		}

		public DialogResult StartDialog()
		{
			return ShowDialog();
		}

		public NewDialogData NewData
		{
			get { return m_NewData; }
			set { m_NewData = value; }
		}

		public INodeObjectType NodeObjectType
		{
			get { return m_NodeObjectType; }
			set { m_NodeObjectType = value; }
		}

		/// <summary>
		/// Assigning an item also makes its Id the control's parent folder id, so the value must be
		/// non-null.
		/// </summary>
		public ITreeNodeItem CurrentTreeNodeItem
		{
			get { return m_CurrentTreeNodeItem; }
			set
			{
				m_CurrentTreeNodeItem = value;
				m_connectionPropertiesControl.ParentFolderId = m_CurrentTreeNodeItem.Id;
			}
		}

		public ValidateNewData ValidateNewData
		{
			get { return m_ValidateNewData; }
			set { m_ValidateNewData = value; }
		}

		/// <summary>
		/// Moving focus to OK lets the control that had focus run its leave and validation
		/// handlers, and DoEvents processes them before the parameters are read. Multi-edit skips
		/// validation. Setting None keeps the dialog open even though the button's DialogResult is
		/// OK.
		/// </summary>
		private void m_bOK_Click(object sender, EventArgs e)
		{
			m_bOK.Focus();
			Application.DoEvents();

			if (m_MultiEdit || ValidateData(m_connectionPropertiesControl.ConnectionParams))
			{
				SaveData(m_connectionPropertiesControl.ConnectionParams);
				DialogResult = DialogResult.OK;
				return;
			}
			DialogResult = DialogResult.None;
		}

		/// <summary>
		/// Builds the data the validator sees. With protocol RDPConsole and description "Lab", the
		/// description becomes "RDPConsole/S - Lab". The object type falls back to vRDConnection
		/// when no NodeObjectType was given. MenuHandler.ValidationItem is set first so the
		/// validator knows which item is being edited.
		/// </summary>
		private bool ValidateData(ConnectionParams connParams)
		{
			m_NewData = new NewDialogData();
			m_NewData.NewText = connParams.GeneralParams.ConnectionName;
			m_NewData.NewDescription = connParams.GeneralParams.DefaultProtocol.ToString();
			if (connParams.GeneralParams.DefaultProtocol == ConnectionProtocol.RDPConsole)
				m_NewData.NewDescription += "/S";
			if (connParams.GeneralParams.Description != string.Empty)
				m_NewData.NewDescription = m_NewData.NewDescription + " - " + connParams.GeneralParams.Description;
			m_NewData.NewExtensionObject = connParams;
			m_NewData.ObjectType = m_NodeObjectType != null ? m_NodeObjectType.ObjectType : ObjectTypes.vRDConnection;

			MenuHandler.ValidationItem = m_CurrentTreeNodeItem;
			ValidateResults result = ValidateNewData.Validate(m_NewData);
			return result == ValidateResults.Ok;
		}

		/// <summary>
		/// Returns without saving for quick connect, and for single edit when the parameters equal
		/// the snapshot. In single edit, the tree node's text, description and tooltip are updated
		/// at once on the UI thread, and the final tooltip comes from GetConnectionToolTip.
		/// </summary>
		private void SaveData(ConnectionParams connParams)
		{
			if (m_QuickConnect || !m_MultiEdit && m_OldParams.Equals(connParams))
				return;

			if (m_CurrentTreeNodeItem != null && !m_MultiEdit)
			{
				TreeNodeItem treeNodeItem = (TreeNodeItem)m_CurrentTreeNodeItem;
				treeNodeItem.TreeNode.ToolTipText = connParams.GeneralParams.DefaultProtocol.ToString();
				if (connParams.GeneralParams.DefaultProtocol == ConnectionProtocol.RDPConsole)
					treeNodeItem.TreeNode.ToolTipText += "/S";
				if (connParams.GeneralParams.Description != string.Empty)
					treeNodeItem.TreeNode.ToolTipText = treeNodeItem.TreeNode.ToolTipText + " - " + connParams.GeneralParams.Description;
				treeNodeItem.Text = connParams.GeneralParams.ConnectionName;
				treeNodeItem.TreeNode.Text = connParams.GeneralParams.ConnectionName;
				treeNodeItem.Description = connParams.GeneralParams.Description;
				treeNodeItem.TreeNode.ToolTipText = ConnectionParams.GetConnectionToolTip(connParams.GeneralParams);
			}

			// The wait cursor is reset in bgMultiEdit_RunWorkerCompleted.
			this.Cursor = Cursors.WaitCursor;
			Cursor.Current = Cursors.WaitCursor;

			List<ITreeNodeItem> updateList = null;
			List<string> multiEditProperties = null;
			ConnectionParams multiConnParams = null;
			if (m_MultiEdit)
			{
				updateList = m_IdList;
				// In profile mode the list is empty, so the worker loop runs zero times.
				if (updateList == null)
					updateList = new List<ITreeNodeItem>();
				multiEditProperties = m_connectionPropertiesControl.GetMultiEditProperties();
				// A separate copy is passed because the worker reassigns its working parameters
				// for each item and needs the user's values intact.
				multiConnParams = (ConnectionParams)connParams.Clone();
			}
			else
			{
				updateList = new List<ITreeNodeItem>();
				updateList.Add(m_CurrentTreeNodeItem);
			}

			bgMultiEdit = new BackgroundWorker();
			bgMultiEdit.WorkerReportsProgress = true;
			bgMultiEdit.WorkerSupportsCancellation = true;
			bgMultiEdit.RunWorkerCompleted += new RunWorkerCompletedEventHandler(bgMultiEdit_RunWorkerCompleted);
			bgMultiEdit.ProgressChanged += new ProgressChangedEventHandler(bgMultiEdit_ProgressChanged);
			bgMultiEdit.DoWork += new DoWorkEventHandler(bgMultiEdit_DoWork);

			BGParameter parameter = new BGParameter();
			// Passes the dialog's UI culture so resource lookups on the worker thread match the
			// dialog's language.
			parameter.UICulture = Thread.CurrentThread.CurrentUICulture;
			parameter.ConnectionParams = connParams;
			parameter.UpdateList = updateList;
			parameter.MultiConnectionParams = multiConnParams;
			parameter.MultiEditProperties = multiEditProperties;
			bgMultiEdit.RunWorkerAsync(parameter);
		}

		/// <summary>
		/// Masks any field whose name contains "password" in any letter case, so "UserPassword"
		/// logs as "***". Other values are logged through ToString.
		/// </summary>
		private static string FormatFieldValue(FieldInfo field, object owner)
		{
			if (field.Name.IndexOf("Password", StringComparison.OrdinalIgnoreCase) >= 0)
				return "***";
			return field.GetValue(owner).ToString();
		}

		/// <summary>
		/// Writes the title line, then one "Name = 'value'" line for each public field of the given
		/// type, read from the owner.
		/// </summary>
		private static void AppendFields(StringBuilder log, string title, Type type, object owner)
		{
			log.AppendLine(title);
			foreach (FieldInfo field in type.GetFields())
				log.AppendLine(field.Name + " = '" + FormatFieldValue(field, owner) + "'");
		}

		/// <summary>
		/// Handles one item per loop pass and checks for cancellation before each. Progress is
		/// reported only for two or more items, so 4 items report 25, 50, 75 and 100 percent.
		/// Exceptions end the loop and are shown as one error message.
		/// </summary>
		private void bgMultiEdit_DoWork(object sender, DoWorkEventArgs e)
		{
			try
			{
				BGParameter parameter = (BGParameter)e.Argument;
				ConnectionParams connParams = parameter.ConnectionParams;
				Thread.CurrentThread.CurrentUICulture = parameter.UICulture;
				e.Result = true;

				bool singleItem = parameter.UpdateList.Count < 2;
				int allItems = parameter.UpdateList.Count;
				int currentItem = 0;
				BGProgress progress = new BGProgress();
				StringBuilder changeLog;
				CredentialsParams credentials;

				foreach (ITreeNodeItem item in parameter.UpdateList)
				{
					if (bgMultiEdit.CancellationPending)
						return;

					if (!singleItem)
					{
						currentItem++;
						progress.CurrentItem = currentItem;
						progress.AllItems = allItems;
						bgMultiEdit.ReportProgress(currentItem * 100 / allItems, progress);
					}

					changeLog = new StringBuilder();
					// Items without the "_Edit_" right can only have their credential settings
					// changed, as far as their other rights allow.
					if (item != null && !SecurityAccessor.IsAllowedForSecurityIdent(item.Id, ObjectTypes.vRDConnection, "_Edit_"))
					{
						// In multi-edit the chosen credential settings that the item's rights allow are
						// laid over a copy of its own stored parameters.
						if (m_MultiEdit)
						{
							StoreManager.StoreProvider.OpenConnection();
							connParams = (ConnectionParams)StoreManager.StoreProvider.GetConnection(item.Id).Clone();
							StoreManager.StoreProvider.CloseConnection();
						}
						// "ChangeOfCreds" stores just the credentials usage and id through
						// SetCredPlace, then updates the cached connection to match.
						if (SecurityAccessor.IsAllowedForSecurityIdent(item.Id, ObjectTypes.vRDConnection, "ChangeOfCreds"))
						{
							if (m_MultiEdit)
								StoreManager.SetMultiEditConnectionParams(connParams, parameter.MultiConnectionParams, parameter.MultiEditProperties.FindAll(p => p == "PersonalCredId" || p == "CredentialsUsage"));
							StoreManager.StoreProvider.OpenConnection();
							((SQLStoreProvider)StoreManager.StoreProvider).SetCredPlace(item.Id, connParams.CredentialsParams.CredentialsUsage, connParams.CredentialsParams.CredentialsId);
							StoreManager.StoreProvider.CloseConnection();
							StoreManager.StoreProvider.CacheProvider.SetConnectionInCache(connParams);

							changeLog.AppendLine();
							AppendFields(changeLog, "Security:", typeof(ConnectionCredentialsParams), connParams.CredentialsParams);
						}
						// "ChangeOfDefaultCreds" writes the whole parameter set, after laying over
						// only the default credential id in multi-edit.
						if (SecurityAccessor.IsAllowedForSecurityIdent(item.Id, ObjectTypes.vRDConnection, "ChangeOfDefaultCreds"))
						{
							if (m_MultiEdit)
								StoreManager.SetMultiEditConnectionParams(connParams, parameter.MultiConnectionParams, parameter.MultiEditProperties.FindAll(p => p == "DefaultCredId"));
							StoreManager.StoreProvider.OpenConnection();
							StoreManager.StoreProvider.SetConnection(item.Id, connParams);
							StoreManager.StoreProvider.CloseConnection();

							changeLog.AppendLine();
							changeLog.AppendLine("Name=" + connParams.GeneralParams.ConnectionName);
							changeLog.AppendLine("DefaultCredentialsId=" + connParams.CredentialsParams.DefaultCredId);
						}
					}
					else
					{
						// Full-edit path. In multi-edit it reloads the item's stored parameters,
						// snapshots them for the icon check below, and then lays over the marked
						// properties.
						if (m_MultiEdit)
						{
							StoreManager.StoreProvider.OpenConnection();
							connParams = StoreManager.StoreProvider.GetConnection(item.Id);
							StoreManager.StoreProvider.CloseConnection();
							m_OldParams = (ConnectionParams)connParams.Clone();
							StoreManager.SetMultiEditConnectionParams(connParams, parameter.MultiConnectionParams, parameter.MultiEditProperties);
						}

						StoreManager.StoreProvider.OpenConnection();
						StoreManager.StoreProvider.SetConnection(item.Id, connParams);
						StoreManager.StoreProvider.CloseConnection();

						changeLog.AppendLine();
						AppendFields(changeLog, "General:", typeof(ConnectionGeneralParams), connParams.GeneralParams);
						AppendFields(changeLog, "Security:", typeof(ConnectionCredentialsParams), connParams.CredentialsParams);
						AppendFields(changeLog, "RDP:", typeof(ConnectionRDPParams), connParams.RDPParams);
						AppendFields(changeLog, "RDPAdvanced:", typeof(ConnectionRDPAdvancedParams), connParams.RDPAdvancedParams);
						AppendFields(changeLog, "ICA:", typeof(ConnectionICAParams), connParams.ICAParams);
						AppendFields(changeLog, "VNC:", typeof(ConnectionVNCParams), connParams.VNCParams);
						AppendFields(changeLog, "SSH:", typeof(ConnectionSSHParams), connParams.SSHParams);
						AppendFields(changeLog, "Telnet:", typeof(ConnectionTelnetParams), connParams.TelnetParams);
					}

					// A restricted item with neither credential right appends nothing, so no entry
					// is written. The entry text is "<id>|" followed by the log.
					if (changeLog.Length > 0)
					{
						ChangeLogAccessor.ChangeLog.InsertChangeLog(connParams.GeneralParams.ConnectionName, TopicTypes.RemoteDesktop, ModuleTypes.vRD, ChangeLogActions.Update, "ChangeLogActions_Connection_Update", item.Id.ToString() + "|" + changeLog);
					}

					// The tree view is changed through Invoke because this code runs on the worker
					// thread.
					if (m_OldParams.GeneralParams.IconId != connParams.GeneralParams.IconId)
					{
						((TreeNodeItem)item).TreeNode.TreeView.Invoke((MethodInvoker)delegate
						{
							((TreeNodeItem)item).ExtendedImageString = connParams.GeneralParams.IconId.ToString();
							m_TopicTreeView.RefreshImageOfItem((TreeNodeItem)item);
						});
					}

					credentials = StoreManager.GetCredentialsFromHost(connParams);
					SessionWatcher.Instance.SetConnection(item.Id, connParams.GeneralParams.ServerName,
						credentials != null ? credentials.Domain + (credentials.Domain != "" ? "\\" : "") + credentials.UserName : "",
						credentials != null ? credentials.Password : null);
				}
			}
			catch (Exception ex)
			{
				MessageHandler.ShowMessage("Error saving multiple connections", MessageTypes.Error, ex, true);
			}
		}

		/// <summary>
		/// The first report creates the progress dialog and shows it modally. Its message loop then
		/// delivers the later reports, which take the update branch. Errors while updating the
		/// display are ignored.
		/// </summary>
		private void bgMultiEdit_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			try
			{
				BGProgress progress = (BGProgress)e.UserState;
				if (m_ProgressInfo == null)
				{
					m_ProgressInfo = new DialogProgessInfo();
					m_ProgressInfo.AssignedBackgroundWorker = bgMultiEdit;
					m_ProgressInfo.Title = Properties.Resources.Connections_MultiEditProgress_Title;
					m_ProgressInfo.UpdateProgess(string.Format(Properties.Resources.Connections_MultiEditProgress_Info, progress.CurrentItem, progress.AllItems), e.ProgressPercentage);
					m_ProgressInfo.ShowDialog();
				}
				else
				{
					m_ProgressInfo.UpdateProgess(string.Format(Properties.Resources.Connections_MultiEditProgress_Info, progress.CurrentItem, progress.AllItems), e.ProgressPercentage);
					m_ProgressInfo.Refresh();
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Closing the progress dialog ends its modal loop. Details are shown first when the
		/// worker's result is false.
		/// </summary>
		private void bgMultiEdit_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			if (!(bool)e.Result && m_ProgressInfo != null)
				m_ProgressInfo.ShowDetails();
			if (m_ProgressInfo != null)
				m_ProgressInfo.Close();
			m_ProgressInfo = null;

			this.Cursor = Cursors.Default;
			Cursor.Current = Cursors.Default;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
				components.Dispose();
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout. The fill-docked properties control is added first, so the bottom panel
		/// and the top-docked list label and names box, which are added later, claim their edges
		/// before it fills the rest. The list controls and the save check box start hidden.
		/// </summary>
		private void InitializeComponent()
		{
			this.panel1 = new Panel();
			this.m_bOK = new Button();
			this.m_bCancel = new Button();
			this.buttonPrevious = new Button();
			this.buttonNext = new Button();
			this.checkBoxSaveWithoutConfirm = new CheckBox();
			this.checkBoxXMultiEditInfos = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.labelXMultiEditInfos = new DevComponents.DotNetBar.LabelX();
			this.labelMultiEditListInfos = new Label();
			this.textBoxMultiEditNames = new TextBox();
			this.m_connectionPropertiesControl = new ConnectionPropertiesControl();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.m_bCancel);
			this.panel1.Controls.Add(this.m_bOK);
			this.panel1.Controls.Add(this.buttonPrevious);
			this.panel1.Controls.Add(this.buttonNext);
			this.panel1.Controls.Add(this.checkBoxSaveWithoutConfirm);
			this.panel1.Controls.Add(this.labelXMultiEditInfos);
			this.panel1.Controls.Add(this.checkBoxXMultiEditInfos);
			this.panel1.Dock = DockStyle.Bottom;
			this.panel1.Location = new System.Drawing.Point(0, 356);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(720, 32);
			this.panel1.TabIndex = 0;
			// 
			// m_bOK
			// 
			this.m_bOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.m_bOK.DialogResult = DialogResult.OK;
			this.m_bOK.Location = new System.Drawing.Point(555, 1);
			this.m_bOK.Name = "m_bOK";
			this.m_bOK.Size = new System.Drawing.Size(75, 23);
			this.m_bOK.TabIndex = 1;
			this.m_bOK.Text = "OK";
			this.m_bOK.UseVisualStyleBackColor = true;
			this.m_bOK.Click += new EventHandler(this.m_bOK_Click);
			// 
			// m_bCancel
			// 
			this.m_bCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.m_bCancel.DialogResult = DialogResult.Cancel;
			this.m_bCancel.Location = new System.Drawing.Point(635, 1);
			this.m_bCancel.Name = "m_bCancel";
			this.m_bCancel.Size = new System.Drawing.Size(75, 23);
			this.m_bCancel.TabIndex = 2;
			this.m_bCancel.Text = "Cancel";
			this.m_bCancel.UseVisualStyleBackColor = true;
			// 
			// buttonNext
			// 
			this.buttonNext.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			this.buttonNext.Location = new System.Drawing.Point(64, 1);
			this.buttonNext.Name = "buttonNext";
			this.buttonNext.Size = new System.Drawing.Size(50, 23);
			this.buttonNext.TabIndex = 4;
			this.buttonNext.Text = ">>";
			this.buttonNext.UseVisualStyleBackColor = true;
			// 
			// buttonPrevious
			// 
			this.buttonPrevious.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			this.buttonPrevious.Location = new System.Drawing.Point(8, 1);
			this.buttonPrevious.Name = "buttonPrevious";
			this.buttonPrevious.Size = new System.Drawing.Size(50, 23);
			this.buttonPrevious.TabIndex = 3;
			this.buttonPrevious.Text = "<<";
			this.buttonPrevious.UseVisualStyleBackColor = true;
			// 
			// checkBoxSaveWithoutConfirm
			// 
			this.checkBoxSaveWithoutConfirm.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			this.checkBoxSaveWithoutConfirm.AutoSize = true;
			this.checkBoxSaveWithoutConfirm.Location = new System.Drawing.Point(120, 2);
			this.checkBoxSaveWithoutConfirm.Name = "checkBoxSaveWithoutConfirm";
			this.checkBoxSaveWithoutConfirm.Size = new System.Drawing.Size(148, 17);
			this.checkBoxSaveWithoutConfirm.TabIndex = 5;
			this.checkBoxSaveWithoutConfirm.Text = "Save without confirmation";
			this.checkBoxSaveWithoutConfirm.UseVisualStyleBackColor = true;
			this.checkBoxSaveWithoutConfirm.Visible = false;
			// 
			// checkBoxXMultiEditInfos
			// 
			this.checkBoxXMultiEditInfos.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
			this.checkBoxXMultiEditInfos.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			this.checkBoxXMultiEditInfos.BackgroundStyle.Class = "";
			this.checkBoxXMultiEditInfos.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.checkBoxXMultiEditInfos.Location = new System.Drawing.Point(8, 1);
			this.checkBoxXMultiEditInfos.Name = "checkBoxXMultiEditInfos";
			this.checkBoxXMultiEditInfos.Size = new System.Drawing.Size(18, 22);
			this.checkBoxXMultiEditInfos.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.checkBoxXMultiEditInfos.TabIndex = 6;
			this.checkBoxXMultiEditInfos.TextVisible = false;
			// 
			// labelXMultiEditInfos
			// 
			this.labelXMultiEditInfos.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			this.labelXMultiEditInfos.BackgroundStyle.Class = "";
			this.labelXMultiEditInfos.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.labelXMultiEditInfos.Location = new System.Drawing.Point(33, 1);
			this.labelXMultiEditInfos.Name = "labelXMultiEditInfos";
			this.labelXMultiEditInfos.Size = new System.Drawing.Size(516, 23);
			this.labelXMultiEditInfos.TabIndex = 7;
			this.labelXMultiEditInfos.Text = "Some text for multiedit operations";
			// 
			// labelMultiEditListInfos
			// 
			this.labelMultiEditListInfos.AutoSize = true;
			this.labelMultiEditListInfos.Dock = DockStyle.Top;
			this.labelMultiEditListInfos.Location = new System.Drawing.Point(8, 8);
			this.labelMultiEditListInfos.Name = "labelMultiEditListInfos";
			this.labelMultiEditListInfos.Padding = new Padding(0, 0, 0, 2);
			this.labelMultiEditListInfos.Size = new System.Drawing.Size(215, 15);
			this.labelMultiEditListInfos.TabIndex = 8;
			this.labelMultiEditListInfos.Text = "List of all connections for multi edit operation";
			this.labelMultiEditListInfos.Visible = false;
			// 
			// textBoxMultiEditNames
			// 
			this.textBoxMultiEditNames.Dock = DockStyle.Top;
			this.textBoxMultiEditNames.Location = new System.Drawing.Point(8, 23);
			this.textBoxMultiEditNames.Multiline = true;
			this.textBoxMultiEditNames.Name = "textBoxMultiEditNames";
			this.textBoxMultiEditNames.Size = new System.Drawing.Size(704, 61);
			this.textBoxMultiEditNames.TabIndex = 9;
			this.textBoxMultiEditNames.ScrollBars = ScrollBars.Vertical;
			this.textBoxMultiEditNames.Visible = false;
			this.textBoxMultiEditNames.ReadOnly = true;
			// 
			// m_connectionPropertiesControl
			// 
			this.m_connectionPropertiesControl.AutoFillServerName = false;
			this.m_connectionPropertiesControl.Dock = DockStyle.Fill;
			this.m_connectionPropertiesControl.Edit_Credential = null;
			this.m_connectionPropertiesControl.Location = new System.Drawing.Point(8, 8);
			this.m_connectionPropertiesControl.Padding = new Padding(8);
			this.m_connectionPropertiesControl.Name = "m_connectionPropertiesControl";
			this.m_connectionPropertiesControl.New_Credential = null;
			this.m_connectionPropertiesControl.Size = new System.Drawing.Size(629, 423);
			this.m_connectionPropertiesControl.TabIndex = 0;
			// 
			// ConnectionDialog
			// 
			this.AcceptButton = this.m_bOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.CancelButton = this.m_bCancel;
			this.ClientSize = new System.Drawing.Size(720, 470);
			this.Controls.Add(this.m_connectionPropertiesControl);
			this.Controls.Add(this.textBoxMultiEditNames);
			this.Controls.Add(this.labelMultiEditListInfos);
			this.Controls.Add(this.panel1);
			this.FormBorderStyle = FormBorderStyle.Sizable;
			this.HelpButton = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ConnectionDialog";
			this.ShowInTaskbar = false;
			this.ShowIcon = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "ConnectionDialog";
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Carries everything the worker needs from the UI thread in one object.
		/// </summary>
		private class BGParameter
		{
			public CultureInfo UICulture;
			public ConnectionParams ConnectionParams;
			public List<ITreeNodeItem> UpdateList;
			public List<string> MultiEditProperties;
			public ConnectionParams MultiConnectionParams;
		}

		/// <summary>
		/// Counts used to format the progress dialog's "item X of Y" text.
		/// </summary>
		private class BGProgress
		{
			public int CurrentItem;
			public int AllItems;
		}
	}
}
