//
//USING 
//
#region using

using System;
using System.Web;
using System.Xml.Xsl;
using System.IO;
using System.Data.SqlClient;
using System.Drawing;
using System.Collections;
using System.Threading;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using prileno.vCCCommonLib.Dialogs;

using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Security;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.TabPage;








using prileno.vCCCommonLib.ExceptionHandler;




#endregion


namespace prileno.vCCDesktopFrontend.Controls		
{
            #region Defines


                    

            #endregion



	public partial class TopicTreeViewControl : UserControl, ITopicTreeView
	{
        /// <summary>
        /// Item list field that none of the code here reads or writes.
        /// </summary>
        private List<TreeNodeItem> m_TreeNodeItems;
        private ToolbarCaller m_ToolbarCaller;
        /// <summary>
        /// Node object types for this topic's type, fetched once in the constructor. It supplies
        /// the per-type settings read here: LoadChildsOnSelect, LoadOnDoubleClick, TextForNewItem
        /// and the image list used by SelectedObjectTypeImage.
        /// </summary>
        private NodeObjectTypeCollection m_NodeObjectTypes;
        private TreeNode m_LastClickedTreeNode;
        /// <summary>
        /// Item that silent mode treats as the current selection. While CreateItemSilent is set,
        /// FirstSelectedNode returns its TreeNode, and CreateServer passes it to the name check and
        /// to NewTreeNode, so it must hold the parent before those steps run.
        /// </summary>
        private TreeNodeItem m_LastSelectedTreeNode;
        private ObjectTypes m_LastSelectedObjectType;
        private List<ExtendedTabPageParameter> m_LastSelectedTabPageTypes;
        private List<TreeNodeItem> m_DeleteItemList;
        bool m_LeaveActiveItemPossibleOverride = false;
        bool m_TreeExpanded = false;
        bool m_RefreshAction = false;
        /// <summary>
        /// Topic given to the constructor. Its TopicType chooses the node object types and the
        /// TreeNodeHelper, and the TopicType property reads it.
        /// </summary>
        private Topic m_Topic;
        /// <summary>
        /// Panel given to the constructor; when it is null, the constructor has switched WithoutUI
        /// on.
        /// </summary>
        private Panel m_DetailPanel;
        private List<TreeNodeItem> m_CopyAndPaste_TreeNodeItemFrom;
        /// <summary>
        /// Starts true. The constructor sets it from FileMode only for the duration of the
        /// saved-state restore and then turns it back on. LoadDetailForm reads and writes it.
        /// </summary>
        bool m_LoadDetailForm = true;
        bool m_LabelEdit = true;
        /// <summary>
        /// Detail form template; the double-click handler passes the double click on only when this
        /// is not null.
        /// </summary>
        DetailFormObject m_DetailFormTemplate;
        DetailFormObject tempDetailFormObject;
        private ObjectTypes m_CreateLastObjectType;
        /// <summary>
        /// Helper built in the constructor from the same TopicType as the node object types.
        /// </summary>
        private TreeNodeHelper m_TreeNodeHelper;

        private MenuObjectData m_CurrentMenuData;

        private string deleteProgressText;
        private string insertProgressText;

        private bool m_StopCreateBecauseOfLicenseViolation = false;

        private List<TreeStateItem> offline_State;

        private DialogProgessInfo m_ProgressInfo;

        private TabPageTypes m_PreSelectTabPage;

        /// <summary>
        /// Chooses where FirstSelectedNode reads the selection: from the SelectedNodes list when
        /// set, otherwise from the TreeView's own SelectedNode.
        /// </summary>
        bool m_MultiSelectActive;
		private TabPageType m_PreSelectTabPageType = new TabPageType(default(ObjectTypes));
        protected TreeNode m_lastNode, m_firstNode;
		/// <summary>
		/// Backing list of SelectedNodes. It starts empty rather than null, so the multi-select
		/// path of FirstSelectedNode can read its Count before anything was selected.
		/// </summary>
		protected System.Collections.ArrayList m_coll = new System.Collections.ArrayList();

        private SecurityRole m_CurrentRole;

        private bool m_CreateNodesActive;
        private bool m_DeleteNodesActive;
        /// <summary>
        /// Public field that the setter-only MoveNodesActive property also writes; reads have to
        /// use the field, since the property has no getter.
        /// </summary>
        public bool m_MoveNodesActive;
        private bool m_MouseDownOnMultiSelect;
        private DialogResult m_MoveDeleteTabsLastDialogResult;
        private DialogResult m_MoveNeedRoleLastDialogResult;
        private DialogResult m_SameTypeDifferentTemplateDialogResult;
//USER_PUBLIC

			#region construction and destruction	
//USER_CONSTRUCTION_BEFORE

