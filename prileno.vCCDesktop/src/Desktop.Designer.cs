namespace prileno.vCCDesktop
{
    partial class Desktop
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private static bool m_NoEnvironmentSwitch;
        private const int WM_DEVICECHANGE = 0x0219;
        private bool m_DesktopInitialized;
        private bool m_DesktopLoaded;
        private string m_StatusLabelDetails = string.Empty;
        private System.Drawing.Image lockImage;
        private System.Drawing.Image unlockImage;
        private bool SaveLayoutData = true;
        private System.IO.StreamWriter m_StartupLogFile;

        /// <summary>
        /// The main window; it is the desktop the modules reach through DesktopAccessor.
        /// </summary>
        public Desktop(System.IO.StreamWriter startupLogFile)
        {
            m_StartupLogFile = startupLogFile;
            InitializeComponent();
            prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface = this;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
            this.components = new System.ComponentModel.Container();
            this.dotNetBarManager1 = new DevComponents.DotNetBar.DotNetBarManager();
            this.barMainMenu = new DevComponents.DotNetBar.Bar();
            this.barToolbar = new DevComponents.DotNetBar.Bar();
            this.barAdminToolbar = new DevComponents.DotNetBar.Bar();
            this.barStatus = new DevComponents.DotNetBar.Bar();
            this.buttonItemObject = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemNew = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemSave = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemDelete = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemRename = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemCut = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemCopy = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemPaste = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemLock = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemImport = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemExport = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemPrint = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemHistory = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemRefresh = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemRefreshView = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemFind = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemProperties = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemExit = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemTopics = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemAdministration = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemEnvironments = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemLogs = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemErrorLog = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemChangeLog = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemSecurityLog = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemSecurityGroups = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemUserAccounts = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemPermissions = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemOverviewLock = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemCustomModules = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemOffline = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemTakeOffline = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemUSB = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemProtectionMode = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemOptionsMenu = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemOptions = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemExpertMode = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemIconSize = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItem16x16 = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItem24x24 = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemLanguage = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemResetSettings = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemHelp = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemHelpHelp = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemContents = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemIndex = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemSearch = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemNewsAndUpdates = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemOrderLicense = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemSupport = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemReleaseNotes = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemInfoAbout = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarNew = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarSave = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarDelete = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarLock = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarFind = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarRefreshView = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarRefreshObject = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarPrint = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarImport = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarExport = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarExpertMode = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarHelp = new DevComponents.DotNetBar.ButtonItem();
            this.toolbarNewsAndUpdates = new DevComponents.DotNetBar.ButtonItem();
            this.labelItemStatusDetails = new DevComponents.DotNetBar.LabelItem();
            this.progressBarItem1 = new DevComponents.DotNetBar.ProgressBarItem();
            this.sandDockManager1 = new TD.SandDock.SandDockManager();
            this.dockContainer1 = new TD.SandDock.DockContainer();
            this.dockableWindowNavigation = new TD.SandDock.DockableWindow();
            this.navigationPane1 = new DevComponents.DotNetBar.NavigationPane();
            this.panelDetails = new System.Windows.Forms.Panel();
            this.backgroundWorkerInitModules = new System.ComponentModel.BackgroundWorker();
            this.dockContainer1.SuspendLayout();
            this.dockableWindowNavigation.SuspendLayout();
            this.SuspendLayout();
            // 
            // dotNetBarManager1
            // 
            this.dotNetBarManager1.Bars.Add(this.barMainMenu);
            this.dotNetBarManager1.Bars.Add(this.barToolbar);
            this.dotNetBarManager1.Bars.Add(this.barAdminToolbar);
            this.dotNetBarManager1.Bars.Add(this.barStatus);
            // 
            // barMainMenu
            // 
            this.barMainMenu.Dock = System.Windows.Forms.DockStyle.Top;
            this.barMainMenu.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemObject,
            this.buttonItemTopics,
            this.buttonItemAdministration,
            this.buttonItemOptionsMenu,
            this.buttonItemHelp});
            this.barMainMenu.Name = "barMainMenu";
            this.barMainMenu.Stretch = true;
            // 
            // barToolbar
            // 
            this.barToolbar.Dock = System.Windows.Forms.DockStyle.Top;
            this.barToolbar.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.toolbarNew,
            this.toolbarSave,
            this.toolbarDelete,
            this.toolbarLock,
            this.toolbarFind,
            this.toolbarRefreshView,
            this.toolbarRefreshObject,
            this.toolbarPrint,
            this.toolbarImport,
            this.toolbarExport,
            this.toolbarExpertMode,
            this.toolbarHelp,
            this.toolbarNewsAndUpdates});
            this.barToolbar.Name = "barToolbar";
            // 
            // barAdminToolbar
            // 
            this.barAdminToolbar.Dock = System.Windows.Forms.DockStyle.Top;
            this.barAdminToolbar.Name = "barAdminToolbar";
            // 
            // barStatus
            // 
            this.barStatus.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.barStatus.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemStatusDetails,
            this.progressBarItem1});
            this.barStatus.Name = "barStatus";
            this.barStatus.Stretch = true;
            // 
            // buttonItemObject
            // 
            this.buttonItemObject.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemNew,
            this.buttonItemSave,
            this.buttonItemDelete,
            this.buttonItemRename,
            this.buttonItemCut,
            this.buttonItemCopy,
            this.buttonItemPaste,
            this.buttonItemLock,
            this.buttonItemImport,
            this.buttonItemExport,
            this.buttonItemPrint,
            this.buttonItemHistory,
            this.buttonItemRefresh,
            this.buttonItemRefreshView,
            this.buttonItemFind,
            this.buttonItemProperties,
            this.buttonItemExit});
            this.buttonItemObject.Name = "buttonItemObject";
            this.buttonItemObject.Text = "Object";
            // 
            // buttonItemNew
            // 
            this.buttonItemNew.Name = "buttonItemNew";
            this.buttonItemNew.Text = "New";
            // 
            // buttonItemSave
            // 
            this.buttonItemSave.Name = "buttonItemSave";
            this.buttonItemSave.Text = "Save";
            this.buttonItemSave.Click += new System.EventHandler(this.buttonItemSave_Click);
            // 
            // buttonItemDelete
            // 
            this.buttonItemDelete.Name = "buttonItemDelete";
            this.buttonItemDelete.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del);
            this.buttonItemDelete.Text = "Delete";
            this.buttonItemDelete.Click += new System.EventHandler(this.buttonItemDelete_Click);
            // 
            // buttonItemRename
            // 
            this.buttonItemRename.Name = "buttonItemRename";
            this.buttonItemRename.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F2);
            this.buttonItemRename.Text = "Rename";
            this.buttonItemRename.Click += new System.EventHandler(this.buttonItemRename_Click);
            // 
            // buttonItemCut
            // 
            this.buttonItemCut.Name = "buttonItemCut";
            this.buttonItemCut.Text = "Cut";
            this.buttonItemCut.Click += new System.EventHandler(this.buttonItemCut_Click);
            // 
            // buttonItemCopy
            // 
            this.buttonItemCopy.Name = "buttonItemCopy";
            this.buttonItemCopy.Text = "Copy";
            this.buttonItemCopy.Click += new System.EventHandler(this.buttonItemCopy_Click);
            // 
            // buttonItemPaste
            // 
            this.buttonItemPaste.Name = "buttonItemPaste";
            this.buttonItemPaste.Text = "Paste";
            this.buttonItemPaste.Click += new System.EventHandler(this.buttonItemPaste_Click);
            // 
            // buttonItemLock
            // 
            this.buttonItemLock.Name = "buttonItemLock";
            this.buttonItemLock.Text = "Lock";
            this.buttonItemLock.Click += new System.EventHandler(this.buttonItemLock_Click);
            // 
            // buttonItemImport
            // 
            this.buttonItemImport.Name = "buttonItemImport";
            this.buttonItemImport.Text = "Import";
            this.buttonItemImport.Click += new System.EventHandler(this.buttonItemImport_Click);
            // 
            // buttonItemExport
            // 
            this.buttonItemExport.Name = "buttonItemExport";
            this.buttonItemExport.Text = "Export";
            this.buttonItemExport.Click += new System.EventHandler(this.buttonItemExport_Click);
            // 
            // buttonItemPrint
            // 
            this.buttonItemPrint.Name = "buttonItemPrint";
            this.buttonItemPrint.Text = "Print";
            this.buttonItemPrint.Click += new System.EventHandler(this.buttonItemPrint_Click);
            // 
            // buttonItemHistory
            // 
            this.buttonItemHistory.Name = "buttonItemHistory";
            this.buttonItemHistory.Text = "History";
            this.buttonItemHistory.Click += new System.EventHandler(this.buttonItemHistory_Click);
            // 
            // buttonItemRefresh
            // 
            this.buttonItemRefresh.Name = "buttonItemRefresh";
            this.buttonItemRefresh.Text = "Refresh";
            this.buttonItemRefresh.Click += new System.EventHandler(this.buttonItemRefresh_Click);
            // 
            // buttonItemRefreshView
            // 
            this.buttonItemRefreshView.Name = "buttonItemRefreshView";
            this.buttonItemRefreshView.Text = "Refresh View";
            this.buttonItemRefreshView.Click += new System.EventHandler(this.buttonItemRefreshView_Click);
            // 
            // buttonItemFind
            // 
            this.buttonItemFind.Name = "buttonItemFind";
            this.buttonItemFind.Text = "Find";
            this.buttonItemFind.Click += new System.EventHandler(this.buttonItemFind_Click);
            // 
            // buttonItemProperties
            // 
            this.buttonItemProperties.Name = "buttonItemProperties";
            this.buttonItemProperties.Text = "Properties";
            this.buttonItemProperties.Click += new System.EventHandler(this.buttonItemProperties_Click);
            // 
            // buttonItemExit
            // 
            this.buttonItemExit.Name = "buttonItemExit";
            this.buttonItemExit.Text = "Exit";
            this.buttonItemExit.Click += new System.EventHandler(this.buttonItemExit_Click);
            // 
            // buttonItemTopics
            // 
            this.buttonItemTopics.Name = "buttonItemTopics";
            this.buttonItemTopics.Text = "Topics";
            // 
            // buttonItemAdministration
            // 
            this.buttonItemAdministration.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemEnvironments,
            this.buttonItemLogs,
            this.buttonItemSecurityGroups,
            this.buttonItemUserAccounts,
            this.buttonItemPermissions,
            this.buttonItemOverviewLock,
            this.buttonItemCustomModules,
            this.buttonItemOffline,
            this.buttonItemTakeOffline,
            this.buttonItemUSB,
            this.buttonItemProtectionMode});
            this.buttonItemAdministration.Name = "buttonItemAdministration";
            this.buttonItemAdministration.Text = "Administration";
            // 
            // buttonItemEnvironments
            // 
            this.buttonItemEnvironments.Name = "buttonItemEnvironments";
            this.buttonItemEnvironments.Text = "Environments";
            this.buttonItemEnvironments.Click += new System.EventHandler(this.buttonItemEnvironments_Click);
            // 
            // buttonItemLogs
            // 
            this.buttonItemLogs.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemErrorLog,
            this.buttonItemChangeLog,
            this.buttonItemSecurityLog});
            this.buttonItemLogs.Name = "buttonItemLogs";
            this.buttonItemLogs.Text = "Logs";
            // 
            // buttonItemErrorLog
            // 
            this.buttonItemErrorLog.Name = "buttonItemErrorLog";
            this.buttonItemErrorLog.Text = "Error Log";
            this.buttonItemErrorLog.Click += new System.EventHandler(this.buttonItemErrorLog_Click);
            // 
            // buttonItemChangeLog
            // 
            this.buttonItemChangeLog.Name = "buttonItemChangeLog";
            this.buttonItemChangeLog.Text = "Change Log";
            this.buttonItemChangeLog.Click += new System.EventHandler(this.buttonItemChangeLog_Click);
            // 
            // buttonItemSecurityLog
            // 
            this.buttonItemSecurityLog.Name = "buttonItemSecurityLog";
            this.buttonItemSecurityLog.Text = "Security Log";
            this.buttonItemSecurityLog.Click += new System.EventHandler(this.buttonItemSecurityLog_Click);
            // 
            // buttonItemSecurityGroups
            // 
            this.buttonItemSecurityGroups.Name = "buttonItemSecurityGroups";
            this.buttonItemSecurityGroups.Text = "Security Groups";
            this.buttonItemSecurityGroups.Click += new System.EventHandler(this.buttonItemPermissions_Click);
            // 
            // buttonItemUserAccounts
            // 
            this.buttonItemUserAccounts.Name = "buttonItemUserAccounts";
            this.buttonItemUserAccounts.Text = "User Accounts";
            // 
            // buttonItemPermissions
            // 
            this.buttonItemPermissions.Name = "buttonItemPermissions";
            this.buttonItemPermissions.Text = "Permissions";
            this.buttonItemPermissions.Click += new System.EventHandler(this.buttonItemPermissions_Click);
            // 
            // buttonItemOverviewLock
            // 
            this.buttonItemOverviewLock.Name = "buttonItemOverviewLock";
            this.buttonItemOverviewLock.Text = "Overview Lock";
            this.buttonItemOverviewLock.Click += new System.EventHandler(this.buttonItemOverviewLock_Click);
            // 
            // buttonItemCustomModules
            // 
            this.buttonItemCustomModules.Name = "buttonItemCustomModules";
            this.buttonItemCustomModules.Text = "Custom Modules";
            this.buttonItemCustomModules.Click += new System.EventHandler(this.buttonItemCustomModules_Click);
            // 
            // buttonItemOffline
            // 
            this.buttonItemOffline.Name = "buttonItemOffline";
            this.buttonItemOffline.Text = "Offline";
            this.buttonItemOffline.Click += new System.EventHandler(this.buttonItemOffline_Click);
            // 
            // buttonItemTakeOffline
            // 
            this.buttonItemTakeOffline.Name = "buttonItemTakeOffline";
            this.buttonItemTakeOffline.Text = "Take Offline";
            this.buttonItemTakeOffline.Click += new System.EventHandler(this.buttonItemOffline_Click);
            // 
            // buttonItemUSB
            // 
            this.buttonItemUSB.Name = "buttonItemUSB";
            this.buttonItemUSB.Text = "U S B";
            // 
            // buttonItemProtectionMode
            // 
            this.buttonItemProtectionMode.Name = "buttonItemProtectionMode";
            this.buttonItemProtectionMode.Text = "Protection Mode";
            this.buttonItemProtectionMode.Click += new System.EventHandler(this.buttonItemProtectionMode_Click);
            // 
            // buttonItemOptionsMenu
            // 
            this.buttonItemOptionsMenu.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemOptions,
            this.buttonItemExpertMode,
            this.buttonItemIconSize,
            this.buttonItemLanguage,
            this.buttonItemResetSettings});
            this.buttonItemOptionsMenu.Name = "buttonItemOptionsMenu";
            this.buttonItemOptionsMenu.Text = "Options Menu";
            // 
            // buttonItemOptions
            // 
            this.buttonItemOptions.Name = "buttonItemOptions";
            this.buttonItemOptions.Text = "Options";
            this.buttonItemOptions.Click += new System.EventHandler(this.buttonItemOptions_Click);
            // 
            // buttonItemExpertMode
            // 
            this.buttonItemExpertMode.AutoCheckOnClick = true;
            this.buttonItemExpertMode.Name = "buttonItemExpertMode";
            this.buttonItemExpertMode.Text = "Expert Mode";
            this.buttonItemExpertMode.Click += new System.EventHandler(this.buttonItemExpertMode_Click);
            // 
            // buttonItemIconSize
            // 
            this.buttonItemIconSize.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItem16x16,
            this.buttonItem24x24});
            this.buttonItemIconSize.Name = "buttonItemIconSize";
            this.buttonItemIconSize.Text = "Icon Size";
            // 
            // buttonItem16x16
            // 
            this.buttonItem16x16.Name = "buttonItem16x16";
            this.buttonItem16x16.Text = "16x16";
            this.buttonItem16x16.Click += new System.EventHandler(this.buttonItem16x16_Click);
            // 
            // buttonItem24x24
            // 
            this.buttonItem24x24.Name = "buttonItem24x24";
            this.buttonItem24x24.Text = "24x24";
            this.buttonItem24x24.Click += new System.EventHandler(this.buttonItem24x24_Click);
            // 
            // buttonItemLanguage
            // 
            this.buttonItemLanguage.Name = "buttonItemLanguage";
            this.buttonItemLanguage.Text = "Language";
            // 
            // buttonItemResetSettings
            // 
            this.buttonItemResetSettings.Name = "buttonItemResetSettings";
            this.buttonItemResetSettings.Text = "Reset Settings";
            this.buttonItemResetSettings.Click += new System.EventHandler(this.buttonItemResetSettings_Click);
            // 
            // buttonItemHelp
            // 
            this.buttonItemHelp.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemHelpHelp,
            this.buttonItemContents,
            this.buttonItemIndex,
            this.buttonItemSearch,
            this.buttonItemNewsAndUpdates,
            this.buttonItemOrderLicense,
            this.buttonItemSupport,
            this.buttonItemReleaseNotes,
            this.buttonItemInfoAbout});
            this.buttonItemHelp.Name = "buttonItemHelp";
            this.buttonItemHelp.Text = "Help";
            // 
            // buttonItemHelpHelp
            // 
            this.buttonItemHelpHelp.Name = "buttonItemHelpHelp";
            this.buttonItemHelpHelp.Text = "Help Help";
            this.buttonItemHelpHelp.Click += new System.EventHandler(this.buttonItemHelpHelp_Click);
            // 
            // buttonItemContents
            // 
            this.buttonItemContents.Name = "buttonItemContents";
            this.buttonItemContents.Text = "Contents";
            this.buttonItemContents.Click += new System.EventHandler(this.buttonItemContents_Click);
            // 
            // buttonItemIndex
            // 
            this.buttonItemIndex.Name = "buttonItemIndex";
            this.buttonItemIndex.Text = "Index";
            this.buttonItemIndex.Click += new System.EventHandler(this.buttonItemIndex_Click);
            // 
            // buttonItemSearch
            // 
            this.buttonItemSearch.Name = "buttonItemSearch";
            this.buttonItemSearch.Text = "Search";
            this.buttonItemSearch.Click += new System.EventHandler(this.buttonItemSearch_Click);
            // 
            // buttonItemNewsAndUpdates
            // 
            this.buttonItemNewsAndUpdates.Name = "buttonItemNewsAndUpdates";
            this.buttonItemNewsAndUpdates.Text = "News And Updates";
            this.buttonItemNewsAndUpdates.Click += new System.EventHandler(this.buttonItemNewsAndUpdates_Click);
            // 
            // buttonItemOrderLicense
            // 
            this.buttonItemOrderLicense.Name = "buttonItemOrderLicense";
            this.buttonItemOrderLicense.Text = "Order License";
            this.buttonItemOrderLicense.Click += new System.EventHandler(this.buttonItemOrderLicense_Click);
            // 
            // buttonItemSupport
            // 
            this.buttonItemSupport.Name = "buttonItemSupport";
            this.buttonItemSupport.Text = "Support";
            this.buttonItemSupport.Click += new System.EventHandler(this.buttonItemSupport_Click);
            // 
            // buttonItemReleaseNotes
            // 
            this.buttonItemReleaseNotes.Name = "buttonItemReleaseNotes";
            this.buttonItemReleaseNotes.Text = "Release Notes";
            this.buttonItemReleaseNotes.Click += new System.EventHandler(this.buttonItemReleaseNotes_Click);
            // 
            // buttonItemInfoAbout
            // 
            this.buttonItemInfoAbout.Name = "buttonItemInfoAbout";
            this.buttonItemInfoAbout.Text = "Info About";
            this.buttonItemInfoAbout.Click += new System.EventHandler(this.buttonItemInfoAbout_Click);
            // 
            // toolbarNew
            // 
            this.toolbarNew.Name = "toolbarNew";
            this.toolbarNew.Tooltip = "New";
            this.toolbarNew.Click += new System.EventHandler(this.toolbarNew_Click);
            // 
            // toolbarSave
            // 
            this.toolbarSave.Name = "toolbarSave";
            this.toolbarSave.Tooltip = "Save";
            this.toolbarSave.Click += new System.EventHandler(this.toolbarSave_Click);
            // 
            // toolbarDelete
            // 
            this.toolbarDelete.Name = "toolbarDelete";
            this.toolbarDelete.Tooltip = "Delete";
            this.toolbarDelete.Click += new System.EventHandler(this.toolbarDelete_Click);
            // 
            // toolbarLock
            // 
            this.toolbarLock.Name = "toolbarLock";
            this.toolbarLock.Tooltip = "Lock";
            this.toolbarLock.Click += new System.EventHandler(this.toolbarLock_Click);
            // 
            // toolbarFind
            // 
            this.toolbarFind.Name = "toolbarFind";
            this.toolbarFind.Tooltip = "Find";
            this.toolbarFind.Click += new System.EventHandler(this.toolbarFind_Click);
            // 
            // toolbarRefreshView
            // 
            this.toolbarRefreshView.Name = "toolbarRefreshView";
            this.toolbarRefreshView.Tooltip = "Refresh View";
            this.toolbarRefreshView.Click += new System.EventHandler(this.toolbarRefreshView_Click);
            // 
            // toolbarRefreshObject
            // 
            this.toolbarRefreshObject.Name = "toolbarRefreshObject";
            this.toolbarRefreshObject.Tooltip = "Refresh Object";
            this.toolbarRefreshObject.Click += new System.EventHandler(this.toolbarRefreshObject_Click);
            // 
            // toolbarPrint
            // 
            this.toolbarPrint.Name = "toolbarPrint";
            this.toolbarPrint.Tooltip = "Print";
            this.toolbarPrint.Click += new System.EventHandler(this.toolbarPrint_Click);
            // 
            // toolbarImport
            // 
            this.toolbarImport.Name = "toolbarImport";
            this.toolbarImport.Tooltip = "Import";
            this.toolbarImport.Click += new System.EventHandler(this.toolbarImport_Click);
            // 
            // toolbarExport
            // 
            this.toolbarExport.Name = "toolbarExport";
            this.toolbarExport.Tooltip = "Export";
            this.toolbarExport.Click += new System.EventHandler(this.toolbarExport_Click);
            // 
            // toolbarExpertMode
            // 
            this.toolbarExpertMode.Name = "toolbarExpertMode";
            this.toolbarExpertMode.Tooltip = "Expert Mode";
            this.toolbarExpertMode.Click += new System.EventHandler(this.toolbarExpertMode_Click);
            // 
            // toolbarHelp
            // 
            this.toolbarHelp.Name = "toolbarHelp";
            this.toolbarHelp.Tooltip = "Help";
            this.toolbarHelp.Click += new System.EventHandler(this.toolbarHelp_Click);
            // 
            // toolbarNewsAndUpdates
            // 
            this.toolbarNewsAndUpdates.Name = "toolbarNewsAndUpdates";
            this.toolbarNewsAndUpdates.Tooltip = "News And Updates";
            this.toolbarNewsAndUpdates.Click += new System.EventHandler(this.toolbarNewsAndUpdates_Click);
            // 
            // labelItemStatusDetails
            // 
            this.labelItemStatusDetails.Name = "labelItemStatusDetails";
            // 
            // progressBarItem1
            // 
            this.progressBarItem1.Name = "progressBarItem1";
            this.progressBarItem1.Visible = false;
            // 
            // sandDockManager1
            // 
            this.sandDockManager1.DockSystemContainer = this;
            this.sandDockManager1.OwnerForm = this;
            // 
            // dockContainer1
            // 
            this.dockContainer1.Controls.Add(this.dockableWindowNavigation);
            this.dockContainer1.Dock = System.Windows.Forms.DockStyle.Left;
            this.dockContainer1.LayoutSystem = new TD.SandDock.SplitLayoutSystem(new System.Drawing.SizeF(250F, 400F), System.Windows.Forms.Orientation.Horizontal, new TD.SandDock.LayoutSystemBase[] {
            new TD.SandDock.ControlLayoutSystem(new System.Drawing.SizeF(250F, 400F), new TD.SandDock.DockControl[] {
                        this.dockableWindowNavigation}, this.dockableWindowNavigation)});
            this.dockContainer1.Manager = this.sandDockManager1;
            this.dockContainer1.Name = "dockContainer1";
            this.dockContainer1.Size = new System.Drawing.Size(254, 500);
            // 
            // dockableWindowNavigation
            // 
            this.dockableWindowNavigation.Controls.Add(this.navigationPane1);
            this.dockableWindowNavigation.Guid = new System.Guid("ceea246d-6c7f-4a12-ae3e-f44e3467bedf");
            this.dockableWindowNavigation.Name = "dockableWindowNavigation";
            this.dockableWindowNavigation.Text = "Navigation";
            // 
            // navigationPane1
            // 
            this.navigationPane1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.navigationPane1.Name = "navigationPane1";
            // 
            // panelDetails
            // 
            this.panelDetails.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelDetails.Name = "panelDetails";
            // 
            // backgroundWorkerInitModules
            // 
            this.backgroundWorkerInitModules.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorkerInitModules_DoWork);
            this.backgroundWorkerInitModules.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorkerInitModules_RunWorkerCompleted);
            // 
            // Desktop
            // 
            this.ClientSize = new System.Drawing.Size(1000, 700);
            this.Controls.Add(this.panelDetails);
            this.Controls.Add(this.dockContainer1);
            this.Controls.Add(this.barAdminToolbar);
            this.Controls.Add(this.barToolbar);
            this.Controls.Add(this.barMainMenu);
            this.Controls.Add(this.barStatus);
            this.KeyPreview = true;
            this.Name = "Desktop";
            this.Text = "vCC";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.Desktop_Load);
            this.dockableWindowNavigation.ResumeLayout(false);
            this.dockContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private DevComponents.DotNetBar.DotNetBarManager dotNetBarManager1;
        private DevComponents.DotNetBar.Bar barMainMenu;
        private DevComponents.DotNetBar.Bar barToolbar;
        private DevComponents.DotNetBar.Bar barAdminToolbar;
        private DevComponents.DotNetBar.Bar barStatus;
        private DevComponents.DotNetBar.ButtonItem buttonItemObject;
        private DevComponents.DotNetBar.ButtonItem buttonItemNew;
        private DevComponents.DotNetBar.ButtonItem buttonItemSave;
        private DevComponents.DotNetBar.ButtonItem buttonItemDelete;
        private DevComponents.DotNetBar.ButtonItem buttonItemRename;
        private DevComponents.DotNetBar.ButtonItem buttonItemCut;
        private DevComponents.DotNetBar.ButtonItem buttonItemCopy;
        private DevComponents.DotNetBar.ButtonItem buttonItemPaste;
        private DevComponents.DotNetBar.ButtonItem buttonItemLock;
        private DevComponents.DotNetBar.ButtonItem buttonItemImport;
        private DevComponents.DotNetBar.ButtonItem buttonItemExport;
        private DevComponents.DotNetBar.ButtonItem buttonItemPrint;
        private DevComponents.DotNetBar.ButtonItem buttonItemHistory;
        private DevComponents.DotNetBar.ButtonItem buttonItemRefresh;
        private DevComponents.DotNetBar.ButtonItem buttonItemRefreshView;
        private DevComponents.DotNetBar.ButtonItem buttonItemFind;
        private DevComponents.DotNetBar.ButtonItem buttonItemProperties;
        private DevComponents.DotNetBar.ButtonItem buttonItemExit;
        private DevComponents.DotNetBar.ButtonItem buttonItemTopics;
        private DevComponents.DotNetBar.ButtonItem buttonItemAdministration;
        private DevComponents.DotNetBar.ButtonItem buttonItemEnvironments;
        private DevComponents.DotNetBar.ButtonItem buttonItemLogs;
        private DevComponents.DotNetBar.ButtonItem buttonItemErrorLog;
        private DevComponents.DotNetBar.ButtonItem buttonItemChangeLog;
        private DevComponents.DotNetBar.ButtonItem buttonItemSecurityLog;
        private DevComponents.DotNetBar.ButtonItem buttonItemSecurityGroups;
        private DevComponents.DotNetBar.ButtonItem buttonItemUserAccounts;
        private DevComponents.DotNetBar.ButtonItem buttonItemPermissions;
        private DevComponents.DotNetBar.ButtonItem buttonItemOverviewLock;
        private DevComponents.DotNetBar.ButtonItem buttonItemCustomModules;
        private DevComponents.DotNetBar.ButtonItem buttonItemOffline;
        private DevComponents.DotNetBar.ButtonItem buttonItemTakeOffline;
        private DevComponents.DotNetBar.ButtonItem buttonItemUSB;
        private DevComponents.DotNetBar.ButtonItem buttonItemProtectionMode;
        private DevComponents.DotNetBar.ButtonItem buttonItemOptionsMenu;
        private DevComponents.DotNetBar.ButtonItem buttonItemOptions;
        private DevComponents.DotNetBar.ButtonItem buttonItemExpertMode;
        private DevComponents.DotNetBar.ButtonItem buttonItemIconSize;
        private DevComponents.DotNetBar.ButtonItem buttonItem16x16;
        private DevComponents.DotNetBar.ButtonItem buttonItem24x24;
        private DevComponents.DotNetBar.ButtonItem buttonItemLanguage;
        private DevComponents.DotNetBar.ButtonItem buttonItemResetSettings;
        private DevComponents.DotNetBar.ButtonItem buttonItemHelp;
        private DevComponents.DotNetBar.ButtonItem buttonItemHelpHelp;
        private DevComponents.DotNetBar.ButtonItem buttonItemContents;
        private DevComponents.DotNetBar.ButtonItem buttonItemIndex;
        private DevComponents.DotNetBar.ButtonItem buttonItemSearch;
        private DevComponents.DotNetBar.ButtonItem buttonItemNewsAndUpdates;
        private DevComponents.DotNetBar.ButtonItem buttonItemOrderLicense;
        private DevComponents.DotNetBar.ButtonItem buttonItemSupport;
        private DevComponents.DotNetBar.ButtonItem buttonItemReleaseNotes;
        private DevComponents.DotNetBar.ButtonItem buttonItemInfoAbout;
        private DevComponents.DotNetBar.ButtonItem toolbarNew;
        private DevComponents.DotNetBar.ButtonItem toolbarSave;
        private DevComponents.DotNetBar.ButtonItem toolbarDelete;
        private DevComponents.DotNetBar.ButtonItem toolbarLock;
        private DevComponents.DotNetBar.ButtonItem toolbarFind;
        private DevComponents.DotNetBar.ButtonItem toolbarRefreshView;
        private DevComponents.DotNetBar.ButtonItem toolbarRefreshObject;
        private DevComponents.DotNetBar.ButtonItem toolbarPrint;
        private DevComponents.DotNetBar.ButtonItem toolbarImport;
        private DevComponents.DotNetBar.ButtonItem toolbarExport;
        private DevComponents.DotNetBar.ButtonItem toolbarExpertMode;
        private DevComponents.DotNetBar.ButtonItem toolbarHelp;
        private DevComponents.DotNetBar.ButtonItem toolbarNewsAndUpdates;
        private DevComponents.DotNetBar.LabelItem labelItemStatusDetails;
        private DevComponents.DotNetBar.ProgressBarItem progressBarItem1;
        private TD.SandDock.SandDockManager sandDockManager1;
        private TD.SandDock.DockContainer dockContainer1;
        private TD.SandDock.DockableWindow dockableWindowNavigation;
        private DevComponents.DotNetBar.NavigationPane navigationPane1;
        private System.Windows.Forms.Panel panelDetails;
        private System.ComponentModel.BackgroundWorker backgroundWorkerInitModules;
    }
}
