/*
 * Shows one virtual machine's console inside a dock panel and lets the user power it on, off or
 * suspend it, reset it, shut down or reboot its guest, and send Ctrl-Alt-Del. Setup happens in two
 * stages. The constructor reads the credential set named by the sync parameters and turns it into
 * a server address, user name and clear-text password in m_Env. The dock's Load event then
 * connects m_Environment with that login and asks for the console, which is placed in
 * panelActiveX. The power actions call m_Environment with the virtual machine object returned
 * alongside the console, while Close and Ctrl-Alt-Del use the console control taken from the
 * panel, so all of them depend on the Load handler having run.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using prileno.vRDCommonLib.Params;
using TD.SandDock;
using System.Drawing;
using prileno.vRDCommonLib;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCAPI.Modules;
using prileno.vVE;
using prileno.vVE.vVM.Frontend;
using prileno.vVE.vVM;
using prileno.vSIT2;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// Docked panel that hosts the console of one virtual machine. The toolbar and the context menu
    /// offer the same actions through parallel item sets.
    /// </summary>
    public class EsxConsoleControl : System.Windows.Forms.UserControl, IFloatExtension, IDockContextMenu
    {
        #region members

        /// <summary>
        /// Loaded once in the constructor and only handed out through FloatWindowIcon.
        /// </summary>
        private Icon m_Icon;
        /// <summary>
        /// The dock panel that hosts this control. The constructor adds the control to it, and both
        /// the close action and the missing-credentials path close it.
        /// </summary>
        private DockControl m_DockControl;
        /// <summary>
        /// SyncParams supply the credential id and the server address.
        /// ConnectionParams.GeneralParams supply the machine's external identifier and connection
        /// name.
        /// </summary>
        private ESXConsoleParam m_Params;
        /// <summary>
        /// The connection object. It is connected in the Load handler, and every power action is
        /// routed through it.
        /// </summary>
        private ESXEnvironment m_Environment = new ESXEnvironment();
        /// <summary>
        /// Login data (address, user name, clear-text password) filled in the constructor. It is
        /// passed to ConnectEnvironment and attached to the machine object in the Load handler.
        /// </summary>
        private VirtualEnvironment m_Env = new VirtualEnvironment();
        /// <summary>
        /// Until Load runs, this is the empty instance from the initializer. After a successful
        /// GetConsole it is replaced by the object that call returns.
        /// </summary>
        private VirtualMachine m_VirtualMachine = new VirtualMachine();

        /// <summary>
        /// Set only in the Load handler, and only when the panel's first child has this type.
        /// </summary>
        private ESXConsoleControlBase m_EsxConsole;
        private System.Windows.Forms.ToolStrip toolStripEsx;
        private System.Windows.Forms.ToolStripButton toolStripButtonClose;
        private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButtonAdministration;
        private System.Windows.Forms.ToolStripMenuItem powerOnToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem powerOffToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem suspendToolStripMenuItem;
        /// <summary>
        /// Receives the console control from GetConsole. It is docked Fill and added to Controls
        /// before toolStripEsx, so the toolbar takes the top edge and the panel takes the rest.
        /// </summary>
        private System.Windows.Forms.Panel panelActiveX;
        /// <summary>
        /// Holds the context-menu twins of the toolbar items. The dock reaches it through
        /// IDockContextMenu.ContextMenuStrip.
        /// </summary>
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem closeToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem administrationToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem powerOnToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem powerOffToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem suspendToolStripMenuItem1;
        private System.Windows.Forms.ToolStripButton toolStripButtonSendCtrlAltDel;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem sendCtrlAltDelToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem shutDownGuestToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem restartGuestToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripMenuItem resetToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem shutDownGuestToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem restartGuestToolStripMenuItem1;
        /// <summary>
        /// Owns contextMenuStrip1, which is the only item created with this container, and is
        /// disposed in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;

        #endregion

        #region constructor/destructor

        /// <summary>
        /// Credentials are resolved here, but the environment connection and the console are
        /// created only when the dock control loads.
        /// </summary>
        public EsxConsoleControl(ESXConsoleParam param, DockControl dockControl)
        {
            // This must come first, because LoadResources and the lines after it write to the
            // items it creates.
            InitializeComponent();

            this.m_Params = param;
            this.m_DockControl = dockControl;

            // The same icon resource is read twice: once as a 16-pixel image for the tab and once
            // as an Icon for the float window.
            this.m_DockControl.TabImage = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, @"prileno.vRDResources.Icons.window_black.ico");

            this.m_Icon = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, @"prileno.vRDResources.Icons.window_black.ico");

            //environment
            StoreManager.StoreProvider.OpenConnection();
            // The store connection is open only for this single lookup. CredId selects the
            // credential set, and null comes back as the "not found" case handled below.
            CredentialsParams credParams = StoreManager.StoreProvider.GetCredentials(m_Params.SyncParams.CredId);

            StoreManager.StoreProvider.CloseConnection();

            // A missing credential set, or one that requires a prompt, closes the panel before the
            // Load handler is attached. No connection is attempted and the control is never added
            // to the dock.
            if (credParams == null || credParams.PasswordPrompt)
            {

                MessageHandler.ShowMessage(Properties.Resources.EsxConsoleControl_Message_NoValidCreds, MessageTypes.Error);
                this.m_DockControl.Close();
                return;
            }

            //get credentials
            this.m_Env.ServerAddress = this.m_Params.SyncParams.Source;

            // An empty or null domain leaves the bare user name. Otherwise domain "DOM" and user
            // "adm" become "DOM\adm".
            if (string.IsNullOrEmpty(credParams.Domain))
                this.m_Env.Username = credParams.UserName;
            else
                this.m_Env.Username = credParams.Domain + "\\" + credParams.UserName;

            // From here m_Env holds the clear-text password that ConnectEnvironment uses in the
            // Load handler.
            this.m_Env.Password = vSecureIT2.GetClearTextPassword(credParams.Password);

            // This replaces the designer's fixed texts and images with the module's resources. It
            // runs only on the path where credentials were found.
            LoadResources();

            // Connecting is deferred to Load, so the constructor returns before any server round
            // trip.
            m_DockControl.Load += new EventHandler(m_DockControl_Load);
            this.Dock = DockStyle.Fill;
            // The control hosts itself in the dock and fills it.
            this.m_DockControl.Controls.Add(this);
        }

        /// <summary>
        /// This must run after the constructor has filled m_Env, because ConnectEnvironment uses
        /// its address and login.
        /// </summary>
        void m_DockControl_Load(object sender, EventArgs e)
        {
            // The identifier and name set next come from ConnectionParams, not from the credential
            // data used here.
            this.m_Environment.ConnectEnvironment(this.m_Env);

            // These values describe the machine only until GetConsole returns, because the object
            // is then replaced. GetConsole itself reads the identifier again from the parameters,
            // not from this object.
            m_VirtualMachine.Identifier = this.m_Params.ConnectionParams.GeneralParams.ExternalIdent;
            m_VirtualMachine.Name = this.m_Params.ConnectionParams.GeneralParams.ConnectionName;
            m_VirtualMachine.VMVirtualEnvironment = this.m_Env;

            // GetConsole receives the panel as the host for the console control. Afterwards the
            // console is read back from panelActiveX, not from ctrl.
            Control ctrl = this.panelActiveX;

            // ExternalIdent picks the machine whose console is requested, on the environment that
            // was just connected.
            GetConsoleResult gcr = VMwareLogicHelperClass.GetConsole(this.m_Environment, this.m_Params.ConnectionParams.GeneralParams.ExternalIdent, ref ctrl);

            // Any result other than Success throws out of the Load handler, and m_EsxConsole stays
            // null.
            if (gcr.Result != FunctionResults.Success)
                throw new Exception("Error loading ESX-Console control" + "\r\n" + "\r\n" +
                "Result: " + gcr.Result.ToString() + "\r\n" + "\r\n" + gcr.ErrorDescription);

            //set the vm, result contains the actualized vm with secret from
            this.m_VirtualMachine = gcr.VMObject;

            // Only a first child of type ESXConsoleControlBase is kept. Otherwise m_EsxConsole
            // stays null, and Close skips Disconnect.
            if (this.panelActiveX.Controls[0] is ESXConsoleControlBase)
                this.m_EsxConsole = (ESXConsoleControlBase)this.panelActiveX.Controls[0];
        }

        private void m_EsxActiveX_GrabStateChanged(object sender, GrabStateChangedEventArgs e)
        {
        }

        private void m_EsxActiveX_OnMessage(object sender, OnMessageEventArgs e)
        {
        }

        /// <summary>
        /// Each label and image is applied to both the toolbar item and its context menu twin, so
        /// the two menus show the same thing.
        /// </summary>
        private void LoadResources()
        {

            //load resources from module

            this.toolStripButtonClose.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_Close;
            // Close, Administration, Power Off, Power On and Suspend take their texts from the
            // EsxConsoleControl_ToolStripItem_ resource entries.
            this.closeToolStripMenuItem.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_Close;


            this.toolStripDropDownButtonAdministration.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_Administration;
            this.administrationToolStripMenuItem.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_Administration;

            this.powerOffToolStripMenuItem.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_PowerOff;
            this.powerOffToolStripMenuItem1.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_PowerOff;

            this.powerOnToolStripMenuItem.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_PowerOn;
            this.powerOnToolStripMenuItem1.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_PowerOn;

            this.suspendToolStripMenuItem.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_Suspend;
            this.suspendToolStripMenuItem1.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_Suspend;

            // Here the context item is set before the toolbar button, the reverse of the pairs
            // above, but both still get the same text.
            this.sendCtrlAltDelToolStripMenuItem.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_SendCtrlAltDel;
            this.toolStripButtonSendCtrlAltDel.Text = Properties.Resources.EsxConsoleControl_ToolStripItem_SendCtrlAltDel;

            // Restart, shut down and reset take their texts from the Connection_MenuExtension_ESX
            // entries instead of the ToolStripItem entries.
            this.restartGuestToolStripMenuItem.Text = Properties.Resources.Connection_MenuExtension_ESXReboot;
            this.restartGuestToolStripMenuItem1.Text = Properties.Resources.Connection_MenuExtension_ESXReboot;


            shutDownGuestToolStripMenuItem.Text = Properties.Resources.Connection_MenuExtension_ESXShutdown;
            shutDownGuestToolStripMenuItem1.Text = Properties.Resources.Connection_MenuExtension_ESXShutdown;


            resetToolStripMenuItem.Text = Properties.Resources.Connection_MenuExtension_ESXReset;
            resetToolStripMenuItem1.Text = Properties.Resources.Connection_MenuExtension_ESXReset;


            // The close image is an Icon converted with ToBitmap. The other two images come from
            // GetImage16FromModule. All three replace the images InitializeComponent loaded from
            // the form's resources.
            this.toolStripButtonClose.Image = ModuleAccessor.GetIconFromModule(ModuleTypes.vRD, @"prileno.vRDResources.Icons.navigate_cross.ico").ToBitmap();
            // Both items share one Image instance rather than loading the icon twice.
            this.closeToolStripMenuItem.Image = this.toolStripButtonClose.Image;

            this.toolStripDropDownButtonAdministration.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, @"prileno.vRDResources.Icons.user_monitor.ico");
            this.administrationToolStripMenuItem.Image = this.toolStripDropDownButtonAdministration.Image;

            // This image is loaded into the context item first and then shared with the toolbar
            // button, the reverse of the two pairs above.
            this.sendCtrlAltDelToolStripMenuItem.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.vRD, @"prileno.vRDResources.Icons.keyboard_key.ico");
            this.toolStripButtonSendCtrlAltDel.Image = this.sendCtrlAltDelToolStripMenuItem.Image;
        }

        /// <summary>
        /// The context menu handlers forward to the toolbar handlers with null arguments. The
        /// targets ignore sender and e, so both menus run the same code.
        /// </summary>
        private void closeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            toolStripButtonClose_Click(null, null);
        }

        private void powerOnToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            powerOnToolStripMenuItem_Click(null, null);
        }

        private void powerOffToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            powerOffToolStripMenuItem_Click(null, null);
        }

        private void suspendToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            suspendToolStripMenuItem_Click(null, null);
        }

        private void sendCtrlAltDelToolStripMenuItem_Click_1(object sender, EventArgs e)
        {
            toolStripButtonSendCtrlAltDel_Click(null, null);
        }

        private void resetToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            resetToolStripMenuItem_Click(null, null);
        }

        private void shutDownGuestToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            shutDownGuestToolStripMenuItem_Click(null, null);
        }

        private void restartGuestToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            restartGuestToolStripMenuItem_Click(null, null);
        }

        /// <summary>
        /// The console is disconnected before the dock closes. When the console never loaded, only
        /// the dock is closed.
        /// </summary>
        private void toolStripButtonClose_Click(object sender, EventArgs e)
        {
            if (this.m_EsxConsole != null)
                this.m_EsxConsole.Disconnect();

            this.m_DockControl.Close();
        }

        /// <summary>
        /// Each power action works on m_VirtualMachine, which after Load is the object returned by
        /// GetConsole.
        /// </summary>
        private void powerOnToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Power on passes true as an extra argument. Every other action passes only the
            // machine object.
            this.m_Environment.StartVM(this.m_VirtualMachine, true);
        }

        private void powerOffToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.m_Environment.StopVM(this.m_VirtualMachine);
        }

        private void suspendToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.m_Environment.PauseVM(this.m_VirtualMachine);
        }

        /// <summary>
        /// This relies on the Load handler having set m_EsxConsole.
        /// </summary>
        private void toolStripButtonSendCtrlAltDel_Click(object sender, EventArgs e)
        {
            this.m_EsxConsole.SendControlAltDelete();
        }

        private void resetToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Reset sits in both drop-downs directly after Suspend and before the separator.
            this.m_Environment.ResetVM(this.m_VirtualMachine);
        }

        private void shutDownGuestToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The shut-down and restart actions are grouped below the separator in both
            // drop-downs.
            this.m_Environment.GuestSystemShutdown(this.m_VirtualMachine);
        }

        private void restartGuestToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.m_Environment.GuestSystemReboot(this.m_VirtualMachine);
        }

        #endregion

   

        #region Float/Context Handling

        /// <summary>
        /// This is the same icon that the constructor loads for the tab image.
        /// </summary>
        public Icon FloatWindowIcon
        {
            get
            {
                return m_Icon;
            }

        }

        /// <summary>
        /// Exposed only through IDockContextMenu, so the dock shows contextMenuStrip1 as this
        /// panel's menu.
        /// </summary>
        ContextMenuStrip IDockContextMenu.ContextMenuStrip
        {
            get
            {
                return this.contextMenuStrip1;
            }
        }
        #endregion

       

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Child controls such as the toolbar and the panel are disposed by the base class
            // through the Controls collection, not through components.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EsxConsoleControl));
            this.toolStripEsx = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonClose = new System.Windows.Forms.ToolStripButton();
            this.toolStripDropDownButtonAdministration = new System.Windows.Forms.ToolStripDropDownButton();
            this.powerOnToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.powerOffToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.suspendToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripButtonSendCtrlAltDel = new System.Windows.Forms.ToolStripButton();
            this.panelActiveX = new System.Windows.Forms.Panel();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.closeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.administrationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.powerOnToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.powerOffToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.suspendToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.sendCtrlAltDelToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.shutDownGuestToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.restartGuestToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.resetToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.shutDownGuestToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.restartGuestToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripEsx.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();

            // 
            // toolStripEsx

            this.toolStripEsx.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripEsx.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonClose,
            this.toolStripDropDownButtonAdministration,
            this.toolStripButtonSendCtrlAltDel});
            this.toolStripEsx.Location = new System.Drawing.Point(0, 0);
            this.toolStripEsx.Name = "toolStripEsx";
            this.toolStripEsx.Size = new System.Drawing.Size(501, 25);
            this.toolStripEsx.TabIndex = 0;
            this.toolStripEsx.Text = "toolStrip1";
            // 
            // toolStripButtonClose

            this.toolStripButtonClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButtonClose.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButtonClose.Image")));
            this.toolStripButtonClose.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButtonClose.Name = "toolStripButtonClose";
            this.toolStripButtonClose.Size = new System.Drawing.Size(23, 22);
            this.toolStripButtonClose.Text = "Close";
            this.toolStripButtonClose.Click += new System.EventHandler(this.toolStripButtonClose_Click);
            // 
            // toolStripDropDownButtonAdministration

            this.toolStripDropDownButtonAdministration.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripDropDownButtonAdministration.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.powerOnToolStripMenuItem,
            this.powerOffToolStripMenuItem,
            this.suspendToolStripMenuItem,
            this.resetToolStripMenuItem,
            this.toolStripSeparator3,
            this.shutDownGuestToolStripMenuItem,
            this.restartGuestToolStripMenuItem});
            this.toolStripDropDownButtonAdministration.Image = ((System.Drawing.Image)(resources.GetObject("toolStripDropDownButtonAdministration.Image")));
            this.toolStripDropDownButtonAdministration.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripDropDownButtonAdministration.Name = "toolStripDropDownButtonAdministration";
            this.toolStripDropDownButtonAdministration.Size = new System.Drawing.Size(29, 22);
            this.toolStripDropDownButtonAdministration.Text = "toolStripDropDownButton1";
            // 
            // powerOnToolStripMenuItem

            this.powerOnToolStripMenuItem.Name = "powerOnToolStripMenuItem";
            this.powerOnToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.powerOnToolStripMenuItem.Text = "Power On";
            this.powerOnToolStripMenuItem.Click += new System.EventHandler(this.powerOnToolStripMenuItem_Click);
            // 
            // powerOffToolStripMenuItem

            this.powerOffToolStripMenuItem.Name = "powerOffToolStripMenuItem";
            this.powerOffToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.powerOffToolStripMenuItem.Text = "Power Off";
            this.powerOffToolStripMenuItem.Click += new System.EventHandler(this.powerOffToolStripMenuItem_Click);
            // 
            // suspendToolStripMenuItem

            this.suspendToolStripMenuItem.Name = "suspendToolStripMenuItem";
            this.suspendToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.suspendToolStripMenuItem.Text = "Suspend";
            this.suspendToolStripMenuItem.Click += new System.EventHandler(this.suspendToolStripMenuItem_Click);
            // 
            // toolStripButtonSendCtrlAltDel

            this.toolStripButtonSendCtrlAltDel.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButtonSendCtrlAltDel.Image")));
            this.toolStripButtonSendCtrlAltDel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButtonSendCtrlAltDel.Name = "toolStripButtonSendCtrlAltDel";
            this.toolStripButtonSendCtrlAltDel.Size = new System.Drawing.Size(117, 22);
            this.toolStripButtonSendCtrlAltDel.Text = "Send Ctrl-Alt-Del";
            this.toolStripButtonSendCtrlAltDel.Click += new System.EventHandler(this.toolStripButtonSendCtrlAltDel_Click);
            // 
            // panelActiveX

            this.panelActiveX.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelActiveX.Location = new System.Drawing.Point(0, 25);
            this.panelActiveX.Name = "panelActiveX";
            this.panelActiveX.Size = new System.Drawing.Size(501, 267);
            this.panelActiveX.TabIndex = 1;
            // 
            // contextMenuStrip1

            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.closeToolStripMenuItem,
            this.toolStripSeparator1,
            this.administrationToolStripMenuItem,
            this.toolStripSeparator2,
            this.sendCtrlAltDelToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(165, 82);
            // 
            // closeToolStripMenuItem

            this.closeToolStripMenuItem.Name = "closeToolStripMenuItem";
            this.closeToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            this.closeToolStripMenuItem.Text = "Close";
            this.closeToolStripMenuItem.Click += new System.EventHandler(this.closeToolStripMenuItem_Click);
            // 
            // toolStripSeparator1

            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(161, 6);
            // 
            // administrationToolStripMenuItem

            this.administrationToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.powerOnToolStripMenuItem1,
            this.powerOffToolStripMenuItem1,
            this.suspendToolStripMenuItem1,
            this.resetToolStripMenuItem1,
            this.toolStripSeparator4,
            this.shutDownGuestToolStripMenuItem1,
            this.restartGuestToolStripMenuItem1});
            this.administrationToolStripMenuItem.Name = "administrationToolStripMenuItem";
            this.administrationToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            this.administrationToolStripMenuItem.Text = "Administration";
            // 
            // powerOnToolStripMenuItem1

            this.powerOnToolStripMenuItem1.Name = "powerOnToolStripMenuItem1";
            this.powerOnToolStripMenuItem1.Size = new System.Drawing.Size(165, 22);
            this.powerOnToolStripMenuItem1.Text = "Power On";
            this.powerOnToolStripMenuItem1.Click += new System.EventHandler(this.powerOnToolStripMenuItem1_Click);
            // 
            // powerOffToolStripMenuItem1

            this.powerOffToolStripMenuItem1.Name = "powerOffToolStripMenuItem1";
            this.powerOffToolStripMenuItem1.Size = new System.Drawing.Size(165, 22);
            this.powerOffToolStripMenuItem1.Text = "Power Off";
            this.powerOffToolStripMenuItem1.Click += new System.EventHandler(this.powerOffToolStripMenuItem1_Click);
            // 
            // suspendToolStripMenuItem1

            this.suspendToolStripMenuItem1.Name = "suspendToolStripMenuItem1";
            this.suspendToolStripMenuItem1.Size = new System.Drawing.Size(165, 22);
            this.suspendToolStripMenuItem1.Text = "Suspend";
            this.suspendToolStripMenuItem1.Click += new System.EventHandler(this.suspendToolStripMenuItem1_Click);
            // 
            // toolStripSeparator2

            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(161, 6);
            // 
            // sendCtrlAltDelToolStripMenuItem

            this.sendCtrlAltDelToolStripMenuItem.Name = "sendCtrlAltDelToolStripMenuItem";
            this.sendCtrlAltDelToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            this.sendCtrlAltDelToolStripMenuItem.Text = "Send Ctrl-Alt-Del";
            this.sendCtrlAltDelToolStripMenuItem.Click += new System.EventHandler(this.sendCtrlAltDelToolStripMenuItem_Click_1);
            // 
            // resetToolStripMenuItem

            this.resetToolStripMenuItem.Name = "resetToolStripMenuItem";
            this.resetToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.resetToolStripMenuItem.Text = "Reset";
            this.resetToolStripMenuItem.Click += new System.EventHandler(this.resetToolStripMenuItem_Click);
            // 
            // shutDownGuestToolStripMenuItem

            this.shutDownGuestToolStripMenuItem.Name = "shutDownGuestToolStripMenuItem";
            this.shutDownGuestToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.shutDownGuestToolStripMenuItem.Text = "Shut Down Guest";
            this.shutDownGuestToolStripMenuItem.Click += new System.EventHandler(this.shutDownGuestToolStripMenuItem_Click);
            // 
            // restartGuestToolStripMenuItem

            this.restartGuestToolStripMenuItem.Name = "restartGuestToolStripMenuItem";
            this.restartGuestToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.restartGuestToolStripMenuItem.Text = "Restart Guest";
            this.restartGuestToolStripMenuItem.Click += new System.EventHandler(this.restartGuestToolStripMenuItem_Click);
            // 
            // toolStripSeparator3

            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(162, 6);
            // 
            // resetToolStripMenuItem1

            this.resetToolStripMenuItem1.Name = "resetToolStripMenuItem1";
            this.resetToolStripMenuItem1.Size = new System.Drawing.Size(165, 22);
            this.resetToolStripMenuItem1.Text = "Reset";
            this.resetToolStripMenuItem1.Click += new System.EventHandler(this.resetToolStripMenuItem1_Click);
            // 
            // shutDownGuestToolStripMenuItem1

            this.shutDownGuestToolStripMenuItem1.Name = "shutDownGuestToolStripMenuItem1";
            this.shutDownGuestToolStripMenuItem1.Size = new System.Drawing.Size(165, 22);
            this.shutDownGuestToolStripMenuItem1.Text = "Shut Down Guest";
            this.shutDownGuestToolStripMenuItem1.Click += new System.EventHandler(this.shutDownGuestToolStripMenuItem1_Click);
            // 
            // restartGuestToolStripMenuItem1

            this.restartGuestToolStripMenuItem1.Name = "restartGuestToolStripMenuItem1";
            this.restartGuestToolStripMenuItem1.Size = new System.Drawing.Size(165, 22);
            this.restartGuestToolStripMenuItem1.Text = "Restart Guest";
            this.restartGuestToolStripMenuItem1.Click += new System.EventHandler(this.restartGuestToolStripMenuItem1_Click);
            // 
            // toolStripSeparator4

            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(162, 6);
            // 
            // EsxConsoleControl

            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelActiveX);
            this.Controls.Add(this.toolStripEsx);
            this.Name = "EsxConsoleControl";
            this.Size = new System.Drawing.Size(501, 292);
            this.toolStripEsx.ResumeLayout(false);
            this.toolStripEsx.PerformLayout();
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
