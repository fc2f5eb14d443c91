/*
 * Builds a diagnostic panel that reads the installed RDP, ICA, VNC and SSH/Telnet clients, the
 * per-application browser emulation registry value, OS and application data, licence support data
 * and the monitor setup. Each result is shown as a status image plus detail text in a fixed table.
 * The constructor loads the status images in index order and then runs Check, which rewrites every
 * row and decides which Fix buttons are visible. The Fix handlers change the machine (register a
 * DLL with regsvr32, write an embedded putty.exe, set or delete a registry value) and then call
 * Check again to redraw. The HTTP Fix handler takes its branch from the button text that Check
 * left behind, and the copy buttons export whatever the last Check wrote into the labels and the
 * display image.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Security.Principal;
using System.IO;
using System.Reflection;
using Microsoft.Win32;
using prileno.vRDCommonLib;
using prileno.vCCAPI.Resources;
using System.Drawing;
using prileno.vCCCommonLib.Helper;
using prileno.WinCommonLibC.MultiMonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.ModuleAccess;


namespace prileno.vRDControls.DockControls {
   /// <summary>
   /// A docked panel that shows one table row per component and offers Fix buttons for VNC, SSH and
   /// the HTTP browser emulation. Check fills every row, and each Fix handler runs Check again
   /// afterwards.
   /// </summary>
   public class ComponentCheckControl : UserControl, IFloatExtension {

      /// <summary>
      /// Container for designer components that need disposal, here the ImageList. Dispose releases
      /// it together with the control.
      /// </summary>
      private System.ComponentModel.IContainer components;
      private DevComponents.DotNetBar.PanelEx panelEx1;
      private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
      private DevComponents.DotNetBar.LabelX labelXClient;
      private DevComponents.DotNetBar.LabelX labelXICA;
      private DevComponents.DotNetBar.LabelX labelXRDP;
      private System.Windows.Forms.Panel panel5;
      private System.Windows.Forms.Panel panel4;
      private System.Windows.Forms.Panel panel3;
      private System.Windows.Forms.Panel panel2;
      private System.Windows.Forms.Panel panel1;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImageRDP;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImageICA;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImageClient;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImageSSH;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImageVNC;
      private DevComponents.DotNetBar.LabelX labelXRDPDetails;
      private DevComponents.DotNetBar.LabelX labelXSSHDetails;
      private DevComponents.DotNetBar.LabelX labelXVNCDetails;
      private DevComponents.DotNetBar.LabelX labelXICADetails;
      /// <summary>
      /// Source of every status image in the table. It is empty after InitializeComponent and is
      /// filled by the constructor, and Check picks images by index only, so an index above 3 would
      /// throw.
      /// </summary>
      private System.Windows.Forms.ImageList imageList1;
      private DevComponents.DotNetBar.LabelX labelXvRD;
      private System.Windows.Forms.Panel panel6;
      private DevComponents.DotNetBar.LabelX labelXClientDetails;
      private DevComponents.DotNetBar.LabelX labelXSupport;
      private System.Windows.Forms.Panel panel7;
      private DevComponents.DotNetBar.LabelX labelXSupportDetails;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImageSupport;
      private DevComponents.DotNetBar.LabelX labelXvRDDetails;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImagevRD;
      private System.Windows.Forms.Panel panel8;
      private DevComponents.DotNetBar.LabelX labelXSSH;
      /// <summary>
      /// Hidden by default. Check shows it only for a missing SSH client or a build that fails the
      /// build test.
      /// </summary>
      private DevComponents.DotNetBar.ButtonX buttonXFixSSH;
      private System.Windows.Forms.Panel panel9;
      /// <summary>
      /// Hidden by default. Check shows it only when no VNC version could be read.
      /// </summary>
      private DevComponents.DotNetBar.ButtonX buttonXFixVNC;
      private DevComponents.DotNetBar.LabelX labelXVNC;
      private System.Windows.Forms.Panel panel10;
      private DevComponents.DotNetBar.ButtonX buttonXCopyToClipboard;
      private DevComponents.DotNetBar.LabelX labelXDisplayConfig;
      private System.Windows.Forms.Panel panel11;
      private DevComponents.DotNetBar.LabelX labelXDisplayConfigDetails;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImageDisplayConfig;
      private System.Windows.Forms.Panel panel12;
      private MonitorSetupDisplay monitorSetupDisplay1;
      private DevComponents.DotNetBar.ButtonX buttonXCopyImage;
      private System.Windows.Forms.Panel panel14;
      private DevComponents.DotNetBar.LabelX labelXHttpDetails;
      private DevComponents.DotNetBar.Controls.ReflectionImage reflectionImageHttp;
      private System.Windows.Forms.Panel panel13;
      private DevComponents.DotNetBar.LabelX labelXHttp;
      /// <summary>
      /// Hidden by default. Check shows it when the browser version can be read and hides it when
      /// that read fails. Its text doubles as the state for buttonXFixHttp_Click.
      /// </summary>
      private DevComponents.DotNetBar.ButtonX buttonXFixHttp;

      #region IFloatExtension
      /// <summary>
      /// Backing field for FloatWindowIcon. It stays null until a caller assigns an icon, and this
      /// class never reads it except through the property.
      /// </summary>
      private Icon m_Icon = null;
      #endregion


      /// <summary>
      /// Releases the components container only on an explicit Dispose (disposing true), not from
      /// the finalizer path. The base call then disposes the child controls.
      /// </summary>
      protected override void Dispose(bool disposing) {
         if(disposing && (components != null)) {
            components.Dispose();
         }
         base.Dispose(disposing);
      }

      #region Windows Form Designer generated code

      /// <summary>
      /// Required method for Designer support - do not modify
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent() {
         this.components = new System.ComponentModel.Container();
         this.panelEx1 = new DevComponents.DotNetBar.PanelEx();
         this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
         this.panel14 = new System.Windows.Forms.Panel();
         this.labelXHttpDetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImageHttp = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.panel13 = new System.Windows.Forms.Panel();
         this.labelXHttp = new DevComponents.DotNetBar.LabelX();
         this.buttonXFixHttp = new DevComponents.DotNetBar.ButtonX();
         this.labelXDisplayConfig = new DevComponents.DotNetBar.LabelX();
         this.panel11 = new System.Windows.Forms.Panel();
         this.monitorSetupDisplay1 = new prileno.WinCommonLibC.MultiMonLib.MonitorSetupDisplay();
         this.panel12 = new System.Windows.Forms.Panel();
         this.labelXDisplayConfigDetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImageDisplayConfig = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.labelXSupport = new DevComponents.DotNetBar.LabelX();
         this.labelXvRD = new DevComponents.DotNetBar.LabelX();
         this.panel5 = new System.Windows.Forms.Panel();
         this.labelXClientDetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImageClient = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.panel4 = new System.Windows.Forms.Panel();
         this.labelXSSHDetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImageSSH = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.panel3 = new System.Windows.Forms.Panel();
         this.labelXVNCDetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImageVNC = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.panel2 = new System.Windows.Forms.Panel();
         this.labelXICADetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImageICA = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.labelXClient = new DevComponents.DotNetBar.LabelX();
         this.labelXICA = new DevComponents.DotNetBar.LabelX();
         this.labelXRDP = new DevComponents.DotNetBar.LabelX();
         this.panel1 = new System.Windows.Forms.Panel();
         this.labelXRDPDetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImageRDP = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.panel6 = new System.Windows.Forms.Panel();
         this.labelXvRDDetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImagevRD = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.panel7 = new System.Windows.Forms.Panel();
         this.labelXSupportDetails = new DevComponents.DotNetBar.LabelX();
         this.reflectionImageSupport = new DevComponents.DotNetBar.Controls.ReflectionImage();
         this.panel8 = new System.Windows.Forms.Panel();
         this.labelXSSH = new DevComponents.DotNetBar.LabelX();
         this.buttonXFixSSH = new DevComponents.DotNetBar.ButtonX();
         this.panel9 = new System.Windows.Forms.Panel();
         this.labelXVNC = new DevComponents.DotNetBar.LabelX();
         this.buttonXFixVNC = new DevComponents.DotNetBar.ButtonX();
         this.panel10 = new System.Windows.Forms.Panel();
         this.buttonXCopyImage = new DevComponents.DotNetBar.ButtonX();
         this.buttonXCopyToClipboard = new DevComponents.DotNetBar.ButtonX();
         this.imageList1 = new System.Windows.Forms.ImageList(this.components);
         this.panelEx1.SuspendLayout();
         this.tableLayoutPanel1.SuspendLayout();
         this.panel14.SuspendLayout();
         this.panel13.SuspendLayout();
         this.panel11.SuspendLayout();
         this.panel12.SuspendLayout();
         this.panel5.SuspendLayout();
         this.panel4.SuspendLayout();
         this.panel3.SuspendLayout();
         this.panel2.SuspendLayout();
         this.panel1.SuspendLayout();
         this.panel6.SuspendLayout();
         this.panel7.SuspendLayout();
         this.panel8.SuspendLayout();
         this.panel9.SuspendLayout();
         this.panel10.SuspendLayout();
         this.SuspendLayout();
         // 
         // panelEx1
         // 
         this.panelEx1.AutoScroll = true;
         this.panelEx1.AutoSize = true;
         this.panelEx1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
         this.panelEx1.CanvasColor = System.Drawing.SystemColors.Control;
         this.panelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
         this.panelEx1.Controls.Add(this.tableLayoutPanel1);
         this.panelEx1.Controls.Add(this.panel10);
         this.panelEx1.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panelEx1.Location = new System.Drawing.Point(0, 0);
         this.panelEx1.Name = "panelEx1";
         this.panelEx1.Size = new System.Drawing.Size(838, 835);
         this.panelEx1.Style.Alignment = System.Drawing.StringAlignment.Center;
         this.panelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
         this.panelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
         this.panelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
         this.panelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
         this.panelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
         this.panelEx1.Style.GradientAngle = 90;
         this.panelEx1.TabIndex = 0;
         // 
         // tableLayoutPanel1
         // 
         this.tableLayoutPanel1.AutoScroll = true;
         this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
         this.tableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Single;
         this.tableLayoutPanel1.ColumnCount = 2;
         this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150F));
         this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
         this.tableLayoutPanel1.Controls.Add(this.panel14, 1, 4);
         this.tableLayoutPanel1.Controls.Add(this.panel13, 0, 4);
         this.tableLayoutPanel1.Controls.Add(this.labelXDisplayConfig, 0, 8);
         this.tableLayoutPanel1.Controls.Add(this.panel11, 1, 8);
         this.tableLayoutPanel1.Controls.Add(this.labelXSupport, 0, 7);
         this.tableLayoutPanel1.Controls.Add(this.labelXvRD, 0, 6);
         this.tableLayoutPanel1.Controls.Add(this.panel5, 1, 5);
         this.tableLayoutPanel1.Controls.Add(this.panel4, 1, 3);
         this.tableLayoutPanel1.Controls.Add(this.panel3, 1, 2);
         this.tableLayoutPanel1.Controls.Add(this.panel2, 1, 1);
         this.tableLayoutPanel1.Controls.Add(this.labelXClient, 0, 5);
         this.tableLayoutPanel1.Controls.Add(this.labelXICA, 0, 1);
         this.tableLayoutPanel1.Controls.Add(this.labelXRDP, 0, 0);
         this.tableLayoutPanel1.Controls.Add(this.panel1, 1, 0);
         this.tableLayoutPanel1.Controls.Add(this.panel6, 1, 6);
         this.tableLayoutPanel1.Controls.Add(this.panel7, 1, 7);
         this.tableLayoutPanel1.Controls.Add(this.panel8, 0, 3);
         this.tableLayoutPanel1.Controls.Add(this.panel9, 0, 2);
         this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
         this.tableLayoutPanel1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize;
         this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
         this.tableLayoutPanel1.Name = "tableLayoutPanel1";
         this.tableLayoutPanel1.RowCount = 9;
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 90F));
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
         this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
         this.tableLayoutPanel1.Size = new System.Drawing.Size(838, 780);
         this.tableLayoutPanel1.TabIndex = 0;
         // 
         // panel14
         // 
         this.panel14.AutoScroll = true;
         this.panel14.Controls.Add(this.labelXHttpDetails);
         this.panel14.Controls.Add(this.reflectionImageHttp);
         this.panel14.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel14.Location = new System.Drawing.Point(155, 288);
         this.panel14.Name = "panel14";
         this.panel14.Padding = new System.Windows.Forms.Padding(8);
         this.panel14.Size = new System.Drawing.Size(679, 64);
         this.panel14.TabIndex = 24;
         // 
         // labelXHttpDetails
         // 
         this.labelXHttpDetails.BackgroundStyle.Class = "";
         this.labelXHttpDetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXHttpDetails.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXHttpDetails.Font = new System.Drawing.Font("Tahoma", 8.25F);
         this.labelXHttpDetails.Location = new System.Drawing.Point(78, 8);
         this.labelXHttpDetails.Name = "labelXHttpDetails";
         this.labelXHttpDetails.Size = new System.Drawing.Size(593, 48);
         this.labelXHttpDetails.TabIndex = 3;
         this.labelXHttpDetails.Text = "HTTP/S Details";
         // 
         // reflectionImageHttp
         // 
         this.reflectionImageHttp.BackgroundStyle.Class = "";
         this.reflectionImageHttp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImageHttp.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImageHttp.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImageHttp.Location = new System.Drawing.Point(8, 8);
         this.reflectionImageHttp.Name = "reflectionImageHttp";
         this.reflectionImageHttp.Size = new System.Drawing.Size(70, 48);
         this.reflectionImageHttp.TabIndex = 2;
         // 
         // panel13
         // 
         this.panel13.Controls.Add(this.labelXHttp);
         this.panel13.Controls.Add(this.buttonXFixHttp);
         this.panel13.Location = new System.Drawing.Point(1, 285);
         this.panel13.Margin = new System.Windows.Forms.Padding(0);
         this.panel13.Name = "panel13";
         this.panel13.Size = new System.Drawing.Size(150, 70);
         this.panel13.TabIndex = 20;
         // 
         // labelXHttp
         // 
         this.labelXHttp.BackgroundStyle.Class = "";
         this.labelXHttp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXHttp.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXHttp.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXHttp.Location = new System.Drawing.Point(0, 0);
         this.labelXHttp.Name = "labelXHttp";
         this.labelXHttp.Size = new System.Drawing.Size(150, 47);
         this.labelXHttp.TabIndex = 19;
         this.labelXHttp.Text = "HTTP/S";
         this.labelXHttp.TextAlignment = System.Drawing.StringAlignment.Center;
         // 
         // buttonXFixHttp
         // 
         this.buttonXFixHttp.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
         this.buttonXFixHttp.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
         this.buttonXFixHttp.Dock = System.Windows.Forms.DockStyle.Bottom;
         this.buttonXFixHttp.Location = new System.Drawing.Point(0, 47);
         this.buttonXFixHttp.Name = "buttonXFixHttp";
         this.buttonXFixHttp.Size = new System.Drawing.Size(150, 23);
         this.buttonXFixHttp.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
         this.buttonXFixHttp.TabIndex = 18;
         this.buttonXFixHttp.Text = "Fix";
         this.buttonXFixHttp.Visible = false;
         this.buttonXFixHttp.Click += new System.EventHandler(this.buttonXFixHttp_Click);
         // 
         // labelXDisplayConfig
         // 
         this.labelXDisplayConfig.BackgroundStyle.Class = "";
         this.labelXDisplayConfig.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXDisplayConfig.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXDisplayConfig.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXDisplayConfig.Location = new System.Drawing.Point(4, 592);
         this.labelXDisplayConfig.Name = "labelXDisplayConfig";
         this.labelXDisplayConfig.Size = new System.Drawing.Size(144, 184);
         this.labelXDisplayConfig.TabIndex = 23;
         this.labelXDisplayConfig.Text = "Display Config";
         this.labelXDisplayConfig.TextAlignment = System.Drawing.StringAlignment.Center;
         this.labelXDisplayConfig.WordWrap = true;
         // 
         // panel11
         // 
         this.panel11.Controls.Add(this.monitorSetupDisplay1);
         this.panel11.Controls.Add(this.panel12);
         this.panel11.Controls.Add(this.reflectionImageDisplayConfig);
         this.panel11.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel11.Location = new System.Drawing.Point(155, 592);
         this.panel11.Name = "panel11";
         this.panel11.Padding = new System.Windows.Forms.Padding(8);
         this.panel11.Size = new System.Drawing.Size(679, 184);
         this.panel11.TabIndex = 22;
         // 
         // monitorSetupDisplay1
         // 
         this.monitorSetupDisplay1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                     | System.Windows.Forms.AnchorStyles.Right)));
         this.monitorSetupDisplay1.BackColor = System.Drawing.Color.Transparent;
         this.monitorSetupDisplay1.Location = new System.Drawing.Point(392, 1);
         this.monitorSetupDisplay1.MultiSelect = false;
         this.monitorSetupDisplay1.Name = "monitorSetupDisplay1";
         this.monitorSetupDisplay1.Size = new System.Drawing.Size(284, 173);
         this.monitorSetupDisplay1.TabIndex = 7;
         // 
         // panel12
         // 
         this.panel12.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                     | System.Windows.Forms.AnchorStyles.Left)
                     | System.Windows.Forms.AnchorStyles.Right)));
         this.panel12.AutoScroll = true;
         this.panel12.Controls.Add(this.labelXDisplayConfigDetails);
         this.panel12.Location = new System.Drawing.Point(78, 8);
         this.panel12.Name = "panel12";
         this.panel12.Size = new System.Drawing.Size(308, 166);
         this.panel12.TabIndex = 6;
         // 
         // labelXDisplayConfigDetails
         // 
         this.labelXDisplayConfigDetails.AutoSize = true;
         this.labelXDisplayConfigDetails.BackgroundStyle.Class = "";
         this.labelXDisplayConfigDetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXDisplayConfigDetails.Font = new System.Drawing.Font("Tahoma", 8.25F);
         this.labelXDisplayConfigDetails.Location = new System.Drawing.Point(0, 0);
         this.labelXDisplayConfigDetails.Name = "labelXDisplayConfigDetails";
         this.labelXDisplayConfigDetails.Size = new System.Drawing.Size(108, 16);
         this.labelXDisplayConfigDetails.TabIndex = 5;
         this.labelXDisplayConfigDetails.Text = "Display Config Details";
         this.labelXDisplayConfigDetails.WordWrap = true;
         // 
         // reflectionImageDisplayConfig
         // 
         this.reflectionImageDisplayConfig.BackgroundStyle.Class = "";
         this.reflectionImageDisplayConfig.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImageDisplayConfig.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImageDisplayConfig.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImageDisplayConfig.Location = new System.Drawing.Point(8, 8);
         this.reflectionImageDisplayConfig.Name = "reflectionImageDisplayConfig";
         this.reflectionImageDisplayConfig.Size = new System.Drawing.Size(70, 168);
         this.reflectionImageDisplayConfig.TabIndex = 4;
         // 
         // labelXSupport
         // 
         this.labelXSupport.BackgroundStyle.Class = "";
         this.labelXSupport.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXSupport.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXSupport.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXSupport.Location = new System.Drawing.Point(4, 521);
         this.labelXSupport.Name = "labelXSupport";
         this.labelXSupport.Size = new System.Drawing.Size(144, 64);
         this.labelXSupport.TabIndex = 16;
         this.labelXSupport.Text = "Support";
         this.labelXSupport.TextAlignment = System.Drawing.StringAlignment.Center;
         // 
         // labelXvRD
         // 
         this.labelXvRD.BackgroundStyle.Class = "";
         this.labelXvRD.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXvRD.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXvRD.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXvRD.Location = new System.Drawing.Point(4, 430);
         this.labelXvRD.Name = "labelXvRD";
         this.labelXvRD.Size = new System.Drawing.Size(144, 84);
         this.labelXvRD.TabIndex = 14;
         this.labelXvRD.Text = "vRD";
         this.labelXvRD.TextAlignment = System.Drawing.StringAlignment.Center;
         // 
         // panel5
         // 
         this.panel5.AutoScroll = true;
         this.panel5.Controls.Add(this.labelXClientDetails);
         this.panel5.Controls.Add(this.reflectionImageClient);
         this.panel5.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel5.Location = new System.Drawing.Point(155, 359);
         this.panel5.Name = "panel5";
         this.panel5.Padding = new System.Windows.Forms.Padding(8);
         this.panel5.Size = new System.Drawing.Size(679, 64);
         this.panel5.TabIndex = 13;
         // 
         // labelXClientDetails
         // 
         this.labelXClientDetails.BackgroundStyle.Class = "";
         this.labelXClientDetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXClientDetails.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXClientDetails.Font = new System.Drawing.Font("Tahoma", 8.25F);
         this.labelXClientDetails.Location = new System.Drawing.Point(78, 8);
         this.labelXClientDetails.Name = "labelXClientDetails";
         this.labelXClientDetails.Size = new System.Drawing.Size(593, 48);
         this.labelXClientDetails.TabIndex = 5;
         this.labelXClientDetails.Text = "Client Details";
         // 
         // reflectionImageClient
         // 
         this.reflectionImageClient.BackgroundStyle.Class = "";
         this.reflectionImageClient.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImageClient.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImageClient.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImageClient.Location = new System.Drawing.Point(8, 8);
         this.reflectionImageClient.Name = "reflectionImageClient";
         this.reflectionImageClient.Size = new System.Drawing.Size(70, 48);
         this.reflectionImageClient.TabIndex = 2;
         // 
         // panel4
         // 
         this.panel4.AutoScroll = true;
         this.panel4.Controls.Add(this.labelXSSHDetails);
         this.panel4.Controls.Add(this.reflectionImageSSH);
         this.panel4.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel4.Location = new System.Drawing.Point(155, 217);
         this.panel4.Name = "panel4";
         this.panel4.Padding = new System.Windows.Forms.Padding(8);
         this.panel4.Size = new System.Drawing.Size(679, 64);
         this.panel4.TabIndex = 12;
         // 
         // labelXSSHDetails
         // 
         this.labelXSSHDetails.BackgroundStyle.Class = "";
         this.labelXSSHDetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXSSHDetails.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXSSHDetails.Font = new System.Drawing.Font("Tahoma", 8.25F);
         this.labelXSSHDetails.Location = new System.Drawing.Point(78, 8);
         this.labelXSSHDetails.Name = "labelXSSHDetails";
         this.labelXSSHDetails.Size = new System.Drawing.Size(593, 48);
         this.labelXSSHDetails.TabIndex = 3;
         this.labelXSSHDetails.Text = "SSH Details";
         // 
         // reflectionImageSSH
         // 
         this.reflectionImageSSH.BackgroundStyle.Class = "";
         this.reflectionImageSSH.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImageSSH.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImageSSH.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImageSSH.Location = new System.Drawing.Point(8, 8);
         this.reflectionImageSSH.Name = "reflectionImageSSH";
         this.reflectionImageSSH.Size = new System.Drawing.Size(70, 48);
         this.reflectionImageSSH.TabIndex = 2;
         // 
         // panel3
         // 
         this.panel3.AutoScroll = true;
         this.panel3.Controls.Add(this.labelXVNCDetails);
         this.panel3.Controls.Add(this.reflectionImageVNC);
         this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel3.Location = new System.Drawing.Point(155, 146);
         this.panel3.Name = "panel3";
         this.panel3.Padding = new System.Windows.Forms.Padding(8);
         this.panel3.Size = new System.Drawing.Size(679, 64);
         this.panel3.TabIndex = 11;
         // 
         // labelXVNCDetails
         // 
         this.labelXVNCDetails.BackgroundStyle.Class = "";
         this.labelXVNCDetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXVNCDetails.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXVNCDetails.Font = new System.Drawing.Font("Tahoma", 8.25F);
         this.labelXVNCDetails.Location = new System.Drawing.Point(78, 8);
         this.labelXVNCDetails.Name = "labelXVNCDetails";
         this.labelXVNCDetails.Size = new System.Drawing.Size(593, 48);
         this.labelXVNCDetails.TabIndex = 3;
         this.labelXVNCDetails.Text = "VNC Details";
         // 
         // reflectionImageVNC
         // 
         this.reflectionImageVNC.BackgroundStyle.Class = "";
         this.reflectionImageVNC.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImageVNC.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImageVNC.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImageVNC.Location = new System.Drawing.Point(8, 8);
         this.reflectionImageVNC.Name = "reflectionImageVNC";
         this.reflectionImageVNC.Size = new System.Drawing.Size(70, 48);
         this.reflectionImageVNC.TabIndex = 2;
         // 
         // panel2
         // 
         this.panel2.AutoScroll = true;
         this.panel2.AutoSize = true;
         this.panel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
         this.panel2.Controls.Add(this.labelXICADetails);
         this.panel2.Controls.Add(this.reflectionImageICA);
         this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel2.Location = new System.Drawing.Point(155, 75);
         this.panel2.Name = "panel2";
         this.panel2.Padding = new System.Windows.Forms.Padding(8);
         this.panel2.Size = new System.Drawing.Size(679, 64);
         this.panel2.TabIndex = 10;
         // 
         // labelXICADetails
         // 
         this.labelXICADetails.BackgroundStyle.Class = "";
         this.labelXICADetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXICADetails.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXICADetails.Font = new System.Drawing.Font("Tahoma", 8.25F);
         this.labelXICADetails.Location = new System.Drawing.Point(78, 8);
         this.labelXICADetails.Name = "labelXICADetails";
         this.labelXICADetails.Size = new System.Drawing.Size(593, 48);
         this.labelXICADetails.TabIndex = 2;
         this.labelXICADetails.Text = "ICA Details";
         // 
         // reflectionImageICA
         // 
         this.reflectionImageICA.BackgroundStyle.Class = "";
         this.reflectionImageICA.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImageICA.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImageICA.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImageICA.Location = new System.Drawing.Point(8, 8);
         this.reflectionImageICA.Name = "reflectionImageICA";
         this.reflectionImageICA.Size = new System.Drawing.Size(70, 48);
         this.reflectionImageICA.TabIndex = 1;
         // 
         // labelXClient
         // 
         this.labelXClient.BackgroundStyle.Class = "";
         this.labelXClient.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXClient.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXClient.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXClient.Location = new System.Drawing.Point(4, 359);
         this.labelXClient.Name = "labelXClient";
         this.labelXClient.Size = new System.Drawing.Size(144, 64);
         this.labelXClient.TabIndex = 8;
         this.labelXClient.Text = "Client";
         this.labelXClient.TextAlignment = System.Drawing.StringAlignment.Center;
         // 
         // labelXICA
         // 
         this.labelXICA.BackgroundStyle.Class = "";
         this.labelXICA.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXICA.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXICA.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXICA.Location = new System.Drawing.Point(4, 75);
         this.labelXICA.Name = "labelXICA";
         this.labelXICA.Size = new System.Drawing.Size(144, 64);
         this.labelXICA.TabIndex = 2;
         this.labelXICA.Text = "ICA";
         this.labelXICA.TextAlignment = System.Drawing.StringAlignment.Center;
         // 
         // labelXRDP
         // 
         this.labelXRDP.BackgroundStyle.Class = "";
         this.labelXRDP.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXRDP.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXRDP.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXRDP.Location = new System.Drawing.Point(4, 4);
         this.labelXRDP.Name = "labelXRDP";
         this.labelXRDP.Size = new System.Drawing.Size(144, 64);
         this.labelXRDP.TabIndex = 0;
         this.labelXRDP.Text = "RDP";
         this.labelXRDP.TextAlignment = System.Drawing.StringAlignment.Center;
         // 
         // panel1
         // 
         this.panel1.AutoScroll = true;
         this.panel1.Controls.Add(this.labelXRDPDetails);
         this.panel1.Controls.Add(this.reflectionImageRDP);
         this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel1.Location = new System.Drawing.Point(155, 4);
         this.panel1.Name = "panel1";
         this.panel1.Padding = new System.Windows.Forms.Padding(8);
         this.panel1.Size = new System.Drawing.Size(679, 64);
         this.panel1.TabIndex = 9;
         // 
         // labelXRDPDetails
         // 
         this.labelXRDPDetails.BackgroundStyle.Class = "";
         this.labelXRDPDetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXRDPDetails.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXRDPDetails.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXRDPDetails.Location = new System.Drawing.Point(78, 8);
         this.labelXRDPDetails.Name = "labelXRDPDetails";
         this.labelXRDPDetails.Size = new System.Drawing.Size(593, 48);
         this.labelXRDPDetails.TabIndex = 1;
         this.labelXRDPDetails.Text = "RDP Details";
         // 
         // reflectionImageRDP
         // 
         this.reflectionImageRDP.BackgroundStyle.Class = "";
         this.reflectionImageRDP.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImageRDP.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImageRDP.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImageRDP.Location = new System.Drawing.Point(8, 8);
         this.reflectionImageRDP.Name = "reflectionImageRDP";
         this.reflectionImageRDP.Size = new System.Drawing.Size(70, 48);
         this.reflectionImageRDP.TabIndex = 0;
         // 
         // panel6
         // 
         this.panel6.AutoScroll = true;
         this.panel6.AutoSize = true;
         this.panel6.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
         this.panel6.Controls.Add(this.labelXvRDDetails);
         this.panel6.Controls.Add(this.reflectionImagevRD);
         this.panel6.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel6.Location = new System.Drawing.Point(155, 430);
         this.panel6.Name = "panel6";
         this.panel6.Padding = new System.Windows.Forms.Padding(8);
         this.panel6.Size = new System.Drawing.Size(679, 84);
         this.panel6.TabIndex = 15;
         // 
         // labelXvRDDetails
         // 
         this.labelXvRDDetails.AutoSize = true;
         this.labelXvRDDetails.BackgroundStyle.Class = "";
         this.labelXvRDDetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXvRDDetails.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXvRDDetails.Font = new System.Drawing.Font("Tahoma", 8.25F);
         this.labelXvRDDetails.Location = new System.Drawing.Point(78, 8);
         this.labelXvRDDetails.Margin = new System.Windows.Forms.Padding(0);
         this.labelXvRDDetails.Name = "labelXvRDDetails";
         this.labelXvRDDetails.Size = new System.Drawing.Size(66, 16);
         this.labelXvRDDetails.TabIndex = 6;
         this.labelXvRDDetails.Text = "Client Details";
         // 
         // reflectionImagevRD
         // 
         this.reflectionImagevRD.BackgroundStyle.Class = "";
         this.reflectionImagevRD.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImagevRD.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImagevRD.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImagevRD.Location = new System.Drawing.Point(8, 8);
         this.reflectionImagevRD.Name = "reflectionImagevRD";
         this.reflectionImagevRD.Size = new System.Drawing.Size(70, 68);
         this.reflectionImagevRD.TabIndex = 3;
         // 
         // panel7
         // 
         this.panel7.AutoScroll = true;
         this.panel7.Controls.Add(this.labelXSupportDetails);
         this.panel7.Controls.Add(this.reflectionImageSupport);
         this.panel7.Dock = System.Windows.Forms.DockStyle.Fill;
         this.panel7.Location = new System.Drawing.Point(155, 521);
         this.panel7.Name = "panel7";
         this.panel7.Padding = new System.Windows.Forms.Padding(8);
         this.panel7.Size = new System.Drawing.Size(679, 64);
         this.panel7.TabIndex = 17;
         // 
         // labelXSupportDetails
         // 
         this.labelXSupportDetails.BackgroundStyle.Class = "";
         this.labelXSupportDetails.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXSupportDetails.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXSupportDetails.Font = new System.Drawing.Font("Tahoma", 8.25F);
         this.labelXSupportDetails.Location = new System.Drawing.Point(78, 8);
         this.labelXSupportDetails.Name = "labelXSupportDetails";
         this.labelXSupportDetails.Size = new System.Drawing.Size(593, 48);
         this.labelXSupportDetails.TabIndex = 5;
         this.labelXSupportDetails.Text = "Support Details";
         // 
         // reflectionImageSupport
         // 
         this.reflectionImageSupport.BackgroundStyle.Class = "";
         this.reflectionImageSupport.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.reflectionImageSupport.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center;
         this.reflectionImageSupport.Dock = System.Windows.Forms.DockStyle.Left;
         this.reflectionImageSupport.Location = new System.Drawing.Point(8, 8);
         this.reflectionImageSupport.Name = "reflectionImageSupport";
         this.reflectionImageSupport.Size = new System.Drawing.Size(70, 48);
         this.reflectionImageSupport.TabIndex = 4;
         // 
         // panel8
         // 
         this.panel8.Controls.Add(this.labelXSSH);
         this.panel8.Controls.Add(this.buttonXFixSSH);
         this.panel8.Location = new System.Drawing.Point(1, 214);
         this.panel8.Margin = new System.Windows.Forms.Padding(0);
         this.panel8.Name = "panel8";
         this.panel8.Size = new System.Drawing.Size(150, 70);
         this.panel8.TabIndex = 19;
         // 
         // labelXSSH
         // 
         this.labelXSSH.BackgroundStyle.Class = "";
         this.labelXSSH.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXSSH.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXSSH.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXSSH.Location = new System.Drawing.Point(0, 0);
         this.labelXSSH.Name = "labelXSSH";
         this.labelXSSH.Size = new System.Drawing.Size(150, 47);
         this.labelXSSH.TabIndex = 19;
         this.labelXSSH.Text = "SSH, Telnet";
         this.labelXSSH.TextAlignment = System.Drawing.StringAlignment.Center;
         // 
         // buttonXFixSSH
         // 
         this.buttonXFixSSH.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
         this.buttonXFixSSH.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
         this.buttonXFixSSH.Dock = System.Windows.Forms.DockStyle.Bottom;
         this.buttonXFixSSH.Location = new System.Drawing.Point(0, 47);
         this.buttonXFixSSH.Name = "buttonXFixSSH";
         this.buttonXFixSSH.Size = new System.Drawing.Size(150, 23);
         this.buttonXFixSSH.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
         this.buttonXFixSSH.TabIndex = 18;
         this.buttonXFixSSH.Text = "Fix";
         this.buttonXFixSSH.Visible = false;
         this.buttonXFixSSH.Click += new System.EventHandler(this.buttonXFixSSH_Click);
         // 
         // panel9
         // 
         this.panel9.Controls.Add(this.labelXVNC);
         this.panel9.Controls.Add(this.buttonXFixVNC);
         this.panel9.Location = new System.Drawing.Point(1, 143);
         this.panel9.Margin = new System.Windows.Forms.Padding(0);
         this.panel9.Name = "panel9";
         this.panel9.Size = new System.Drawing.Size(150, 70);
         this.panel9.TabIndex = 20;
         // 
         // labelXVNC
         // 
         this.labelXVNC.BackgroundStyle.Class = "";
         this.labelXVNC.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
         this.labelXVNC.Dock = System.Windows.Forms.DockStyle.Fill;
         this.labelXVNC.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.labelXVNC.Location = new System.Drawing.Point(0, 0);
         this.labelXVNC.Name = "labelXVNC";
         this.labelXVNC.Size = new System.Drawing.Size(150, 47);
         this.labelXVNC.TabIndex = 5;
         this.labelXVNC.Text = "VNC";
         this.labelXVNC.TextAlignment = System.Drawing.StringAlignment.Center;
         // 
         // buttonXFixVNC
         // 
         this.buttonXFixVNC.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
         this.buttonXFixVNC.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
         this.buttonXFixVNC.Dock = System.Windows.Forms.DockStyle.Bottom;
         this.buttonXFixVNC.Location = new System.Drawing.Point(0, 47);
         this.buttonXFixVNC.Name = "buttonXFixVNC";
         this.buttonXFixVNC.Size = new System.Drawing.Size(150, 23);
         this.buttonXFixVNC.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
         this.buttonXFixVNC.TabIndex = 21;
         this.buttonXFixVNC.Text = "Fix";
         this.buttonXFixVNC.Visible = false;
         this.buttonXFixVNC.Click += new System.EventHandler(this.buttonXFixVNC_Click);
         // 
         // panel10
         // 
         this.panel10.Controls.Add(this.buttonXCopyImage);
         this.panel10.Controls.Add(this.buttonXCopyToClipboard);
         this.panel10.Dock = System.Windows.Forms.DockStyle.Bottom;
         this.panel10.Location = new System.Drawing.Point(0, 780);
         this.panel10.Name = "panel10";
         this.panel10.Padding = new System.Windows.Forms.Padding(15, 7, 0, 7);
         this.panel10.Size = new System.Drawing.Size(838, 55);
         this.panel10.TabIndex = 2;
         // 
         // buttonXCopyImage
         // 
         this.buttonXCopyImage.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
         this.buttonXCopyImage.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
         this.buttonXCopyImage.Location = new System.Drawing.Point(163, 7);
         this.buttonXCopyImage.Name = "buttonXCopyImage";
         this.buttonXCopyImage.Size = new System.Drawing.Size(142, 41);
         this.buttonXCopyImage.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
         this.buttonXCopyImage.TabIndex = 8;
         this.buttonXCopyImage.Text = "Copy display graphic to clipboard";
         this.buttonXCopyImage.Click += new System.EventHandler(this.buttonXCopyImage_Click);
         // 
         // buttonXCopyToClipboard
         // 
         this.buttonXCopyToClipboard.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
         this.buttonXCopyToClipboard.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
         this.buttonXCopyToClipboard.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
         this.buttonXCopyToClipboard.Dock = System.Windows.Forms.DockStyle.Left;
         this.buttonXCopyToClipboard.Location = new System.Drawing.Point(15, 7);
         this.buttonXCopyToClipboard.Name = "buttonXCopyToClipboard";
         this.buttonXCopyToClipboard.Size = new System.Drawing.Size(142, 41);
         this.buttonXCopyToClipboard.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
         this.buttonXCopyToClipboard.TabIndex = 1;
         this.buttonXCopyToClipboard.Text = "Copy information to clipboard";
         this.buttonXCopyToClipboard.Click += new System.EventHandler(this.buttonXCopyToClipboard_Click);
         // 
         // imageList1
         // 
         this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
         this.imageList1.ImageSize = new System.Drawing.Size(32, 32);
         this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
         // 
         // ComponentCheckControl
         // 
         this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.AutoScroll = true;
         this.Controls.Add(this.panelEx1);
         this.Name = "ComponentCheckControl";
         this.Size = new System.Drawing.Size(838, 835);
         this.panelEx1.ResumeLayout(false);
         this.tableLayoutPanel1.ResumeLayout(false);
         this.tableLayoutPanel1.PerformLayout();
         this.panel14.ResumeLayout(false);
         this.panel13.ResumeLayout(false);
         this.panel11.ResumeLayout(false);
         this.panel12.ResumeLayout(false);
         this.panel12.PerformLayout();
         this.panel5.ResumeLayout(false);
         this.panel4.ResumeLayout(false);
         this.panel3.ResumeLayout(false);
         this.panel2.ResumeLayout(false);
         this.panel1.ResumeLayout(false);
         this.panel6.ResumeLayout(false);
         this.panel6.PerformLayout();
         this.panel7.ResumeLayout(false);
         this.panel8.ResumeLayout(false);
         this.panel9.ResumeLayout(false);
         this.panel10.ResumeLayout(false);
         this.ResumeLayout(false);
         this.PerformLayout();

      }
      #endregion


      public ComponentCheckControl() {
         InitializeComponent();
         
         // The order of these four images fixes the indexes used in Check: 0 ok, 1 warning, 2
         // error, 3 neutral info. Adding or moving an image shifts every status icon.
         imageList1.Images.Add(ResourcesAccessor.StandardImages.GetStandardImage32(StandardImageTypes.NetworkConnection));
         imageList1.Images.Add(ResourcesAccessor.StandardImages.GetStandardImage32(StandardImageTypes.NetworkConnectionWarning));
         imageList1.Images.Add(ResourcesAccessor.StandardImages.GetStandardImage32(StandardImageTypes.Error));
         imageList1.Images.Add(ResourcesAccessor.StandardImages.GetStandardImage32(StandardImageTypes.ClientMachine));

         // These resource texts replace the fixed designer captions, so the buttons and the
         // display title follow the UI culture.
         this.buttonXCopyToClipboard.Text = Properties.Resources.DialogComponentsCheck_Button_CopyToClipboard;
         this.buttonXCopyImage.Text = Properties.Resources.DialogComponentsCheck_Button_CopyDisplayGraphicToClipboard;
         this.labelXDisplayConfig.Text = Properties.Resources.DialogComponentsCheck_DisplaySetup;

         // Pressing F1 on the control opens a fixed help topic through HelpFileCaller.
         this.HelpRequested +=new HelpEventHandler(ComponentCheckControl_HelpRequested);
         // The full check runs during construction, so registry, WMI and client version reads
         // happen before the control is first shown.
         RefreshCheck();
      }

      void ComponentCheckControl_HelpRequested(object sender, HelpEventArgs hlpevent) {
         HelpFileCaller.OpenHelpTopic(8910);
      }

      
      /// <summary>
      /// Public entry point for callers outside the class. It discards Check's warning result, so
      /// callers only see the updated labels.
      /// </summary>
      public void RefreshCheck() {
         Check();
      }

      #region FloatExtension
      /// <summary>
      /// Part of IFloatExtension, a plain get and set on m_Icon with no side effects.
      /// </summary>
      public Icon FloatWindowIcon {
         get { return m_Icon;}
         set { m_Icon = value;}
      }
      #endregion

      private static string GetDeviceName(string deviceName)
      {
         // Device names from native fixed-size buffers carry trailing NULs. Everything from the
         // first NUL on is cut, so "DISPLAY1\0\0" becomes "DISPLAY1".
         int pos = deviceName.IndexOf('\0');
         // Without any NUL the input is returned unchanged, for example "DISPLAY1". A null input
         // throws NullReferenceException at IndexOf.
         if (pos == -1)
         {
            return deviceName;
         }
         return deviceName.Substring(0, pos);
      }
      /// <summary>
      /// Checks for the existence of all displayed components and execute parts of
      /// the GetXmlConfiguration class to display information about folder location etc
      /// </summary>
      /// <returns>Returns true if any component is not available. For example a RDP client with less then NLA support is regarded as unavailable, as well as an
      /// unknown ICA Client version</returns>
      private bool Check() {
         // Accumulates the overall result. Each failing section sets it to true and nothing sets
         // it back except the ICA success branch.
         bool bWarning = false;

         try {
            // The control shows the wait cursor while the synchronous registry, WMI and client
            // reads block the UI thread.
            this.Cursor = Cursors.WaitCursor;

            // Both flags are collected during the pass and applied to the buttons together at the
            // end of the try.
            bool bShowFixSshControlButton = false;
            bool bShowFixVncControlButton = false;

            #region RDP
            // A null result means no RDP client could be found.
            string sVersion = prileno.vRDCommonLib.Controls.RdpClientControl.GetVersion();
            if (sVersion != null) {

               // Only the major part of the version is compared. Null means no RDP client was
               // found and gives the error image.
               int iRdpMajor;
               // Example: "6.1.7601" parses its major part to 6, which is at least 6, so it
               // succeeds, while "5.2" gives the warning. If the major part is not numeric, such
               // as "7beta", only the first character is compared, and '7' >= '6' passes. An empty
               // string throws IndexOutOfRangeException here and ends the whole check in the outer
               // catch.
               if (int.TryParse(sVersion.Split('.')[0], out iRdpMajor) ? iRdpMajor >= 6 : sVersion[0] >= '6') {
                  reflectionImageRDP.Image = imageList1.Images[0];
                  // NLA support changes only the detail text. The image stays the success image in
                  // both cases.
                  if (RdpClientControl.SupportsNLA) {
                     labelXRDPDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_RDP_Details_SucceedNLA, sVersion);
                  } else {
                     labelXRDPDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_RDP_Details_SucceedNoNLA, sVersion);
                  }
               } else {
                  // Image index 1 is the warning image. It is used when a client exists but its
                  // major version is below 6.
                  reflectionImageRDP.Image = imageList1.Images[1];
                  labelXRDPDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_RDP_Details_Warning, sVersion);
                  bWarning = true;
               }
            } else {
               // Image index 2 is the error image. It is used when no RDP version was returned at
               // all.
               reflectionImageRDP.Image = imageList1.Images[2];
               labelXRDPDetails.Text = Properties.Resources.DialogComponentsCheck_RDP_Details_Error;
               bWarning = true;
            }
            #endregion

            #region ICA
            // sVersion is reused for each client in turn, and every section overwrites it before
            // reading it.
            sVersion = ICAClientControl.GetVersion();
            // properties stays null when no ICA version is returned. RemoveEmptyEntries turns ""
            // or "." into an empty array, so both of those cases also reach the error branch.
            string[] properties = null; ;
            if (sVersion != null) 
               properties = sVersion.Split(new string[] { "." }, StringSplitOptions.RemoveEmptyEntries);

            // Worked cases: "10.5" gives error, "11.1" gives warning, "11" or "11.2" gives
            // success, and "12.0" gives success. Only the major and minor parts are read.
            if(properties != null && properties.Length >= 1)
            {
               // Convert.ToInt32 throws FormatException on a non-numeric part such as "abc". That
               // drops to the outer catch, so the VNC, SSH, HTTP, info and display sections keep
               // their old text.
               if (Convert.ToInt32(properties[0]) < 11)
               {
                  reflectionImageICA.Image = imageList1.Images[2];
                  labelXICADetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_ICA_UnsupportedVersion_Error, sVersion);
                  bWarning = true;
               }
               else if (Convert.ToInt32(properties[0]) == 11)
               {
                  // A bare "11" has only one part and skips this test, so it gets the success
                  // state.
                  if(properties.Length >= 2 && Convert.ToInt32(properties[1]) < 2)
                  {
                     reflectionImageICA.Image = imageList1.Images[1];
                     labelXICADetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_ICA_Details_Warning, sVersion);
                     bWarning = true;
                  }
                  else
                  {
                     reflectionImageICA.Image = imageList1.Images[0];
                     labelXICADetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_ICA_Details_Succeed, sVersion);
                     bWarning = false;
                  }
               }
               else
               {
                  // Major versions above 11 succeed without touching bWarning, unlike the major-11
                  // success branch.
                  reflectionImageICA.Image = imageList1.Images[0];
                  labelXICADetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_ICA_Details_Succeed, sVersion);
               }
            }
            else
            {
               // Reached both for a null version and for a version string with no non-empty parts.
               reflectionImageICA.Image = imageList1.Images[2];
               labelXICADetails.Text = Properties.Resources.DialogComponentsCheck_ICA_Details_Error;
               bWarning = true;
            }
            #endregion

            #region VNC
            //some VNC clients crash at certain occasions when reading the version. 
            // Because of this we are reading this information now BEFOR openening any
            // client connections to avoid such bugs
            sVersion = VNCClientControl.GetVersion();
            // Only the presence of a version is tested. The version text itself is not shown in
            // the VNC row.
            if (sVersion != null) {
               reflectionImageVNC.Image = imageList1.Images[0];
               labelXVNCDetails.Text = Properties.Resources.DialogComponentsCheck_VNC_Details_Succeed;
            } else {
               reflectionImageVNC.Image = imageList1.Images[2];
               labelXVNCDetails.Text = Properties.Resources.DialogComponentsCheck_VNC_Details_Error;
               bWarning = true;
               // The VNC Fix button is shown only when no VNC version could be read. It is applied
               // at the end of the try, so an exception earlier leaves its previous visibility.
               bShowFixVncControlButton = true;
            }
            #endregion

            #region SSH
            // The profile flag is read again on every Check, so changing the setting takes effect
            // on the next refresh.
            bool bCaiWsh = ProfileData.GetValueAsBoolean(ProfileKeys.CaiWshClient);
            bool bPrilenoSpecific = false;

            // The profile flag chooses which SSH client is checked. The build test applies only to
            // that client, and a build that is not prileno-specific gives a warning plus the Fix
            // button.
            if (bCaiWsh) {
               sVersion = SSHTelnetClientControlPutty.GetVersion();

               // The build test is queried only for this client. The other client has no such test
               // and gets success whenever a version is found.
               bPrilenoSpecific = SSHTelnetClientControlPutty.IsPrilenoBuild();
            } else {
               sVersion = SSHTelnetClientControl.GetVersion();
            }
            if (sVersion != null) {
               if (bCaiWsh) {
                  if (bPrilenoSpecific) {
                     reflectionImageSSH.Image = imageList1.Images[0];
                     labelXSSHDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_SSH_Details_Succeed, sVersion);
                  } else {
                     reflectionImageSSH.Image = imageList1.Images[1];
                     labelXSSHDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_SSH_Details_Warning, sVersion);
                     bWarning = true;
                     bShowFixSshControlButton = true;
                  }
               } else {
                  reflectionImageSSH.Image = imageList1.Images[0];
                  // string.Format without arguments returns the resource as it is, but a literal
                  // brace in a translation would still throw FormatException.
                  labelXSSHDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_SSH_Internal_Details_Succeed);
               }
            } else {
               // Both client choices get the same error image, and each sets the Fix button flag.
               reflectionImageSSH.Image = imageList1.Images[2];
               if (bCaiWsh) {
                  labelXSSHDetails.Text = Properties.Resources.DialogComponentsCheck_SSH_Details_Error;
               } else {
                  labelXSSHDetails.Text = Properties.Resources.DialogComponentsCheck_SSH_Details_Error;
               }
               bWarning = true;
               bShowFixSshControlButton = true;
            }
            #endregion

            #region App/StandardMode Entry
            // Three outcomes: the IE version cannot be read (outer catch, error image, button
            // hidden); the emulation value matches (success); anything else (warning). Only the
            // first hides the Fix button.
            try {

               // read real IE version
               string sIeVersion = GetIeVersion();
               // The success image is set before the emulation value is compared. The warning case
               // below changes only the text and button caption, so it keeps this image.
               reflectionImageHttp.Image = imageList1.Images[0];
               // The button is shown in both the success and the warning outcome, only with a
               // different caption.
               buttonXFixHttp.Visible = true;

               // read set IE version
               try {
                  string keyName = @"Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION";

                  // The key is opened read-only, so this check never creates the key or changes
                  // the value.
                  RegistryKey regkey = Registry.CurrentUser.OpenSubKey(keyName, false);
                  // The registry value name is the bare executable file name, as
                  // FEATURE_BROWSER_EMULATION expects. For example "C:\Tools\app.exe" becomes
                  // "app.exe". The same expression appears in buttonXFixHttp_Click and both must
                  // stay equal.
                  String vRdAppName = Application.ExecutablePath.Substring(Application.ExecutablePath.LastIndexOf('\\') + 1);
                  // A missing value yields -1, which never equals a computed standards-mode
                  // number, so it shows the warning. If the key is missing, OpenSubKey returns
                  // null and the NullReferenceException also falls into the warning catch below.
                  int iIeBrowserEmu = (int)regkey.GetValue(vRdAppName, -1);

                  // The expected value is the major version times 1000. For example, a version
                  // "11.0.9600" expects 11000, and any other stored number such as 10001 falls
                  // into the warning path. GetIeVersion is read a second time for this comparison.
                  if (iIeBrowserEmu == GetIeStandardsModeNumber(GetIeVersion())) {
                     labelXHttpDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_HTTP_Details_Succeed, sIeVersion);
                     // In the success case the TurnOn caption makes buttonXFixHttp_Click delete
                     // the stored value.
                     buttonXFixHttp.Text = Properties.Resources.DialogComponentsCheck_HTTP_Compatibility_TurnOn;
                  } else throw new Exception("error");
               } catch (Exception) {
                  labelXHttpDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_HTTP_Details_Warning, sIeVersion);
                  // In the warning case the TurnOff caption makes buttonXFixHttp_Click write the
                  // computed standards-mode value.
                  buttonXFixHttp.Text = Properties.Resources.DialogComponentsCheck_HTTP_Compatibility_TurnOff;
               }

            } catch (Exception) {
               // no ie installed or access denied
               reflectionImageHttp.Image = imageList1.Images[2];
               // Reached when GetIeVersion throws, for example because the key or its Version
               // value is missing under HKEY_LOCAL_MACHINE.
               labelXHttpDetails.Text = Properties.Resources.DialogComponentsCheck_HTTP_Details_Error;
               buttonXFixHttp.Visible = false;
            }
            #endregion

            #region vRD Info
            // Image index 3 is the neutral info image. It is used for rows that report data rather
            // than a pass or fail state.
            reflectionImageClient.Image = imageList1.Images[3];
            // Shows the OS version string reported by the runtime, not the product name.
            labelXClientDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_ClientOS_Info, System.Environment.OSVersion.VersionString);
            // Five values are passed in this order: product version, executable folder, user
            // configuration folder, all-users configuration folder and settings file path. The
            // resource placeholders {0} to {4} must match that order.
            labelXvRDDetails.Text = string.Format(Properties.Resources.DialogComponentsCheck_vRD_Info, Application.ProductVersion,
               prileno.CommonLib.Helper.Files.GetDirectoryFromPath(Application.ExecutablePath), GetXmlConfiguration.ConfigurationFolderUser, GetXmlConfiguration.ConfigurationFolderAll, GetXmlConfiguration.SettingsFilePath);

            reflectionImagevRD.Image = imageList1.Images[3];
            reflectionImageSupport.Image = imageList1.Images[3];
            reflectionImageDisplayConfig.Image = imageList1.Images[3];

            // The text is reset first because the lines below append with +=. Without this, every
            // refresh would stack a new copy onto the old one.
            labelXSupportDetails.Text = "";
            labelXSupport.Text = Properties.Resources.DialogComponentsCheck_Support;
            // Only licences of ProductType.M list customer ids and maintenance data. Every other
            // type gets the no-maintenance text.
            if (ModuleAccessor.License.ProdLicType == prileno.CommonLib.License.ProductType.M) {
               // Each customer id line is added only when that id is non-empty, so a licence with
               // neither id starts directly with the maintenance text.
               if (!string.IsNullOrEmpty(ModuleAccessor.License.vCustomerId)) {
                  labelXSupportDetails.Text += "vCustomerId: " + ModuleAccessor.License.vCustomerId;
                  labelXSupportDetails.Text += System.Environment.NewLine;
               }
               if (!string.IsNullOrEmpty(ModuleAccessor.License.wCustomerId)) {
                  labelXSupportDetails.Text += "wCustomerId: " + ModuleAccessor.License.wCustomerId;
                  labelXSupportDetails.Text += System.Environment.NewLine;
               }

               // The maintenance text is followed directly by the date range with no separator, so
               // the resource has to supply its own spacing.
               labelXSupportDetails.Text += Properties.Resources.DialogComponentsCheck_Maintenance_Info;
               // When MaintenanceEnd is DateTime.MaxValue the date range is omitted. Otherwise it
               // reads, for example, "1/2/2020 - 1/2/2021" in the current culture's short date
               // format.
               labelXSupportDetails.Text += ModuleAccessor.License.MaintenanceEnd != DateTime.MaxValue ? ModuleAccessor.License.MaintenanceStart.ToShortDateString() + " - " + ModuleAccessor.License.MaintenanceEnd.ToShortDateString() : string.Empty;


            } else {
               // Licence types other than ProductType.M get only the no-maintenance text.
               labelXSupportDetails.Text += Properties.Resources.DialogComponentsCheck_NoMaintenance_Info;
            }

            #endregion

            #region Display Information

            StringBuilder displayInformation = new StringBuilder();

            // The setup string is read before the other values but is used only on the last line
            // of the block.
            string displayConfigurationString = MonitorTools.GetMonitorSetupString();
            // Each resource here is a format string with a {0} placeholder. A stray brace in a
            // translated resource throws FormatException, which the outer catch reports.
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_TotalMonitors + Environment.NewLine, MonitorTools.GetMonitorCount().ToString());
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_SameBounds + Environment.NewLine, BoolToHumanReadable(MonitorTools.AllMonitorsSameBounds()));
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_SameWorkArea + Environment.NewLine, BoolToHumanReadable(MonitorTools.AllMonitorsSameWorkingArea()));
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_OverallBounds + Environment.NewLine, MonitorTools.GetOverallMonitorBounds().ToString());
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonWithLargestBounds + Environment.NewLine, MonitorTools.GetMonitorNumber(MonitorTools.GetMonitorWithLargestBounds()).ToString());
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonWithSmallestBounds + Environment.NewLine, MonitorTools.GetMonitorNumber(MonitorTools.GetMonitorWithSmallestBounds()).ToString());
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonWithLargestWorkArea + Environment.NewLine, MonitorTools.GetMonitorNumber(MonitorTools.GetMonitorWithLargestWorkingArea()).ToString());
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonWithSmallestWorkArea + Environment.NewLine, MonitorTools.GetMonitorNumber(MonitorTools.GetMonitorWithSmallestWorkingArea()).ToString());
            // Each screen adds seven lines, for example 14 lines for two monitors, between the
            // summary values and the graphics card line.
            Screen[] screens = Screen.AllScreens;
            foreach (Screen screen in screens) {
               displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonitorDetails + Environment.NewLine, MonitorTools.GetMonitorNumber(screen).ToString());
               displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonitorDevicePath + Environment.NewLine, MonitorTools.GetDeviceName(screen));
               displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonitorDeviceName + Environment.NewLine, MonitorTools.GetRealDeviceName(screen));
               displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonitorIsPrimary + Environment.NewLine, BoolToHumanReadable(MonitorTools.IsPrimary(screen)));
               displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonitorResolution + Environment.NewLine, MonitorTools.GetReadableResolution(screen));
               displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonitorWorkArea + Environment.NewLine, MonitorTools.GetReadableWorkingArea(screen));
               displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_MonitorColorDepth + Environment.NewLine, MonitorTools.GetReadableColorDepth(screen));
            }
            // Graphics card entries come from WMI display configuration objects, and only their
            // DeviceName is shown.
            var gfx = MonitorTools.GetGraphicCards();
            string gfxNames = string.Empty;
            foreach (prileno.WinCommonLibC.MultiMonLib.Wmi.Win32_DisplayConfiguration dispconfig in gfx) {
               // Every name gets a trailing "; ", including the last one. No graphics cards leaves
               // an empty string.
               gfxNames += dispconfig.DeviceName + "; ";
            }
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_GfxCards + Environment.NewLine, gfxNames);
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_Dpi + Environment.NewLine, MonitorTools.GetDpi().ToString());
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_Theme + Environment.NewLine, MonitorTools.GetThemeName());
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_SymetricMonitorSetup + Environment.NewLine, BoolToHumanReadable(MonitorTools.SymetricMonitorSetup()));
            // An empty setup string is shown as the Unsupported text rather than as a blank value.
            displayInformation.AppendFormat(Properties.Resources.DialogComponentsCheck_Display_YourMonitorSetup + Environment.NewLine, (displayConfigurationString == "" ? Properties.Resources.DialogComponentsCheck_Display_Unsupported : displayConfigurationString));
            // The whole block is assigned in one step, which replaces the previous text. The label
            // auto-sizes inside the scrolling panel12.
            labelXDisplayConfigDetails.Text = displayInformation.ToString();

            #endregion

            // These lines run only when every section above succeeded. After an exception both Fix
            // buttons keep their previous visibility.
            buttonXFixVNC.Visible = bShowFixVncControlButton;
            // These assignments are the only place where the VNC and SSH Fix buttons are shown or
            // hidden.
            buttonXFixSSH.Visible = bShowFixSshControlButton ;
         } catch (Exception exc) {
            // The message shows the exception, and the values set before it stay on screen. Check
            // still returns whatever bWarning held at that point.
            MessageHandler.ShowMessage("Error reading component informations", MessageTypes.Error, exc, true, true);
         } finally {
            // The cursor is reset here so that a failure inside the check does not leave the wait
            // cursor showing.
            this.Cursor = Cursors.Default;
         }
         // True if any section set a warning. The ICA success branch for major version 11 resets
         // it to false, so the result depends on the order of the sections.
         return bWarning;
      }

      /// <summary>
      /// Turns a flag into the localized yes or no text used in the display block.
      /// </summary>
      private string BoolToHumanReadable(bool b) {
         if (b) 
            return Properties.Resources.DialogComponentsCheck_Display_Yes;
         else
            return Properties.Resources.DialogComponentsCheck_Display_No;
      }


      private void buttonXFixVNC_Click(object sender, EventArgs e) {

         // IsInRole reads the current process token. Under UAC a non-elevated process reports
         // false even for a member of Administrators.
         WindowsIdentity wi = System.Security.Principal.WindowsIdentity.GetCurrent();
         WindowsPrincipal wp = new WindowsPrincipal(wi);
         // regsvr32 registers the control under machine-wide keys, so the process must run
         // elevated. Without admin rights only a message is shown and nothing is started.
         if (wp.IsInRole(WindowsBuiltInRole.Administrator)) {
            // The DLL must sit next to the executable. Its absence is reported and ends the
            // handler.
            string pathscvncctrl = Path.Combine(Application.StartupPath, "scvncctrl.dll");
            if (File.Exists(pathscvncctrl)) {

               System.Diagnostics.Process regPro = new System.Diagnostics.Process();
               // The path is quoted so that a startup folder containing spaces is passed as a
               // single argument.
               System.Diagnostics.ProcessStartInfo regsvrInfo = new System.Diagnostics.ProcessStartInfo("regsvr32", "\"" + pathscvncctrl + "\"");
               // With ErrorDialog false, a start failure raises an exception into the catch below
               // instead of a shell dialog.
               regsvrInfo.ErrorDialog = false;
               regPro.StartInfo = regsvrInfo;
               try {
                  // regsvr32 is run without /s, so it shows its own result dialog and keeps
                  // running until that dialog is closed.
                  regPro.Start();
                  // This waits at most 10 seconds. Check runs after that even if regsvr32 is still
                  // running, so the VNC row can still show the old state.
                  regPro.WaitForExit(10000);
                  // Check is skipped if Start throws. In that case only the error message appears
                  // and the row keeps its state.
                  this.Check();
               } catch (Exception exc) {
                  // Shown for failures from Start, WaitForExit or the repeated Check.
                  MessageHandler.ShowMessage(Properties.Resources.MessageBox_ErrorFixingComponentsProblem_Title + "\r\n" + Properties.Resources.MessageBox_ErrorFixingComponentsProblem_CouldNotStartRegsvr32, MessageTypes.Error, exc, true);
               }
            } else {
               MessageHandler.ShowMessage(Properties.Resources.MessageBox_ErrorFixingComponentsProblem_Title + "\r\n" + Properties.Resources.MessageBox_ErrorFixingComponentsProblem_ScvncctrlDoesNotExist, MessageTypes.Error, string.Empty, true);
               return;
            }
         } else {
            // Without admin rights only this message appears, and no process is started.
            MessageHandler.ShowMessage(Properties.Resources.MessageBox_ErrorFixingComponentsProblem_Title + "\r\n" + Properties.Resources.MessageBox_ErrorFixingComponentsProblem_NoAdminRights, MessageTypes.Error, string.Empty, true);
         }
      }

      /// <summary>
      /// Extracts putty.exe from a resource embedded in vRDInstall.dll in the startup folder and
      /// writes it next to the executable, overwriting any existing copy. Loading the assembly and
      /// writing the file are in separate try blocks so that each failure gets its own message.
      /// </summary>
      private void buttonXFixSSH_Click(object sender, EventArgs e) {

         #region Copy Putty
         string filePath = Path.Combine(Application.StartupPath, "putty.exe");

         Stream stream = null;
         BinaryReader binaryreader;
         try {
            // LoadFrom throws if vRDInstall.dll is missing or not a loadable assembly, and that
            // ends the fix with the error message.
            Assembly assemblyInstallClient = Assembly.LoadFrom(Path.Combine(Application.StartupPath, "vRDInstall.dll"));
            // GetManifestResourceStream returns null for an unknown resource name. The
            // BinaryReader constructor then throws ArgumentNullException, which is handled by this
            // catch and ends the fix.
            stream = assemblyInstallClient.GetManifestResourceStream("prileno.vRDInstall.PuttyFiles.putty.exe");
            binaryreader = new BinaryReader(stream);
         } catch (Exception exc) {
            // Load and resource failures show only the title, without the write-rights text used
            // for the second block.
            MessageHandler.ShowMessage(Properties.Resources.MessageBox_ErrorFixingComponentsProblem_Title, MessageTypes.Error, exc, true);
            return;
         }
         try {
            // FileMode.Create truncates an existing putty.exe in the startup folder. Writing there
            // needs write rights on the program folder, and a failure reports the
            // NoWriteRightPutty message.
            FileStream fs = new FileStream(filePath, FileMode.Create);
            // Closing the writer also closes the underlying FileStream, which releases putty.exe
            // for the Check that follows.
            BinaryWriter w = new BinaryWriter(fs);
            // Convert.ToInt32 throws OverflowException for a stream longer than int.MaxValue
            // bytes. That lands in the catch below.
            byte[] data = binaryreader.ReadBytes(Convert.ToInt32(stream.Length));
            w.Write(data);
            w.Flush();
            w.Close();
            // The success message is shown before the recheck, so the user confirms it before the
            // SSH row updates.
            MessageHandler.ShowMessage(Properties.Resources.MessageBox_ComponentsProblemFixed_Title, MessageTypes.Info);
            // Check runs only after a complete write, so the SSH row reflects the new file.
            this.Check();
         } catch (Exception exc) {
            // Write failures, including access denied on the program folder, are reported as
            // missing write rights.
            MessageHandler.ShowMessage(Properties.Resources.MessageBox_ErrorFixingComponentsProblem_Title + "\r\n" + Properties.Resources.MessageBox_ErrorFixingComponentsProblem_NoWriteRightPutty, MessageTypes.Error, exc, true);
         }
         #endregion
      }
      /// <summary>
      /// Toggles the per-executable value under FEATURE_BROWSER_EMULATION in HKEY_CURRENT_USER,
      /// which needs no admin rights. It always ends with Check, so the button caption and row text
      /// reflect the new registry state.
      /// </summary>
      private void buttonXFixHttp_Click(object sender, EventArgs e) {
         try {
            // The button text is the only state this handler reads. Check sets TurnOn when the
            // registry value already equals the standards-mode number, and TurnOff otherwise. Any
            // change to those texts or resources also changes which branch runs here.
            if (buttonXFixHttp.Text == Properties.Resources.DialogComponentsCheck_HTTP_Compatibility_TurnOn) {
               // enable compatibility mode
               RegistryKey regkey = Registry.CurrentUser.CreateSubKey(@"Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION");
               // This must match the value name read in Check, or the toggle would write a value
               // that the check never finds.
               String vRdAppName = Application.ExecutablePath.Substring(Application.ExecutablePath.LastIndexOf('\\') + 1);
               // remove using the default settings
               int iIdealBrowserEmu = GetIeStandardsModeNumber(GetIeVersion());
               // RegistryKey.DeleteValue throws ArgumentException when the value does not exist.
               // The catch below turns that into an error message, and the display is refreshed
               // afterwards either way.
               regkey.DeleteValue(vRdAppName);
            } else {
               // disable compatibility mode
               RegistryKey regkey = Registry.CurrentUser.CreateSubKey(@"Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION");
               String vRdAppName = Application.ExecutablePath.Substring(Application.ExecutablePath.LastIndexOf('\\') + 1);

               int iIdealBrowserEmu = GetIeStandardsModeNumber(GetIeVersion());

               // Example: a browser version "11.0.9600" stores DWORD 11000, which equals what
               // Check compares against, so the next Check shows success and the TurnOn caption.
               // CreateSubKey creates the key if it is missing.
               regkey.SetValue(vRdAppName, iIdealBrowserEmu, RegistryValueKind.DWord);
            }

         } catch (Exception ex) {
            // Registry or parsing errors are reported here. Control still falls through to the
            // Check below.
            MessageHandler.ShowMessage(Properties.Resources.MessageBox_ErrorFixingComponentsProblem_Title, MessageTypes.Error, ex, false);
         }
         // update display
         Check();
      }


      /// <summary>
      /// Builds a plain-text report from the current label texts only. It runs no new check, so it
      /// shows the state from the last Check.
      /// </summary>
      private void buttonXCopyToClipboard_Click(object sender, EventArgs e) {
         // The sections follow the table rows top to bottom, each as its title, a colon and the
         // detail text. The string is never empty, which Clipboard.SetText requires.
         StringBuilder sb = new StringBuilder();
         sb.AppendLine(labelXRDP.Text + ":");
         sb.AppendLine(labelXRDPDetails.Text);
         sb.AppendLine();

         sb.AppendLine(labelXICA.Text + ":");
         sb.AppendLine(labelXICADetails.Text);
         sb.AppendLine();

         sb.AppendLine(labelXVNC.Text + ":");
         sb.AppendLine(labelXVNCDetails.Text);
         sb.AppendLine();

         sb.AppendLine(labelXSSH.Text + ":");
         sb.AppendLine(labelXSSHDetails.Text);
         sb.AppendLine();

         sb.AppendLine(labelXHttp.Text + ":");
         sb.AppendLine(labelXHttpDetails.Text);
         sb.AppendLine();

         sb.AppendLine(labelXClient.Text + ":");
         sb.AppendLine(labelXClientDetails.Text);
         sb.AppendLine();

         sb.AppendLine(labelXvRD.Text + ":");
         sb.AppendLine(labelXvRDDetails.Text);
         sb.AppendLine();

         sb.AppendLine(labelXSupport.Text + ":");
         sb.AppendLine(labelXSupportDetails.Text);
         sb.AppendLine();

         sb.AppendLine(labelXDisplayConfig.Text + ":");
         // The last section gets no blank line after it, unlike the sections above.
         sb.AppendLine(labelXDisplayConfigDetails.Text);

         // Clipboard access requires the calling thread to be STA, as the UI thread of a Windows
         // Forms application is.
         Clipboard.SetText(sb.ToString(), TextDataFormat.Text);
      }

      /// <summary>
      /// The image comes straight from the monitor display control.
      /// </summary>
      private void buttonXCopyImage_Click(object sender, EventArgs e) {
         // Copies whatever the monitor display currently renders. Nothing is rechecked first.
         Clipboard.SetImage(this.monitorSetupDisplay1.Image);
      }


      /// <summary>
      /// Returns the version number of the installed internet explorer as string.
      /// </summary>
      /// <returns>version number string of IE or empty</returns>
      private string GetIeVersion() {
         // use registry key in HKEY_LOCAL_MACHINE to avoid read issues
         // caused by any wow6432node variations
         const string keyName = @"Software\Microsoft\Internet Explorer";

         // If the key or the "Version" value is missing, this throws NullReferenceException. Check
         // relies on that to reach its error branch for HTTP.
         RegistryKey regkey = Registry.LocalMachine.OpenSubKey(keyName);
         // The Version value is read from the 64-bit-independent machine key and converted with
         // ToString, so whatever registry type it has becomes text.
         String version = regkey.GetValue("Version").ToString();

         return version;
      }

      /// <summary>
      /// Gets the number that should be put into the registry to
      /// configure the given ie version to run in standards mode
      /// </summary>
      /// <param name="version">must look like "9.0.123.123-suf" </param>
      /// <returns></returns>
      private int GetIeStandardsModeNumber(string version) {
         try {
            // parse first number
            int major = int.Parse(version.Split('.')[0]);

            // add three 000 to make it the targe number
            return major * 1000;
         } catch (Exception) {
            // A 0 never equals the -1 default read in Check. An unparsable version therefore
            // always shows the warning state.
            return 0;
         }
      }
   }
}
