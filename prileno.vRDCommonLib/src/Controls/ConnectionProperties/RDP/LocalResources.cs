/*
 * A WinForms user control that edits the RDP local-resource settings held in a
 * ConnectionRDPParams: the keyboard combination mode, remote audio playback and recording, and
 * redirection of printer, clipboard, drives, PnP devices, serial ports and smart cards. The
 * constructor builds the layout, replaces the designer texts and combo items with resource
 * strings, creates a default params object, and hooks LostFocus on every nested control. The
 * Params getter copies the controls' current state into the held params object and returns it,
 * while the setter stores the given object and pushes its values into the controls. Hidden
 * CheckBoxX boxes in the first column carry "MultiEdit:" tags naming settings, and the MultiEdit
 * property resizes that column and passes the control to MultiEditHelper.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.RDP
{
    public class LocalResources : UserControl
    {
        private System.ComponentModel.IContainer components;
        private CheckBox cbPrinter;
        private TableLayoutPanel tableLayoutPanel1;
        private CheckBox cbClipboard;
        private CheckBox cbDiskDrives;
        private CheckBox cbPnpDevices;
        private CheckBox cbSerialPorts;
        private CheckBox cbSmartCards;
        private LabelX lblKeyboard;
        private LabelX lblRemoteAudioSettings;
        private LabelX lblRedirect;
        private Label lblKeyboardCombinations;
        private ComboBox cbKeyboardCombinations;
        private Label lblRemoteAudioPlayback;
        private Label lblRemoteAudioRecording;
        private ComboBox cbRemoteAudioPlayback;
        private ComboBox cbRemoteAudioRecording;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX9;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX6;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX7;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX8;
	    /// <summary>
	    /// Starts true, but the MultiEdit setter logic does not run at construction, so column 0
	    /// keeps its designer width of 25 until the property is assigned.
	    /// </summary>
	    private bool m_MultiEdit = true;
        public LocalResources()
        {
            InitializeComponent();
            // Must follow InitializeComponent because it writes into the controls created there;
            // the combo items it adds are what the Params setter's SelectedIndex assignments index
            // into.
            LoadResources();
            // Created before the focus handlers are hooked, so the Params getter reached from
            // ValueChanged always has an object to write into.
            m_Params = new ConnectionRDPParams();
            RegisterFocusLostHandlers(this.Controls);
        }
        /// <summary>
        /// Walks depth-first, hooking each child's children before the child itself; the user
        /// control itself is not hooked, only everything beneath it.
        /// </summary>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control ctl in controls)
            {
                RegisterFocusLostHandlers(ctl.Controls);
                ctl.LostFocus += ValueChanged;
            }
        }

        private void ValueChanged(object sender, EventArgs e)
        {
            // Reading Params runs its getter, which copies the control state into m_Params; the
            // returned value is discarded, so the only effect is that the held object is updated
            // on each focus loss.
            ConnectionRDPParams tmp = Params;
        }


        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.cbPrinter = new System.Windows.Forms.CheckBox();
            this.cbClipboard = new System.Windows.Forms.CheckBox();
            this.cbDiskDrives = new System.Windows.Forms.CheckBox();
            this.cbSerialPorts = new System.Windows.Forms.CheckBox();
            this.cbSmartCards = new System.Windows.Forms.CheckBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX9 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.cbPnpDevices = new System.Windows.Forms.CheckBox();
            this.lblKeyboard = new DevComponents.DotNetBar.LabelX();
            this.lblRemoteAudioSettings = new DevComponents.DotNetBar.LabelX();
            this.lblRedirect = new DevComponents.DotNetBar.LabelX();
            this.lblKeyboardCombinations = new System.Windows.Forms.Label();
            this.cbKeyboardCombinations = new System.Windows.Forms.ComboBox();
            this.lblRemoteAudioPlayback = new System.Windows.Forms.Label();
            this.lblRemoteAudioRecording = new System.Windows.Forms.Label();
            this.cbRemoteAudioPlayback = new System.Windows.Forms.ComboBox();
            this.cbRemoteAudioRecording = new System.Windows.Forms.ComboBox();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX6 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX7 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX8 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // cbPrinter
            // 
            this.cbPrinter.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbPrinter, 3);
            this.cbPrinter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbPrinter.Location = new System.Drawing.Point(28, 189);
            this.cbPrinter.Name = "cbPrinter";
            this.cbPrinter.Size = new System.Drawing.Size(605, 21);
            this.cbPrinter.TabIndex = 9;
            this.cbPrinter.Text = "Printer";
            // 
            // cbClipboard
            // 
            this.cbClipboard.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbClipboard, 3);
            this.cbClipboard.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbClipboard.Location = new System.Drawing.Point(28, 216);
            this.cbClipboard.Name = "cbClipboard";
            this.cbClipboard.Size = new System.Drawing.Size(605, 21);
            this.cbClipboard.TabIndex = 10;
            this.cbClipboard.Text = "Clipboard";
            // 
            // cbDiskDrives
            // 
            this.cbDiskDrives.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbDiskDrives, 3);
            this.cbDiskDrives.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbDiskDrives.Location = new System.Drawing.Point(28, 243);
            this.cbDiskDrives.Name = "cbDiskDrives";
            this.cbDiskDrives.Size = new System.Drawing.Size(605, 21);
            this.cbDiskDrives.TabIndex = 11;
            this.cbDiskDrives.Text = "Disk drives (Clipboard must also be selected)";
            this.cbDiskDrives.UseVisualStyleBackColor = true;
            // 
            // cbSerialPorts
            // 
            this.cbSerialPorts.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbSerialPorts, 3);
            this.cbSerialPorts.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbSerialPorts.Location = new System.Drawing.Point(28, 297);
            this.cbSerialPorts.Name = "cbSerialPorts";
            this.cbSerialPorts.Size = new System.Drawing.Size(605, 21);
            this.cbSerialPorts.TabIndex = 13;
            this.cbSerialPorts.Text = "Serial Ports";
            this.cbSerialPorts.UseVisualStyleBackColor = true;
            // 
            // cbSmartCards
            // 
            this.cbSmartCards.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbSmartCards, 3);
            this.cbSmartCards.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbSmartCards.Location = new System.Drawing.Point(28, 324);
            this.cbSmartCards.Name = "cbSmartCards";
            this.cbSmartCards.Size = new System.Drawing.Size(605, 21);
            this.cbSmartCards.TabIndex = 14;
            this.cbSmartCards.Text = "Smart cards";
            this.cbSmartCards.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 267F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX9, 0, 11);
            this.tableLayoutPanel1.Controls.Add(this.cbPrinter, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.cbClipboard, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.cbDiskDrives, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.cbPnpDevices, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.cbSerialPorts, 1, 10);
            this.tableLayoutPanel1.Controls.Add(this.cbSmartCards, 1, 11);
            this.tableLayoutPanel1.Controls.Add(this.lblKeyboard, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblRemoteAudioSettings, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.lblRedirect, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.lblKeyboardCombinations, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.cbKeyboardCombinations, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblRemoteAudioPlayback, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.lblRemoteAudioRecording, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.cbRemoteAudioPlayback, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.cbRemoteAudioRecording, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX6, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX7, 0, 9);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX8, 0, 10);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(4);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 13;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(636, 435);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // checkBoxX9
            // 
            this.checkBoxX9.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX9.BackgroundStyle.Class = "";
            this.checkBoxX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX9.Location = new System.Drawing.Point(3, 324);
            this.checkBoxX9.Name = "checkBoxX9";
            this.checkBoxX9.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX9.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX9.TabIndex = 23;
            this.checkBoxX9.Tag = "MultiEdit:RDPSmartCard";
            this.checkBoxX9.TextVisible = false;
            this.checkBoxX9.Visible = false;
            // 
            // cbPnpDevices
            // 
            this.cbPnpDevices.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbPnpDevices, 3);
            this.cbPnpDevices.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbPnpDevices.Location = new System.Drawing.Point(28, 270);
            this.cbPnpDevices.Name = "cbPnpDevices";
            this.cbPnpDevices.Size = new System.Drawing.Size(605, 21);
            this.cbPnpDevices.TabIndex = 12;
            this.cbPnpDevices.Text = "Supported Plug and Play (PnP) devices";
            this.cbPnpDevices.UseVisualStyleBackColor = true;
            // 
            // lblKeyboard
            // 
            // 
            // 
            // 
            this.lblKeyboard.BackgroundStyle.Class = "";
            this.lblKeyboard.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblKeyboard, 4);
            this.lblKeyboard.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblKeyboard.Font = new System.Drawing.Font("Tahoma", 9.75F);
            this.lblKeyboard.Location = new System.Drawing.Point(3, 3);
            this.lblKeyboard.Name = "lblKeyboard";
            this.lblKeyboard.Size = new System.Drawing.Size(630, 29);
            this.lblKeyboard.TabIndex = 0;
            this.lblKeyboard.Text = "Keyboard";
            // 
            // lblRemoteAudioSettings
            // 
            // 
            // 
            // 
            this.lblRemoteAudioSettings.BackgroundStyle.Class = "";
            this.lblRemoteAudioSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblRemoteAudioSettings, 4);
            this.lblRemoteAudioSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblRemoteAudioSettings.Font = new System.Drawing.Font("Tahoma", 9.75F);
            this.lblRemoteAudioSettings.Location = new System.Drawing.Point(4, 66);
            this.lblRemoteAudioSettings.Margin = new System.Windows.Forms.Padding(4);
            this.lblRemoteAudioSettings.Name = "lblRemoteAudioSettings";
            this.lblRemoteAudioSettings.Size = new System.Drawing.Size(628, 27);
            this.lblRemoteAudioSettings.TabIndex = 3;
            this.lblRemoteAudioSettings.Text = "Remote audio settings";
            // 
            // lblRedirect
            // 
            // 
            // 
            // 
            this.lblRedirect.BackgroundStyle.Class = "";
            this.lblRedirect.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblRedirect, 4);
            this.lblRedirect.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblRedirect.Font = new System.Drawing.Font("Tahoma", 9.75F);
            this.lblRedirect.Location = new System.Drawing.Point(3, 154);
            this.lblRedirect.Name = "lblRedirect";
            this.lblRedirect.Size = new System.Drawing.Size(630, 29);
            this.lblRedirect.TabIndex = 8;
            this.lblRedirect.Text = "Redirect the following";
            // 
            // lblKeyboardCombinations
            // 
            this.lblKeyboardCombinations.AutoSize = true;
            this.lblKeyboardCombinations.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblKeyboardCombinations.Location = new System.Drawing.Point(28, 35);
            this.lblKeyboardCombinations.Name = "lblKeyboardCombinations";
            this.lblKeyboardCombinations.Size = new System.Drawing.Size(261, 27);
            this.lblKeyboardCombinations.TabIndex = 1;
            this.lblKeyboardCombinations.Text = "Apply Window key combinations (for example Alt+Tab):";
            this.lblKeyboardCombinations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cbKeyboardCombinations
            // 
            this.cbKeyboardCombinations.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbKeyboardCombinations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbKeyboardCombinations.FormattingEnabled = true;
            this.cbKeyboardCombinations.Location = new System.Drawing.Point(295, 38);
            this.cbKeyboardCombinations.Name = "cbKeyboardCombinations";
            this.cbKeyboardCombinations.Size = new System.Drawing.Size(330, 21);
            this.cbKeyboardCombinations.TabIndex = 2;
            // 
            // lblRemoteAudioPlayback
            // 
            this.lblRemoteAudioPlayback.AutoSize = true;
            this.lblRemoteAudioPlayback.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblRemoteAudioPlayback.Location = new System.Drawing.Point(28, 97);
            this.lblRemoteAudioPlayback.Name = "lblRemoteAudioPlayback";
            this.lblRemoteAudioPlayback.Size = new System.Drawing.Size(261, 27);
            this.lblRemoteAudioPlayback.TabIndex = 4;
            this.lblRemoteAudioPlayback.Text = "Remote audio playback:";
            this.lblRemoteAudioPlayback.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblRemoteAudioRecording
            // 
            this.lblRemoteAudioRecording.AutoSize = true;
            this.lblRemoteAudioRecording.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblRemoteAudioRecording.Location = new System.Drawing.Point(28, 124);
            this.lblRemoteAudioRecording.Name = "lblRemoteAudioRecording";
            this.lblRemoteAudioRecording.Size = new System.Drawing.Size(261, 27);
            this.lblRemoteAudioRecording.TabIndex = 6;
            this.lblRemoteAudioRecording.Text = "Remote audio recording:";
            this.lblRemoteAudioRecording.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cbRemoteAudioPlayback
            // 
            this.cbRemoteAudioPlayback.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbRemoteAudioPlayback.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbRemoteAudioPlayback.FormattingEnabled = true;
            this.cbRemoteAudioPlayback.Location = new System.Drawing.Point(295, 100);
            this.cbRemoteAudioPlayback.Name = "cbRemoteAudioPlayback";
            this.cbRemoteAudioPlayback.Size = new System.Drawing.Size(330, 21);
            this.cbRemoteAudioPlayback.TabIndex = 5;
            // 
            // cbRemoteAudioRecording
            // 
            this.cbRemoteAudioRecording.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbRemoteAudioRecording.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbRemoteAudioRecording.FormattingEnabled = true;
            this.cbRemoteAudioRecording.Location = new System.Drawing.Point(295, 127);
            this.cbRemoteAudioRecording.Name = "cbRemoteAudioRecording";
            this.cbRemoteAudioRecording.Size = new System.Drawing.Size(330, 21);
            this.cbRemoteAudioRecording.TabIndex = 7;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX2.TabIndex = 16;
            this.checkBoxX2.Tag = "MultiEdit:RDPKeyboardMode";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 100);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX1.TabIndex = 15;
            this.checkBoxX1.Tag = "MultiEdit:RDPRemoteAudioPlayback";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // 
            // checkBoxX3
            // 
            this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX3.BackgroundStyle.Class = "";
            this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX3.Location = new System.Drawing.Point(3, 127);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX3.TabIndex = 17;
            this.checkBoxX3.Tag = "MultiEdit:RDPRemoteAudioRecording";
            this.checkBoxX3.TextVisible = false;
            this.checkBoxX3.Visible = false;
            // 
            // checkBoxX4
            // 
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 189);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX4.TabIndex = 18;
            this.checkBoxX4.Tag = "MultiEdit:RDPPrinter";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // 
            // checkBoxX5
            // 
            this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX5.BackgroundStyle.Class = "";
            this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX5.Location = new System.Drawing.Point(3, 216);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX5.TabIndex = 19;
            this.checkBoxX5.Tag = "MultiEdit:RDPClipBoard";
            this.checkBoxX5.TextVisible = false;
            this.checkBoxX5.Visible = false;
            // 
            // checkBoxX6
            // 
            this.checkBoxX6.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX6.BackgroundStyle.Class = "";
            this.checkBoxX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX6.Location = new System.Drawing.Point(3, 243);
            this.checkBoxX6.Name = "checkBoxX6";
            this.checkBoxX6.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX6.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX6.TabIndex = 20;
            this.checkBoxX6.Tag = "MultiEdit:RDPLocalDrives";
            this.checkBoxX6.TextVisible = false;
            this.checkBoxX6.Visible = false;
            // 
            // checkBoxX7
            // 
            this.checkBoxX7.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX7.BackgroundStyle.Class = "";
            this.checkBoxX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX7.Location = new System.Drawing.Point(3, 270);
            this.checkBoxX7.Name = "checkBoxX7";
            this.checkBoxX7.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX7.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX7.TabIndex = 21;
            this.checkBoxX7.Tag = "MultiEdit:RDPPlugAndPlayDevices";
            this.checkBoxX7.TextVisible = false;
            this.checkBoxX7.Visible = false;
            // 
            // checkBoxX8
            // 
            this.checkBoxX8.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            // 
            // 
            // 
            this.checkBoxX8.BackgroundStyle.Class = "";
            this.checkBoxX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX8.Location = new System.Drawing.Point(3, 297);
            this.checkBoxX8.Name = "checkBoxX8";
            this.checkBoxX8.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX8.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.checkBoxX8.TabIndex = 22;
            this.checkBoxX8.Tag = "MultiEdit:RDPSerial";
            this.checkBoxX8.TextVisible = false;
            this.checkBoxX8.Visible = false;
            // 
            // LocalResources
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "LocalResources";
            this.Size = new System.Drawing.Size(636, 435);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                m_MultiEdit = value;
                if (m_MultiEdit)
                {
                    // 25 matches the designer width of column 0, which holds the 19-pixel-wide
                    // CheckBoxX boxes.
                    this.tableLayoutPanel1.ColumnStyles[0].Width = 25;
                    MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
                }
                else
                {
                    // MultiEditHelper is called only when MultiEdit is true; this branch only
                    // narrows the column.
                    this.tableLayoutPanel1.ColumnStyles[0].Width = 15;
                }
            }
        }

        private void LoadResources()
        {
            lblRedirect.Text = Properties.Resources.ConnectionProperties_LabelRedirectTheFollowing_Text;

            lblKeyboard.Text = Properties.Resources.ConnectionRDPProperties_GroupBoxKeyboard_Text;

            lblKeyboardCombinations.Text = Properties.Resources.ConnectionRDPProperties_LabelKeyboard_Text;
            // Item order sets the index-to-enum mapping used by Params: for example, the third
            // item (index 2) is read back as (RDPKeyboardMode)2.
            cbKeyboardCombinations.Items.Clear();
            cbKeyboardCombinations.Items.Add(Properties.Resources.ConnectionRDPProperties_Keyboard_ApplyLocally_Text);
            cbKeyboardCombinations.Items.Add(Properties.Resources.ConnectionRDPProperties_Keyboard_ApplyRemote_Text);
            cbKeyboardCombinations.Items.Add(Properties.Resources.ConnectionRDPProperties_Keyboard_OnlyInFullScreen_Text);

            lblRemoteAudioSettings.Text = Properties.Resources.ConnectionProperties_LabelAudioSettings_Text;

            cbRemoteAudioPlayback.Items.Clear();
            cbRemoteAudioPlayback.Items.Add(Properties.Resources.ConnectionRDPProperties_RemoteAudio_Redirect_Text);
            cbRemoteAudioPlayback.Items.Add(Properties.Resources.ConnectionRDPProperties_RemoteAudio_PlayOnServer_Text);
            cbRemoteAudioPlayback.Items.Add(Properties.Resources.ConnectionRDPProperties_RemoteAudio_None_Text);
            lblRemoteAudioPlayback.Text = Properties.Resources.ConnectionProperties_LabelAudioPlayback_Text;

            lblRemoteAudioRecording.Text = Properties.Resources.ConnectionProperties_LabelAudioRecording_Text;
            // Only two items are added, so valid recording indices are 0 and 1.
            cbRemoteAudioRecording.Items.Clear();
            cbRemoteAudioRecording.Items.Add(Properties.Resources.ConnectionRDPProperties_AudioRecording_RecordFromThisComputer);
            cbRemoteAudioRecording.Items.Add(Properties.Resources.ConnectionRDPProperties_AudioRecording_DoNotRecord);
            
            cbPrinter.Text = Properties.Resources.ConnectionRDPProperties_CheckBoxPrinter_Text;
            cbClipboard.Text = Properties.Resources.ConnectionRDPProperties_CheckBoxClipboard_Text;
            cbDiskDrives.Text = Properties.Resources.ConnectionRDPProperties_CheckBoxLocalDrives_Text;
            cbPnpDevices.Text = Properties.Resources.ConnectionRDPProperties_CheckBoxPlugAndPlay_Text;
            cbSerialPorts.Text = Properties.Resources.ConnectionRDPProperties_CheckBoxSerial_Text;
            cbSmartCards.Text = Properties.Resources.ConnectionRDPProperties_CheckBoxSmartCard_Text;
        }
        /// <summary>
        /// Shared by the getter, the setter and ValueChanged; after the setter runs it is the
        /// caller's own instance.
        /// </summary>
        private ConnectionRDPParams m_Params;
        public ConnectionRDPParams Params
        {
            get
            {
                // If no item is selected, SelectedIndex is -1 and that value is cast to the enum
                // as is.
                m_Params.KeyboardMode = (RDPKeyboardMode)cbKeyboardCombinations.SelectedIndex;
                m_Params.RemoteAudioPlayback = (RDPRemoteAudioPlayback)cbRemoteAudioPlayback.SelectedIndex;
                m_Params.RemoteAudioRecording = (RDPRemoteAudioRecording)cbRemoteAudioRecording.SelectedIndex;
                m_Params.Printer = cbPrinter.Checked;
                m_Params.ClipBoard = cbClipboard.Checked;
                m_Params.LocalDrives = cbDiskDrives.Checked;
                m_Params.PlugAndPlayDevices = cbPnpDevices.Checked;
                m_Params.Serial = cbSerialPorts.Checked;
                m_Params.SmartCard = cbSmartCards.Checked;

                return m_Params;
            }
            set
            {
                // The reference is kept rather than copied, so later getter calls and focus-loss
                // updates write into the caller's object.
                m_Params = value;
                // An enum value at or above the item count makes this assignment throw
                // ArgumentOutOfRangeException. For example, RemoteAudioRecording 2 would throw,
                // because only two recording items exist.
                cbKeyboardCombinations.SelectedIndex = (int)value.KeyboardMode;
                cbRemoteAudioPlayback.SelectedIndex = (int)value.RemoteAudioPlayback;
                cbRemoteAudioRecording.SelectedIndex = (int)value.RemoteAudioRecording;
                cbPrinter.Checked = m_Params.Printer;
                cbClipboard.Checked = m_Params.ClipBoard;
                cbDiskDrives.Checked = m_Params.LocalDrives;
                cbPnpDevices.Checked = m_Params.PlugAndPlayDevices;
                cbSerialPorts.Checked = m_Params.Serial;
                cbSmartCards.Checked = m_Params.SmartCard;
            }
        }
    }
}
