/*
 * Shows the application preferences tab: it fills the option lists, copies each stored profile
 * value into a snapshot field and its control, and later writes back only the settings whose
 * control differs from its snapshot. LoadPreferences must run before HasChanged or
 * SavePreferences, because both compare the controls with the snapshot fields it fills. The
 * refresh-minutes text is bounded by CheckValidInput before any comparison or save. A changed tray
 * icon mode, refresh interval or extended-shortcut flag is also passed to MenuHandler so it takes
 * effect at once; the other settings are only stored.
 */
using System;
using System.Windows.Forms;
using prileno.CommonLib.Helper;
using prileno.vCCAPI.Preferences;
using prileno.vCCCommonLib.Configuration;
using prileno.vRDControls.TabPages;

namespace prileno.vRDControls.SettingsTabs
{
  public partial class ApplicationSettings : UserControl, IPreferencesTabPage, IPreferencesTabPageHelpTopic
  {
    /// <summary>
    /// Snapshot of the profile values as read by LoadPreferences; a setting is written back only
    /// when its control no longer matches the snapshot.
    /// </summary>
    private bool m_LoginIntegrated;
    private bool m_SaveTree;
    private bool m_SaveLastSelected;
    private bool m_ExtendedShortcuts;
    private bool m_DisableCaching;
    private bool m_CheckForNewsOnStartup;
    private bool m_ExtendAppTitle;
    private int m_ShowSysTrayIcon;
    private int m_RefreshCache;
    private int m_FieldMapping;
    private string m_Delimiter;

    /// <summary>
    /// Data source of comboBoxDelimiter; because ValueMember is "Text", each entry's Text is both
    /// what gets saved and what LoadPreferences matches against the stored delimiter.
    /// </summary>
    private System.Collections.Generic.List<ListOfValues> mapDelimiter;

    public ApplicationSettings()
    {
      InitializeComponent();

      #region Offline Disable wenn noetig
      // In offline mode the caching controls start disabled.
      if (vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode)
      {
        checkBoxDisableCaching.Enabled = false;
        textBoxRefreshCacheInMin.Enabled = false;
        labelRefreshCacheInMin.Enabled = false;
      }
      #endregion

      LoadResources();

      // Filters keystrokes so only digits reach the box, which together with MaxLength 4 keeps
      // typed values in 0 to 9999.
      textBoxRefreshCacheInMin.KeyPress += new KeyPressEventHandler(textBoxRefreshCacheInMin_KeyPress);
    }

    #region "textBoxRefreshCacheInMin_KeyPress()"
    private void textBoxRefreshCacheInMin_KeyPress(object sender, KeyPressEventArgs e)
    {
      // Digits and control characters such as Backspace pass through; anything else, e.g. '-' or
      // 'a', is marked handled and never entered.
      if (!(char.IsNumber(e.KeyChar))
          && !(char.IsControl(e.KeyChar))
          ) // '\b'/BackSpace-Taste )
        e.Handled = true;
    }
    #endregion

