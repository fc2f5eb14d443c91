/*
 * Hosts the docking workspace of the remote desktop module on the desktop's shared
 * SandDockManager. It creates and reuses tool windows for the logbook, components check, find,
 * messages, quick connect, history and overview, and opens windows for connections, ESX consoles
 * and external apps. The constructor wires the events, reads the list of tabs to restore and reads
 * the saved layout XML; SetDockingLayout later applies that XML, and
 * ConnectionTab_ResolveDockControl maps each GUID in it back to a window, building tool windows on
 * demand or reconnecting saved sessions. The active dock control and its content are recorded on
 * activation and drive the tab context menu, the Close item and message forwarding. A global key
 * hook, when enabled, turns Alt+arrow and Ctrl+Shift+Alt+letter presses into tab switching and
 * tool windows, but only while this process or a process hosted in one of its tabs owns the
 * foreground window.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using TD.SandDock;
using TD.SandDock.Rendering;
using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.DockControls;
using prileno.vRDControls.Properties;
using prileno.WinCommonLibC.UserActivityMonitor;

namespace prileno.vRDControls.TabPages
{
	/// <summary>
	///     ConnectionTab control
	/// </summary>
	public class ConnectionTab : UserControl, IConnectionPanel, IDesktopWndProc
	{
		#region Constants

		/// <summary>
		/// Stays -1 until RefreshServerLogDocument stores a computer; a logbook created later opens
		/// on this id and the name below, so it shows the last selected computer rather than an
		/// empty log.
		/// </summary>
		private int lastSelectedComputerId = -1;
		/// <summary>
		/// The GUID constants name the tool windows inside the saved layout XML: CreateDockWin*
		/// gives each window its GUID, IsWindowInLayout searches the layout text for it, and
		/// ConnectionTab_ResolveDockControl matches incoming GUIDs against these strings after
		/// lower-casing both sides.
		/// </summary>
		private readonly string GUID_COMPONENTS_WINDOW = "3029DEB3-5461-4f1e-808D-FF4C1932D53A";
		private string lastSelectedComputerName = string.Empty;
		private readonly string GUID_LOGBOOK_WINDOW = "78E947E4-99AE-4a0a-88EC-BCE10C0928E2";
		private readonly string GUID_FIND_WINDOW = "308422F4-089F-4953-B863-6660664DC3B7";
		private readonly string GUID_MESSAGES_WINDOW = "B40AD2BF-6247-47EC-ABCA-6839A8CFDC3A";
		private readonly string GUID_QUICKCONNECT_WINDOW = "F14BEA87-3067-4cc9-A63D-350BC368354E";
		private readonly string GUID_HISTORY_WINDOW = "80B5C753-B70F-41a7-82C9-9934754056E0";
		/// <summary>
		/// Matches the Guid of the designer's tabbedDocumentOverview and is written in lower case;
		/// ConnectionTab_ResolveDockControl compares the lowered incoming GUID with this constant
		/// as it stands.
		/// </summary>
		private readonly string GUID_OVERVIEW_WINDOW = "fdbc0bcc-ae86-46f2-8878-0793e7b66bb5";
		/// <summary>
		/// Loaded from preferences in the constructor but not applied there; SetDockingLayout
		/// applies it, and when it is empty that method only shows the overview.
		/// </summary>
		private string m_XmlDockingLayout = string.Empty;
		#endregion

		#region Designer declarations

		private IContainer components;
		private ContextMenuStrip contextMenuStripConnections;
		private ToolStripMenuItem toolStripMenuItemExApp;
		private ToolStripMenuItem toolStripMenuItemConnections;
		private ToolStripSeparator toolStripSeparator5;
		private ToolStripMenuItem toolStripMenuItemExit;
		private ContextMenuStrip cmenTab;
		private ToolStripMenuItem toolStripMenuItemDisconnectTotal;
		private ToolStripMenuItem closeToolStripMenuItem;
		private SandDockManager sandDockManager1;
		private DocumentContainer documentContainer1;
		private TabbedDocument tabbedDocumentOverview;
		private ContextMenuStrip contextMenuStripDocuments;
		/// <summary>
		/// Tray icon; whether it is visible depends on m_ShowSysTrayIcon and is changed by
		/// ChangeSysTrayIcon, DesktopWindow_Resize and RestoreDesktopWindow.
		/// </summary>
		public NotifyIcon notifyIconConnections;
		private ToolStripMenuItem toolStripMenuItemQuickConnect;
		private ToolStripSeparator toolStripSeparator1;
		#endregion

		#region Member Variables

		private ITopicTreeView m_TopicTreeViewControl;
		private Connection m_Connection;
		private ServerLogControl m_ServerLogDocument;
		private OverviewControl m_OverviewControl;
		private ComponentCheckControl m_ComponentCheckControl;
		private FindInTreeViewControl m_FindControl;
		private MessagesControl m_MessagesControl;
		private QuickConnectControl m_QuickConnectControl;
		private HistoryControl m_HistoryControl;

		/// <summary>
		/// The last window state that was not Minimized; RestoreDesktopWindow reapplies it when the
		/// user comes back from the tray, so a window that was maximized before minimizing comes
		/// back maximized.
		/// </summary>
		private FormWindowState m_LastWindowState = FormWindowState.Normal;
		/// <summary>
		/// Holds a ShowSysTrayIconTypes value as an int: with always the icon stays visible, with
		/// onMinimize it appears only while the desktop window is minimized.
		/// </summary>
		private int m_ShowSysTrayIcon;
		/// <summary>
		/// Set by sandDockManager1_DockControlActivated to the first child of the activated dock
		/// control; the tab context menu, the log-off handler and _WndProc all branch on its
		/// runtime type.
		/// </summary>
		private Control m_ActiveDockControlContent;
		/// <summary>
		/// The dock control last activated; both Close menu handlers call Close on it.
		/// </summary>
		private DockControl m_ActiveDockControl;

		/// <summary>
		/// Each tool window is created once by its CreateDockWin* method and then reused; only the
		/// components window is dropped and rebuilt, because it is disposed when closed.
		/// </summary>
		private DockableWindowV dockWinLogbook;
		private DockableWindowV dockWinOverview;
		private DockableWindowV dockWinFind;
		private DockableWindowV dockWinMessages;
		private DockableWindowV dockWinComponents;
		private DockableWindowV dockWinHistory;
		private DockableWindowV dockWinQuickConnect;

		/// <summary>
		/// Stays null unless ReadRestoreConnections accepted the saved tab states;
		/// ConnectionTab_ResolveDockControl matches layout GUIDs against the TabId of each entry.
		/// </summary>
		private List<ConnStateParams> m_RestoreConnections;
		#endregion

		#region external methods needed by HookManager_KeyDown

		/// <summary>
		/// Used together with GetForegroundWindow by GetActiveProcess to find the process that owns
		/// the foreground window.
		/// </summary>
		[DllImport("user32.dll", SetLastError = true)]
		private static extern uint GetWindowThreadProcessId(IntPtr hWnd, out int lpdwProcessId);

		[DllImport("user32.dll")]
		private static extern IntPtr GetForegroundWindow();
		#endregion

		#region Component Designer generated code

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			// components holds the tray icon and the context menus created in InitializeComponent,
			// so disposing it releases them as well.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout: the tray menu holds Quick Connect, External Apps, Connections and Exit;
		/// cmenTab holds Close; documentContainer1 hosts the Overview tab under the designer's own
		/// sandDockManager1, while the code outside this method works on the desktop's manager.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			TD.SandDock.DockingRules dockingRules1 = new TD.SandDock.DockingRules();
			this.notifyIconConnections = new System.Windows.Forms.NotifyIcon(this.components);
			this.contextMenuStripConnections = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.toolStripMenuItemExApp = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItemConnections = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripMenuItemExit = new System.Windows.Forms.ToolStripMenuItem();
			this.cmenTab = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.closeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItemDisconnectTotal = new System.Windows.Forms.ToolStripMenuItem();
			this.sandDockManager1 = new TD.SandDock.SandDockManager();
			this.tabbedDocumentOverview = new TD.SandDock.TabbedDocument();
			this.documentContainer1 = new TD.SandDock.DocumentContainer();
			this.contextMenuStripDocuments = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripMenuItemQuickConnect = new System.Windows.Forms.ToolStripMenuItem();
			this.contextMenuStripConnections.SuspendLayout();
			this.cmenTab.SuspendLayout();
			this.documentContainer1.SuspendLayout();
			this.SuspendLayout();
			// 
			// notifyIconConnections
			// 
			this.notifyIconConnections.ContextMenuStrip = this.contextMenuStripConnections;
			this.notifyIconConnections.Text = "notifyIconConnections";
			// 
			// contextMenuStripConnections
			// 
			this.contextMenuStripConnections.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripMenuItemQuickConnect,
			this.toolStripSeparator1,
			this.toolStripMenuItemExApp,
			this.toolStripMenuItemConnections,
			this.toolStripSeparator5,
			this.toolStripMenuItemExit});
			this.contextMenuStripConnections.Name = "contextMenuStripConnections";
			this.contextMenuStripConnections.Size = new System.Drawing.Size(154, 126);
			// 
			// toolStripMenuItemExApp
			// 
			this.toolStripMenuItemExApp.Name = "toolStripMenuItemExApp";
			this.toolStripMenuItemExApp.Size = new System.Drawing.Size(153, 22);
			this.toolStripMenuItemExApp.Text = "External Apps";
			// 
			// toolStripMenuItemConnections
			// 
			this.toolStripMenuItemConnections.Name = "toolStripMenuItemConnections";
			this.toolStripMenuItemConnections.Size = new System.Drawing.Size(153, 22);
			this.toolStripMenuItemConnections.Text = "Connections";
			// 
			// toolStripSeparator5
			// 
			this.toolStripSeparator5.Name = "toolStripSeparator5";
			this.toolStripSeparator5.Size = new System.Drawing.Size(150, 6);
			// 
			// toolStripMenuItemExit
			// 
			this.toolStripMenuItemExit.Name = "toolStripMenuItemExit";
			this.toolStripMenuItemExit.Size = new System.Drawing.Size(153, 22);
			this.toolStripMenuItemExit.Text = "Exit";
			this.toolStripMenuItemExit.Click += new System.EventHandler(this.toolStripMenuItemExit_Click);
			// 
			// cmenTab
			// 
			this.cmenTab.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.closeToolStripMenuItem});
			this.cmenTab.Name = "cmenTab";
			this.cmenTab.Size = new System.Drawing.Size(104, 26);
			this.cmenTab.Closed += new System.Windows.Forms.ToolStripDropDownClosedEventHandler(this.cmenTab_Closed);
			this.cmenTab.Opening += new System.ComponentModel.CancelEventHandler(this.cmenTab_Opening);
			// 
			// closeToolStripMenuItem
			// 
			this.closeToolStripMenuItem.Name = "closeToolStripMenuItem";
			this.closeToolStripMenuItem.Size = new System.Drawing.Size(103, 22);
			this.closeToolStripMenuItem.Text = "Close";
			this.closeToolStripMenuItem.Click += new System.EventHandler(this.closeToolStripMenuItem_Click);
			// 
			// toolStripMenuItemDisconnectTotal
			// 
			this.toolStripMenuItemDisconnectTotal.Name = "toolStripMenuItemDisconnectTotal";
			this.toolStripMenuItemDisconnectTotal.Size = new System.Drawing.Size(228, 22);
			this.toolStripMenuItemDisconnectTotal.Text = "Disconnect all active sessions";
			this.toolStripMenuItemDisconnectTotal.Click += new System.EventHandler(this.toolStripMenuItemDisconnectTotal_Click);
			// 
			// sandDockManager1
			// 
			this.sandDockManager1.AllowKeyboardNavigation = false;
			this.sandDockManager1.DockSystemContainer = this;
			this.sandDockManager1.IntegralClose = true;
			this.sandDockManager1.OwnerForm = null;
			this.sandDockManager1.Renderer = new ColoredTabsRenderer();
			this.sandDockManager1.SelectTabsOnDrag = true;
			this.sandDockManager1.DockControlAdded += new TD.SandDock.DockControlEventHandler(this.sandDockManager1_DockControlAdded);
			// 
			// tabbedDocumentOverview
			// 
			this.tabbedDocumentOverview.AllowClose = false;
			this.tabbedDocumentOverview.CloseAction = TD.SandDock.DockControlCloseAction.HideOnly;
			dockingRules1.AllowDockBottom = false;
			dockingRules1.AllowDockLeft = false;
			dockingRules1.AllowDockRight = false;
			dockingRules1.AllowDockTop = false;
			dockingRules1.AllowFloat = true;
			dockingRules1.AllowTab = true;
			this.tabbedDocumentOverview.DockingRules = dockingRules1;
			this.tabbedDocumentOverview.FloatingSize = new System.Drawing.Size(550, 400);
			this.tabbedDocumentOverview.Guid = new System.Guid("fdbc0bcc-ae86-46f2-8878-0793e7b66bb5");
			this.tabbedDocumentOverview.Location = new System.Drawing.Point(2, 24);
			this.tabbedDocumentOverview.Name = "tabbedDocumentOverview";
			this.tabbedDocumentOverview.PersistState = true;
			this.tabbedDocumentOverview.Size = new System.Drawing.Size(796, 574);
			this.tabbedDocumentOverview.TabIndex = 0;
			this.tabbedDocumentOverview.Text = "Overview";
			// 
			// documentContainer1
			// 
			this.documentContainer1.ContentSize = 200;
			this.documentContainer1.ContextMenuStrip = this.contextMenuStripDocuments;
			this.documentContainer1.Controls.Add(this.tabbedDocumentOverview);
			this.documentContainer1.LayoutSystem = new TD.SandDock.SplitLayoutSystem(new System.Drawing.SizeF(250F, 400F), System.Windows.Forms.Orientation.Horizontal, new TD.SandDock.LayoutSystemBase[] {
			((TD.SandDock.LayoutSystemBase)(new TD.SandDock.DocumentLayoutSystem(new System.Drawing.SizeF(550F, 400F), new TD.SandDock.DockControl[] {
						this.tabbedDocumentOverview}, this.tabbedDocumentOverview)))});
			this.documentContainer1.Location = new System.Drawing.Point(0, 0);
			this.documentContainer1.Manager = this.sandDockManager1;
			this.documentContainer1.Name = "documentContainer1";
			this.documentContainer1.Size = new System.Drawing.Size(800, 600);
			this.documentContainer1.TabIndex = 8;
			// 
			// contextMenuStripDocuments
			// 
			this.contextMenuStripDocuments.Name = "contextMenuStripDocuments";
			this.contextMenuStripDocuments.Size = new System.Drawing.Size(61, 4);
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			this.toolStripSeparator1.Size = new System.Drawing.Size(150, 6);
			// 
			// toolStripMenuItemQuickConnect
			// 
			this.toolStripMenuItemQuickConnect.Name = "toolStripMenuItemQuickConnect";
			this.toolStripMenuItemQuickConnect.Size = new System.Drawing.Size(153, 22);
			this.toolStripMenuItemQuickConnect.Text = "Quick Connect";
			this.toolStripMenuItemQuickConnect.Click += new System.EventHandler(this.toolStripMenuItemQuickConnect_Click);
			// 
			// ConnectionTab
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.Controls.Add(this.documentContainer1);
			this.Name = "ConnectionTab";
			this.Size = new System.Drawing.Size(800, 600);
			this.contextMenuStripConnections.ResumeLayout(false);
			this.cmenTab.ResumeLayout(false);
			this.documentContainer1.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		#region c'tor / d'tor
		/// <summary>
		/// c'tor
		/// </summary>
		public ConnectionTab()
		{
			// Must run first, because the lines below set texts, images and handlers on the menu
			// items it creates.
			InitializeComponent();
			// SessionListChanged forwards the connection id to the topic tree, so
			// TopicTreeViewControl must be set before the first session change is reported.
			var sessionWatcher = SessionWatcher.Instance;
			sessionWatcher.SessionListChanged += SessionListChanged;
			SessionWatcher.Instance.StartWatching();

            // Localized resource texts replace the English texts set by the designer.
            closeToolStripMenuItem.Text = Resources.ExtApp_MenuExtension_Close;
			toolStripMenuItemDisconnectTotal.Text = Resources.OverviewDocument_ContextMenu_DisconnectTotal;
			var resman = new System.Resources.ResourceManager("prileno.vRDResources.ModulResources", System.Reflection.Assembly.Load("vRDResources"));
			toolStripMenuItemConnections.Text = Resources.NotifyIcon_Connections_Text;
			toolStripMenuItemExApp.Text = Resources.NotifyIcon_ExApp_Text;
			toolStripMenuItemExit.Text = Resources.NotifyIcon_Exit_Text;

			toolStripMenuItemQuickConnect.Text = Resources.NotifyIcon_QuickConnect_Text;

			// The menu images and the tray icon are loaded from the module's embedded icon
			// resources.
			toolStripMenuItemConnections.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.earth.ico");
			toolStripMenuItemExApp.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.application_network.ico");
			toolStripMenuItemQuickConnect.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.quickconnect.ico");
            notifyIconConnections.Icon = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.vRD.ico");

			// Activation, add and context-menu events are taken from the desktop's shared manager,
			// which is where the windows in this file are opened.
			GetSandDockManager().DockControlActivated += sandDockManager1_DockControlActivated;
			GetSandDockManager().DockControlAdded += sandDockManager1_DockControlAdded;
			GetSandDockManager().ShowControlContextMenu += ConnectionTab_ShowControlContextMenu;
			// NotifyIcon.Text accepts at most 63 characters and throws beyond that, so an
			// 80-character desktop title is cut to its first 63 characters.
			var deskTopname = DesktopAccessor.DesktopInterface.DesktopWindow.Text; //max 64 Zeichen im notifyIcon-Text
			if (deskTopname.Length > 63)
			{
				deskTopname = deskTopname.Substring(0, 63);
			}
			notifyIconConnections.Text = deskTopname;
			notifyIconConnections.DoubleClick += notifyIconConnections_DoubleClick;

			contextMenuStripConnections.Opened += contextMenuStripConnections_Opened;

			// Resize drives the tray behavior; the current state is recorded as the first value
			// RestoreDesktopWindow can return to.
			DesktopAccessor.DesktopInterface.DesktopWindow.Resize += DesktopWindow_Resize;
			m_LastWindowState = DesktopAccessor.DesktopInterface.DesktopWindow.WindowState;

			// Has to run before SetDockingLayout applies the layout, because the restore list
			// decides which saved connection tabs can be resolved.
			this.ReadRestoreConnections();
			m_XmlDockingLayout = GetPreferences.GetValueAsString(PreferencesTypes.vRD_DockingLayout, false);
			((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).Renderer = new ColoredTabsRenderer();
			// With the always setting the tray icon is shown from start-up; with any other setting
			// it stays hidden until DesktopWindow_Resize shows it.
			this.m_ShowSysTrayIcon = ProfileData.GetValueAsInt32(ProfileKeys.vRDAppHide2Systray);
			if (this.m_ShowSysTrayIcon == (int)ShowSysTrayIconTypes.always)
			{
				notifyIconConnections.Visible = true;
			}

			// The global key hook is only attached when the shortcut option is set;
			// ChangeHookManager can attach or detach it later.
			if (ProfileData.GetValueAsBoolean(ProfileKeys.vRDAppShortcut))
			{
				HookManager.KeyDown += HookManager_KeyDown;
			}

		}
		#endregion

		#region private methods

		/// <summary>
		/// Reads the tab states saved for the restart; a missing or empty list leaves
		/// m_RestoreConnections null, so no saved connection tab is resolved from the layout.
		/// </summary>
		private void ReadRestoreConnections()
		{
			var cs = (List<ConnStateParams>)GetPreferences.GetValueAsObject(PreferencesTypes.vRD_TabStates_XML, typeof(List<ConnStateParams>), false);
			if (cs == null || cs.Count == 0)
			{
				return;
			}

			// Clears the store's connection states before the saved list is consumed.
			StoreManager.ConnStates.Clear();
			//save first, set objects to new object for next restart load
			ConfigDb.SaveConfigurationValue(PreferencesTypes.vRD_TabStates_XML, new List<ConnStateParams>(), typeof(List<ConnStateParams>));
			// With the auto-restore option set the question is skipped; otherwise a Yes/No box
			// shows the number of saved sessions, and No leaves the list unused.
			if (ProfileData.GetValueAsBoolean(ProfileKeys.vRDAppRememberAutoT) ||
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_RestoreDiscSess_Warning, cs.Count), MessageTypes.question, string.Empty, false, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				this.m_RestoreConnections = cs;
			}
		}

		/// <summary>
		/// Called by the global hook for key presses anywhere on the system, so the foreground
		/// check comes first. The arrow keys and the letter shortcuts are tested in separate
		/// chains, and only the tab chosen by the arrows is activated at the end. With tabs A, B
		/// and C and B selected, Alt+Right activates C.
		/// </summary>
		private void HookManager_KeyDown(object sender, KeyEventArgs e)
		{
			if (IsVrdOrSubWindowActive())
			{
				DockControl DockControlToActivate = null;

				if (e.KeyCode == Keys.Right && e.Alt)
				{
					DockControlToActivate = FindNextTab();
				}
				else if (e.KeyCode == Keys.Left && e.Alt)
				{
					DockControlToActivate = FindPreviousTab();
				}
				if (e.KeyCode == Keys.Q && e.Control && e.Shift && e.Alt)
				{
					this.ShowQuickConnect();
				}
				else if (e.KeyCode == Keys.O && e.Control && e.Shift && e.Alt)
				{
					this.ShowAndGotoOverview();
				}
				else if (e.KeyCode == Keys.N && e.Control && e.Shift && e.Alt)
				{
					this.ShowNavigation();
				}
				else if (e.KeyCode == Keys.F && e.Control && e.Shift && e.Alt)
				{
					this.ShowFindItems();
				}
				else if (e.KeyCode == Keys.H && e.Control && e.Shift && e.Alt)
				{
					this.ShowConnectionHistory();
				}
				else if (e.KeyCode == Keys.K && e.Control && e.Shift && e.Alt)
				{
					this.ShowComponentsCheck();
				}
				else if (e.KeyCode == Keys.M && e.Control && e.Shift && e.Alt)
				{
					this.ShowMessages();
				}

				if (DockControlToActivate != null)
				{
					DockControlToActivate.Activate();
				}
			}
		}

		/// <summary>
		/// make sure the correct list of quickaccess is shown
		/// call only if credentials have been added/deleted so an existent 
		/// instance is refreshed
		/// </summary>
		public void RefreshQuickConnect()
		{
			// Only reloads an existing quick connect control; when none has been built,
			// CreateDockWinQuickConnect loads fresh data on first use.
			if (this.m_QuickConnectControl != null)
			{
				this.m_QuickConnectControl.LoadData();
			}
		}

		/// <summary>
		/// switch hook manager (the keyboard control) on or off
		/// good when sorting things in workspace tab 'connections'
		/// pauses checks
		/// </summary>
		/// <param name="on"></param>
		public void ChangeHookManager(bool on)
		{
			// Each call with true adds one more subscription and each call with false removes one,
			// so the calls have to be paired or the handler runs more than once per key press.
			if (on)
			{
				HookManager.KeyDown += HookManager_KeyDown;
			}
			else
			{
				HookManager.KeyDown -= HookManager_KeyDown;
			}
		}

		/// <summary>
		/// True when the foreground window belongs to this process, or to a PuTTY or external-app
		/// process hosted in one of the dock controls; otherwise false, and the hotkeys are
		/// ignored.
		/// </summary>
		private bool IsVrdOrSubWindowActive()
		{
			Process currentProcess = null;
			Process foregroundProcess = null;
			try
			{
				currentProcess = Process.GetCurrentProcess();
				foregroundProcess = GetActiveProcess();
				if (currentProcess.Id == foregroundProcess.Id)
				{
					return true;
				}
			}
			catch (Exception e)
			{
				// Any failure while reading the processes is reported and counts as not active, so
				// the key press is ignored.
				MessageHandler.ShowMessage(e.Message, MessageTypes.error, e, true, true);
				return false;
			}

			// Only the first child of each dock control is examined, and the type test is exact,
			// so a subclass of ConnectionControl or ExternalAppControl is not matched.
			var controls = GetSandDockManager().GetDockControls();
			foreach (var ctl in controls)
			{
				if (ctl.Controls.Count > 0)
				{
					var ctlc = ctl.Controls[0];
					if (ctlc.GetType() == typeof(ConnectionControl))
					{
						var cControl = (ConnectionControl)ctlc;
						var sshTelnetPutty = cControl.getSSHTelnetClientControlPutty();
						if (sshTelnetPutty != null && sshTelnetPutty.PuttyProcess.Id == foregroundProcess.Id)
						{
							return true;
						}
						var extapp = cControl.getExtAppClientControl();
						if (extapp != null && extapp.ExtAppProcess.Id == foregroundProcess.Id)
						{
							return true;
						}
					}
					else if (ctlc.GetType() == typeof(ExternalAppControl))
					{
						var cControl = (ExternalAppControl)ctlc;
						if (cControl.ExtAppProcess.Id == foregroundProcess.Id)
						{
							return true;
						}
					}
				}
			}

			return false;

		}

		/// <summary>
		/// get a process object to the active one = with topmost cursor
		/// same with forms
		/// GetActiveWindow doesn't work
		/// </summary>
		/// <returns></returns>
		private Process GetActiveProcess()
		{
			// GetActiveWindow only sees windows of the calling thread, so the owning process id is
			// taken from the foreground window; GetProcessById throws when the id no longer
			// exists, which the caller catches.
			int processid;
			GetWindowThreadProcessId(GetForegroundWindow(), out processid);
			var proc= Process.GetProcessById(processid);
			return proc;
		}



		/// <summary>
		/// Find / Fokus on next Tab
		/// </summary>
		private DockControl FindNextTab()
		{
			return this.FindNextOrPreviousTab(false);
		}

		/// <summary>
		/// Find / Fokus on previous Tab
		/// </summary>
		private DockControl FindPreviousTab()
		{
			return this.FindNextOrPreviousTab(true);
		}

		/// <summary>
		/// Returns the selected tab of the active tabbed document, or null when no tabbed document
		/// is active.
		/// </summary>
		public DockControl GetActiveDockControl()
		{
			var sandDockManager = GetSandDockManager();
			var activedocument = sandDockManager.ActiveTabbedDocument;
			if (activedocument == null)
			{
				return null;
			}
			return activedocument.LayoutSystem.SelectedControl;
		}

		/// <summary>
		/// Every window in this file except the designer's overview tab is placed on this shared
		/// manager.
		/// </summary>
		private SandDockManager GetSandDockManager()
		{
			return (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
		}

		/// <summary>
		/// Steps through the tabs of the active document's layout in a circle. With three tabs,
		/// next from index 2 wraps to 0 and previous from index 0 wraps to 2. Returns null when no
		/// document is active, when the layout has no tabs, or when the selected control is not in
		/// the list.
		/// </summary>
		private DockControl FindNextOrPreviousTab(bool prev)
		{
			var sandDockManager = GetSandDockManager();
			var activedocument = sandDockManager.ActiveTabbedDocument;
			if (activedocument == null)
			{
				return null;
			}
			var layoutSystem = activedocument.LayoutSystem;

			var dockControls = layoutSystem.Controls;
			var selectedControl = layoutSystem.SelectedControl;

			if (dockControls.Count > 0)
			{
				if (!prev)
				{
					for (var i = 0; i < dockControls.Count; i++)
					{
						if (dockControls[i] == selectedControl)
						{
							if (i < (dockControls.Count - 1))
							{
								return dockControls[i + 1];
							}

							return dockControls[0];
						}
					}
				}
				else
				{
					for (var i = dockControls.Count - 1; i >= 0; i--)
					{
						if (dockControls[i] == selectedControl)
						{
							if (i > 0)
							{
								return dockControls[i - 1];
							}
							return dockControls[dockControls.Count - 1];

						}
					}

				}
			}
			return null;
		}

		/// <summary>
		/// ändert Icon im Tray
		/// </summary>
		/// <param name="showSysTrayIcon"></param>
		public void ChangeSysTrayIcon(ShowSysTrayIconTypes showSysTrayIcon)
		{
			// Applies the setting at once: always shows the icon and any other value hides it;
			// with onMinimize, DesktopWindow_Resize shows it again when the window is minimized.
			m_ShowSysTrayIcon = (int)showSysTrayIcon;
			if (showSysTrayIcon == ShowSysTrayIconTypes.always)
			{
				notifyIconConnections.Visible = true;
			}
			else
			{
				notifyIconConnections.Visible = false;
			}
		}

		/// <summary>
		/// Right-clicks on tabs are left to the manager; for other areas the active content
		/// supplies its own menu if it implements IDockContextMenu, shown at the event position
		/// relative to the control's parent.
		/// </summary>
		private void ConnectionTab_ShowControlContextMenu(object sender, ShowControlContextMenuEventArgs e)
		{
			if (e.Context == ContextMenuContext.Tabs)
			{
				return;
			}
			if (m_ActiveDockControlContent != null &&
				m_ActiveDockControlContent is IDockContextMenu)
			{
				var menucontrol = (IDockContextMenu)m_ActiveDockControlContent;
				menucontrol.ContextMenuStrip.Show(((UserControl)menucontrol).Parent, e.Position);
			}
		}

		/// <summary>
		/// Every dock control added to the designer's manager or the shared manager gets the
		/// situation handler, so floating setup is applied whenever it starts to float.
		/// </summary>
		private void sandDockManager1_DockControlAdded(object sender, DockControlEventArgs e)
		{
			e.DockControl.DockSituationChanged += DockControl_DockSituationChanged;

		}

		/// <summary>
		/// When a control floats, its form becomes a resizable, ownerless window that shows in the
		/// taskbar and takes its icon from the tab image or from the content's IFloatExtension. The
		/// CreateDockWin* methods also call this directly with a null EventArgs, so windows that
		/// are already floating when their content is added get the same setup.
		/// </summary>
		private void DockControl_DockSituationChanged(object sender, EventArgs e)
		{
			if (((DockControl)sender).DockSituation == DockSituation.Floating)
			{
				var dc = (DockControl)sender;
				var form = dc.GetFloatingForm();
				if (!dc.DockingRules.AllowFloat)
				{
					dc.DockingRules.AllowFloat = true;
				}

				if (form != null)
				{
					form.FormBorderStyle = FormBorderStyle.Sizable;
					form.ShowInTaskbar = true;
					form.Owner = null;

					if (dc.Controls == null || dc.Controls.Count == 0)
					{
						if (dc.TabImage == null)
						{
							return;
						}
						// A tab image has to be converted to a Bitmap to get an HICON, which
						// Icon.FromHandle wraps for the floating form.
						var bitmap = new Bitmap(dc.TabImage);
						var ptr = bitmap.GetHicon();
						var icon = Icon.FromHandle(ptr);
						form.Icon = icon;
					}
					else
					{
						if (dc.Controls[0] is IFloatExtension)
						{
							form.Icon = ((IFloatExtension)dc.Controls[0]).FloatWindowIcon;
						}
					}
				}
			}
			else if (((DockControl)sender).DockSituation == DockSituation.Docked ||
				((DockControl)sender).DockSituation == DockSituation.Document)
			{
				if (ProfileData.GetValueAsBoolean(ProfileKeys.vRDDockPreventFloat))
				{
					var dc = (DockControl)sender;
					if (!dc.DockingRules.AllowFloat)
					{
						dc.DockingRules.AllowFloat = false;
					}
				}
			}
		}

		/// <summary>
		/// Called by the manager during SetLayout for each GUID stored in the layout XML. Tool
		/// windows are built on request, but only when the security ident for them is allowed; on
		/// return without setting e.DockControl the entry stays unresolved. The overview needs no
		/// permission. Any other GUID is matched against the TabId of the restore list and
		/// reconnected. On an exception the user gets a warning and the entry resolves to null.
		/// </summary>
		private void ConnectionTab_ResolveDockControl(object sender, ResolveDockControlEventArgs e)
		{
			try
			{
				// The security ident is this prefix followed by a fixed name for each window, such
				// as ServerLog or QuickConnect.
				var subj = "vRDControls.dllprileno.vRDControls.TabPages.MenuHandler";
				if (e.Guid.ToString().ToLower() == GUID_LOGBOOK_WINDOW.ToLower())
				{
					if (!SecurityAccessor.IsAllowedForSecurityIdent(subj + "ServerLog"))
					{
						return;
					}
					this.CreateDockWinLogbook();
					e.DockControl = this.dockWinLogbook;
				}
				else if (e.Guid.ToString().ToLower() == GUID_COMPONENTS_WINDOW.ToLower())
				{
					if (!SecurityAccessor.IsAllowedForSecurityIdent(subj + "ComponentsCheck"))
					{
						return;
					}
					this.CreateDockWinComponentsCheck();
					e.DockControl = this.dockWinComponents;
				}
				else if (e.Guid.ToString().ToLower() == GUID_FIND_WINDOW.ToLower())
				{
					if (!SecurityAccessor.IsAllowedForSecurityIdent(subj + "FindItems"))
					{
						return;
					}
					this.CreateDockWinFind();
					e.DockControl = this.dockWinFind;
				}
				else if (e.Guid.ToString().ToLower() == GUID_MESSAGES_WINDOW.ToLower())
				{
					if (!SecurityAccessor.IsAllowedForSecurityIdent(subj + "ShowMessages"))
					{
						return;
					}
					this.CreateDockWinMessages();
					e.DockControl = this.dockWinMessages;
				}
				else if (e.Guid.ToString().ToLower() == GUID_QUICKCONNECT_WINDOW.ToLower())
				{
					if (!SecurityAccessor.IsAllowedForSecurityIdent(subj + "QuickConnect"))
					{
						return;
					}
					this.CreateDockWinQuickConnect();
					e.DockControl = this.dockWinQuickConnect;
				}
				else if (e.Guid.ToString().ToLower() == GUID_HISTORY_WINDOW.ToLower())
				{
					if (!SecurityAccessor.IsAllowedForSecurityIdent(subj + "ShowHistory"))
					{
						return;
					}
					this.CreateDockWinHistory();
					e.DockControl = this.dockWinHistory;
				}
				else if (e.Guid.ToString().ToLower() == GUID_OVERVIEW_WINDOW)
				{
					// always ok
					this.CreateDockWinOverview();
					e.DockControl = this.dockWinOverview;
				}
				else if (this.m_RestoreConnections != null)
				{
					// restore connections ?
					foreach (var cs in this.m_RestoreConnections)
					{
						if (e.Guid.ToString().ToLower() == cs.TabId.ToString().ToLower())
						{
							// The saved credential, monitor, place and protocol are reapplied;
							// DoNotSetLocation and DelayConnect leave placement to the layout and
							// postpone the connect itself.
							var opts = new ConnectionOptions { SetCreds = true, CredId = cs.CredId, SetMonitor = true, Monitor = cs.MonId, SetPlace = true, Place = cs.Place, SetProtocol = true, Protocol = cs.Protocol, TabId = cs.TabId, DoNotSetLocation = true, DelayConnect = true };
							IConnectionDocument doc = null;
							// Connect returns the new document through the ref parameter; its dock
							// control carries the saved TabId as its GUID, which is how the layout
							// places it.
							MenuHandler.ConnectionManager.Connect(cs.ItemId, opts, ref doc);
							e.DockControl = doc.DockControl;
						}
					}
				}

			}
			catch (Exception ex)
			{
				MessageHandler.ShowMessage(Resources.ConnectionTab_ResolveLayout_Error, MessageTypes.warning, ex, true, true);
				e.DockControl = null;
			}
		}

		/// <summary>
		/// A case-insensitive text search of the current layout XML, so any occurrence of the GUID
		/// in the layout counts as being in it.
		/// </summary>
		private bool IsWindowInLayout(string guid)
		{
			var dockWindowInLayout = ((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).GetLayout().ToLower().IndexOf(guid.ToLower()) > -1;
			return dockWindowInLayout;
		}

		/// <summary>
		/// Builds the window and its content in two separate null checks, so either part is created
		/// only once.
		/// </summary>
		private void CreateDockWinLogbook()
		{
			if (dockWinLogbook == null)
			{
				dockWinLogbook = new DockableWindowV();
				AllowAllDocking(this.dockWinLogbook, false);
				this.dockWinLogbook.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
				this.dockWinLogbook.BorderStyle = TD.SandDock.Rendering.BorderStyle.Raised;
				this.dockWinLogbook.Guid = new Guid(GUID_LOGBOOK_WINDOW);
				dockWinLogbook.TabImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.scroll2_edit.ico");
				this.dockWinLogbook.Text = Resources.DialogLogbook_Title;
			}
			if (this.m_ServerLogDocument == null)
			{
				this.m_ServerLogDocument = new ServerLogControl();
				this.m_ServerLogDocument.Dock = DockStyle.Fill;
				this.m_ServerLogDocument.FloatWindowIcon = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.scroll2_edit.ico");
				// The new logbook starts on the computer last passed to RefreshServerLogDocument.
				this.m_ServerLogDocument.RefreshServerLogDocument(lastSelectedComputerId, lastSelectedComputerName);
				this.dockWinLogbook.Controls.Add(this.m_ServerLogDocument);
				this.DockControl_DockSituationChanged(dockWinLogbook, null);
			}
		}

		private void CreateDockWinComponentsCheck()
		{
			// This window's CloseAction is Dispose, so a closed window is dropped together with
			// its content and both are rebuilt below.
			if (dockWinComponents != null && !dockWinComponents.IsOpen)
			{
				//the window was closed by user, needs to be disposed and recreated
				dockWinComponents = null;
				m_ComponentCheckControl = null;
			}
			if (dockWinComponents == null)
			{
				dockWinComponents = new DockableWindowV();
				AllowAllDocking(this.dockWinComponents, false);
				this.dockWinComponents.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
				this.dockWinComponents.Guid = new Guid(GUID_COMPONENTS_WINDOW);
				dockWinComponents.TabImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.crystal_ball.ico");
				this.dockWinComponents.Text = Resources.DialogComponentsCheck_Title_Text;
				this.dockWinComponents.CloseAction = DockControlCloseAction.Dispose;
			}
			// Also runs right after the window has been rebuilt, because m_ComponentCheckControl
			// was set to null with it.
			if (this.m_ComponentCheckControl == null)
			{
				this.m_ComponentCheckControl = new ComponentCheckControl();
				this.m_ComponentCheckControl.Dock = DockStyle.Fill;
				this.m_ComponentCheckControl.FloatWindowIcon = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.crystal_ball.ico");
				this.dockWinComponents.Controls.Add(this.m_ComponentCheckControl);
				this.DockControl_DockSituationChanged(dockWinComponents, null);
			}
		}

		private void CreateDockWinFind()
		{
			if (dockWinFind == null)
			{
				dockWinFind = new DockableWindowV();
				AllowAllDocking(this.dockWinFind, false);

				this.dockWinFind.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
				this.dockWinFind.BorderStyle = TD.SandDock.Rendering.BorderStyle.Raised;
				this.dockWinFind.Guid = new Guid(GUID_FIND_WINDOW);
				dockWinFind.TabImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.Vcc, "prileno.vCCResources.Icons.find.ico");
				this.dockWinFind.Text = Resources.FindDialog_Title_Text;
			}
			if (this.m_FindControl == null)
			{
				this.m_FindControl = new FindInTreeViewControl();
				// The tree and connection are passed on only if already known; the
				// TopicTreeViewControl and ConnectionObject setters forward values that arrive
				// later.
				if (this.m_TopicTreeViewControl != null)
				{
					this.m_FindControl.TopicTreeViewControl = this.m_TopicTreeViewControl;
				}
				if (this.m_Connection != null)
				{
					this.m_FindControl.ConnectionObject = this.m_Connection;
				}
				this.m_FindControl.Dock = DockStyle.Fill;
				this.m_FindControl.FloatWindowIcon =ModuleAccessor.GetIconFromModule(ModuleTypes.Vcc, "prileno.vCCResources.Icons.find.ico");
				this.dockWinFind.Controls.Add(this.m_FindControl);
				this.DockControl_DockSituationChanged(dockWinFind, null);
			}
		}

		private void CreateDockWinMessages()
		{
			if (dockWinMessages == null)
			{
				dockWinMessages = new DockableWindowV();
				AllowAllDocking(this.dockWinMessages, false);
				this.dockWinMessages.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
				this.dockWinMessages.BorderStyle = TD.SandDock.Rendering.BorderStyle.Raised;
				this.dockWinMessages.Guid = new Guid(GUID_MESSAGES_WINDOW);
				dockWinMessages.TabImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.document_warning.ico");
				this.dockWinMessages.Text = Resources.MessagesDialog_Title_Text;
			}
			if (this.m_MessagesControl == null)
			{
				this.m_MessagesControl = new MessagesControl();
				this.m_MessagesControl.Dock = DockStyle.Fill;
				this.m_MessagesControl.FloatWindowIcon = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.document_warning.ico");
				this.dockWinMessages.Controls.Add(this.m_MessagesControl);
				this.DockControl_DockSituationChanged(dockWinMessages, null);
			}

		}

		private void CreateDockWinQuickConnect()
		{
			if (dockWinQuickConnect == null)
			{
				dockWinQuickConnect = new DockableWindowV();
				AllowAllDocking(this.dockWinQuickConnect, false);

				this.dockWinQuickConnect.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
				this.dockWinQuickConnect.BorderStyle = TD.SandDock.Rendering.BorderStyle.Raised;
				this.dockWinQuickConnect.Guid = new Guid(GUID_QUICKCONNECT_WINDOW);
				dockWinQuickConnect.TabImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.quickconnect.ico");
				this.dockWinQuickConnect.Text = Resources.QuickConnectDialog_Title_Text;
				this.dockWinQuickConnect.CloseOnEscapeWhenFloating = true;
			}
			if (this.m_QuickConnectControl == null)
			{
				this.m_QuickConnectControl = new QuickConnectControl();
				this.m_QuickConnectControl.Dock = DockStyle.Fill;
				this.m_QuickConnectControl.FloatWindowIcon = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.quickconnect.ico");
				// Gives the control a reference back to this panel.
				this.m_QuickConnectControl.ConnectionPanel = this;
				this.dockWinQuickConnect.Controls.Add(this.m_QuickConnectControl);
				// Sets the size used when ShowQuickConnect opens the window floating.
				this.dockWinQuickConnect.FloatingSize = new Size(340, 227);
				this.DockControl_DockSituationChanged(dockWinQuickConnect, null);
			}
			else
			{
				// An existing control only reloads its credentials.
				this.m_QuickConnectControl.RefreshCreds();
			}
		}

		private void CreateDockWinHistory()
		{
			if (dockWinHistory == null)
			{
				dockWinHistory = new DockableWindowV();
				AllowAllDocking(this.dockWinHistory, false);

				this.dockWinHistory.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
				this.dockWinHistory.BorderStyle = TD.SandDock.Rendering.BorderStyle.Raised;
				this.dockWinHistory.Guid = new Guid(GUID_HISTORY_WINDOW);
				dockWinHistory.TabImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.history.ico");
				this.dockWinHistory.Text = Resources.HistoryDialog_Title_Text;
			}
			if (this.m_HistoryControl == null)
			{
				this.m_HistoryControl = new HistoryControl();
				this.m_HistoryControl.Dock = DockStyle.Fill;
				this.m_HistoryControl.FloatWindowIcon = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.history.ico");
				this.dockWinHistory.Controls.Add(this.m_HistoryControl);
				this.DockControl_DockSituationChanged(dockWinHistory, null);
			}
			// Runs on every call, so each time the history is shown its filter starts from the
			// default.
			this.m_HistoryControl.ResetFilter();
		}

		/// <summary>
		/// always teh same object
		/// </summary>
		private void CreateDockWinOverview()
		{
			// The overview is built once and the same object is returned on each later call.
			if (dockWinOverview == null)
			{
				dockWinOverview = new DockableWindowV();
				AllowAllDocking(this.dockWinOverview, false);

				this.dockWinOverview.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
				this.dockWinOverview.Guid = new Guid(GUID_OVERVIEW_WINDOW);
				dockWinOverview.TabImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.plasma_tv.ico");
				this.dockWinOverview.Text = Resources.OverviewDocument_Title_Text;
			}
			if (this.m_OverviewControl == null)
			{
				this.m_OverviewControl = new OverviewControl();
				this.m_OverviewControl.Dock = DockStyle.Fill;
				this.m_OverviewControl.FloatWindowIcon = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, "prileno.vRDResources.Icons.plasma_tv.ico");
				this.dockWinOverview.Controls.Add(this.m_OverviewControl);
				this.DockControl_DockSituationChanged(dockWinOverview, null);
			}
		}
		#endregion

		#region IConnectionPanel Members

		/// <summary>
		/// Shows ServerLogDocument. If is not should be closed it shows the old document else it creates a new document
		/// </summary>
		public IServerLogDocument ShowServerLogDocument()
		{
			// If the layout already knows the window it opens in its saved place; if it is open it
			// is brought forward; otherwise it is docked on the right. The content is returned so
			// the caller can fill it.
			this.CreateDockWinLogbook();

			if (this.IsWindowInLayout(GUID_LOGBOOK_WINDOW))
			{
				this.dockWinLogbook.Open(WindowOpenMethod.ForceClose);
			}
			else
			{
				if (this.dockWinLogbook.IsOpen)
				{
					//set focus
					this.dockWinLogbook.Open(WindowOpenMethod.ForceClose);
				}
				else
				{
					this.dockWinLogbook.OpenDocked(ContainerDockLocation.Right);
				}
			}
			return this.m_ServerLogDocument;
		}

		/// <summary>
		/// Refreshes the ServerLogDocument
		/// </summary>
		/// <param name="id"></param>
		/// <param name="serverName"></param>
		public void RefreshServerLogDocument(int id, string serverName)
		{
			// The id and name are stored even when no logbook exists, so a logbook created later
			// starts on this computer.
			this.lastSelectedComputerId = id;
			this.lastSelectedComputerName = serverName;
			if (this.m_ServerLogDocument != null)
			{
				this.m_ServerLogDocument.RefreshServerLogDocument(id, serverName);
			}
		}

		/// <summary>
		/// shows vRD components check window ViewCheckComponents
		/// </summary>
		public void ShowComponentsCheck()
		{
			// Opens in its saved place when it is in the layout, otherwise as a document tab in
			// the center.
			this.CreateDockWinComponentsCheck();
			if (this.IsWindowInLayout(GUID_COMPONENTS_WINDOW))
			{
				this.dockWinComponents.Open(WindowOpenMethod.ForceClose);
			}
			else
			{
				this.dockWinComponents.OpenDocument(WindowOpenMethod.ForceClose);
			}
		}

		/// <summary>
		/// shows Find window
		/// </summary>
		public void ShowFindItems()
		{
			this.CreateDockWinFind();

			if (this.IsWindowInLayout(GUID_FIND_WINDOW))
			{
				// Dialog ist schon im Layout dabei, nur öffnen
				this.dockWinFind.Open(WindowOpenMethod.ForceClose);
			}
			else
			{
				if (this.dockWinFind.IsOpen)
				{
					// Dialog ist geöffnet, nicht im Layout dabei , nur öffnen
					this.dockWinFind.Open(WindowOpenMethod.ForceClose);
				}
				else
				{
					// Dialog ist nicht offen, nicht im Layout, also im Layout pinnen
					this.dockWinFind.OpenDocked(ContainerDockLocation.Right, WindowOpenMethod.ForceClose);
				}
			}
			// The final Open activates the window in every branch; CreateDockWinFind has made sure
			// m_FindControl exists before its search field is focused.
			this.dockWinFind.Open(WindowOpenMethod.ForceClose);

			this.m_FindControl.FocusSearchField();
		}

		/// <summary>
		/// show messages window
		/// </summary>
		public void ShowMessages()
		{
			// Called with no argument, as the hotkey does, C# picks this overload over the one
			// with the optional parameter, so no message is added.
			this.CreateDockWinMessages();

			if (this.IsWindowInLayout(GUID_MESSAGES_WINDOW))
			{
				// Dialog ist schon im Layout dabei, nur öffnen
				this.dockWinMessages.Open(WindowOpenMethod.ForceClose);
			}
			else
			{
				if (this.dockWinMessages.IsOpen)
				{
					// Dialog ist geöffnet, nicht im Layout dabei , nur öffnen
					this.dockWinMessages.Open(WindowOpenMethod.ForceClose);
				}
				else
				{
					// Dialog ist nicht offen, nicht im Layout, also im Layout pinnen
					this.dockWinMessages.OpenDocked(ContainerDockLocation.Right, WindowOpenMethod.ForceClose);
				}
			}
			this.dockWinMessages.Open(WindowOpenMethod.ForceClose);

		}

		/// <summary>
		/// add a message and show message window
		/// </summary>
		/// <param name="newMessage"></param>
		public void ShowMessages(vRDMessage newMessage = null)
		{
			// Same opening steps as the parameterless overload, then the message is added; a null
			// message is passed on to AddMessage unchanged.
			this.CreateDockWinMessages();
			if (this.IsWindowInLayout(GUID_MESSAGES_WINDOW))
			{
				// Dialog ist schon im Layout dabei, nur öffnen
				this.dockWinMessages.Open(WindowOpenMethod.ForceClose);
			}
			else
			{
				if (this.dockWinMessages.IsOpen)
				{
					// Dialog ist geöffnet, nicht im Layout dabei , nur öffnen
					this.dockWinMessages.Open(WindowOpenMethod.ForceClose);
				}
				else
				{
					// Dialog ist nicht offen, nicht im Layout, also im Layout pinnen
					this.dockWinMessages.OpenDocked(ContainerDockLocation.Right, WindowOpenMethod.ForceClose);
				}
			}
			this.dockWinMessages.Open(WindowOpenMethod.ForceClose);
			this.m_MessagesControl.AddMessage(newMessage);
		}

		/// <summary>
		/// add a message to messages window, doesnt show window
		/// </summary>
		/// <param name="newMessage"></param>
		public void AddMessage(vRDMessage newMessage)
		{
			// Builds the window and its content if needed so the message is kept, but does not
			// open or show the window.
			this.CreateDockWinMessages();
			this.m_MessagesControl.AddMessage(newMessage);
		}

		/// <summary>
		/// shows overview window
		/// </summary>
		public void ShowOverview()
		{
			// When the overview is neither in the layout nor open, it is opened as a document tab.
			this.CreateDockWinOverview();

			if (this.IsWindowInLayout(GUID_OVERVIEW_WINDOW))
			{
				// Dialog ist schon im Layout dabei, nur öffnen
				this.dockWinOverview.Open(WindowOpenMethod.ForceClose);
			}
			else
			{
				if (this.dockWinOverview.IsOpen)
				{
					// Dialog ist geöffnet, nicht im Layout dabei , nur öffnen
					this.dockWinOverview.Open(WindowOpenMethod.ForceClose);
				}
				else
				{
					// Dialog ist nicht offen, nicht im Layout, also im Layout pinnen
					this.dockWinOverview.OpenDocument(WindowOpenMethod.ForceClose);
				}
			}
		}

		/// <summary>
		/// open overview and set focus to it
		/// </summary>
		public void ShowAndGotoOverview()
		{
			// ShowOverview makes sure dockWinOverview exists, which GotoOverview needs before it
			// does anything.
			this.ShowOverview();
			this.GotoOverview();
		}

		/// <summary>
		/// ShowQuickConnect-Dialog
		/// </summary>
		public void ShowQuickConnect()
		{
			// Unlike the other tool windows, quick connect opens floating when it is neither in
			// the layout nor open; each branch then moves focus to the control.
			this.CreateDockWinQuickConnect();

			if (this.IsWindowInLayout(GUID_QUICKCONNECT_WINDOW))
			{
				// Dialog ist schon im Layout dabei, nur öffnen
				this.dockWinQuickConnect.Open(WindowOpenMethod.ForceClose);
				this.m_QuickConnectControl.Focus();
			}
			else
			{
				if (this.dockWinQuickConnect.IsOpen)
				{
					// Dialog ist geöffnet, nicht im Layout dabei , nur öffnen
					this.dockWinQuickConnect.Open(WindowOpenMethod.ForceClose);
					this.m_QuickConnectControl.Focus();
				}
				else
				{
					// Dialog ist nicht offen, nicht im Layout, also im Layout pinnen
					this.dockWinQuickConnect.OpenFloating(WindowOpenMethod.ForceClose);
					this.m_QuickConnectControl.Focus();
				}
			}
		}

		/// <summary>
		/// shows ConnectionHistoryDialog
		/// </summary>
		public void ShowConnectionHistory()
		{
			// CreateDockWinHistory also resets the history filter before the window is shown.
			this.CreateDockWinHistory();

			if (this.IsWindowInLayout(GUID_HISTORY_WINDOW))
			{
				// Dialog ist schon im Layout dabei, nur öffnen
				this.dockWinHistory.Open(WindowOpenMethod.ForceClose);
			}
			else
			{
				if (this.dockWinHistory.IsOpen)
				{
					// Dialog ist geöffnet, nicht im Layout dabei , nur öffnen
					this.dockWinHistory.Open(WindowOpenMethod.ForceClose);
				}
				else
				{
					// Dialog ist nicht offen, nicht im Layout, also im Layout pinnen
                    this.dockWinHistory.OpenDocked(ContainerDockLocation.Right);
				}
			}
		}

		/// <summary>
		/// shows TopicTreeView-Control (called from Hook) 
		/// </summary>
		public void ShowNavigation()
		{
			// The desktop shows the tree view; focus is only moved when a tree control has been
			// set through TopicTreeViewControl.
			DesktopAccessor.DesktopInterface.ShowTreeviewControl(false);
			if (this.m_TopicTreeViewControl != null)
			{
				((Control)this.m_TopicTreeViewControl).Focus();
			}

		}
		#endregion

		#region tray icon methods
		private void contextMenuStripConnections_Opened(object sender, EventArgs e)
		{
			// The tray submenus are rebuilt each time the menu opens, so they follow the current
			// tree.
			this.ConnectionTree();
		}

		private void notifyIconConnections_MouseClick(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				this.ConnectionTree();
			}
		}

		public void ConnectionTree_Clicked(object sender, EventArgs e)
		{
			// When the app sits in the tray, the window is restored first; the menu item's Tag
			// holds the tree node item whose Id is connected.
			if (notifyIconConnections.Visible)
			{
				this.RestoreDesktopWindow();
			}
			var menuItem = (ToolStripItem)sender;
			var item = ((ITreeNodeItem)(menuItem.Tag));
			MenuHandler.ConnectionManager.Connect(item.Id);
		}

		public void ExAppTree_Clicked(object sender, EventArgs e)
		{
			// Same as ConnectionTree_Clicked, but starts the external app for the item's Id.
			if (notifyIconConnections.Visible)
			{
				this.RestoreDesktopWindow();
			}
			var menuItem = (ToolStripItem)sender;
			var item = ((ITreeNodeItem)(menuItem.Tag));
			MenuHandler.ExtAppManager.Start(item.Id, 0, false);
		}

		/// <summary>
		/// Finds the connection group and external-app group among the tree's root nodes (a later
		/// match replaces an earlier one), empties both submenus and fills them from those groups.
		/// Needs TopicTreeViewControl to be set.
		/// </summary>
		private void ConnectionTree()
		{
			var nodeObjColl = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Connections);

			var connections = this.m_TopicTreeViewControl.RootItems;
			TreeNode tnConnections = null;
			TreeNode tnExtApps = null;
			foreach (TreeNode r in connections)
			{
				if ((int)((ITreeNodeItem)r.Tag).ObjectType == (int)TreeNodeObjects.ConnectionGroup)
				{
					tnConnections = r;
				}
				if ((int)((ITreeNodeItem)r.Tag).ObjectType == (int)TreeNodeObjects.ExtAppsGroup)
				{
					tnExtApps = r;
				}
			}
			this.toolStripMenuItemConnections.DropDownItems.Clear();
			this.toolStripMenuItemExApp.DropDownItems.Clear();
			if (tnExtApps != null)
			{
				this.CreateTreeContextMenu(tnExtApps.Nodes, this.toolStripMenuItemExApp, nodeObjColl);
			}
			if (tnConnections != null)
			{
				this.CreateTreeContextMenu(tnConnections.Nodes, this.toolStripMenuItemConnections, nodeObjColl);
			}
		}

		/// <summary>
		/// Mirrors the tree one level per recursive call. Every node becomes a menu item with its
		/// text, tree item and image, but only external-app and connection nodes get click
		/// handlers, so group nodes act as plain submenus. A node with no children ends the
		/// recursion with an empty loop.
		/// </summary>
		private void CreateTreeContextMenu(TreeNodeCollection nodes, ToolStripMenuItem item, NodeObjectTypeCollection nodeColl)
		{
			foreach (TreeNode node in nodes)
			{
				var newitem = new ToolStripMenuItem();
				var tinode = (TreeNodeItem)node.Tag;
				newitem.Text = tinode.Text;
				newitem.Tag = tinode;
				// The image is taken from the node type collection's image list at the tree item's
				// ImageIndex.
				newitem.Image = nodeColl.Images.Images[tinode.ImageIndex];
				if ((int)tinode.ObjectType == (int)TreeNodeObjects.ExternalApp)
				{
					// external app
					newitem.Click += this.ExAppTree_Clicked;
				}
				if ((int)tinode.ObjectType == (int)TreeNodeObjects.Connection)
				{
					// Connection
					newitem.Click += this.ConnectionTree_Clicked;
				}
				item.DropDownItems.Add(newitem);
				if (node.Nodes != null)
				{
					this.CreateTreeContextMenu(node.Nodes, newitem, nodeColl);
				}
			}

		}

		/// <summary>
		/// Raised by the session watcher started in the constructor with the id of the connection
		/// whose sessions changed.
		/// </summary>
		private void SessionListChanged(int connId)
		{
			m_TopicTreeViewControl.RefreshTree(connId);
		}
		#endregion

		#region public properties

		/// <summary>
		/// Can be set before or after the find window exists: an existing find control is updated
		/// here, a later one is given the value by CreateDockWinFind.
		/// </summary>
		public ITopicTreeView TopicTreeViewControl
		{
			set
			{
				this.m_TopicTreeViewControl = value;
				if (this.m_FindControl != null)
				{
					this.m_FindControl.TopicTreeViewControl = value;
				}
			}
		}

		/// <summary>
		/// Same forwarding as TopicTreeViewControl, for the connection object.
		/// </summary>
		public Connection ConnectionObject
		{
			set
			{
				this.m_Connection = value;
				if (this.m_FindControl != null)
				{
					this.m_FindControl.ConnectionObject = value;
				}
			}
		}
		#endregion
		#region sandDockManager1_DockControlActivated

		/// <summary>
		/// Public access to the fields set on activation.
		/// </summary>
		public Control MyActiveDockControlContent { get { return m_ActiveDockControlContent; } set { m_ActiveDockControlContent = value; } }
		public DockControl MyActiveDockControl { get { return m_ActiveDockControl; } set { m_ActiveDockControl = value; } }

		/// <summary>
		/// The dock control is always recorded, but when it has no child the method returns before
		/// the content field is updated, so m_ActiveDockControlContent keeps the previous content.
		/// </summary>
		private void sandDockManager1_DockControlActivated(object sender, DockControlEventArgs e)
		{
			this.m_ActiveDockControl = e.DockControl;
			if (e.DockControl.Controls.Count < 1)
			{
				return;
			}
			this.m_ActiveDockControlContent = e.DockControl.Controls[0];
			// With this profile option the desktop title follows the name of the active tab.
			if (ProfileData.GetValueAsBoolean(ProfileKeys.vRD_DockName2Title))
			{
				DesktopAccessor.DesktopInterface.SetTitle(m_ActiveDockControl.Text);
			}

			if (m_ActiveDockControlContent is IDockContextMenu)
			{
				// Content with its own menu supplies the document container's context menu.
				documentContainer1.ContextMenuStrip = ((IDockContextMenu)m_ActiveDockControlContent).ContextMenuStrip;
			}
			if (this.m_ActiveDockControlContent != null && this.m_ActiveDockControlContent is ConnectionControl)
			{
				var conncontrol = (ConnectionControl)this.m_ActiveDockControlContent;
				// The logbook follows the active connection.
				this.RefreshServerLogDocument(conncontrol.ConnectionParams.Id, conncontrol.ConnectionParams.GeneralParams.ConnectionName);

				// For VNC the client control is cast to VNCClientControl and its screen is
				// refreshed on activation.
				if (conncontrol.ConnectionParams.ConnProtocol == ConnectionProtocol.VNC)
				{
					((VNCClientControl)conncontrol.ClientControl).RefreshScreen();
				}
				// With path sync on, the matching tree node is selected; ids of 0 or below are
				// skipped.
				if (ProfileData.GetValueAsBoolean(ProfileKeys.vRD_PathSyn) && conncontrol.ConnectionParams.Id > 0)
				{
					this.m_TopicTreeViewControl.SelectTreeNodeItem(conncontrol.ConnectionParams.Id);
				}
			}
			else if (this.m_ActiveDockControlContent != null && this.m_ActiveDockControlContent is ExternalAppControl)
			{
				var controlExtApp = (ExternalAppControl)this.m_ActiveDockControlContent;

				if (ProfileData.GetValueAsBoolean(ProfileKeys.vRD_PathSyn) && controlExtApp.ExternalAppParams.Id > 0)
				{
					this.m_TopicTreeViewControl.SelectTreeNodeItem(controlExtApp.ExternalAppParams.Id);
				}
				controlExtApp.Select();
			}
			this.CreateContextMenu();
		}

		/// <summary>
		/// Rebuilds cmenTab for the active content: connections and the overview get no items,
		/// external apps and all other content get Close.
		/// </summary>
		private void CreateContextMenu()
		{
			if (this.m_ActiveDockControlContent == null)
			{
				return;
			}
			this.cmenTab.Items.Clear();

			if (this.m_ActiveDockControlContent is ConnectionControl)
			{
				return;
			}
			if (this.m_ActiveDockControlContent is ExternalAppControl)
			{
				this.cmenTab.Items.AddRange(new ToolStripItem[] { this.closeToolStripMenuItem });
			}
			else if (this.m_ActiveDockControlContent is OverviewControl)
			{
			}
			else
			{
				this.cmenTab.Items.AddRange(new ToolStripItem[] { this.closeToolStripMenuItem });
			}
		}



		/// <summary>
		/// bei Document Closing, Bild wird grau im Tree
		/// </summary>
		/// <param name="connDoc"></param>
		private void DocumentClosing(IConnectionDocument connDoc)
		{
			// Greys the item in the tree when the closing document is the only open connection for
			// that id, so with two tabs of one server the icon stays colored until the second tab
			// closes. Ids of 0 or below are skipped.
			if (connDoc.ConnectionParams.Id > 0)
			{
				if (ConnectionManagerAccessor.ConnectionManager.GetOpenedConnections(connDoc.ConnectionParams.Id).Count == 1)
				{
					this.m_TopicTreeViewControl.ChangeCurrentImageId(connDoc.ConnectionParams.Id, 0);
					this.m_TopicTreeViewControl.RefreshImageOfItem(connDoc.ConnectionParams.Id);
					StoreManager.SetExtendedImageId(connDoc.ConnectionParams.Id, 0);
				}
			}
		}

		/// <summary>
		/// Bild wird farbig im Tree bei aktiver Verbindung
		/// Fullscreen für Monitorview=mainscreen
		/// </summary>
		/// <param name="connDoc"></param>
		private void OnConnected(IConnectionDocument connDoc)
		{
			// Image id 1 marks the item connected unless the object scan option is on; a document
			// placed on the main screen switches to full screen once connected.
			if (connDoc.ConnectionParams.Id > 0 && !ProfileData.GetValueAsBoolean(ProfileKeys.vRD_ObjScan))
			{
				this.m_TopicTreeViewControl.ChangeCurrentImageId(connDoc.ConnectionParams.Id, 1);
				StoreManager.SetExtendedImageId(connDoc.ConnectionParams.Id, 1);
			}
			if (connDoc.ClientControl != null && connDoc.ConnectionParams.ConnPlace == ConnectionPlace.MainScreen)
			{
				connDoc.ClientControl.FullScreen();
			}
		}

		/// <summary>
		/// Allow a dock control / window to float, dock and tab
		/// </summary>
		/// <param name="dockControl"></param>
		/// <param name="connectionTab">true if the dock window content is a connection</param>
		private static void AllowAllDocking(DockControl dockControl, bool connectionTab)
		{
			// Enables floating, docking on every side and tabbing, hides the options button and
			// keeps the window's state in the saved layout.
			dockControl.DockingRules.AllowFloat = true;
			dockControl.DockingRules.AllowDockBottom = true;
			dockControl.DockingRules.AllowDockLeft = true;
			dockControl.DockingRules.AllowDockRight = true;
			dockControl.DockingRules.AllowDockTop = true;
			dockControl.DockingRules.AllowTab = true;
			dockControl.ShowOptions = false;
			dockControl.PersistState = true;
		}

		/// <summary>
		/// add a connection window
		/// </summary>
		/// <param name="connectionParams"></param>
		/// <returns></returns>
		public IConnectionDocument AddNewConnectionDocument(ConnectionParams connectionParams)
		{
			// The window is disposed on close, so each connection gets a new window.
			var dockWin = new DockableWindow();
			AllowAllDocking(dockWin, true);
			dockWin.AllowClose = true;
			dockWin.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
			dockWin.CloseAction = DockControlCloseAction.Dispose;
			dockWin.Text = connectionParams.GeneralParams.ConnectionName;
			// With a saved TabId, and an id other than the quick connect id, the window gets that GUID and is not
			// opened here. ResolveDockControl hands it to the layout, which places it.
			if (!connectionParams.TabId.Equals(Guid.Empty) && !connectionParams.Id.Equals(QuickConnectControl.QUICKCONNECT_ID))
			{
				dockWin.Guid = connectionParams.TabId;

			}
			else
			{
				// The floating size adds the window frame to the remote resolution. For 1024 x 768
				// with a 4-pixel frame, a 23-pixel caption and a toolbar, it is 1032 x 826;
				// without a toolbar the 27 pixels are left out.
				dockWin.FloatingSize = new Size(connectionParams.GeneralParams.ResolutionX + SystemInformation.FrameBorderSize.Width * 2,
				connectionParams.GeneralParams.ResolutionY + SystemInformation.CaptionHeight + SystemInformation.FrameBorderSize.Height * 2 + (ProfileData.GetValueAsInt32(ProfileKeys.vRD_ConnToolbar) != (int)ToolbarPositions.none ? 27 : 0));
			}
			var connDoc = new ConnectionControl(connectionParams, dockWin);
			// These hooks color and grey the tree icon as the connection opens and closes.
			connDoc.DocumentClosing += this.DocumentClosing;
			connDoc.OnConnected += this.OnConnected;

			// With the prevent-float option every docking rule is cleared, so the window stays
			// where it opens.
			if (ProfileData.GetValueAsBoolean(ProfileKeys.vRDDockPreventFloat))
			{
				dockWin.DockingRules.AllowDockBottom = false;
				dockWin.DockingRules.AllowDockLeft = false;
				dockWin.DockingRules.AllowDockRight = false;
				dockWin.DockingRules.AllowDockTop = false;
				dockWin.DockingRules.AllowTab = false;
				dockWin.DockingRules.AllowFloat = false;

			}

			// Windows tied to a saved tab are left to the layout; only new or quick connect
			// windows are opened here.
			if (dockWin.Guid.Equals(Guid.Empty) || connectionParams.TabId.Equals(Guid.Empty) || connectionParams.Id.Equals(QuickConnectControl.QUICKCONNECT_ID))
			{
				if (connectionParams.GeneralParams.ConnectionPlace == ConnectionPlace.Workspace)
				{
					dockWin.OpenDocked(ContainerDockLocation.Center, WindowOpenMethod.ForceClose);
				}
				else
				{
					// The monitor id is checked against the screen count: with two screens, id 1
					// opens at the top-left of the second screen's working area, while id 2 or a
					// negative id falls back to default floating.
					if (connectionParams.MonitorId >= 0 && Screen.AllScreens.Length - 1 >= connectionParams.MonitorId)
					{
						var s = Screen.AllScreens[connectionParams.MonitorId];
						dockWin.OpenFloating(new Rectangle(s.WorkingArea.Left, s.WorkingArea.Top, dockWin.Width, dockWin.Height), WindowOpenMethod.ForceClose);
					}
					else
					{
						dockWin.OpenFloating(WindowOpenMethod.ForceClose);
					}
				}
			}
			return connDoc;
		}

		public void AddNewEsxConsole(ESXConsoleParam esxConsoleParams)
		{
			// Works like AddNewConnectionDocument, but the window is always opened here, the
			// floating size is always set and no tree icon hooks are attached.
			var dockWin = new DockableWindow();

			dockWin.AllowClose = true;
			dockWin.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
			dockWin.PersistState = true;
			dockWin.CloseAction = DockControlCloseAction.Dispose;
			dockWin.Text = esxConsoleParams.ConnectionParams.GeneralParams.ConnectionName;
			if (!esxConsoleParams.ConnectionParams.TabId.Equals(Guid.Empty))
			{
				dockWin.Guid = esxConsoleParams.ConnectionParams.TabId;
			}
			AllowAllDocking(dockWin, true);
			dockWin.FloatingSize = new Size(esxConsoleParams.ConnectionParams.GeneralParams.ResolutionX + SystemInformation.FrameBorderSize.Width * 2,
			esxConsoleParams.ConnectionParams.GeneralParams.ResolutionY + SystemInformation.CaptionHeight + SystemInformation.FrameBorderSize.Height * 2 + (ProfileData.GetValueAsInt32(ProfileKeys.vRD_ConnToolbar) != (int)ToolbarPositions.none ? 27 : 0));
			var connDoc = new EsxConsoleControl(esxConsoleParams, dockWin);
			if (ProfileData.GetValueAsBoolean(ProfileKeys.vRDDockPreventFloat))
			{
				dockWin.DockingRules.AllowDockBottom = false;
				dockWin.DockingRules.AllowDockLeft = false;
				dockWin.DockingRules.AllowDockRight = false;
				dockWin.DockingRules.AllowDockTop = false;
				dockWin.DockingRules.AllowTab = false;
				dockWin.DockingRules.AllowFloat = false;
			}
			if (esxConsoleParams.ConnectionParams.GeneralParams.ConnectionPlace == ConnectionPlace.Workspace)
			{
				dockWin.OpenDocked(ContainerDockLocation.Center, WindowOpenMethod.ForceClose);
			}
			else
			{
				if (esxConsoleParams.ConnectionParams.MonitorId >= 0 && Screen.AllScreens.Length - 1 >= esxConsoleParams.ConnectionParams.MonitorId)
				{
					var s = Screen.AllScreens[esxConsoleParams.ConnectionParams.MonitorId];
					dockWin.OpenFloating(new Rectangle(s.WorkingArea.Left, s.WorkingArea.Top, dockWin.Width, dockWin.Height), WindowOpenMethod.ForceClose);
				}
				else
				{
					dockWin.OpenFloating(WindowOpenMethod.ForceClose);
				}
			}
		}

		/// <summary>
		/// Returns the Overview window (called from menuhandler)
		/// </summary>
		/// <returns></returns>
		public IOverviewDocument AddNewOverviewDocument()
		{
			// Ensures the single overview window and its content exist and returns the content
			// without opening it.
			this.CreateDockWinOverview();
			return this.m_OverviewControl;
		}

		/// <summary>
		/// Returns an external app window
		/// </summary>
		/// <returns></returns>
		public IExtAppDocument AddNewExtAppDocument()
		{
			// The control is created without a window; StartExtApp later hosts it.
			var extApp = new ExternalAppControl();
			extApp.AppStarted += this.extApp_AppStarted;
			extApp.AppStopped += this.extApp_AppStopped;
			return extApp;
		}

		/// <summary>
		/// start external app window, calls Start(params, document)
		/// </summary>
		/// <param name="document"></param>
		/// <param name="extappParams"></param>
		/// <param name="noArgs"></param>
		public void StartExtApp(IExtAppDocument document, ExternalAppParams extappParams, bool noArgs)
		{
			// A credential id of -1 is passed when none is given.
			this.StartExtApp(document, extappParams, noArgs, -1);
		}

		/// <summary>
		/// an alias for StartExtApp
		/// </summary>
		/// <param name="document"></param>
		/// <param name="extappParams"></param>
		/// <param name="noArgs"></param>
		/// <param name="credId"></param>
		public void StartExtApp(IExtAppDocument document, ExternalAppParams extappParams, bool noArgs, int credId)
		{
			// Only ExternalAppControl documents are hosted; other documents are ignored. Start
			// runs before the control is put into the window, and Grab runs only after the window
			// has been opened docked in the center. On failure the error, with any inner exception
			// message, is shown and a window already created is closed.
			ExternalAppControl externAppControl = null;
			DockableWindow dockWin = null;
			try
			{
				//Jetzt neue AppControl Object
				if (document != null && document is ExternalAppControl)
				{
					dockWin = new DockableWindow();
					externAppControl = (ExternalAppControl)document;
					externAppControl.Start(extappParams, dockWin, noArgs, credId);
					dockWin.AllowClose = true;
					dockWin.Manager = (SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager;
					AllowAllDocking(dockWin, true);
					((UserControl)document).Dock = DockStyle.Fill;
					dockWin.Controls.Add((UserControl)document);
					dockWin.OpenDocked(ContainerDockLocation.Center, WindowOpenMethod.ForceClose);
					externAppControl.Grab(extappParams);
				}
			}
			catch (Exception ex)
			{
				MessageHandler.ShowMessage(ex.Message + (ex.InnerException != null
					? "\r\n" + ex.InnerException.Message
					: string.Empty), MessageTypes.error, ex, true);
				if (dockWin != null)
				{
					dockWin.Close();
				}
			}
		}

		private void extApp_AppStarted(int id, IExtAppDocument document)
		{

		}
		private void extApp_AppStopped(int id, IExtAppDocument document)
		{

		}
		#endregion

		#region menu handling
		private void closeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			try
			{
				// Closes whichever dock control was last activated, not necessarily the one under
				// the mouse; failures are reported instead of thrown.
				m_ActiveDockControl.Close();
			}
			catch (Exception ex)
			{
				MessageHandler.ShowMessage(Resources.ProductName, MessageTypes.error, ex, true);
			}
		}

		private void toolStripMenuItemLogOffTotal_Click(object sender, EventArgs e)
		{
			MenuHandler.OnLogOffTotal();
		}

		private void toolStripMenuItemDisconnectTotal_Click(object sender, EventArgs e)
		{
			MenuHandler.OnDisconnectTotal();
		}

		private void closeAllExtAppsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			MenuHandler.OnCloseExtAppsTotal();
		}

		internal void GotoOverview()
		{
			// Does nothing until the overview window has been created, which ShowOverview or
			// AddNewOverviewDocument take care of.
			if (this.dockWinOverview != null)
			{
				this.dockWinOverview.Open();
				((Control)this.dockWinOverview).Focus();
			}
		}
		#endregion

		#region Window / Appstartup / Docking methods
		private void DesktopWindow_Resize(object sender, EventArgs e)
		{
			// Minimizing with the onMinimize setting moves the app to the tray. Any other state is
			// recorded for RestoreDesktopWindow, and if the icon is visible the taskbar entry
			// comes back and the icon is hidden unless it is set to always.
			if (DesktopAccessor.DesktopInterface.DesktopWindow.WindowState == FormWindowState.Minimized)
			{
				if (m_ShowSysTrayIcon == (int)ShowSysTrayIconTypes.onMinimize)
				{
					DesktopAccessor.DesktopInterface.DesktopWindow.ShowInTaskbar = false;
					notifyIconConnections.Visible = true;
				}
			}
			else
			{
				m_LastWindowState = DesktopAccessor.DesktopInterface.DesktopWindow.WindowState;
				if (notifyIconConnections.Visible)
				{
					this.m_TopicTreeViewControl.MoveNodesActive = true;
					if (m_ShowSysTrayIcon != (int)ShowSysTrayIconTypes.always)
					{
						notifyIconConnections.Visible = false;
					}
					DesktopAccessor.DesktopInterface.DesktopWindow.ShowInTaskbar = true;
				}
			}
		}

		private void RestoreDesktopWindow()
		{
			// Hides the icon unless it is set to always, then brings back the last state that was
			// not Minimized and the taskbar entry.
			if (m_ShowSysTrayIcon != (int)ShowSysTrayIconTypes.always)
			{
				notifyIconConnections.Visible = false;
			}
			DesktopAccessor.DesktopInterface.DesktopWindow.WindowState = m_LastWindowState;
			DesktopAccessor.DesktopInterface.DesktopWindow.ShowInTaskbar = true;
		}

		private void notifyIconConnections_DoubleClick(object sender, EventArgs e)
		{
			this.RestoreDesktopWindow();
		}

		private void toolStripMenuItemExit_Click(object sender, EventArgs e)
		{
			DesktopAccessor.DesktopInterface.ExitApplication();
		}

		private void cmenOtherClose_Click(object sender, EventArgs e)
		{
			try
			{
				m_ActiveDockControl.Close();
			}
			catch (Exception ex)
			{
				MessageHandler.ShowMessage(Resources.ProductName, MessageTypes.error, ex, true);
			}
		}

		private void cmenTab_Opening(object sender, CancelEventArgs e)
		{
			// Rebuilt on each opening so the items match the content that is active at that
			// moment.
			this.CreateContextMenu();
		}

		private void cmenTab_Closed(object sender, ToolStripDropDownClosedEventArgs e)
		{
		}

		private void toolStripMenuItemLogOffMyActiveSessions_Click(object sender, EventArgs e)
		{
			// For a connection tab only its own tree item is logged off; for the overview all
			// connection documents are.
			if (this.m_ActiveDockControlContent != null && this.m_ActiveDockControlContent is ConnectionControl)
			{
				MenuHandler.OnLogOffOrSendMessageAll(new List<ITreeNodeItem> { ((ConnectionControl)this.m_ActiveDockControlContent).TreeNodeItem }, false);
			}
			else if (this.m_ActiveDockControlContent != null && this.m_ActiveDockControlContent is OverviewControl)
			{
				MenuHandler.OnLogOffOrSendMessageAll(false, MenuHandler.ConnectionManager.ConnectionDocuments);
			}
		}


		/// <summary>
		/// check if window is out of visible area
		/// also check at sandmanager resolvedock
		/// </summary>
		/// <param name="dockWin"></param>
		private void CheckWindowsVisibleArea(DockableWindow dockWin)
		{
			if (dockWin == null)
			{
				return;
			}
			var fpoint = dockWin.FloatingLocation;
			var screen = Screen.FromPoint(new Point(fpoint.X, dockWin.FloatingLocation.Y));
		}

		/// <summary>
		/// called by desktop
		/// </summary>
		/// <returns></returns>
		internal string GetDockingLayout()
		{
			// Returns the current layout XML of the shared manager for the desktop to save.
			return ((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).GetLayout();
		}

		/// <summary>
		/// called by userprofiles to set the docking layout of a new user
		/// </summary>
		internal void SetDockingLayout()
		{
			// The resolve handler is attached just before SetLayout so that saved tool windows and
			// restore tabs are built while the layout is applied; each call attaches it again. If
			// applying fails, navigation and the overview are shown so the workspace is not empty;
			// with no saved layout only the overview opens.
			if (!string.IsNullOrEmpty(this.m_XmlDockingLayout))
			{
				try
				{
					((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).ResolveDockControl += ConnectionTab_ResolveDockControl;
					((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).SetLayout(this.m_XmlDockingLayout);
					this.CheckWindowsVisibleArea(this.dockWinComponents);
					this.CheckWindowsVisibleArea(this.dockWinFind);
					this.CheckWindowsVisibleArea(this.dockWinHistory);
					this.CheckWindowsVisibleArea(this.dockWinLogbook);
					this.CheckWindowsVisibleArea(this.dockWinMessages);
					this.CheckWindowsVisibleArea(this.dockWinOverview);
					this.CheckWindowsVisibleArea(this.dockWinQuickConnect);
				}
				catch (Exception e)
				{
					MessageHandler.ShowMessage("Error restoring docking windows for user", MessageTypes.error, e, true, true);
					ShowNavigation();
					ShowOverview();
				}
			}
			else
			{
				ShowOverview();
			}
		}
		#endregion

		#region Offline / Online
		/// <summary>
		/// called from desktop to switch off/on menu connect function
		/// </summary>
		/// <param name="offline"></param>
		public void SwitchOfflineMode(bool offline)
		{
			// Going offline closes find, logbook and history if they are open or docked; going
			// online does nothing here, and the windows open again on request.
			if (offline)
			{
				//close windows find, logbook and history if open
				if (this.dockWinFind != null && (this.dockWinFind.IsOpen || (dockWinFind.DockSituation == DockSituation.Docked)))
				{
					this.dockWinFind.Close();
				}
				if (this.dockWinLogbook != null && (this.dockWinLogbook.IsOpen || (dockWinLogbook.DockSituation == DockSituation.Docked)))
				{
					this.dockWinLogbook.Close();
				}
				if (this.dockWinHistory != null && (this.dockWinHistory.IsOpen || (dockWinHistory.DockSituation == DockSituation.Docked)))
				{
					this.dockWinHistory.Close();
				}
			}
		}
		#endregion



		/// <summary>
		/// Messages are passed on only when the active content is a connection with an RDP client;
		/// all other content ignores them.
		/// </summary>
		public void _WndProc(ref Message m)
		{
			if (m_ActiveDockControlContent != null && m_ActiveDockControlContent is ConnectionControl)
			{
				RdpClientControl rdpControl = ((ConnectionControl)this.m_ActiveDockControlContent).getRDPClientControl();
				if (rdpControl != null)
				{
					rdpControl._WndProc(ref m);
				}
			}
		}

		private void toolStripMenuItemQuickConnect_Click(object sender, EventArgs e)
		{
			// Same action as the Ctrl+Shift+Alt+Q hotkey.
			this.ShowQuickConnect();
		}
	}
}
