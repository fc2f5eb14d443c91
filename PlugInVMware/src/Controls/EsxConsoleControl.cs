/*
 * Hosts a VMware remote console inside a WinForms user control and supplies two parallel VMware
 * menus, one for the host's toolbar and one for its tree context menu. Every menu entry exists
 * twice because a ToolStripItem can belong to only one item collection at a time, so each menu
 * needs its own instances. Both copies of an entry share one click handler. The power action
 * handlers pass the item id from the stored connection parameters to VMwareActionHelper together
 * with an action type. Ctrl+Alt+Del and Disconnect go to the embedded console object only when it
 * exists, and Reconnect disconnects first and then connects again with the stored connection and
 * credential parameters.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using CloudAdminCommon.Interfaces;
using prileno.vVE.vVM;
using prileno.vVE.vVM.Frontend;
using System.Drawing;
#region using Namespaces der Zielanwendung irreelevant fuer Plug-In
using CommonHelper;
using prileno.vVE;
using CloudAdminCommon.DataObjects;
using CloudAdminCommon;
#endregion
using PlugInVMware.Helper;

namespace PlugInVMware.Controls
{
    public partial class EsxConsoleControl : UserControl, IClientControl
    {
        // Objekte der VMware Engine, die dann die Kommunikation mit der API ermoeglichen
        prileno.vVE.vVM.ESXEnvironment m_Environment = new prileno.vVE.vVM.ESXEnvironment();
        prileno.vVE.VirtualEnvironment m_Env = new prileno.vVE.VirtualEnvironment();
        prileno.vVE.VirtualMachine m_VirtualMachine = new prileno.vVE.VirtualMachine();

        // Die eigentliche Konsole
        ESXConsoleControlBase m_EsxConsole;
        
        #region Context-Menu Parameter
        /// <summary>
        /// Its BaseItem.ItemId is the id that every power action targets, and Reconnect reuses it
        /// together with m_CredParams. It must be set before any action entry is clicked, because
        /// the handlers read it without a null check.
        /// </summary>
        private ConnectionParameter m_ConnParams;
        private CredentialsParameter m_CredParams;
        #endregion

        #region Designer
        /// <summary>
        /// Designer component container. Dispose releases it only when it is non-null; the
        /// InitializeComponent shown here never assigns it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Docked with DockStyle.Fill, so it always covers the whole control at any size.
        /// </summary>
        private System.Windows.Forms.Panel panel1;
        #endregion

        #region Menuepunkte
        /// <summary>
        /// btnVM is the dropdown that AdministrationToolbarMenuItems returns, and btnVM2 is the one
        /// that AdministrationContextMenuItems returns. Adding the same child item to both would
        /// move it out of the first menu, which is why every child below is duplicated with a
        /// suffix of 2.
        /// </summary>
        ToolStripMenuItem btnVM = new ToolStripMenuItem();
        ToolStripMenuItem btnVM2 = new ToolStripMenuItem();

        ToolStripMenuItem btSendCtrlAltDel = new ToolStripMenuItem();
        ToolStripMenuItem btSendCtrlAltDel2 = new ToolStripMenuItem();

        ToolStripMenuItem buttonItemEsxShutdown = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxShutdown2 = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxReboot = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxReboot2 = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxStart = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxStart2 = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxStop = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxStop2 = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxPause = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxPause2 = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxReset = new ToolStripMenuItem();
        ToolStripMenuItem buttonItemEsxReset2 = new ToolStripMenuItem();

        /// <summary>
        /// One separator per menu, for the same single-owner reason as the items.
        /// </summary>
        ToolStripSeparator menEsxSep1 = new ToolStripSeparator();
        ToolStripSeparator menEsxSep2 = new ToolStripSeparator();
        #endregion

        /// <summary>
        /// event delegates für die interaktion zwischen core und konsole
        /// </summary>
        public event ClientEventHandlerDelegate OnConnected;
        public event ClientEventHandlerDelegate OnDisconnected;
        public event ClientEventHandlerDelegate OnRequestLeaveFullScreen;
        public event ClientEventHandlerDelegate OnRequestGoFullScreen;
        public event ClientEventHandlerDelegate OnRequestContainerMinimize;

        /// <summary>
        /// CONFIRM CLOSING VIEW
        /// um es in andern plugins zu verwenden
        /// </summary>
        public event ClientEventHandlerDelegate OnConfirmClose;

        public EsxConsoleControl()
        {
            InitializeComponent();

            // The menus are built once here, so the property getters hand out the same configured
            // instances on every call instead of rebuilding them.
            CreateMenuItems();          // vmrc context menu items
        }

        /// <summary>
        /// vmrc context menu items for the main program
        /// </summary>
        private void CreateMenuItems()
        {
            // With ImageAndText the icon and the caption are both drawn. Magenta pixels in the
            // icon are rendered transparent.
            btnVM.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
            btnVM.ImageTransparentColor = System.Drawing.Color.Magenta;
            btnVM.Name = "btnVM";
            btnVM.Size = new System.Drawing.Size(60, 22);
            btnVM.Image = global::PlugInVMware.Properties.Resources.VMware16;
            btnVM.Text = "VMware";
            // The dropdown order follows the Add calls: Ctrl+Alt+Del, then the separator, then
            // start, stop, pause, reset, reboot and shutdown as they are appended further down.
            btnVM.DropDownItems.Add(btSendCtrlAltDel);
            btnVM.DropDownItems.Add(menEsxSep1);

            btnVM2.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
            btnVM2.ImageTransparentColor = System.Drawing.Color.Magenta;
            btnVM2.Name = "btnRDP2";
            btnVM2.Size = new System.Drawing.Size(60, 22);
            btnVM2.Image = global::PlugInVMware.Properties.Resources.VMware16;
            btnVM2.Text = "VMware";
            btnVM2.DropDownItems.Add(btSendCtrlAltDel2);
            btnVM2.DropDownItems.Add(menEsxSep2);

            // Both Ctrl+Alt+Del entries are wired to btnSendCtrlAltDel_Click, so they behave
            // identically whichever menu they are clicked in.
            btSendCtrlAltDel.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
            btSendCtrlAltDel.Name = "btSendCtrlAltDel";
            btSendCtrlAltDel.Text = global::PlugInVMware.Properties.Resources.Connection_MenuExtension_SendCtrlAltDel;
            btSendCtrlAltDel.Image = global::PlugInVMware.Properties.Resources.keyboard_key16;
            btSendCtrlAltDel.Click += new System.EventHandler(this.btnSendCtrlAltDel_Click);

            btSendCtrlAltDel2.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
            btSendCtrlAltDel2.Name = "btSendCtrlAltDel2";
            btSendCtrlAltDel2.Text = global::PlugInVMware.Properties.Resources.Connection_MenuExtension_SendCtrlAltDel;
            btSendCtrlAltDel2.Image = global::PlugInVMware.Properties.Resources.keyboard_key16;
            btSendCtrlAltDel2.Click += new System.EventHandler(this.btnSendCtrlAltDel_Click);

            // The power action entries set no image or display style. Their captions come from
            // resources, so the text follows the resource culture.
            buttonItemEsxStart.Name = "buttonItemEsxStart";
            buttonItemEsxStart.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxStart;
            buttonItemEsxStart.Click += new System.EventHandler(this.buttonItemEsxStart_Click);
            btnVM.DropDownItems.Add(buttonItemEsxStart);

            buttonItemEsxStart2.Name = "buttonItemEsxStart2";
            buttonItemEsxStart2.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxStart;
            buttonItemEsxStart2.Click += new System.EventHandler(this.buttonItemEsxStart_Click);
            btnVM2.DropDownItems.Add(buttonItemEsxStart2);

            buttonItemEsxStop.Name = "buttonItemEsxStop";
            buttonItemEsxStop.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxStop;
            buttonItemEsxStop.Click += new System.EventHandler(this.buttonItemEsxStop_Click);
            btnVM.DropDownItems.Add(buttonItemEsxStop);

            buttonItemEsxStop2.Name = "buttonItemEsxStop2";
            buttonItemEsxStop2.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxStop;
            buttonItemEsxStop2.Click += new System.EventHandler(this.buttonItemEsxStop_Click);
            btnVM2.DropDownItems.Add(buttonItemEsxStop2);

            buttonItemEsxPause.Name = "buttonItemEsxPause";
            buttonItemEsxPause.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxPause;
            buttonItemEsxPause.Click += new System.EventHandler(this.buttonItemEsxPause_Click);
            btnVM.DropDownItems.Add(buttonItemEsxPause);

            buttonItemEsxPause2.Name = "buttonItemEsxPause2";
            buttonItemEsxPause2.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxPause;
            buttonItemEsxPause2.Click += new System.EventHandler(this.buttonItemEsxPause_Click);
            btnVM2.DropDownItems.Add(buttonItemEsxPause2);

            buttonItemEsxReset.Name = "buttonItemEsxReset";
            buttonItemEsxReset.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxReset;
            buttonItemEsxReset.Click += new System.EventHandler(this.buttonItemEsxReset_Click);
            btnVM.DropDownItems.Add(buttonItemEsxReset);

            buttonItemEsxReset2.Name = "buttonItemEsxReset2";
            buttonItemEsxReset2.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxReset;
            buttonItemEsxReset2.Click += new System.EventHandler(this.buttonItemEsxReset_Click);
            btnVM2.DropDownItems.Add(buttonItemEsxReset2);

            buttonItemEsxReboot.Name = "buttonItemEsxReboot";
            buttonItemEsxReboot.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxReboot;
            buttonItemEsxReboot.Click += new System.EventHandler(this.buttonItemEsxReboot_Click);
            btnVM.DropDownItems.Add(buttonItemEsxReboot);

            buttonItemEsxReboot2.Name = "buttonItemEsxReboot2";
            buttonItemEsxReboot2.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxReboot;
            buttonItemEsxReboot2.Click += new System.EventHandler(this.buttonItemEsxReboot_Click);
            btnVM2.DropDownItems.Add(buttonItemEsxReboot2);

            buttonItemEsxShutdown.Name = "buttonItemEsxShutdown";
            buttonItemEsxShutdown.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxShutdown;
            buttonItemEsxShutdown.Click += new System.EventHandler(this.buttonItemEsxShutdown_Click);
            btnVM.DropDownItems.Add(buttonItemEsxShutdown);

            buttonItemEsxShutdown2.Name = "buttonItemEsxShutdown2";
            buttonItemEsxShutdown2.Text = global::PlugInVMware.Properties.Resources.MenuItem_EsxShutdown;
            buttonItemEsxShutdown2.Click += new System.EventHandler(this.buttonItemEsxShutdown_Click);
            btnVM2.DropDownItems.Add(buttonItemEsxShutdown2);
        }

        /// <summary>
        /// event: vmware start vm
        /// </summary>
        void buttonItemEsxStart_Click(object sender, EventArgs e)
        {
            // The helper takes a list of ids, so the single current item is wrapped in a
            // one-element list, and the enum value selects the operation. For example, clicking
            // Start in either menu sends [ItemId] with EsxActionTypes.StartVM.
            VMwareActionHelper.EsxStartAction(new List<Guid>() { m_ConnParams.BaseItem.ItemId }, EsxActionTypes.StartVM);
        }

        /// <summary>
        /// event: vmware stop vm
        /// </summary>
        private void buttonItemEsxStop_Click(object sender, EventArgs e)
        {
             // The same pattern with StopVM. Only the enum value differs between the six power
             // handlers.
             VMwareActionHelper.EsxStartAction(new List<Guid>() { m_ConnParams.BaseItem.ItemId }, EsxActionTypes.StopVM);
        }

        /// <summary>
        /// event: vmware pause vm
        /// </summary>
        private void buttonItemEsxPause_Click(object sender, EventArgs e)
        {
             // PauseVM for the current item id.
             VMwareActionHelper.EsxStartAction(new List<Guid>() { m_ConnParams.BaseItem.ItemId }, EsxActionTypes.PauseVM);
        }

        /// <summary>
        /// event: vmware reset vm
        /// </summary>
        private void buttonItemEsxReset_Click(object sender, EventArgs e)
        {
             // ResetVM for the current item id.
             VMwareActionHelper.EsxStartAction(new List<Guid>() { m_ConnParams.BaseItem.ItemId }, EsxActionTypes.ResetVM);
        }

        /// <summary>
        /// event: vmware reboot vm
        /// </summary>
        private void buttonItemEsxReboot_Click(object sender, EventArgs e)
        {
            // RebootVM for the current item id.
            VMwareActionHelper.EsxStartAction(new List<Guid>() { m_ConnParams.BaseItem.ItemId }, EsxActionTypes.RebootVM);
        }

        /// <summary>
        /// event: vmware shutdown vm
        /// </summary>
        private void buttonItemEsxShutdown_Click(object sender, EventArgs e)
        {
            // ShutdownVM for the current item id.
            VMwareActionHelper.EsxStartAction(new List<Guid>() { m_ConnParams.BaseItem.ItemId }, EsxActionTypes.ShutdownVM);
        }

        /// <summary>
        /// Mit dem Senden von STRG + ALT + ENTF an den entfernten Host
        /// kann man sich anmelden
        /// </summary>
        private void btnSendCtrlAltDel_Click(object sender, EventArgs e)
        {
            // Until a console object exists, a click on either Ctrl+Alt+Del entry is silently
            // ignored rather than throwing.
            if (m_EsxConsole != null)
            {
                m_EsxConsole.SendControlAltDelete();
            }
        }
        
        /// <summary>
        /// die vmrc wird neu verbunden
        /// </summary>
        public bool Reconnect()
        {
            // The existing session is closed before a new connection is made. When no console
            // exists yet, Disconnect does nothing, so Reconnect then behaves like a first Connect.
            // The result of Connect is passed straight back to the caller.
            Disconnect();
            return this.Connect(m_ConnParams, m_CredParams);
        }

        /// <summary>
        /// vmrc wird disconnected
        /// </summary>
        public void Disconnect()
        {
            // The null guard lets Disconnect be called in any state, including before any
            // connection and repeatedly.
            if (m_EsxConsole != null)
            {
                m_EsxConsole.Disconnect();
            }
        }

        /// <summary>
        /// Turns full screen mode on
        /// </summary>
        public void FullScreen()
        {

        }

        /// <summary>
        /// Desktop width
        /// </summary>
        public int DesktopWidth
        {
            get
            {
                return 0;
            }
        }

        /// <summary>
        /// Desktop height
        /// </summary>
        public int DesktopHeight
        {
            get
            {
                return 0;
            }
        }

        /// <summary>
        /// die per anderen threads automatisch angepasste grösse
        /// vermeidet einen resize wenn bereits die korrekte grösse zugewiesen wurde
        /// </summary>
        public bool SizeAdjusted
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Menuintegration (toolbar)
        /// </summary>
        public List<ToolStripItem> AdministrationToolbarMenuItems
        {
            get
            {
                // A new list is built on each call, but it always holds the same btnVM instance.
                // If the caller adds that item to its own ToolStrip, the item moves there.
                List<ToolStripItem> res = new List<ToolStripItem>();

                res.Add(btnVM);

                return res;
            }
        }

        /// <summary>
        /// kontextmenuintegration (rechtsklick auf baumitem)
        /// </summary>
        public List<ToolStripItem> AdministrationContextMenuItems
        {
            get
            {
                // The same approach as the toolbar property, but with the separate btnVM2 tree, so
                // the toolbar and context menus can be shown at the same time without taking items
                // from each other.
                List<ToolStripItem> res = new List<ToolStripItem>();

                res.Add(btnVM2);

                return res;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // disposing is true when Dispose() is called explicitly and false on the finalizer
            // path. Only the explicit path touches managed components.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Sets up the designer layout: a 413x321 control holding one docked panel. SuspendLayout
        /// and ResumeLayout(false) batch these property changes without forcing an immediate layout
        /// pass.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(413, 321);
            this.panel1.TabIndex = 0;
            // 
            // EsxConsoleControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel1);
            this.Name = "EsxConsoleControl";
            this.Size = new System.Drawing.Size(413, 321);
            this.ResumeLayout(false);
        }
    }
}