    #region "LoadResources()"
    private void LoadResources()
    {
      checkBoxPassThroughAuthentication.Text = vRDControls.Properties.Resources.ApplicationSettings_PassThroughAuthentication;

      checkBoxSaveTree.Text = vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.CheckBox.SaveTreeSettings.Text");
      checkBoxSaveLastSelectedNode.Text = vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.CheckBox.SaveTreeLastSelected.Text");

      checkBoxExtendedShortcuts.Text = vRDControls.Properties.Resources.ApplicationSettings_CheckBox_ExtendedShortcuts;
      checkBoxDisableCaching.Text = vRDControls.Properties.Resources.ApplicationSettings_CheckBox_DisableCaching;
      checkBoxCheckForNewsOnStartup.Text = vRDControls.Properties.Resources.ApplicationSettings_CheckBox_CheckForNewsOnStartup;
      checkBoxExtendAppTitle.Text = vRDControls.Properties.Resources.ApplicationSettings_CheckBox_ExtendAppTitle;

      labelShowSysTrayIcon.Text = vRDControls.Properties.Resources.ShowSysTrayIcon_Text;
      labelRefreshCacheInMin.Text = vRDControls.Properties.Resources.RefreshCacheInMin_Text;
      labelADFieldMapping.Text = vRDControls.Properties.Resources.ApplicationSettings_Label_FieldMapping;

      labelXApplicationSettings.Text = vRDControls.Properties.Resources.ApplicationSettings_Group_GeneralSettings;
      labelXLoginSettings.Text = vRDControls.Properties.Resources.ApplicationSettings_Group_LoginSettings;
      labelXCaching.Text = vRDControls.Properties.Resources.ApplicationSettings_Group_Caching;

      labelDelimiter.Text = vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.Label.Delimiter.Text");
      // Six fixed choices; the numbers passed first run from 0 to 5 in list order.
      mapDelimiter = new System.Collections.Generic.List<ListOfValues>();
      mapDelimiter.Add(new ListOfValues(0, " ", vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.ImportExportDelimiter.Space")));
      mapDelimiter.Add(new ListOfValues(1, "\t", vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.ImportExportDelimiter.Tab")));
      mapDelimiter.Add(new ListOfValues(2, ":", vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.ImportExportDelimiter.Colon")));
      mapDelimiter.Add(new ListOfValues(3, ";", vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.ImportExportDelimiter.Semicolon")));
      mapDelimiter.Add(new ListOfValues(4, ",", vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.ImportExportDelimiter.Comma")));
      mapDelimiter.Add(new ListOfValues(5, "|", vCCCommonLib.Configuration.GetResources.Res("CommonPreferences.ImportExportDelimiter.Pipe")));
      comboBoxDelimiter.DataSource = mapDelimiter;
      // Items are added in index order, and the selected index itself is what gets stored, so
      // reordering these entries would change the meaning of saved values.
      comboBoxShowSysTrayIcon.Items.Clear();
      comboBoxShowSysTrayIcon.Items.Add(vRDControls.Properties.Resources.ShowSysTrayIconNever);
      comboBoxShowSysTrayIcon.Items.Add(vRDControls.Properties.Resources.ShowSysTrayIconMinimized);
      comboBoxShowSysTrayIcon.Items.Add(vRDControls.Properties.Resources.ShowSysTrayIconAlways);
      // Stored as the selected index, like the tray icon list: 0, 1 or 2 in the order added here.
      comboBoxFieldMapping.Items.Clear();
      comboBoxFieldMapping.Items.Add(vRDControls.Properties.Resources.FolderSynch_ADSyncMapping_NameName);
      comboBoxFieldMapping.Items.Add(vRDControls.Properties.Resources.FolderSynch_ADSyncMapping_NameFQDN);
      comboBoxFieldMapping.Items.Add(vRDControls.Properties.Resources.FolderSynch_ADSyncMapping_FQDNFQDN);
        
    }
    #endregion

    #region "Title"
    public string Title { get { return vRDControls.Properties.Resources.ApplicationSettings_Title; } }
    #endregion

    #region "SavePreferences"
    public bool SavePreferences()
    {
      // Runs first so the Convert.ToInt32 calls below always get parseable text: anything
      // unparseable has already become "0".
      CheckValidInput();

      if (m_LoginIntegrated != checkBoxPassThroughAuthentication.Checked)
        ProfileData.SetValue(ProfileKeys.AuthIntegrated, checkBoxPassThroughAuthentication.Checked);

      if (m_SaveTree != checkBoxSaveTree.Checked)
        ProfileData.SetValue(ProfileKeys.SaveTree, checkBoxSaveTree.Checked);

      if (m_SaveLastSelected != checkBoxSaveLastSelectedNode.Checked)
        ProfileData.SetValue(ProfileKeys.SaveLastSelected, checkBoxSaveLastSelectedNode.Checked);

      if (m_DisableCaching != checkBoxDisableCaching.Checked)
        ProfileData.SetValue(ProfileKeys.DisableCaching, checkBoxDisableCaching.Checked);

      if (m_CheckForNewsOnStartup != checkBoxCheckForNewsOnStartup.Checked)
        ProfileData.SetValue(ProfileKeys.CheckForNewsOnStartup, checkBoxCheckForNewsOnStartup.Checked);

      if (m_ShowSysTrayIcon != comboBoxShowSysTrayIcon.SelectedIndex)
      {
        ProfileData.SetValue(ProfileKeys.ShowSysTrayIcon, comboBoxShowSysTrayIcon.SelectedIndex);
        // The index is cast straight to ShowSysTrayIconTypes, so the list order must match that
        // enum's order.
        MenuHandler.OnChangeSysTrayIcon((vRDCommonLib.Params.ShowSysTrayIconTypes)comboBoxShowSysTrayIcon.SelectedIndex);
      }

      // Compares the bounded number, e.g. snapshot 15 and box "15" means no write and no
      // MenuHandler call.
      if (m_RefreshCache != Convert.ToInt32(textBoxRefreshCacheInMin.Text))
      {
        ProfileData.SetValue(ProfileKeys.RefreshCache, Convert.ToInt32(textBoxRefreshCacheInMin.Text));
        MenuHandler.OnChangeRefreshCache(Convert.ToInt32(textBoxRefreshCacheInMin.Text));
      }

      if (m_ExtendedShortcuts != checkBoxExtendedShortcuts.Checked)
      {
        ProfileData.SetValue(ProfileKeys.ExtendedShortcuts, checkBoxExtendedShortcuts.Checked);
        MenuHandler.OnChangeHookManager(checkBoxExtendedShortcuts.Checked);
      }

      // SelectedValue is the Text member of the chosen ListOfValues entry, the same string
      // LoadPreferences compares against.
      if (m_Delimiter != (comboBoxDelimiter.SelectedValue.ToString()))
      {
          ProfileData.SetValue(ProfileKeys.ExportImportDelimiter, comboBoxDelimiter.SelectedValue.ToString());
      }

      if (m_ExtendAppTitle != checkBoxExtendAppTitle.Checked)
        ProfileData.SetValue(ProfileKeys.ExtendAppTitle, checkBoxExtendAppTitle.Checked);

      if (m_FieldMapping != comboBoxFieldMapping.SelectedIndex)
        ProfileData.SetValue(ProfileKeys.ADSync_FieldMapping, comboBoxFieldMapping.SelectedIndex);

      // True is returned no matter which settings were written.
      return true;
    }
    #endregion

    #region "LoadPreferences"
    public bool LoadPreferences()
    {
      m_CheckForNewsOnStartup = ProfileData.GetValueAsBoolean(ProfileKeys.CheckForNewsOnStartup);
      checkBoxCheckForNewsOnStartup.Checked = m_CheckForNewsOnStartup;

      m_ExtendedShortcuts = ProfileData.GetValueAsBoolean(ProfileKeys.ExtendedShortcuts);
      checkBoxExtendedShortcuts.Checked = m_ExtendedShortcuts;

      m_ExtendAppTitle = ProfileData.GetValueAsBoolean(ProfileKeys.ExtendAppTitle);
      checkBoxExtendAppTitle.Checked = m_ExtendAppTitle;

      m_LoginIntegrated = ProfileData.GetValueAsBoolean(ProfileKeys.AuthIntegrated);
      checkBoxPassThroughAuthentication.Checked = m_LoginIntegrated;

      // These keys fall back to false when nothing is stored; the keys above use the helper's own
      // default.
      m_SaveTree = ProfileData.GetValueAsBoolean(ProfileKeys.SaveTree, false);
      checkBoxSaveTree.Checked = m_SaveTree;
      m_SaveLastSelected = ProfileData.GetValueAsBoolean(ProfileKeys.SaveLastSelected, false);
      checkBoxSaveLastSelectedNode.Checked = m_SaveLastSelected;

      m_DisableCaching = ProfileData.GetValueAsBoolean(ProfileKeys.DisableCaching, false);
      checkBoxDisableCaching.Checked = m_DisableCaching;

      m_ShowSysTrayIcon = ProfileData.GetValueAsInt32(ProfileKeys.ShowSysTrayIcon);
      // The stored value must be 0, 1 or 2, one of the three items added in LoadResources, or the
      // SelectedIndex setter throws ArgumentOutOfRangeException.
      comboBoxShowSysTrayIcon.SelectedIndex = m_ShowSysTrayIcon;
      m_RefreshCache = ProfileData.GetValueAsInt32(ProfileKeys.RefreshCache);
      textBoxRefreshCacheInMin.Text = m_RefreshCache.ToString();

      // Called by hand after the refresh text is set: setting Checked above raises the handler
      // only when the value changes, and only before the text was loaded. This call syncs the
      // enabled state and, when caching is disabled, replaces the loaded minutes with "0".
      checkBoxDisableCaching_CheckedChanged(null, null);

      // Falls back to the second entry when no mapping is stored.
      m_FieldMapping = ProfileData.GetValueAsInt32(ProfileKeys.ADSync_FieldMapping, 1);
      comboBoxFieldMapping.SelectedIndex = m_FieldMapping;

      // Defaults to ";" when nothing is stored; if no entry's Text matches, the selection is left
      // as it was.
      m_Delimiter = ProfileData.GetValueAsString(ProfileKeys.ExportImportDelimiter, ";");
      for (int i = 0; i < comboBoxDelimiter.Items.Count; i++)
      {
        if (((ListOfValues)comboBoxDelimiter.Items[i]).Text == m_Delimiter)
          comboBoxDelimiter.SelectedIndex = i;
      }

      return true;
    }
    #endregion

    #region "CheckValidInput()"
    /// <summary>
    /// Bounds the refresh-minutes box to 0 to 9999 in place. Worked cases: "-5" becomes "0",
    /// "12000" becomes "9999", and "abc", empty text or a number too large for Int32 throw inside
    /// Convert.ToInt32 and become "0". Text that already parses within range is left untouched.
    /// </summary>
    private void CheckValidInput()
    {
      try
      {
        int input = Convert.ToInt32(textBoxRefreshCacheInMin.Text); 
        if (input < 0)
          textBoxRefreshCacheInMin.Text = "0";
        if (input > 9999)
          textBoxRefreshCacheInMin.Text = "9999";
      }
      catch (Exception) 
      {
        textBoxRefreshCacheInMin.Text = "0";
      }
    }
    #endregion

    public bool HasChanged()
    {
      // Bounds the box before comparing, so calling HasChanged can rewrite the text the user sees.
      CheckValidInput();

      // True as soon as any control differs from its snapshot.
      return m_LoginIntegrated != checkBoxPassThroughAuthentication.Checked ||
             m_ExtendedShortcuts != checkBoxExtendedShortcuts.Checked ||
             m_CheckForNewsOnStartup != checkBoxCheckForNewsOnStartup.Checked ||
             m_ExtendAppTitle != checkBoxExtendAppTitle.Checked ||
             m_SaveTree != checkBoxSaveTree.Checked ||
             m_SaveLastSelected != checkBoxSaveLastSelectedNode.Checked ||
             m_DisableCaching != checkBoxDisableCaching.Checked ||
             m_ShowSysTrayIcon != comboBoxShowSysTrayIcon.SelectedIndex ||
             m_RefreshCache != Convert.ToInt32(textBoxRefreshCacheInMin.Text) ||
             m_FieldMapping != comboBoxFieldMapping.SelectedIndex ||
             m_Delimiter != comboBoxDelimiter.SelectedValue.ToString();
    }

    #region "Shortcut KeyDown Event"
    private void numericUpDownVideoFPS_KeyDown(object sender, KeyEventArgs e)
    {
      e.SuppressKeyPress = true;
    }
    #endregion

    #region "checkBoxDisableCaching_CheckedChanged"
    /// <summary>
    /// Turning caching off disables the refresh controls and forces the interval to "0"; turning it
    /// back on re-enables them but leaves the "0" in place.
    /// </summary>
    private void checkBoxDisableCaching_CheckedChanged(object sender, EventArgs e)
    {
      labelRefreshCacheInMin.Enabled = !checkBoxDisableCaching.Checked;
      textBoxRefreshCacheInMin.Enabled = !checkBoxDisableCaching.Checked;
      if (!textBoxRefreshCacheInMin.Enabled)
        textBoxRefreshCacheInMin.Text = "0";
    }
    #endregion

    public int HelpTopicId
    {
      get { return 8951; }
    }
  }
}
