/*
 * A preferences tab for video recording and screenshot options. The constructor builds the
 * controls and fills labels and the resolution list from resources. LoadPreferences reads each
 * setting from ProfileData into a private m_ field and copies it into its control, so the fields
 * form a snapshot of the stored values. HasChanged compares the controls with that snapshot, and
 * SavePreferences writes back only the settings whose control differs from it. LoadPreferences
 * must therefore run before either of the other two.
 */
using System;
using System.Windows.Forms;

using System.Collections.Generic;

using prileno.vCCAPI.Preferences;
using prileno.CommonLib.Helper;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vRDControls.SettingsTabs
{
    public partial class MediaSettings : UserControl, IPreferencesTabPage, IPreferencesTabPageHelpTopic
    {
        /// <summary>
        /// Values as last read by LoadPreferences; only LoadPreferences assigns them, so saving
        /// does not refresh the snapshot.
        /// </summary>
        private bool m_UseDefaultVideoLocation;
        private bool m_UseDefaultScreenshotLocation;
        private bool m_ConfirmScreenshot;
        private bool m_CopyScreenshotToClipboard;
        private int m_VideoFPS;
        /// <summary>
        /// Width and height are kept as strings because ProfileData returns them that way, and they
        /// are joined as width + "x" + height to find the matching resolution entry.
        /// </summary>
        private string m_VideoResolutionHeight;
        private string m_VideoResolutionWidth;
        private string m_CustomVideoLocation;
        private string m_CustomScreenshotLocation;
        /// <summary>
        /// The list bound to the resolution combo box; each entry's Text must equal its width and
        /// height joined with "x" for the lookups in LoadPreferences and HasChanged to find it.
        /// </summary>
        private List<ListOfValues> mapResolutions;

        public MediaSettings()
        {
            InitializeComponent();

            // Runs after InitializeComponent because it overwrites the designer's placeholder
            // texts and binds the combo box that the designer created.
            LoadResources();
        }

        private void LoadResources()
        {
            this.labelXVideo.Text = Properties.Resources.ApplicationSettings_Group_VideoRecording;
            this.labelXScreenshots.Text = Properties.Resources.ApplicationSettings_Group_Screenshots;
            this.labelXCustomizeMiscellaneous.Text = Properties.Resources.LayoutSettings_Group_Miscellaneous;

            this.labelVideoFPS.Text = Properties.Resources.ApplicationSettings_Label_VideoFPS;
            this.labelVideoResolution.Text = Properties.Resources.ApplicationSettings_Label_VideoResolution;

            this.checkBoxConfirmScreenshot.Text = Properties.Resources.ShowScreenshotVideoConfirmationDialog_Text;
            this.checkBoxScreenshotToClipboard.Text = Properties.Resources.CopyScreenshotToClipboardOnly_Text;

            // Nine fixed resolutions; SavePreferences stores an entry's Extension as the width and
            // Extension2 as the height.
            this.mapResolutions = new List<ListOfValues>();
            this.mapResolutions.Add(new ListOfValues(0, "320x240", "320", "240"));
            this.mapResolutions.Add(new ListOfValues(1, "640x360", "640", "360"));
            this.mapResolutions.Add(new ListOfValues(2, "640x480", "640", "480"));
            this.mapResolutions.Add(new ListOfValues(3, "800x600", "800", "600"));
            this.mapResolutions.Add(new ListOfValues(4, "960x540", "960", "540"));
            this.mapResolutions.Add(new ListOfValues(5, "1024x576", "1024", "576"));
            this.mapResolutions.Add(new ListOfValues(6, "1024x768", "1024", "768"));
            this.mapResolutions.Add(new ListOfValues(7, "1280x720", "1280", "720"));
            this.mapResolutions.Add(new ListOfValues(8, "1280x960", "1280", "960"));
            // Binding the list makes the combo box hold these entries as its Items, which
            // LoadPreferences searches by index.
            this.comboBoxVideoResolution.DataSource = this.mapResolutions;

            this.checkBoxUseDefaultVideoLocation.Text = Properties.Resources.ApplicationSettings_CheckBox_UseDefaultVideoLocation;
            this.checkBoxUseDefaultScreenshotLocation.Text = Properties.Resources.ApplicationSettings_CheckBox_UseDefaultScreenshotLocation;
            this.labelCustomVideoLocation.Text = Properties.Resources.ApplicationSettings_Label_CustomLocation;
            this.labelCustomScreenshotLocation.Text = Properties.Resources.ApplicationSettings_Label_CustomLocation;
        }

        #region IPreferencesTabPage Members

        public string Title
        {
            get
            {
                return Properties.Resources.MediaSettings_Title;
            }
        }

        public bool SavePreferences()
        {
            // Each setting is written only when its control differs from the loaded snapshot, so
            // unchanged keys are not rewritten.
            if (m_ConfirmScreenshot != this.checkBoxConfirmScreenshot.Checked)
            {
                ProfileData.SetValue(ProfileKeys.ConfirmScreenshotVideoSave, this.checkBoxConfirmScreenshot.Checked);
            }

            if (m_CopyScreenshotToClipboard != this.checkBoxScreenshotToClipboard.Checked)
            {
                ProfileData.SetValue(ProfileKeys.CopyScreenshotToClipboardOnly, this.checkBoxScreenshotToClipboard.Checked);
            }

            if (m_VideoFPS != (int)this.numericUpDownVideoFPS.Value)
            {
                // FPS is stored as a string of the whole number, e.g. 12 is saved as "12".
                ProfileData.SetValue(ProfileKeys.VideoFPS, ((int)this.numericUpDownVideoFPS.Value).ToString());
            }

            // The selected entry supplies both halves; e.g. choosing "1280x720" writes height
            // "720" here and width "1280" below if they differ from the loaded pair.
            if (m_VideoResolutionHeight != ((ListOfValues)this.comboBoxVideoResolution.SelectedItem).Extension2)
            {
                ProfileData.SetValue(ProfileKeys.VideoResolutionHeight, ((ListOfValues)this.comboBoxVideoResolution.SelectedItem).Extension2);
            }

            if (m_VideoResolutionWidth != ((ListOfValues)this.comboBoxVideoResolution.SelectedItem).Extension)
            {
                ProfileData.SetValue(ProfileKeys.VideoResolutionWidth, ((ListOfValues)this.comboBoxVideoResolution.SelectedItem).Extension);
            }

            if (m_UseDefaultVideoLocation != this.checkBoxUseDefaultVideoLocation.Checked)
            {
                ProfileData.SetValue(ProfileKeys.UseDefaultVideoLocation, this.checkBoxUseDefaultVideoLocation.Checked);
            }

            if (m_UseDefaultScreenshotLocation != this.checkBoxUseDefaultScreenshotLocation.Checked)
            {
                ProfileData.SetValue(ProfileKeys.UseDefaultScreenshotLocation, this.checkBoxUseDefaultScreenshotLocation.Checked);
            }

            if (m_CustomVideoLocation != this.textBoxCustomVideoLocation.Text)
            {
                ProfileData.SetValue(ProfileKeys.CustomVideoLocation, this.textBoxCustomVideoLocation.Text);
            }

            if (m_CustomScreenshotLocation != this.textBoxCustomScreenshotLocation.Text)
            {
                ProfileData.SetValue(ProfileKeys.CustomScreenshotLocation, this.textBoxCustomScreenshotLocation.Text);
            }

            // Always reports success; there is no failure path.
            return true;
        }

        public bool LoadPreferences()
        {
            // SHOW VIDEO/SCREENSHOT SAVE CONFIRMATION
            m_ConfirmScreenshot = ProfileData.GetValueAsBoolean(ProfileKeys.ConfirmScreenshotVideoSave);
            this.checkBoxConfirmScreenshot.Checked = m_ConfirmScreenshot;

            // COPY SCREENSHOT TO CLIPBOARD ONLY
            m_CopyScreenshotToClipboard = ProfileData.GetValueAsBoolean(ProfileKeys.CopyScreenshotToClipboardOnly);
            this.checkBoxScreenshotToClipboard.Checked = m_CopyScreenshotToClipboard;

            // VIEW FPS VALUE
            m_VideoFPS = ProfileData.GetValueAsInt32(ProfileKeys.VideoFPS);
            // A stored value of 0 is replaced with 5, which lies inside the 3 to 30 range the
            // designer sets on the FPS control.
            if (m_VideoFPS == 0)
            {
                m_VideoFPS = 5;
            }
            this.numericUpDownVideoFPS.Value = m_VideoFPS;

            m_VideoResolutionHeight = ProfileData.GetValueAsString(ProfileKeys.VideoResolutionHeight);
            m_VideoResolutionWidth = ProfileData.GetValueAsString(ProfileKeys.VideoResolutionWidth);

            // NO RESOLUTIONS FOUND
            if (string.IsNullOrEmpty(m_VideoResolutionWidth))
            {
                // When nothing is stored the defaults 1024 and 768 apply, which select entry 6,
                // "1024x768".
                m_VideoResolutionWidth = "1024";
            }
            if (string.IsNullOrEmpty(m_VideoResolutionHeight))
            {
                m_VideoResolutionHeight = "768";
            }

            // Joins the stored pair and selects the entry whose Text matches; e.g. "1280" and
            // "720" give "1280x720", index 7. With no match the selection is left as the binding
            // set it.
            for (int i = 0; i < this.comboBoxVideoResolution.Items.Count; i++)
            {
                if (((ListOfValues)this.comboBoxVideoResolution.Items[i]).Text == (m_VideoResolutionWidth + "x" + m_VideoResolutionHeight))
                {
                    this.comboBoxVideoResolution.SelectedIndex = i;
                }
            }

            // USE DEFAULT VIDEO LOCATION
            m_UseDefaultVideoLocation = ProfileData.GetValueAsBoolean(ProfileKeys.UseDefaultVideoLocation);
            // The custom paths are read even when the default location is in use, so the text
            // boxes keep them for later.
            m_CustomVideoLocation = ProfileData.GetValueAsString(ProfileKeys.CustomVideoLocation);

            // USE DEFAULT SCREENSHOT LOCATION
            m_UseDefaultScreenshotLocation = ProfileData.GetValueAsBoolean(ProfileKeys.UseDefaultScreenshotLocation);
            m_CustomScreenshotLocation = ProfileData.GetValueAsString(ProfileKeys.CustomScreenshotLocation);

            // SET UI
            this.checkBoxUseDefaultVideoLocation.Checked = m_UseDefaultVideoLocation;
            this.textBoxCustomVideoLocation.Text = m_CustomVideoLocation;

            this.checkBoxUseDefaultScreenshotLocation.Checked = m_UseDefaultScreenshotLocation;
            this.textBoxCustomScreenshotLocation.Text = m_CustomScreenshotLocation;

            return true;
        }

        public bool HasChanged()
        {
            // True when any control differs from the snapshot; the resolution is compared as
            // joined text against the selected entry's Text.
            return ((this.numericUpDownVideoFPS.Value != m_VideoFPS) ||
                ((m_VideoResolutionWidth + "x" + m_VideoResolutionHeight) != ((ListOfValues)this.comboBoxVideoResolution.SelectedItem).Text) ||
                (m_ConfirmScreenshot != this.checkBoxConfirmScreenshot.Checked) ||
                (m_CopyScreenshotToClipboard != this.checkBoxScreenshotToClipboard.Checked) ||
                (m_UseDefaultVideoLocation != this.checkBoxUseDefaultVideoLocation.Checked) ||
                (m_UseDefaultScreenshotLocation != this.checkBoxUseDefaultScreenshotLocation.Checked) ||
                (m_CustomVideoLocation != this.textBoxCustomVideoLocation.Text) ||
                (m_CustomScreenshotLocation != this.textBoxCustomScreenshotLocation.Text));
        }

        #endregion

        #region IPreferencesTabPageHelpTopic Members

        public int HelpTopicId
        {
            get
            {
                // Fixed help topic id returned to the preferences host.
                return 8955;
            }
        }

        #endregion

        /// <summary>
        /// Every key press in the FPS box is swallowed, so the value cannot be typed in.
        /// </summary>
        private void numericUpDownVideoFPS_KeyDown(object sender, KeyEventArgs e)
        {
            // do not allow the up/down increment to edit the field manually with the keyboard
            e.SuppressKeyPress = true;
        }

        private void checkBoxUseDefaultVideoLocation_CheckedChanged(object sender, EventArgs e)
        {
            // The custom path panel is usable only while the default location is not chosen; its
            // text is still saved either way.
            this.panelCustomVideoLocation.Enabled = !this.checkBoxUseDefaultVideoLocation.Checked;
        }

        private void checkBoxUseDefaultScreenshotLocation_CheckedChanged(object sender, EventArgs e)
        {
            this.panelCustomScreenshotLocation.Enabled = !this.checkBoxUseDefaultScreenshotLocation.Checked;
        }

        /// <summary>
        /// Cancelling the dialog leaves the text box as it was; a chosen folder goes only into the
        /// text box and reaches ProfileData when SavePreferences runs.
        /// </summary>
        private void buttonCustomVideoLocation_Click(object sender, EventArgs e)
        {
            using (FolderBrowserDialog browserDialog = new FolderBrowserDialog())
            {
                if (browserDialog.ShowDialog() == DialogResult.OK)
                {
                    this.textBoxCustomVideoLocation.Text = browserDialog.SelectedPath;
                }
            }
        }

        /// <summary>
        /// Same as the video browse button, but fills the screenshot path box.
        /// </summary>
        private void buttonCustomScreenshotBrowseLocation_Click(object sender, EventArgs e)
        {
            using (FolderBrowserDialog browserDialog = new FolderBrowserDialog())
            {
                if (browserDialog.ShowDialog() == DialogResult.OK)
                {
                    this.textBoxCustomScreenshotLocation.Text = browserDialog.SelectedPath;
                }
            }
        }

    }
}