			/// <summary>
			/// Initializes a new instance of the <see cref="TopicTreeViewControl"/> class. 
			/// </summary>
			/// <param name="topic">
			/// The Topic of for which this control is created.
			/// </param>
			/// <param name="panelForDetailForm">
			/// </param>
			/// <param name="toolbarCall">
			/// </param>
            public TopicTreeViewControl(Topic topic, System.Windows.Forms.Panel panelForDetailForm, ToolbarCaller toolbarCall)
            {
                // A missing detail panel switches the control into the mode without a user
                // interface; the later steps use WithoutUI to skip everything that draws or
                // listens for user input.
                if (panelForDetailForm == null)
                {
                    this.WithoutUI = true;
                }
                
                //
                // Erforderlich für die Unterstützung des Windows Form-Designers
                //
                InitializeComponent();

                //
                // Show the debug info entry of the contextmenu 
                //
                if (GetXmlConfiguration.ShowTreeNodeInfo && this.WithoutUI == false)
                {
                    // InitializeComponent leaves this entry hidden; it becomes visible only with
                    // ShowTreeNodeInfo configured and a user interface present.
                    this.treeNodeItemInfoToolStripMenuItem.Visible = true;
                }

                // The topic argument must not be null, since its TopicType is read here before any
                // field is set.
                ModuleAccessor.TopicInitialize(topic.TopicType, this);
                // The fields are assigned after TopicInitialize has already received this control,
                // so during that call m_Topic, the panel and the toolbar caller are still unset.
                m_Topic = topic;
                m_DetailPanel = panelForDetailForm;
                m_ToolbarCaller = toolbarCall;

                // The collection is filled before LoadTreeView runs, and later lookups such as
                // GetItem(ObjectTypes.SERVER) in CreateServer rely on it.
                m_NodeObjectTypes = ModuleAccessor.GetNodeObjectTypeCollection(m_Topic.TopicType);
                m_TreeNodeHelper = new TreeNodeHelper(topic.TopicType);
	            if (!this.WithoutUI)
	            {
	                // Skipped when WithoutUI is set, like the state restore and the context menu
	                // setup further down.
	                this.UpdateIconSize();
	            }

                // The tree is loaded in both modes, so silent callers can find and select nodes by
                // id.
                LoadTreeView(null);
                ShowTreeView();

                // Detail forms load during state restore only in file mode; afterwards loading is
                // always switched back on.
                if (GetXmlConfiguration.FileMode)
                {
                    m_LoadDetailForm = true;
                }
                else
                {
                    m_LoadDetailForm = false;
                }
                if (!this.WithoutUI)
                {
                    // Without a user interface no saved state is restored, so the tree stays as
                    // LoadTreeView and ShowTreeView left it; the false argument is passed on
                    // unchanged.
                    LoadTreeViewStateForUser(false);
                }

                m_LoadDetailForm = true;


				if (!this.WithoutUI)
				{
                	// An exception while attaching is swallowed, and construction goes on with
                	// whichever handlers were attached before it.
                	try
                	{
                    	// Only the user-input handlers are attached here; AfterSelect is attached
                    	// in InitializeComponent and so also runs without a user interface.
                    	m_treeViewDataItems.DragDrop += new System.Windows.Forms.DragEventHandler(this.m_treeViewDataItems_DragDrop);
                    	m_treeViewDataItems.DragOver += new System.Windows.Forms.DragEventHandler(this.m_treeViewDataItems_DragOver);
                    	m_treeViewDataItems.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.m_treeViewDataItems_ItemDrag);
                    	m_treeViewDataItems.MouseDown += new System.Windows.Forms.MouseEventHandler(this.m_treeViewDataItems_MouseDown);
                    	m_treeViewDataItems.MouseUp += new System.Windows.Forms.MouseEventHandler(this.m_treeViewDataItems_MouseUp);
                    	m_treeViewDataItems.AfterLabelEdit += new NodeLabelEditEventHandler(this.m_treeViewDataItems_AfterLabelEdit);
                    	m_treeViewDataItems.BeforeLabelEdit += new NodeLabelEditEventHandler(this.m_treeViewDataItems_BeforeLabelEdit);
                    	m_treeViewDataItems.BeforeSelect += new TreeViewCancelEventHandler(this.m_treeViewDataItems_BeforeSelect);
                    	m_treeViewDataItems.DoubleClick += new System.EventHandler(this.m_treeViewDataItems_DoubleClick);
                    	contextMenuStrip1.Opened += new System.EventHandler(this.ContextMenu_Popup);
                    	m_treeViewDataItems.KeyDown += new KeyEventHandler(this.m_treeViewDataItems_KeyDown);
                	}
                	catch (Exception)
                	{
                    }
				}
				else
				{
                    // Without a user interface the designer workers are replaced by new instances
                    // with default settings.
                    backgroundWorkerDeleteItems = new BackgroundWorker();
                    backgroundWorkerNewItems = new BackgroundWorker();
                }
                // The worker handlers are attached after any replacement, so they land on the
                // instances that actually run.
                this.backgroundWorkerDeleteItems.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorkerDeleteItems_DoWork);
                this.backgroundWorkerDeleteItems.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorkerDeleteItems_RunWorkerCompleted);
                this.backgroundWorkerDeleteItems.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.backgroundWorkerDeleteItems_ProgressChanged);

                this.backgroundWorkerNewItems.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorkerNewItems_DoWork);
                this.backgroundWorkerNewItems.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorkerNewItems_RunWorkerCompleted);
                this.backgroundWorkerNewItems.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.backgroundWorkerNewItems_ProgressChanged);

                // Print and Save stay hidden even though the designer makes them visible.
                this.toolStripMenuItemPrint.Visible = false;
                this.toolStripMenuItemSave.Visible = false;
                if (!this.WithoutUI)
                {
                    // Menu texts and images are set only when the menu can be shown; in WithoutUI
                    // mode the designer texts stay.
                    this.SetContextMenuStrings();
                    SetContextMenuImages();
                }

            }

            /// <summary>
            /// Releases the resources used by the control.
            /// </summary>
            protected override void Dispose(bool disposing)
            {
                // components is created in InitializeComponent and the context menu strip is built
                // with it as its container, so disposing components also disposes that menu.
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
                base.Dispose(disposing);
            }
			
			#endregion

            #region Windows Form Designer generated code

            private System.ComponentModel.IContainer components;
            private System.Windows.Forms.TreeView m_treeViewDataItems;
            private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
            private System.Windows.Forms.ToolStripMenuItem newToolStripMenuItem;
            private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemSave;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemRename;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemDelete;
            private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemCut;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemCopy;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemPaste;
            private System.Windows.Forms.ToolStripSeparator toolStripSeparatorLock;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemUnlock;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemLock;
            private System.Windows.Forms.ToolStripSeparator toolStripSeparatorHistory;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemPrint;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemExport;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemImport;
            /// <summary>
            /// Runs deletions in the background. InitializeComponent enables progress reports and
            /// cancellation on it, but the constructor replaces it without a user interface by a
            /// plain BackgroundWorker whose two flags keep their default of false.
            /// </summary>
            private System.ComponentModel.BackgroundWorker backgroundWorkerDeleteItems;
            /// <summary>
            /// Runs creation of new items in the background. The same replacement in WithoutUI mode
            /// applies, which likewise leaves progress reports and cancellation at false.
            /// </summary>
            private System.ComponentModel.BackgroundWorker backgroundWorkerNewItems;
            private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemHistory;
            private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
            /// <summary>
            /// Debug-info entry with F12 as its shortcut key; it stays hidden unless the
            /// constructor shows it.
            /// </summary>
            private System.Windows.Forms.ToolStripMenuItem treeNodeItemInfoToolStripMenuItem;

            /// <summary>
            /// Builds the designer layout: the tree filling the control, the context menu with its
            /// entries and separators, and the two workers. It wires each menu click handler and
            /// the tree's AfterSelect, and gives each menu entry and separator the Tag "Always".
            /// </summary>
            private void InitializeComponent()
            {
                this.components = new System.ComponentModel.Container();
                this.m_treeViewDataItems = new System.Windows.Forms.TreeView();
                this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
                this.newToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
                this.toolStripMenuItemSave = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripMenuItemRename = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripMenuItemDelete = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
                this.toolStripMenuItemCut = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripMenuItemCopy = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripMenuItemPaste = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripSeparatorLock = new System.Windows.Forms.ToolStripSeparator();
                this.toolStripMenuItemUnlock = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripMenuItemLock = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripSeparatorHistory = new System.Windows.Forms.ToolStripSeparator();
                this.toolStripMenuItemHistory = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
                this.toolStripMenuItemImport = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripMenuItemExport = new System.Windows.Forms.ToolStripMenuItem();
                this.toolStripMenuItemPrint = new System.Windows.Forms.ToolStripMenuItem();
                this.treeNodeItemInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                this.backgroundWorkerDeleteItems = new System.ComponentModel.BackgroundWorker();
                this.backgroundWorkerNewItems = new System.ComponentModel.BackgroundWorker();
                this.contextMenuStrip1.SuspendLayout();
                this.SuspendLayout();
                // 
                // m_treeViewDataItems
                // 
                this.m_treeViewDataItems.AllowDrop = true;
                this.m_treeViewDataItems.BorderStyle = System.Windows.Forms.BorderStyle.None;
                this.m_treeViewDataItems.ContextMenuStrip = this.contextMenuStrip1;
                this.m_treeViewDataItems.Dock = System.Windows.Forms.DockStyle.Fill;
                this.m_treeViewDataItems.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
                this.m_treeViewDataItems.HideSelection = false;
                this.m_treeViewDataItems.LabelEdit = true;
                this.m_treeViewDataItems.Location = new System.Drawing.Point(0, 0);
                this.m_treeViewDataItems.Name = "m_treeViewDataItems";
                this.m_treeViewDataItems.ShowNodeToolTips = true;
                this.m_treeViewDataItems.Size = new System.Drawing.Size(320, 416);
                this.m_treeViewDataItems.TabIndex = 5;
                this.m_treeViewDataItems.Tag = "TreeViewControl";
                this.m_treeViewDataItems.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.m_treeViewDataItems_AfterSelect);
                // 
                // contextMenuStrip1
                // 
                this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                    this.newToolStripMenuItem,
                    this.toolStripSeparator1,
                    this.toolStripMenuItemSave,
                    this.toolStripMenuItemRename,
                    this.toolStripMenuItemDelete,
                    this.toolStripSeparator2,
                    this.toolStripMenuItemCut,
                    this.toolStripMenuItemCopy,
                    this.toolStripMenuItemPaste,
                    this.toolStripSeparatorLock,
                    this.toolStripMenuItemUnlock,
                    this.toolStripMenuItemLock,
                    this.toolStripSeparatorHistory,
                    this.toolStripMenuItemHistory,
                    this.toolStripSeparator5,
                    this.toolStripMenuItemImport,
                    this.toolStripMenuItemExport,
                    this.toolStripMenuItemPrint,
                    this.treeNodeItemInfoToolStripMenuItem});
                this.contextMenuStrip1.Name = "contextMenuStrip1";
                this.contextMenuStrip1.Size = new System.Drawing.Size(202, 342);
                // 
                // newToolStripMenuItem
                // 
                this.newToolStripMenuItem.Name = "newToolStripMenuItem";
                this.newToolStripMenuItem.Size = new System.Drawing.Size(201, 22);
                this.newToolStripMenuItem.Tag = "Always";
                this.newToolStripMenuItem.Text = "New";
                // 
                // toolStripSeparator1
                // 
                this.toolStripSeparator1.Name = "toolStripSeparator1";
                this.toolStripSeparator1.Size = new System.Drawing.Size(198, 6);
                this.toolStripSeparator1.Tag = "Always";
                // 
                // toolStripMenuItemSave
                // 
                this.toolStripMenuItemSave.Name = "toolStripMenuItemSave";
                this.toolStripMenuItemSave.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemSave.Tag = "Always";
                this.toolStripMenuItemSave.Text = "Save";
                this.toolStripMenuItemSave.Click += new System.EventHandler(this.saveToolStripMenuItem_Click);
                // 
                // toolStripMenuItemRename
                // 
                this.toolStripMenuItemRename.Name = "toolStripMenuItemRename";
                this.toolStripMenuItemRename.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemRename.Tag = "Always";
                this.toolStripMenuItemRename.Text = "Rename";
                this.toolStripMenuItemRename.Click += new System.EventHandler(this.renameToolStripMenuItem_Click);
                // 
                // toolStripMenuItemDelete
                // 
                this.toolStripMenuItemDelete.Name = "toolStripMenuItemDelete";
                this.toolStripMenuItemDelete.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemDelete.Tag = "Always";
                this.toolStripMenuItemDelete.Text = "Delete";
                this.toolStripMenuItemDelete.Click += new System.EventHandler(this.deleteToolStripMenuItem_Click);
                // 
                // toolStripSeparator2
                // 
                this.toolStripSeparator2.Name = "toolStripSeparator2";
                this.toolStripSeparator2.Size = new System.Drawing.Size(198, 6);
                this.toolStripSeparator2.Tag = "Always";
                // 
                // toolStripMenuItemCut
                // 
                this.toolStripMenuItemCut.Name = "toolStripMenuItemCut";
                this.toolStripMenuItemCut.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemCut.Tag = "Always";
                this.toolStripMenuItemCut.Text = "Cut";
                this.toolStripMenuItemCut.Click += new System.EventHandler(this.cutToolStripMenuItem_Click);
                // 
                // toolStripMenuItemCopy
                // 
                this.toolStripMenuItemCopy.Name = "toolStripMenuItemCopy";
                this.toolStripMenuItemCopy.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemCopy.Tag = "Always";
                this.toolStripMenuItemCopy.Text = "Copy";
                this.toolStripMenuItemCopy.Click += new System.EventHandler(this.copyToolStripMenuItem_Click);
                // 
                // toolStripMenuItemPaste
                // 
                this.toolStripMenuItemPaste.Name = "toolStripMenuItemPaste";
                this.toolStripMenuItemPaste.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemPaste.Tag = "Always";
                this.toolStripMenuItemPaste.Text = "Paste";
                this.toolStripMenuItemPaste.Click += new System.EventHandler(this.pasteToolStripMenuItem_Click);
                // 
                // toolStripSeparatorLock
                // 
                this.toolStripSeparatorLock.Name = "toolStripSeparatorLock";
                this.toolStripSeparatorLock.Size = new System.Drawing.Size(198, 6);
                this.toolStripSeparatorLock.Tag = "Always";
                // 
                // toolStripMenuItemUnlock
                // 
                this.toolStripMenuItemUnlock.Name = "toolStripMenuItemUnlock";
                this.toolStripMenuItemUnlock.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemUnlock.Tag = "Always";
                this.toolStripMenuItemUnlock.Text = "Unlock";
                this.toolStripMenuItemUnlock.Click += new System.EventHandler(this.unlockToolStripMenuItem_Click);
                // 
                // toolStripMenuItemLock
                // 
                this.toolStripMenuItemLock.Name = "toolStripMenuItemLock";
                this.toolStripMenuItemLock.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemLock.Tag = "Always";
                this.toolStripMenuItemLock.Text = "Lock";
                this.toolStripMenuItemLock.Click += new System.EventHandler(this.lockToolStripMenuItem_Click);
                // 
                // toolStripSeparatorHistory
                // 
                this.toolStripSeparatorHistory.Name = "toolStripSeparatorHistory";
                this.toolStripSeparatorHistory.Size = new System.Drawing.Size(198, 6);
                this.toolStripSeparatorHistory.Tag = "Always";
                // 
                // toolStripMenuItemHistory
                // 
                this.toolStripMenuItemHistory.Name = "toolStripMenuItemHistory";
                this.toolStripMenuItemHistory.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemHistory.Tag = "Always";
                this.toolStripMenuItemHistory.Text = "History";
                this.toolStripMenuItemHistory.Click += new System.EventHandler(this.toolStripMenuItemHistory_Click);
                // 
                // toolStripSeparator5
                // 
                this.toolStripSeparator5.Name = "toolStripSeparator5";
                this.toolStripSeparator5.Size = new System.Drawing.Size(198, 6);
                this.toolStripSeparator5.Tag = "Always";
                // 
                // toolStripMenuItemImport
                // 
                this.toolStripMenuItemImport.Name = "toolStripMenuItemImport";
                this.toolStripMenuItemImport.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemImport.Tag = "Always";
                this.toolStripMenuItemImport.Text = "Import";
                this.toolStripMenuItemImport.Click += new System.EventHandler(this.importToolStripMenuItem_Click);
                // 
                // toolStripMenuItemExport
                // 
                this.toolStripMenuItemExport.Name = "toolStripMenuItemExport";
                this.toolStripMenuItemExport.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemExport.Tag = "Always";
                this.toolStripMenuItemExport.Text = "Export";
                this.toolStripMenuItemExport.Click += new System.EventHandler(this.exportToolStripMenuItem_Click);
                // 
                // toolStripMenuItemPrint
                // 
                this.toolStripMenuItemPrint.Name = "toolStripMenuItemPrint";
                this.toolStripMenuItemPrint.Size = new System.Drawing.Size(201, 22);
                this.toolStripMenuItemPrint.Tag = "Always";
                this.toolStripMenuItemPrint.Text = "Print";
                this.toolStripMenuItemPrint.Click += new System.EventHandler(this.printToolStripMenuItem_Click);
                // 
                // treeNodeItemInfoToolStripMenuItem
                // 
                this.treeNodeItemInfoToolStripMenuItem.Name = "treeNodeItemInfoToolStripMenuItem";
                this.treeNodeItemInfoToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F12;
                this.treeNodeItemInfoToolStripMenuItem.Size = new System.Drawing.Size(201, 22);
                this.treeNodeItemInfoToolStripMenuItem.Tag = "Always";
                this.treeNodeItemInfoToolStripMenuItem.Text = "TreeNodeItem-Info";
                this.treeNodeItemInfoToolStripMenuItem.ToolTipText = "ONLY DEBUG INFO";
                this.treeNodeItemInfoToolStripMenuItem.Visible = false;
                this.treeNodeItemInfoToolStripMenuItem.Click += new System.EventHandler(this.treeNodeItemInfoToolStripMenuItem_Click);
                // 
                // backgroundWorkerDeleteItems
                // 
                this.backgroundWorkerDeleteItems.WorkerReportsProgress = true;
                this.backgroundWorkerDeleteItems.WorkerSupportsCancellation = true;
                // 
                // backgroundWorkerNewItems
                // 
                this.backgroundWorkerNewItems.WorkerReportsProgress = true;
                this.backgroundWorkerNewItems.WorkerSupportsCancellation = true;
                // 
                // TopicTreeViewControl
                // 
                this.Controls.Add(this.m_treeViewDataItems);
                this.Name = "TopicTreeViewControl";
                this.Size = new System.Drawing.Size(320, 416);
                this.contextMenuStrip1.ResumeLayout(false);
                this.ResumeLayout(false);
            }

            #endregion

            #region Import/Export Silent Calls
            /// <summary>
            /// Declares the Win32 SendMessage function from user32.dll, which sends a window
            /// message to a handle and returns the result of handling it.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("user32.dll")]
            private static extern int SendMessage(IntPtr hWnd, int wMsg, int wParam, int lParam);

            /// <summary>
            /// Node recorded by the FirstSelectedNode setter while CreateItemSilent is set, next to
            /// the tree's own selection.
            /// </summary>
            private TreeNode m_SilentSelectedNode;

            /// <summary>
            /// Parent the silent paste copies from; CloneServer sets it to the source's parent
            /// item.
            /// </summary>
            private TreeNodeItem m_CopySilentFromParent;
            /// <summary>
            /// Paste target for the silent paste; CloneServer sets it to the same parent item as
            /// m_CopySilentFromParent, so the clone lands beside its source.
            /// </summary>
            private TreeNodeItem m_CopySilentTo;

            /// <summary>
            /// Completion flag of the silent paste. CloneServer clears it after the paste handler
            /// returns and then waits until it becomes true.
            /// </summary>
            public bool SilentPasteFinished;
            /// <summary>
            /// Set by CloneServer just before it calls the copy handler, together with CloneName.
            /// </summary>
            public bool CallFromCommandLine = false;
            /// <summary>
            /// Set by the constructor when no detail panel is given; the constructor checks it to
            /// skip the steps that draw or take input.
            /// </summary>
            public bool WithoutUI = false;
            /// <summary>
            /// Switches FirstSelectedNode and its setter to the silent path; CreateServer,
            /// CloneServer and DeleteDataItem each set it before selecting items.
            /// </summary>
            public bool CreateItemSilent = false;
            /// <summary>
            /// Name given to the copy that CloneServer makes.
            /// </summary>
            public string CloneName = string.Empty;
            /// <summary>
            /// Name of the item that CreateServer is about to create.
            /// </summary>
            public string CreateItemSilentObjectName = string.Empty;
            /// <summary>
            /// Result of the silent create path, and the value CreateServer returns once no
            /// exception occurred.
            /// </summary>
            public bool CreateItemSilentSuccessfull;
            /// <summary>
            /// Result of the silent delete path, and the value DeleteDataItem returns once no
            /// exception occurred.
            /// </summary>
            public bool DeleteItemSilentSuccessfull;

            /// <summary>
            /// Creates a server item under parentId without dialogs. It selects the parent, checks
            /// serverName against the naming rules, and creates the item from the selected parent.
            /// On an invalid name it returns false and errorDetails holds "Name is not valid...";
            /// on an exception errorDetails holds the last step text followed by the message and
            /// stack trace.
            /// </summary>
            public bool CreateServer(int parentId, string serverName, ref string errorDetails)
            {
                try
                {
                    // Each step overwrites errorDetails, so on failure it names the last step
                    // reached; the catch block appends the message and stack trace.
                    errorDetails = "Start...";
                    ITreeNodeItem parent = DataItemsDb.GetDataItemById(parentId);

                    // The TextForNewItem of the SERVER type is what NewTreeNode receives as its
                    // second argument.
                    string serverImageKey = m_NodeObjectTypes.GetItem(ObjectTypes.SERVER).TextForNewItem;
                    // While CreateItemSilent is set, FirstSelectedNode returns the node of
                    // m_LastSelectedTreeNode instead of the tree's selection.
                    CreateItemSilent = true;
                    CreateItemSilentObjectName = serverName;
                    errorDetails = "Before selected...";
                    // Both the tree selection and the selection handler run for the parent, so
                    // that the later steps find it as the current item.
                    this.SelectTreeNodeItem(parentId);
                    this.TreeViewItemSelected((TreeNodeItem)parent);

                    // A bare item with only the SERVER type set, built just to give the name check
                    // an object type.
                    TreeNodeItem clone = new TreeNodeItem();
                    clone.ObjectType = ObjectTypes.SERVER;
                    errorDetails = "Before CheckItemRules...";
                    // The name check runs with the static TreeNodeHelper flag set.
                    TreeNodeHelper.CreateItemSilent = true;
                    if (this.CheckItemTextRules(clone, serverName, m_LastSelectedTreeNode, false, false, false) != ValidateResults.Valid)
                    {
                        errorDetails = "Name is not valid...";
                        return false;
                    }
                    TreeNodeHelper.CreateItemSilent = false;

                    errorDetails = "Before NewTreeNode...";
                    // Fills in the parent item from the database when the selected item has none
                    // loaded.
                    if (m_LastSelectedTreeNode.ParentTreeNodeItem == null)
                    {
                        m_LastSelectedTreeNode.ParentTreeNodeItem = DataItemsDb.GetDataItemById(m_LastSelectedTreeNode.ParentId);
                    }
                    // NewTreeNode works from the selected parent; its outcome reaches the caller
                    // only through CreateItemSilentSuccessfull.
                    this.NewTreeNode(m_LastSelectedTreeNode, serverImageKey);
                }
                catch (Exception ex)
                {
                    vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.UI, "Error on creating server automatically");
                    errorDetails += "   Error: " + ex.Message + "  -  Stacktrace: " + ex.StackTrace;
                    return false;
                }
                // Returns the flag, not simply true, so success depends on the create path having
                // set it.
                return this.CreateItemSilentSuccessfull;
            }

            /// <summary>
            /// Copies the item sourceId under destinationName beside itself, waits for the paste to
            /// finish, then runs three commands in turn. It returns true only when the copy, the
            /// paste and all three commands pass without exception and each command returns true.
            /// </summary>
            public bool CloneServer(int sourceId, string destinationName, ref string errorDetails)
            {
                try
                {
                    errorDetails = "Start...";
                    ITreeNodeItem source = DataItemsDb.GetDataItemById(sourceId);
                    CreateItemSilent = true;
                    errorDetails = "Before selected...";
                    this.SelectTreeNodeItem(sourceId);
                    this.TreeViewItemSelected((TreeNodeItem)source);
                    // The copy handler reads CallFromCommandLine and CloneName; both are set
                    // before the click handler is called with null sender and arguments.
                    this.CallFromCommandLine = true;
                    this.CloneName = destinationName;
                    errorDetails = "Before CopyTreeNode...";
                    // The copy runs while the source is both the tree selection and the handled
                    // item.
                    this.copyToolStripMenuItem_Click(null, null);

                    errorDetails = "Before Second Item select...";
                    // The clone is pasted under the source's own parent, which serves as both the
                    // copy parent and the paste target.
                    ITreeNodeItem destination = DataItemsDb.GetDataItemById(((TreeNodeItem)source).ParentId);
                    // The parent is selected only after the copy, so the paste handler sees the
                    // parent as the current item.
                    this.SelectTreeNodeItem(((TreeNodeItem)source).ParentId);
                    this.TreeViewItemSelected((TreeNodeItem)destination);

                    errorDetails = "Before PasteTreeNode...";
                    this.m_CopySilentFromParent = (TreeNodeItem)destination;
                    this.m_CopySilentTo = (TreeNodeItem)destination;
                    this.pasteToolStripMenuItem_Click(null, null);
                    this.SilentPasteFinished = false;
                    // Polls every 250 ms and pumps messages so completion events from background
                    // work, which are raised on this thread, can run and set SilentPasteFinished.
                    while (!SilentPasteFinished)
                    {
                        System.Threading.Thread.Sleep(250);
                        System.Windows.Forms.Application.DoEvents();
                    }

                    errorDetails = "Before Activate WDS...";
                    // The commands run in this order; the first one that fails ends the call with
                    // false, and earlier steps are not undone.
                    if (!this.ExecuteCommand (ExecuteCommands.ACTIVATE_WDS))
                    {
                        return false;
                    }

                    errorDetails = "Before StartVM...";
                    if (!this.ExecuteCommand(ExecuteCommands.START_VM))
                    {
                        return false;
                    }

                    errorDetails = "Before ActivatePVS...";
                    if (!this.ExecuteCommand(ExecuteCommands.ACTIVATE_PVS))
                    {
                        return false;
                    }
                }
                catch (Exception ex)
                {
                    vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.UI, "Error on cloning server automatically");
                    errorDetails += "   Error: " + ex.Message + "  -  Stacktrace: " + ex.StackTrace;
                    return false;
                }
                // Reached only after the wait loop ended and all three commands returned true.
                return true;
            }

            /// <summary>
            /// Deletes a single item selected by id; the result is whatever the delete path wrote
            /// to DeleteItemSilentSuccessfull.
            /// </summary>
            public bool DeleteDataItem(int id)
            {
                try
                {
                    // Unlike CreateServer and CloneServer, this makes no SelectTreeNodeItem call;
                    // only the selection handler runs for the item.
                    ITreeNodeItem item = DataItemsDb.GetDataItemById(id);

                    CreateItemSilent = true;

                    this.TreeViewItemSelected((TreeNodeItem)item);

                    List<TreeNodeItem> items = new List<TreeNodeItem>();
                    items.Add((TreeNodeItem)item);
                    // The list holds just this one item; false is passed on unchanged to
                    // DeleteTreeNode.
                    this.DeleteTreeNode(items, false);
                    
                }
                catch (Exception ex)
                {
                    vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.UI, "Error on deleting dataitem automatically");
                    return false;
                }
                return this.DeleteItemSilentSuccessfull;
            }
            #endregion Import/Export Silent Calls

			#region	Properties

