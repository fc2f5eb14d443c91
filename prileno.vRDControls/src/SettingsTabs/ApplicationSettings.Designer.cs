namespace prileno.vRDControls.SettingsTabs
{
  partial class ApplicationSettings
  {
    private System.ComponentModel.IContainer components = null;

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
      this.labelXApplicationSettings = new DevComponents.DotNetBar.LabelX();
      this.labelXLoginSettings = new DevComponents.DotNetBar.LabelX();
      this.checkBoxPassThroughAuthentication = new System.Windows.Forms.CheckBox();
      this.comboBoxDelimiter = new System.Windows.Forms.ComboBox();
      this.labelDelimiter = new System.Windows.Forms.Label();
      this.checkBoxSaveLastSelectedNode = new System.Windows.Forms.CheckBox();
      this.checkBoxSaveTree = new System.Windows.Forms.CheckBox();
      this.labelShowSysTrayIcon = new System.Windows.Forms.Label();
      this.comboBoxShowSysTrayIcon = new System.Windows.Forms.ComboBox();
      this.checkBoxExtendedShortcuts = new System.Windows.Forms.CheckBox();
      this.checkBoxDisableCaching = new System.Windows.Forms.CheckBox();
      this.labelXCaching = new DevComponents.DotNetBar.LabelX();
      this.checkBoxCheckForNewsOnStartup = new System.Windows.Forms.CheckBox();
      this.labelRefreshCacheInMin = new System.Windows.Forms.Label();
      this.textBoxRefreshCacheInMin = new System.Windows.Forms.TextBox();
      this.checkBoxExtendAppTitle = new System.Windows.Forms.CheckBox();
      this.labelADFieldMapping = new System.Windows.Forms.Label();
      this.comboBoxFieldMapping = new System.Windows.Forms.ComboBox();
      this.SuspendLayout();
      // 
      // labelXApplicationSettings
      // 
      this.labelXApplicationSettings.AutoSize = true;
      this.labelXApplicationSettings.BackgroundStyle.Class = "";
      this.labelXApplicationSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.labelXApplicationSettings.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelXApplicationSettings.Location = new System.Drawing.Point(3, 3);
      this.labelXApplicationSettings.Name = "labelXApplicationSettings";
      this.labelXApplicationSettings.Size = new System.Drawing.Size(176, 18);
      this.labelXApplicationSettings.TabIndex = 0;
      this.labelXApplicationSettings.Text = "Customize application settings";
      // 
      // labelXLoginSettings
      // 
      this.labelXLoginSettings.AutoSize = true;
      this.labelXLoginSettings.BackgroundStyle.Class = "";
      this.labelXLoginSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.labelXLoginSettings.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelXLoginSettings.Location = new System.Drawing.Point(3, 240);
      this.labelXLoginSettings.Name = "labelXLoginSettings";
      this.labelXLoginSettings.Size = new System.Drawing.Size(82, 18);
      this.labelXLoginSettings.TabIndex = 12;
      this.labelXLoginSettings.Text = "Login settings";
      // 
      // checkBoxPassThroughAuthentication
      // 
      this.checkBoxPassThroughAuthentication.AutoSize = true;
      this.checkBoxPassThroughAuthentication.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.checkBoxPassThroughAuthentication.Location = new System.Drawing.Point(14, 267);
      this.checkBoxPassThroughAuthentication.Name = "checkBoxPassThroughAuthentication";
      this.checkBoxPassThroughAuthentication.Size = new System.Drawing.Size(163, 17);
      this.checkBoxPassThroughAuthentication.TabIndex = 13;
      this.checkBoxPassThroughAuthentication.Text = "Pass Through Authentication";
      // 
      // comboBoxDelimiter
      // 
      this.comboBoxDelimiter.DisplayMember = "Extension";
      this.comboBoxDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.comboBoxDelimiter.Location = new System.Drawing.Point(321, 170);
      this.comboBoxDelimiter.Name = "comboBoxDelimiter";
      this.comboBoxDelimiter.Size = new System.Drawing.Size(130, 21);
      this.comboBoxDelimiter.TabIndex = 9;
      this.comboBoxDelimiter.ValueMember = "Text";
      // 
      // labelDelimiter
      // 
      this.labelDelimiter.AutoSize = true;
      this.labelDelimiter.Location = new System.Drawing.Point(12, 173);
      this.labelDelimiter.Name = "labelDelimiter";
      this.labelDelimiter.Size = new System.Drawing.Size(154, 13);
      this.labelDelimiter.TabIndex = 8;
      this.labelDelimiter.Text = "Trennzeichen für Import/Export";
      this.labelDelimiter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // checkBoxSaveLastSelectedNode
      // 
      this.checkBoxSaveLastSelectedNode.AutoSize = true;
      this.checkBoxSaveLastSelectedNode.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.checkBoxSaveLastSelectedNode.Location = new System.Drawing.Point(14, 53);
      this.checkBoxSaveLastSelectedNode.Name = "checkBoxSaveLastSelectedNode";
      this.checkBoxSaveLastSelectedNode.Size = new System.Drawing.Size(192, 17);
      this.checkBoxSaveLastSelectedNode.TabIndex = 2;
      this.checkBoxSaveLastSelectedNode.Text = "Zuletzt selektiertes Node speichern";
      // 
      // checkBoxSaveTree
      // 
      this.checkBoxSaveTree.AutoSize = true;
      this.checkBoxSaveTree.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.checkBoxSaveTree.Location = new System.Drawing.Point(14, 30);
      this.checkBoxSaveTree.Name = "checkBoxSaveTree";
      this.checkBoxSaveTree.Size = new System.Drawing.Size(140, 17);
      this.checkBoxSaveTree.TabIndex = 1;
      this.checkBoxSaveTree.Text = "Baum-Ansicht speichern";
      // 
      // labelShowSysTrayIcon
      // 
      this.labelShowSysTrayIcon.AutoSize = true;
      this.labelShowSysTrayIcon.Location = new System.Drawing.Point(11, 147);
      this.labelShowSysTrayIcon.Name = "labelShowSysTrayIcon";
      this.labelShowSysTrayIcon.Size = new System.Drawing.Size(216, 13);
      this.labelShowSysTrayIcon.TabIndex = 6;
      this.labelShowSysTrayIcon.Text = "vRD-Icon im Informationsbereich einblenden";
      this.labelShowSysTrayIcon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // comboBoxShowSysTrayIcon
      // 
      this.comboBoxShowSysTrayIcon.DisplayMember = "Extension";
      this.comboBoxShowSysTrayIcon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.comboBoxShowSysTrayIcon.Location = new System.Drawing.Point(321, 144);
      this.comboBoxShowSysTrayIcon.Name = "comboBoxShowSysTrayIcon";
      this.comboBoxShowSysTrayIcon.Size = new System.Drawing.Size(130, 21);
      this.comboBoxShowSysTrayIcon.TabIndex = 7;
      this.comboBoxShowSysTrayIcon.ValueMember = "Text";
      // 
      // checkBoxExtendedShortcuts
      // 
      this.checkBoxExtendedShortcuts.AutoSize = true;
      this.checkBoxExtendedShortcuts.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.checkBoxExtendedShortcuts.Location = new System.Drawing.Point(14, 99);
      this.checkBoxExtendedShortcuts.Name = "checkBoxExtendedShortcuts";
      this.checkBoxExtendedShortcuts.Size = new System.Drawing.Size(297, 17);
      this.checkBoxExtendedShortcuts.TabIndex = 4;
      this.checkBoxExtendedShortcuts.Text = "Erweiterte Shortcut-Funktionalität (ALT-SHIFT + Shortcut)";
      // 
      // checkBoxDisableCaching
      // 
      this.checkBoxDisableCaching.AutoSize = true;
      this.checkBoxDisableCaching.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.checkBoxDisableCaching.Location = new System.Drawing.Point(15, 320);
      this.checkBoxDisableCaching.Name = "checkBoxDisableCaching";
      this.checkBoxDisableCaching.Size = new System.Drawing.Size(322, 17);
      this.checkBoxDisableCaching.TabIndex = 15;
      this.checkBoxDisableCaching.Text = "Disable data caching (real time data access in multi user mode)";
      this.checkBoxDisableCaching.CheckedChanged += new System.EventHandler(this.checkBoxDisableCaching_CheckedChanged);
      // 
      // labelXCaching
      // 
      this.labelXCaching.AutoSize = true;
      this.labelXCaching.BackgroundStyle.Class = "";
      this.labelXCaching.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.labelXCaching.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelXCaching.Location = new System.Drawing.Point(3, 296);
      this.labelXCaching.Name = "labelXCaching";
      this.labelXCaching.Size = new System.Drawing.Size(48, 18);
      this.labelXCaching.TabIndex = 14;
      this.labelXCaching.Text = "Caching";
      // 
      // checkBoxCheckForNewsOnStartup
      // 
      this.checkBoxCheckForNewsOnStartup.AutoSize = true;
      this.checkBoxCheckForNewsOnStartup.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.checkBoxCheckForNewsOnStartup.Location = new System.Drawing.Point(14, 76);
      this.checkBoxCheckForNewsOnStartup.Name = "checkBoxCheckForNewsOnStartup";
      this.checkBoxCheckForNewsOnStartup.Size = new System.Drawing.Size(208, 17);
      this.checkBoxCheckForNewsOnStartup.TabIndex = 3;
      this.checkBoxCheckForNewsOnStartup.Text = "News und Update beim Start anzeigen";
      // 
      // labelRefreshCacheInMin
      // 
      this.labelRefreshCacheInMin.AutoSize = true;
      this.labelRefreshCacheInMin.Location = new System.Drawing.Point(12, 343);
      this.labelRefreshCacheInMin.Name = "labelRefreshCacheInMin";
      this.labelRefreshCacheInMin.Size = new System.Drawing.Size(219, 13);
      this.labelRefreshCacheInMin.TabIndex = 16;
      this.labelRefreshCacheInMin.Text = "Automatisch Cache aktualisieren (in Minuten)";
      this.labelRefreshCacheInMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // textBoxRefreshCacheInMin
      // 
      this.textBoxRefreshCacheInMin.Location = new System.Drawing.Point(321, 343);
      this.textBoxRefreshCacheInMin.MaxLength = 4;
      this.textBoxRefreshCacheInMin.Name = "textBoxRefreshCacheInMin";
      this.textBoxRefreshCacheInMin.Size = new System.Drawing.Size(130, 20);
      this.textBoxRefreshCacheInMin.TabIndex = 17;
      // 
      // checkBoxExtendAppTitle
      // 
      this.checkBoxExtendAppTitle.AutoSize = true;
      this.checkBoxExtendAppTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.checkBoxExtendAppTitle.Location = new System.Drawing.Point(14, 122);
      this.checkBoxExtendAppTitle.Name = "checkBoxExtendAppTitle";
      this.checkBoxExtendAppTitle.Size = new System.Drawing.Size(177, 17);
      this.checkBoxExtendAppTitle.TabIndex = 5;
      this.checkBoxExtendAppTitle.Text = "Show active tab/doc in app title";
      // 
      // labelADFieldMapping
      // 
      this.labelADFieldMapping.AutoSize = true;
      this.labelADFieldMapping.Location = new System.Drawing.Point(12, 200);
      this.labelADFieldMapping.Name = "labelADFieldMapping";
      this.labelADFieldMapping.Size = new System.Drawing.Size(123, 13);
      this.labelADFieldMapping.TabIndex = 10;
      this.labelADFieldMapping.Text = "AD-Sync - Field mapping";
      this.labelADFieldMapping.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // comboBoxFieldMapping
      // 
      this.comboBoxFieldMapping.DisplayMember = "Extension";
      this.comboBoxFieldMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.comboBoxFieldMapping.Location = new System.Drawing.Point(231, 197);
      this.comboBoxFieldMapping.Name = "comboBoxFieldMapping";
      this.comboBoxFieldMapping.Size = new System.Drawing.Size(220, 21);
      this.comboBoxFieldMapping.TabIndex = 11;
      this.comboBoxFieldMapping.ValueMember = "Text";
      // 
      // ApplicationSettings
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.AutoScroll = true;
      this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
      this.Controls.Add(this.comboBoxFieldMapping);
      this.Controls.Add(this.labelADFieldMapping);
      this.Controls.Add(this.checkBoxExtendAppTitle);
      this.Controls.Add(this.textBoxRefreshCacheInMin);
      this.Controls.Add(this.labelRefreshCacheInMin);
      this.Controls.Add(this.checkBoxCheckForNewsOnStartup);
      this.Controls.Add(this.checkBoxDisableCaching);
      this.Controls.Add(this.labelXCaching);
      this.Controls.Add(this.checkBoxExtendedShortcuts);
      this.Controls.Add(this.comboBoxShowSysTrayIcon);
      this.Controls.Add(this.labelShowSysTrayIcon);
      this.Controls.Add(this.comboBoxDelimiter);
      this.Controls.Add(this.labelDelimiter);
      this.Controls.Add(this.checkBoxSaveLastSelectedNode);
      this.Controls.Add(this.checkBoxSaveTree);
      this.Controls.Add(this.checkBoxPassThroughAuthentication);
      this.Controls.Add(this.labelXLoginSettings);
      this.Controls.Add(this.labelXApplicationSettings);
      this.Name = "ApplicationSettings";
      this.Size = new System.Drawing.Size(454, 405);
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion

    private DevComponents.DotNetBar.LabelX labelXApplicationSettings;
    private DevComponents.DotNetBar.LabelX labelXLoginSettings;
    private System.Windows.Forms.CheckBox checkBoxPassThroughAuthentication;
    private System.Windows.Forms.ComboBox comboBoxDelimiter;
    private System.Windows.Forms.Label labelDelimiter;
    private System.Windows.Forms.CheckBox checkBoxSaveLastSelectedNode;
    private System.Windows.Forms.CheckBox checkBoxSaveTree;
    private System.Windows.Forms.Label labelShowSysTrayIcon;
    private System.Windows.Forms.ComboBox comboBoxShowSysTrayIcon;
    private System.Windows.Forms.CheckBox checkBoxExtendedShortcuts;
    private System.Windows.Forms.CheckBox checkBoxDisableCaching;
    private DevComponents.DotNetBar.LabelX labelXCaching;
    private System.Windows.Forms.CheckBox checkBoxCheckForNewsOnStartup;
    private System.Windows.Forms.Label labelRefreshCacheInMin;
    private System.Windows.Forms.TextBox textBoxRefreshCacheInMin;
    private System.Windows.Forms.CheckBox checkBoxExtendAppTitle;
    private System.Windows.Forms.Label labelADFieldMapping;
    private System.Windows.Forms.ComboBox comboBoxFieldMapping;
  }
}
