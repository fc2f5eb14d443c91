/*
 * Property page for the general settings of a connection: name, icon, computer name, default
 * protocol, web URL, MAC address, and the external applications run before and after it. The
 * constructor builds the controls and adds the protocol items. It fills both application trees
 * with a None entry plus the copied computer-folder tree, and makes focus loss on every nested
 * control read Params. The Params setter loads a params object into the controls and keeps it, and
 * each getter read writes the controls back into that same object. Text handlers keep spaces out
 * of the computer name, can derive it from the name, and raise events for the host.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Text.RegularExpressions;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.General
{
    /// <summary>
    /// Edits the general settings of one connection. Values come in through the Params setter and
    /// go back out through its getter, which also runs on every focus loss.
    /// </summary>
    public class Connection : UserControl
    {
        /// <summary>
        /// Delegate is the function that is partial to execution when an event fires.
        /// The function pointer refers to the actual function to be executed.
        /// </summary>
        public delegate void ProtocolEventHandler(Params.ConnectionProtocol protocol);
        /// <summary>
        /// Raised from cbProtocol_SelectedIndexChanged with the combo index cast to
        /// ConnectionProtocol, including when the Params setter selects the loaded protocol.
        /// </summary>
        public event ProtocolEventHandler DefaultProtocolChanged;
        /// <summary>
        /// Raised by the Configure button with the protocol currently selected in the combo.
        /// </summary>
        public event ProtocolEventHandler JumpToProtocol;

        /// <summary>
        /// Delegate for the display name event handler.
        /// </summary>
        public delegate void DisplayNameEventHandler(string newName);

        /// <summary>
        /// Event handler for when the display name changes.
        /// </summary>
        public event DisplayNameEventHandler DisplayNameChanged;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label lblPostExtApp;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Label lblPreExtApp;
        private DevComponents.DotNetBar.LabelX lblOrganization;
        private DevComponents.DotNetBar.LabelX lblPrePostAction;
        private DevComponents.DotNetBar.LabelX lblConnection;
        private System.Windows.Forms.Label lblMacAddress;
        private System.Windows.Forms.TextBox txtWebUrl;
        private System.Windows.Forms.Label lblComputerName;
        private System.Windows.Forms.Label lblWebUrl;
        private System.Windows.Forms.TextBox txtComputerName;
        private System.Windows.Forms.Label lblProtocol;
        private System.Windows.Forms.MaskedTextBox txtMacAddress;
        private DevComponents.DotNetBar.ButtonX btnConfigProtocol;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExImage;
        private DevComponents.DotNetBar.Controls.ComboBoxEx comboBoxExProtocol;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreePreExtApp;
        private DevComponents.DotNetBar.Controls.ComboTree comboTreePostExtApp;
        /// <summary>
        /// The hidden checkboxes in column 0 each carry a Tag of "MultiEdit:" plus a params
        /// property name, and the MultiEdit setter hands this control to
        /// MultiEditHelper.SetMultiEditCheckBoxes.
        /// </summary>
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxXName;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX6;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;

        /// <summary>
        /// Holds the instance last given to the Params setter, or the constructor's fresh one. The
        /// getter writes into this object rather than creating a new one, so callers keep seeing
        /// their own reference change.
        /// </summary>
        private prileno.vRDCommonLib.Params.ConnectionGeneralParams m_Params;
        /// <summary>
        /// Set through AutoFillServerName; together with m_ServerNameEntered it decides whether
        /// editing the name rewrites the computer name.
        /// </summary>
        private bool m_AutoFillServerName;
        /// <summary>
        /// Set on the first Enter of the computer name box and never cleared; it turns off
        /// auto-fill from the connection name.
        /// </summary>
        private bool m_ServerNameEntered;
        /// <summary>
        /// Server name as loaded; auto-fill appends it to the connection name.
        /// </summary>
        private string m_AutoFillServerNameSuffix;
        private bool m_Modify;
        /// <summary>
        /// Child collections of the copied computer-folder roots, stored by FillAppLists; they stay
        /// null when no root is found.
        /// </summary>
        private TreeNodeCollection preAppTreeNodes;
        private TreeNodeCollection postAppTreeNodes;
        private prileno.vCCCommonLib.Helper.TreeNodeHelper m_TreeNodeHelper;
        private bool m_MultiEdit;
        private bool m_ProfileMode;

        /// <summary>
        /// Last computer name without spaces; TextChanged restores it when a space gets in.
        /// </summary>
        private string m_previousServerName = "";

        /// <summary>
        /// The constructor initializes the component and loads the resources.
        /// </summary>
        public Connection(prileno.vCCCommonLib.Helper.TreeNodeHelper treeNodeHelper)
        {
            m_TreeNodeHelper = treeNodeHelper;

            // LoadResources needs the controls from InitializeComponent. The protocol items it
            // adds must exist before the Params setter sets SelectedIndex.
            InitializeComponent();
            this.LoadResources();

            txtName.Focus();

            // These two handlers work with txtComputerName_TextChanged. KeyDown stops typed
            // spaces, and Enter marks the box as visited, which ends name-based auto-fill for the
            // life of the control.
            txtComputerName.KeyDown += new KeyEventHandler(this.txtComputerName_KeyDown);
            txtComputerName.Enter += new EventHandler(this.txtComputerName_Enter);

            //Empty parameters should be when a new connection is created.  
            //Fill the parameters when modified.
            m_Params = new prileno.vRDCommonLib.Params.ConnectionGeneralParams();
            // The fresh params must exist before FillAppLists, which selects their ext-app ids in
            // both trees. The suffix starts from their default ServerName until the Params setter
            // replaces it with the loaded one.
            m_AutoFillServerNameSuffix = m_Params.ServerName;

            //This function builds the applications and computes the lists.
            this.FillAppLists();

            //focus lost handlers
            RegisterFocusLostHandlers(this.Controls);
            // Attached after FillAppLists, so the selections made while filling the trees are not
            // checked by comboTree_SelectionChanging.
            comboTreePreExtApp.SelectionChanging += new DevComponents.AdvTree.AdvTreeNodeCancelEventHandler(comboTree_SelectionChanging);
            comboTreePostExtApp.SelectionChanging += new DevComponents.AdvTree.AdvTreeNodeCancelEventHandler(comboTree_SelectionChanging);
        }

        /// <summary>
        /// Disposes the designer component container, then lets base.Dispose dispose the child
        /// controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds a four-column grid. The columns are the multi-edit checkboxes (25 wide), the
        /// labels (147), the editors filling the remaining width, and a 133-wide column for the
        /// icon combo and the Configure button. The headings span all four columns, and the
        /// eleventh row takes the leftover height. Label texts set here are placeholders that
        /// LoadResources replaces. The TextChanged, KeyDown, Click and SelectedIndexChanged
        /// handlers are wired here, before the Params setter first fills the controls.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblName = new System.Windows.Forms.Label();
            this.lblPostExtApp = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblPreExtApp = new System.Windows.Forms.Label();
            this.lblOrganization = new DevComponents.DotNetBar.LabelX();
            this.lblPrePostAction = new DevComponents.DotNetBar.LabelX();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.lblConnection = new DevComponents.DotNetBar.LabelX();
            this.lblMacAddress = new System.Windows.Forms.Label();
            this.txtWebUrl = new System.Windows.Forms.TextBox();
            this.lblComputerName = new System.Windows.Forms.Label();
            this.lblWebUrl = new System.Windows.Forms.Label();
            this.txtComputerName = new System.Windows.Forms.TextBox();
            this.lblProtocol = new System.Windows.Forms.Label();
            this.txtMacAddress = new System.Windows.Forms.MaskedTextBox();
            this.btnConfigProtocol = new DevComponents.DotNetBar.ButtonX();
            this.comboBoxExImage = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.comboBoxExProtocol = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.comboTreePreExtApp = new DevComponents.DotNetBar.Controls.ComboTree();
            this.comboTreePostExtApp = new DevComponents.DotNetBar.Controls.ComboTree();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX6 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxXName = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblName
            // 
            this.lblName.AutoSize = true;
            this.lblName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblName.Location = new System.Drawing.Point(28, 35);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(141, 27);
            this.lblName.TabIndex = 1;
            this.lblName.Text = "Name:";
            this.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblPostExtApp
            // 
            this.lblPostExtApp.AutoSize = true;
            this.lblPostExtApp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblPostExtApp.Location = new System.Drawing.Point(28, 267);
            this.lblPostExtApp.Name = "lblPostExtApp";
            this.lblPostExtApp.Size = new System.Drawing.Size(141, 27);
            this.lblPostExtApp.TabIndex = 17;
            this.lblPostExtApp.Text = "Post Ext. App:";
            this.lblPostExtApp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtName
            // 
            this.txtName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtName.Location = new System.Drawing.Point(175, 38);
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(373, 20);
            this.txtName.TabIndex = 2;
            this.txtName.TextChanged += new System.EventHandler(this.txtName_TextChanged);
            // 
            // lblPreExtApp
            // 
            this.lblPreExtApp.AutoSize = true;
            this.lblPreExtApp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblPreExtApp.Location = new System.Drawing.Point(28, 240);
            this.lblPreExtApp.Name = "lblPreExtApp";
            this.lblPreExtApp.Size = new System.Drawing.Size(141, 27);
            this.lblPreExtApp.TabIndex = 15;
            this.lblPreExtApp.Text = "Pre Ext. App:";
            this.lblPreExtApp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblOrganization
            // 
            this.lblOrganization.BackgroundStyle.Class = "";
            this.lblOrganization.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblOrganization, 4);
            this.lblOrganization.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblOrganization.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblOrganization.Location = new System.Drawing.Point(3, 3);
            this.lblOrganization.Name = "lblOrganization";
            this.lblOrganization.Size = new System.Drawing.Size(678, 29);
            this.lblOrganization.TabIndex = 0;
            this.lblOrganization.Text = "Organization";
            // 
            // lblPrePostAction
            // 
            this.lblPrePostAction.BackgroundStyle.Class = "";
            this.lblPrePostAction.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblPrePostAction, 4);
            this.lblPrePostAction.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblPrePostAction.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblPrePostAction.Location = new System.Drawing.Point(3, 208);
            this.lblPrePostAction.Name = "lblPrePostAction";
            this.lblPrePostAction.Size = new System.Drawing.Size(678, 29);
            this.lblPrePostAction.TabIndex = 14;
            this.lblPrePostAction.Text = "Pre/Post Action";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 147F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 133F));
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 9);
            this.tableLayoutPanel1.Controls.Add(this.lblName, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblPostExtApp, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.txtName, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblPreExtApp, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.lblOrganization, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblPrePostAction, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.lblConnection, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.lblMacAddress, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.txtWebUrl, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.lblComputerName, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.lblWebUrl, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.txtComputerName, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.lblProtocol, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.txtMacAddress, 2, 6);
            this.tableLayoutPanel1.Controls.Add(this.btnConfigProtocol, 3, 4);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExImage, 3, 1);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxExProtocol, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.comboTreePreExtApp, 2, 8);
            this.tableLayoutPanel1.Controls.Add(this.comboTreePostExtApp, 2, 9);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX6, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxXName, 0, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 11;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(684, 364);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // checkBoxX4
            // 
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 270);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX4.TabIndex = 26;
            this.checkBoxX4.Tag = "MultiEdit:PostExtAppId";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // 
            // lblConnection
            // 
            this.lblConnection.BackgroundStyle.Class = "";
            this.lblConnection.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblConnection, 4);
            this.lblConnection.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblConnection.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblConnection.Location = new System.Drawing.Point(3, 65);
            this.lblConnection.Name = "lblConnection";
            this.lblConnection.Size = new System.Drawing.Size(678, 29);
            this.lblConnection.TabIndex = 4;
            this.lblConnection.Text = "Connection";
            // 
            // lblMacAddress
            // 
            this.lblMacAddress.AutoSize = true;
            this.lblMacAddress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblMacAddress.Location = new System.Drawing.Point(28, 178);
            this.lblMacAddress.Name = "lblMacAddress";
            this.lblMacAddress.Size = new System.Drawing.Size(141, 27);
            this.lblMacAddress.TabIndex = 12;
            this.lblMacAddress.Text = "MAC Address:";
            this.lblMacAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtWebUrl
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.txtWebUrl, 2);
            this.txtWebUrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtWebUrl.Location = new System.Drawing.Point(175, 154);
            this.txtWebUrl.Name = "txtWebUrl";
            this.txtWebUrl.Size = new System.Drawing.Size(506, 20);
            this.txtWebUrl.TabIndex = 11;
            // 
            // lblComputerName
            // 
            this.lblComputerName.AutoSize = true;
            this.lblComputerName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblComputerName.Location = new System.Drawing.Point(28, 97);
            this.lblComputerName.Name = "lblComputerName";
            this.lblComputerName.Size = new System.Drawing.Size(141, 27);
            this.lblComputerName.TabIndex = 5;
            this.lblComputerName.Text = "Computer name:";
            this.lblComputerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblWebUrl
            // 
            this.lblWebUrl.AutoSize = true;
            this.lblWebUrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblWebUrl.Location = new System.Drawing.Point(28, 151);
            this.lblWebUrl.Name = "lblWebUrl";
            this.lblWebUrl.Size = new System.Drawing.Size(141, 27);
            this.lblWebUrl.TabIndex = 10;
            this.lblWebUrl.Text = "Web URL:";
            this.lblWebUrl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtComputerName
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.txtComputerName, 2);
            this.txtComputerName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtComputerName.Location = new System.Drawing.Point(175, 100);
            this.txtComputerName.Name = "txtComputerName";
            this.txtComputerName.Size = new System.Drawing.Size(506, 20);
            this.txtComputerName.TabIndex = 6;
            this.txtComputerName.TextChanged += new System.EventHandler(this.txtComputerName_TextChanged);
            // 
            // lblProtocol
            // 
            this.lblProtocol.AutoSize = true;
            this.lblProtocol.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblProtocol.Location = new System.Drawing.Point(28, 124);
            this.lblProtocol.Name = "lblProtocol";
            this.lblProtocol.Size = new System.Drawing.Size(141, 27);
            this.lblProtocol.TabIndex = 7;
            this.lblProtocol.Text = "Protocol:";
            this.lblProtocol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtMacAddress
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.txtMacAddress, 2);
            this.txtMacAddress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtMacAddress.Location = new System.Drawing.Point(175, 181);
            this.txtMacAddress.Mask = ">AA-AA-AA-AA-AA-AA";
            this.txtMacAddress.Name = "txtMacAddress";
            this.txtMacAddress.Size = new System.Drawing.Size(506, 20);
            this.txtMacAddress.TabIndex = 13;
            this.txtMacAddress.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals;
            this.txtMacAddress.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtMacAddress_KeyDown);
            // 
            // btnConfigProtocol
            // 
            this.btnConfigProtocol.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.btnConfigProtocol.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnConfigProtocol.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnConfigProtocol.Location = new System.Drawing.Point(554, 127);
            this.btnConfigProtocol.Name = "btnConfigProtocol";
            this.btnConfigProtocol.Size = new System.Drawing.Size(127, 21);
            this.btnConfigProtocol.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.btnConfigProtocol.TabIndex = 9;
            this.btnConfigProtocol.Text = "Configure";
            this.btnConfigProtocol.Click += new System.EventHandler(this.btnConfigProtocol_Click);
            // 
            // comboBoxExImage
            // 
            this.comboBoxExImage.DisplayMember = "Text";
            this.comboBoxExImage.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExImage.FormattingEnabled = true;
            this.comboBoxExImage.ItemHeight = 16;
            this.comboBoxExImage.Location = new System.Drawing.Point(554, 38);
            this.comboBoxExImage.Name = "comboBoxExImage";
            this.comboBoxExImage.Size = new System.Drawing.Size(127, 22);
            this.comboBoxExImage.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExImage.TabIndex = 3;
            // 
            // comboBoxExProtocol
            // 
            this.comboBoxExProtocol.DisplayMember = "Text";
            this.comboBoxExProtocol.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxExProtocol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxExProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxExProtocol.FormattingEnabled = true;
            this.comboBoxExProtocol.ItemHeight = 16;
            this.comboBoxExProtocol.Location = new System.Drawing.Point(175, 127);
            this.comboBoxExProtocol.Name = "comboBoxExProtocol";
            this.comboBoxExProtocol.Size = new System.Drawing.Size(373, 22);
            this.comboBoxExProtocol.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboBoxExProtocol.TabIndex = 8;
            this.comboBoxExProtocol.SelectedIndexChanged += new System.EventHandler(this.cbProtocol_SelectedIndexChanged);
            // 
            // comboTreePreExtApp
            // 
            this.comboTreePreExtApp.BackColor = System.Drawing.SystemColors.Window;
            this.comboTreePreExtApp.BackgroundStyle.Class = "TextBoxBorder";
            this.comboTreePreExtApp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.comboTreePreExtApp.ButtonDropDown.Visible = true;
            this.tableLayoutPanel1.SetColumnSpan(this.comboTreePreExtApp, 2);
            this.comboTreePreExtApp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboTreePreExtApp.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.comboTreePreExtApp.Location = new System.Drawing.Point(175, 243);
            this.comboTreePreExtApp.Name = "comboTreePreExtApp";
            this.comboTreePreExtApp.Size = new System.Drawing.Size(506, 21);
            this.comboTreePreExtApp.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboTreePreExtApp.TabIndex = 16;
            // 
            // comboTreePostExtApp
            // 
            this.comboTreePostExtApp.BackColor = System.Drawing.SystemColors.Window;
            this.comboTreePostExtApp.BackgroundStyle.Class = "TextBoxBorder";
            this.comboTreePostExtApp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.comboTreePostExtApp.ButtonDropDown.Visible = true;
            this.tableLayoutPanel1.SetColumnSpan(this.comboTreePostExtApp, 2);
            this.comboTreePostExtApp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboTreePostExtApp.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.comboTreePostExtApp.Location = new System.Drawing.Point(175, 270);
            this.comboTreePostExtApp.Name = "comboTreePostExtApp";
            this.comboTreePostExtApp.Size = new System.Drawing.Size(506, 21);
            this.comboTreePostExtApp.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.comboTreePostExtApp.TabIndex = 18;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 100);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX1.TabIndex = 20;
            this.checkBoxX1.Tag = "MultiEdit:ServerName";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 127);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX2.TabIndex = 21;
            this.checkBoxX2.Tag = "MultiEdit:DefaultProtocol";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // 
            // checkBoxX3
            // 
            this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX3.BackgroundStyle.Class = "";
            this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX3.Location = new System.Drawing.Point(3, 154);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX3.TabIndex = 22;
            this.checkBoxX3.Tag = "MultiEdit:MgmtBoardUrl";
            this.checkBoxX3.TextVisible = false;
            this.checkBoxX3.Visible = false;
            // 
            // checkBoxX5
            // 
            this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX5.BackgroundStyle.Class = "";
            this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX5.Location = new System.Drawing.Point(3, 181);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX5.TabIndex = 23;
            this.checkBoxX5.Tag = "MultiEdit:MACAddress";
            this.checkBoxX5.TextVisible = false;
            this.checkBoxX5.Visible = false;
            // 
            // checkBoxX6
            // 
            this.checkBoxX6.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX6.BackgroundStyle.Class = "";
            this.checkBoxX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX6.Location = new System.Drawing.Point(3, 243);
            this.checkBoxX6.Name = "checkBoxX6";
            this.checkBoxX6.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX6.TabIndex = 24;
            this.checkBoxX6.Tag = "MultiEdit:PreExtAppId";
            this.checkBoxX6.TextVisible = false;
            this.checkBoxX6.Visible = false;
            // 
            // checkBoxXName
            // 
            this.checkBoxXName.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxXName.BackgroundStyle.Class = "";
            this.checkBoxXName.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxXName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxXName.Location = new System.Drawing.Point(3, 38);
            this.checkBoxXName.Name = "checkBoxXName";
            this.checkBoxXName.Size = new System.Drawing.Size(19, 21);
            this.checkBoxXName.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxXName.TabIndex = 25;
            this.checkBoxXName.Tag = "MultiEdit:IconId";
            this.checkBoxXName.TextVisible = false;
            this.checkBoxXName.Visible = false;
            // 
            // Connection
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "Connection";
            this.Size = new System.Drawing.Size(684, 364);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Only nodes whose Tag is an ITreeNodeItem of the external-apps object type are blocked.
        /// Null nodes and nodes with other tags stay selectable.
        /// </summary>
        void comboTree_SelectionChanging(object sender, DevComponents.AdvTree.AdvTreeNodeCancelEventArgs e)
        {
            //Cancel selecting invalid selected items in the combo tree list
            if ((e.Node != null) && (e.Node.Tag is prileno.vCCAPI.ITreeNodeItem) && (((prileno.vCCAPI.ITreeNodeItem)e.Node.Tag).ObjectType == (prileno.vCCAPI.ObjectTypes)prileno.vCCAPI.ObjectTypes.Impl_vRDObjectType_vRDExternalApps))
            {
                // Cancelling keeps the previous selection, so an external-apps node never becomes
                // the selected node whose Tag the Params getter reads.
                e.Cancel = true;
            }
        }

        //helper method
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            // Recurses before subscribing, so every nested control, including those inside
            // tableLayoutPanel1, gets the handler. Calling this again would subscribe each control
            // twice.
            foreach (Control control in controls)
            {
                RegisterFocusLostHandlers(control.Controls);
                control.LostFocus += new EventHandler(ValueChanged);
            }
        }

        private void ValueChanged(object sender, EventArgs e)
        {
            // The read is kept for its side effect: the Params getter writes the current control
            // values into m_Params on every focus loss.
            Params.ConnectionGeneralParams pp = this.Params;
        }

        /// <summary>
        /// This function loads the resources based on the culture of the user.
        /// </summary>
        private void LoadResources()
        {
            // These overwrite the designer texts with strings from the resource file.
            lblOrganization.Text = Properties.Resources.ConnectionGeneralProperties_LabelDisplay_Text;
            lblConnection.Text = Properties.Resources.ConnectionGeneralProperties_GroupBoxConnection_Text;
            lblPrePostAction.Text = Properties.Resources.ConnectionGeneralProperties_LabelPrePostAction_Text;

            lblName.Text = Properties.Resources.ConnectionGeneralProperties_LabelConnectionName_Text;
            lblComputerName.Text = Properties.Resources.ConnectionGeneralProperties_LabelComputerName_Text;
            lblMacAddress.Text = Properties.Resources.ConnectionGeneralProperties_LabelMACAddress_Text;
            lblWebUrl.Text = Properties.Resources.ConnectionGeneralProperties_LabelMgmtBoardUrl_Text;
            lblPreExtApp.Text = Properties.Resources.ConnectionGeneralProperties_LabelPreExtApp_Text;
            lblPostExtApp.Text = Properties.Resources.ConnectionGeneralProperties_LabelPostExtApp_Text;
            lblProtocol.Text = Properties.Resources.ConnectionGeneralProperties_LabelProtocol_Text;
            btnConfigProtocol.Text = Properties.Resources.ConnectionGeneralProperties_ButtonConfigure_Text;

            // The add order here defines the index cast to ConnectionProtocol in Params,
            // cbProtocol_SelectedIndexChanged and btnConfigProtocol_Click. Inserting or reordering
            // an item shifts every protocol after it.
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem(Properties.Resources.ConnectionProperties_ProtocolText_RDP, prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRD, @"prileno.vRDResources.Icons.rdp.ico")));
            // Each icon is loaded by its resource name from the vRD module through
            // GetImage16FromModule.
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem(Properties.Resources.ConnectionProperties_ProtocolText_ICA, prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRD, @"prileno.vRDResources.Icons.ica.ico")));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem(Properties.Resources.ConnectionProperties_ProtocolText_VNC, prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRD, @"prileno.vRDResources.Icons.vnc.ico")));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem(Properties.Resources.ConnectionProperties_ProtocolText_SSH, prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRD, @"prileno.vRDResources.Icons.ssh.ico")));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem(Properties.Resources.ConnectionProperties_ProtocolText_Telnet, prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRD, @"prileno.vRDResources.Icons.telnet.ico")));
            // Http lands at index 5, the value cbProtocol_SelectedIndexChanged tests to disable
            // Configure.
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem(Properties.Resources.ConnectionProperties_ProtocolText_Http, prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRD, @"prileno.vRDResources.Icons.http.ico")));
            // ExtApp is the last item, at index 6.
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem(Properties.Resources.ConnectionProperties_ProtocolText_ExtApp, prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(prileno.vCCAPI.Modules.ModuleTypes.vRD, @"prileno.vRDResources.Icons.application.ico")));
        }

        //Properties

        public bool CsvMode
        {
            set
            {
                // Write-only. False re-enables these controls, so whichever of CsvMode, AdMode,
                // MultiEdit or ProfileMode is set last decides txtName.Enabled.
                txtName.Enabled = !value;
                txtComputerName.Enabled = !value;
                txtMacAddress.Enabled = !value;
                txtWebUrl.Enabled = !value;
                comboBoxExProtocol.Enabled = !value;
            }
        }

        public bool AdMode
        {
            set
            {
                // AdMode locks only the name, computer name and MAC boxes. Unlike CsvMode, it
                // leaves the web URL and the protocol combo alone, and false re-enables the three.
                txtName.Enabled = !value;
                txtComputerName.Enabled = !value;
                txtMacAddress.Enabled = !value;
            }
        }

        /// <summary>
        /// Auto fill server name when connection name is changed
        /// </summary>
        public bool AutoFillServerName
        {
            // Read by txtName_TextChanged on every name edit.
            set { m_AutoFillServerName = value; }
            get { return m_AutoFillServerName; }
        }

        /// <summary>
        /// Property to specify if the connection is being modified.
        /// </summary>
        public bool Modify
        {
            set { m_Modify = value; }
        }

        /// <summary>
        /// Property - Returns the parameters that are specified in the properties form.
        /// </summary>
        public Params.ConnectionGeneralParams Params
        {
            // Every read copies the control values into m_Params and returns that same instance,
            // so the object handed to the setter is updated in place.
            get //This is called after the user hits 'OK'
            {
                m_Params.ConnectionName = txtName.Text;
                // Spaces cannot reach this value by typing or pasting, since KeyDown and
                // TextChanged keep them out of txtComputerName.
                m_Params.ServerName = txtComputerName.Text;
                // With TextMaskFormat set to ExcludePromptAndLiterals, Text leaves out the mask's
                // dashes and prompt characters, so a full entry is stored as 12 characters.
                m_Params.MACAddress = txtMacAddress.Text;
                m_Params.MgmtBoardUrl = txtWebUrl.Text;
                // Private is always cleared on read, whatever value the setter received.
                m_Params.Private = false;
                // Both combo trees need a selected node whose Tag is an ITreeNodeItem; a null
                // SelectedNode or another Tag type throws here.
                m_Params.PreExtAppId = ((prileno.vCCAPI.ITreeNodeItem)comboTreePreExtApp.SelectedNode.Tag).Id;
                m_Params.PostExtAppId = ((prileno.vCCAPI.ITreeNodeItem)comboTreePostExtApp.SelectedNode.Tag).Id;
                // SelectedItem must be a ComboItem with a non-null Tag. The Params setter ensures
                // a selection by falling back to index 0.
                m_Params.IconId = ((DevComponents.Editors.ComboItem)comboBoxExImage.SelectedItem).Tag.ToString();
                // The protocol is stored as the combo index, so the order of items added in
                // LoadResources must match the numeric values of ConnectionProtocol, item by item.
                m_Params.DefaultProtocol = (Params.ConnectionProtocol)comboBoxExProtocol.SelectedIndex;

                return m_Params;
            }

            set //This gets called immediately when the dialog box loads
            {
                m_Params = value;
                m_AutoFillServerNameSuffix = value.ServerName;

                // load image list
                comboBoxExImage.Items.Clear();
                // The combo is cleared first, so setting Params more than once does not stack a
                // second set of images.
                prileno.vRDCommonLib.Helper.ImagesForTypeHelper.GetImageListForType(comboBoxExImage, prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetNodeObjectTypeCollection(prileno.vCCAPI.TopicTypes.Debug), prileno.vCCAPI.ObjectTypes.Impl_vRDObjectType_vRDConnection);

                //exclude folder,extapp, computer folder icon from image list
                comboBoxExImage.Items.RemoveAt(1);
                // Each RemoveAt(1) takes whichever item has moved up to index 1. Together they
                // drop the original items 1, 2 and 3 and keep item 0. For example, [a, b, c, d, e]
                // becomes [a, e]. The filled list needs at least four items or the third call
                // throws.
                comboBoxExImage.Items.RemoveAt(1);
                comboBoxExImage.Items.RemoveAt(1);

                //Assign values to controls
                txtName.Text = value.ConnectionName;
                // The txtName assignment above has already raised txtName_TextChanged, which may
                // auto-fill the computer name and raise DisplayNameChanged. This line then puts
                // the loaded computer name in place.
                txtComputerName.Text = value.ServerName;
                // Set again after the assignment so the revert point is the loaded value, whatever
                // TextChanged did with it.
                m_previousServerName = value.ServerName;
                // The '>' in the mask shows letters in upper case.
                txtMacAddress.Text = value.MACAddress;
                txtWebUrl.Text = value.MgmtBoardUrl;

                // Items are matched by the string form of their Tag, and the break keeps the first
                // match when several items share a Tag.
                foreach (DevComponents.Editors.ComboItem item in comboBoxExImage.Items)
                {
                    // Every item needs a non-null Tag or ToString throws.
                    if (item.Tag.ToString() == m_Params.IconId)
                    {
                        comboBoxExImage.SelectedItem = item;
                        break;
                    }
                }

                // Also covers an IconId that matches no remaining item, such as one of the three
                // removed above.
                if (comboBoxExImage.SelectedIndex < 0)
                {
                    // Index 0 is the item the three removals above keep in place.
                    comboBoxExImage.SelectedIndex = 0;  //this sets the selection to inherited.
                }

                // These replace the default-id selections made by FillAppLists in the constructor.
                prileno.vCCCommonLib.Helper.DotNetBarTreeNodeHelper.SelectItemInComboTree(value.PreExtAppId, comboTreePreExtApp);
                prileno.vCCCommonLib.Helper.DotNetBarTreeNodeHelper.SelectItemInComboTree(value.PostExtAppId, comboTreePostExtApp);

                // When the index changes this raises cbProtocol_SelectedIndexChanged, so
                // DefaultProtocolChanged also fires while loading.
                comboBoxExProtocol.SelectedIndex = (int)value.DefaultProtocol;

            }
        }

        /// <summary>
        /// This function fills the list of connection and computer folders.
        /// </summary>
        private void FillAppLists()
        {
            //get current panel from module accessor.
            prileno.vCCCommonLib.Factory.NodeObjectTypeCollection ntypes = prileno.vCCCommonLib.ModuleAccess.ModuleAccessor.GetNodeObjectTypeCollection(prileno.vCCAPI.TopicTypes.Debug);
            prileno.vCCCommonLib.Factory.NodeObjectType imageIndexTypePrePostComputerFolder =
                ntypes.GetItem((prileno.vCCAPI.ObjectTypes)prileno.vCCAPI.ObjectTypes.Impl_vRDObjectType_vRDComputerFolder);
            // GetItem must find the computer-folder type; a null result throws here.
            int imageIndexPrePostComputerFolder = imageIndexTypePrePostComputerFolder.ImageIndex;

            prileno.vCCCommonLib.Helper.TreeNodeHelper treeNodeHelper = new prileno.vCCCommonLib.Helper.TreeNodeHelper(prileno.vCCAPI.TopicTypes.Debug);
            treeNodeHelper.InitializeTreeForCopy(new List<prileno.vCCAPI.ObjectTypes> { prileno.vCCAPI.ObjectTypes.Impl_vRDObjectType_vRDComputerFolder });

            //pre TreeView - Process 1st Tree
            comboTreePreExtApp.Nodes.Clear();
            // Both trees use ntypes.Images, so the converted nodes and the None node index the
            // same image list.
            comboTreePreExtApp.ImageList = ntypes.Images;

            //add none node
            DevComponents.AdvTree.Node noneNode = new DevComponents.AdvTree.Node(Properties.Resources.ComboBox_None_Text);
            // The None node reuses the computer-folder icon, indexed into ntypes.Images, which is
            // set as the ImageList above.
            noneNode.ImageIndex = imageIndexPrePostComputerFolder;
            // None carries a fresh TreeNodeItem as its Tag, giving the Params getter an id to read
            // when None is selected.
            noneNode.Tag = new prileno.vCCCommonLib.Factory.TreeNodeItem();
            comboTreePreExtApp.Nodes.Add(noneNode);

            //copy all folder nodes from first tree node
            TreeNode preAppParentTreeNode = treeNodeHelper.GetTreeNodeCopyFromInternalTree(0, prileno.vCCAPI.ObjectTypes.Impl_vRDObjectType_vRDComputerFolder);
            // With no root at index 0, the tree holds only the None node.
            if (preAppParentTreeNode != null)
            {
                preAppTreeNodes = preAppParentTreeNode.Nodes;
                DevComponents.AdvTree.NodeCollection advPreColl = prileno.vCCCommonLib.Helper.DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection(preAppTreeNodes);
                foreach (DevComponents.AdvTree.Node node in advPreColl)
                {
                    comboTreePreExtApp.Nodes.Add(node);
                }
            }
            // In the constructor m_Params is still a fresh ConnectionGeneralParams, so this
            // selects its default ids; the Params setter selects the loaded ones later.
            prileno.vCCCommonLib.Helper.DotNetBarTreeNodeHelper.SelectItemInComboTree(m_Params.PreExtAppId, comboTreePreExtApp);

            //post TreeView
            comboTreePostExtApp.Nodes.Clear();
            comboTreePostExtApp.ImageList = ntypes.Images;

            //add none node
            DevComponents.AdvTree.Node noneNode2 = new DevComponents.AdvTree.Node(Properties.Resources.ComboBox_None_Text);
            noneNode2.ImageIndex = imageIndexPrePostComputerFolder;
            noneNode2.Tag = new prileno.vCCCommonLib.Factory.TreeNodeItem();
            comboTreePostExtApp.Nodes.Add(noneNode2);

            // The post tree gets nodes from its own fetch and conversion instead of reusing those
            // already added to the pre tree.
            TreeNode postAppParentTreeNode = treeNodeHelper.GetTreeNodeCopyFromInternalTree(0, prileno.vCCAPI.ObjectTypes.Impl_vRDObjectType_vRDComputerFolder);
            if (postAppParentTreeNode != null)
            {
                postAppTreeNodes = postAppParentTreeNode.Nodes;
                DevComponents.AdvTree.NodeCollection advPostColl = prileno.vCCCommonLib.Helper.DotNetBarTreeNodeHelper.ConvertFromTreeNodeCollection(postAppTreeNodes);
                foreach (DevComponents.AdvTree.Node node in advPostColl)
                {
                    comboTreePostExtApp.Nodes.Add(node);
                }
            }
            // Same default-id selection as for the pre tree.
            prileno.vCCCommonLib.Helper.DotNetBarTreeNodeHelper.SelectItemInComboTree(m_Params.PostExtAppId, comboTreePostExtApp);
        }

        private void txtComputerName_KeyDown(object sender, KeyEventArgs e)
        {
            // Space is blocked unless Alt or Control is held; pasted spaces are handled in
            // TextChanged.
            if (!e.Alt && !e.Control && e.KeyCode == Keys.Space)
            {
                // SuppressKeyPress also marks the key as handled, so no space character is
                // inserted.
                e.SuppressKeyPress = true;
            }
        }

        private void txtComputerName_Enter(object sender, EventArgs e)
        {
            m_ServerNameEntered = true;
        }

        /// <summary>
        /// Runs for typed, pasted and programmatic changes alike, including the auto-fill from
        /// txtName_TextChanged and the Params setter.
        /// </summary>
        private void txtComputerName_TextChanged(object sender, EventArgs e)
        {
            if (txtComputerName.Text != null)
            {
                // Catches spaces that arrive by paste or code, which the KeyDown filter misses.
                // Setting Text back raises TextChanged again with the space-free previous value,
                // which then just stores it.
                if (txtComputerName.Text.IndexOfAny(new char[] { ' ' }) != -1)
                {
                    txtComputerName.Text = m_previousServerName;
                }
                else
                {
                    // Only space-free text becomes the new revert point.
                    m_previousServerName = txtComputerName.Text;
                }
            }
        }

        private void txtName_TextChanged(object sender, EventArgs e)
        {
            // Auto-fill runs only until the computer name box first gets focus.
            // m_ServerNameEntered is never reset, so entering that box stops it for good. Example:
            // name "srv" with loaded ServerName "01" gives "srv01".
            if (m_AutoFillServerName && !m_ServerNameEntered)
            {
                txtComputerName.Text = txtName.Text + m_AutoFillServerNameSuffix;
            }

            // Fires on every name change, including the one the Params setter causes, and passes
            // the new text.
            if (DisplayNameChanged != null)
                DisplayNameChanged(txtName.Text);
        }

        private void cbProtocol_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Listeners are told first, and the Configure button state follows.
            if (DefaultProtocolChanged != null)
            {
                this.DefaultProtocolChanged((Params.ConnectionProtocol)comboBoxExProtocol.SelectedIndex);
            }

            // ExtApp or HTTP protocol do not need configuration.
            if (comboBoxExProtocol.SelectedIndex == 5)
            {
                // Index 5 is the Http item in LoadResources order.
                btnConfigProtocol.Enabled = false;
            }
            else if (comboBoxExProtocol.SelectedIndex != 7)
            {
                // The other protocol items turn Configure back on, so switching away from Http
                // restores it.
                btnConfigProtocol.Enabled = true;
            }
        }

        private void txtMacAddress_KeyDown(object sender, KeyEventArgs e)
        {
            // For digits and letters the Keys value equals the uppercase character code, so typing
            // lowercase a-f still compares as 'A'-'F'.
            char key = Convert.ToChar(e.KeyCode);

            // Keys outside 0-9 and A-F fall through to the second test. That test lets the numpad
            // digits, arrows, Home and End through and suppresses every other key, including the
            // 'V' of Ctrl+V.
            if (key != '0' && key != '1' && key != '2' && key != '3' && key != '4' && key != '5' && key != '6' && key != '7' && key != '8' && key != '9' && key != 'A' && key != 'B' && key != 'C' && key != 'D' && key != 'E' && key != 'F')
            {
                //if it is not 0-9, 10-numpad or one of the arrows, home and end, don't accept input
                if ((e.KeyCode < Keys.NumPad0 || e.KeyCode > Keys.NumPad9) && e.KeyCode != Keys.Left && e.KeyCode != Keys.Right && e.KeyCode != Keys.Up && e.KeyCode != Keys.Down && e.KeyCode != Keys.Home && e.KeyCode != Keys.End)
                    e.SuppressKeyPress = true; //"eats" the keystroke
            }

            // Paste is done by hand: 'V' is already suppressed above, and the clipboard text is
            // normalized first. Example: "00:0F:61:FB:AA:D9" becomes "00-0F-61-FB-AA-D9". Text
            // that yields no MAC leaves the field unchanged.
            if (e.Control && e.KeyCode == Keys.V)
            {
                e.SuppressKeyPress = true;

                // Clipboard content that is not text is ignored, and the keystroke stays
                // suppressed.
                if (Clipboard.ContainsText())
                {
                    string data = Clipboard.GetText();
                    data = data.Replace(":", "-");
                    string testValidMac = IsValidMac(data);

                    if (testValidMac != string.Empty)
                    {
                        // The previous contents are cleared before the normalized MAC is written.
                        txtMacAddress.Clear();
                        txtMacAddress.Text = testValidMac;
                    }
                }
            }
        }

        // This method works with both mac addresses which contain the dash -
        // 00-0F-61-FB-AA-D9
        // and without the dash:
        // 000F61FBAAD9
        public static string IsValidMac(string macAddress)
        {
            // Tries the dashed form first, then the 12-digit form, and returns the first substring
            // that matches, or an empty string. Matching is not anchored, so
            // "mac=00-0F-61-FB-AA-D9;" yields "00-0F-61-FB-AA-D9", while "00-0F-61" yields "".
            string result = "";

            Regex re = new Regex(@"([0-9a-fA-F][0-9a-fA-F]-){5}([0-9a-fA-F][0-9a-fA-F])",
                       RegexOptions.IgnoreCase);

            Match m = re.Match(macAddress);

            // Group 0 is the whole match, or an empty string when nothing matched.
            result = m.Groups[0].Value;

            // 17 is six hex pairs plus five dashes.
            if (result.Length == 17)
                return result;

            re = new Regex(@"([0-9a-fA-F][0-9a-fA-F]){5}([0-9a-fA-F][0-9a-fA-F])",
                RegexOptions.IgnoreCase);

            m = re.Match(macAddress);

            result = m.Groups[0].Value;

            // 12 is six hex pairs without separators; a failed match leaves result empty, and that
            // is returned below.
            if (result.Length == 12)
                return result;

            return result;
        }

        private void btnConfigProtocol_Click(object sender, EventArgs e)
        {
            // Passes the selected combo index, cast to ConnectionProtocol, to any JumpToProtocol
            // listener.
            if (JumpToProtocol != null)
                this.JumpToProtocol((Params.ConnectionProtocol)comboBoxExProtocol.SelectedIndex);

            return;
        }

        /// <summary>
        /// Allows for disabling txtbox that is second step in connection wizard for quick connect
        /// </summary>
        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                m_MultiEdit = value;
                if (m_MultiEdit == false)
                {
                    // Without multi-edit the checkbox column shrinks to 15. Turning multi-edit off
                    // does not re-enable txtName or call SetMultiEditCheckBoxes.
                    tableLayoutPanel1.ColumnStyles[0].Width = 15;
                }
                else
                {
                    // Multi-edit locks the name box; setting CsvMode, AdMode or ProfileMode
                    // afterwards can change that again.
                    txtName.Enabled = false;
                    tableLayoutPanel1.ColumnStyles[0].Width = 25;
                    // Passes this whole control and the flag to MultiEditHelper.
                    prileno.vRDCommonLib.Helper.MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
                }

            }
        }

        public bool ProfileMode
        {
            get { return m_ProfileMode; }
            set
            {
                m_ProfileMode = value;
                // Only re-enables the name box, so setting ProfileMode after MultiEdit undoes
                // MultiEdit's disabling of txtName.
                if (m_ProfileMode)
                    txtName.Enabled = true;
            }
        }
    }
}