//USER_PROPERTIES_BEFORE

			/// <summary>
			/// Gets the current <see cref="ITreeNodeItem"/>.
			/// </summary>
			public ITreeNodeItem CurrentITreeNodeItem
			{
				get
				{
					// Throws when no node is selected or its Tag is not an ITreeNodeItem.
					return (ITreeNodeItem)this.FirstSelectedNode.Tag;
				}
			}

// topic Attribute
			/// <summary>
			/// Gets the TopicType.
			/// </summary>
			public TopicTypes TopicType
			{ 
				get {return this.m_Topic.TopicType; }
			}


			/// <summary>
			/// Sets whether moving nodes is active.
			/// </summary>
            public bool MoveNodesActive
            {
                set { m_MoveNodesActive = value; }
            }

            /// <summary>
            /// Returns the node treated as current, checked in this order: the silent item, then
            /// the multi-select list, then the tree's own selection. Example: with CreateItemSilent
            /// false, multi-select on and SelectedNodes empty, it returns
            /// TreeViewDataItems.Nodes[0].
            /// </summary>
            public TreeNode FirstSelectedNode
            {
                get
                {
                    // In silent mode m_LastSelectedTreeNode must already be set, or this throws.
                    if (CreateItemSilent)
                    {
                        return m_LastSelectedTreeNode.TreeNode;
                    }

                    if (this.m_MultiSelectActive)
                    {
                        // With multi-select and nothing selected the first root node is used; an
                        // empty tree makes this throw.
                        if (this.SelectedNodes.Count == 0)
                        {
                            return this.TreeViewDataItems.Nodes[0];
                        }
                        else
                        {
                            return (TreeNode)this.SelectedNodes[0];
                        }
                    }
                    // Null when the tree has no selection, so callers that read Tag from it throw
                    // in that case.
                    return m_treeViewDataItems.SelectedNode;
                }
                set
                {
                    // The tree's selection is set in both modes, even though the getter ignores it
                    // in silent mode.
                    m_treeViewDataItems.SelectedNode = value;

                    if (CreateItemSilent)
                    {
                        // The silent selection is recorded as well, since in silent mode the
                        // getter does not read the tree's selection.
                        m_SilentSelectedNode = value;
                    }
                }
            }

            /// <summary>
            /// List of the nodes chosen in multi-select; FirstSelectedNode uses its first entry.
            /// </summary>
            public System.Collections.ArrayList SelectedNodes
            {
                get { return m_coll; }
                set 
                {

                    // Highlighting is removed from the old selection before the list is replaced.
                    // Passing the current list itself empties it before it is reassigned.
                    this.removePaintFromNodes();
                    m_coll.Clear();
                    m_coll = value;
                    // Highlights the nodes of the new list, after the old ones were cleared above.
                    this.paintSelectedNodes(); 
                }
            }


            /// <summary>
            /// Gets or sets the ToolbarCaller.
            /// </summary>
            public ToolbarCaller ToolbarCall
            {
                get
                {
                    return m_ToolbarCaller;
                }
                set
                {
                    m_ToolbarCaller = value;
                }
            }

            public System.Drawing.Image SelectedObjectTypeImage
            {
                get
                {
                    // The image index comes from the type of the selected node, so a selection is
                    // needed.
                    return m_NodeObjectTypes.Images.Images[GetSelectedTreeNodeType().ImageIndex];
                }
            }

			/// <summary>
			/// Gets the TreeView.
			/// </summary>
			public System.Windows.Forms.TreeView TreeViewDataItems
			{
				get { return m_treeViewDataItems; }
			}
            /// <summary>
            /// Lets callers switch detail-form loading on or off, as the constructor does around
            /// the state restore.
            /// </summary>
            public bool LoadDetailForm
            {
                get { return m_LoadDetailForm; }
                set {
                        m_LoadDetailForm = value;
                    }
            }

            public NodeObjectTypeCollection NodeObjectTypes
            {
                get { return m_NodeObjectTypes; }
    
            }

			private void m_treeViewDataItems_DoubleClick(object sender, EventArgs e)
			{
				// Throws when nothing is selected, or when the selected node's Tag is not a
				// TreeNodeItem.
				TreeNodeItem treeNodeItemSelected = (TreeNodeItem)this.FirstSelectedNode.Tag;

				#region Check for NodeObjectType
				// The per-type settings of the selected item decide both steps below; each can run
				// on its own.
				NodeObjectType nodeObjectType = m_NodeObjectTypes.GetItem(treeNodeItemSelected.ObjectType);
				
				// Children are loaded before the detail form handles the double click, so the form
				// sees the loaded subtree.
				if (nodeObjectType.LoadChildsOnSelect)
				{
					LoadChildsForItem(treeNodeItemSelected, nodeObjectType);
				}
                // The double click reaches the detail form only when a form template is loaded.
                if (nodeObjectType.LoadOnDoubleClick && m_DetailFormTemplate != null)
                {
                    m_DetailFormTemplate.TreeNodeItemDoubleClick();
                }

				#endregion
			}

			#endregion

//USER_CODE_EVENTS

		#region public Methods
        public void SetExtensionUserControl(System.Windows.Forms.Control extensionControl)
		{
        }

//USER_PUBLIC_MAIN

		#endregion
		

//USER_PUBLIC_APPEND


		#region protected Methods

		#endregion


		#region private Methods

		#endregion

    }
}
