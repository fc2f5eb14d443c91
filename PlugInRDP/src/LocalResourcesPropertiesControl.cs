/*
 * Shows and edits the local-resource redirection settings of an RDP connection: keyboard mode,
 * audio playback and recording, and redirection of printer, clipboard, disk drives, Plug and Play
 * devices, serial ports and smart cards. The host assigns a settings object through Properties,
 * which SetProperties copies into the controls; reading Properties or any control losing focus
 * runs GetProperties, which writes the controls back into a single working object. Disk drive
 * redirection is a three-state check box: unchecked means no drives, checked means all drives, and
 * indeterminate means the custom drive list kept in m_Drives. That list is changed only by
 * SetProperties or by the customize dialog. CustomizePropertiesWithMultiEditTags merges edited
 * values into another settings object when several connections are edited at once.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using CloudAdminAPI.Interfaces;

using PlugInRDP.Dialogs;
using PlugInRDP.DataObjects;
using PlugInRDP.RDPControl;
using PlugInRDP.Properties;

namespace PlugInRDP.Controls
{
    /// <summary>
    /// Specify the local resources properties of a connection.
    /// </summary>
    public partial class LocalResourcesPropertiesControl : UserControl, IPropertiesControl, IPropertiesControlMultiEditCustomizeProperties
    {
        /// <summary>
        /// Working object that GetProperties fills from the controls; it is created on first use
        /// and reused afterwards, so every read of Properties returns the same instance.
        /// </summary>
        private RDPLocalResourcesProperties m_Properties;
        /// <summary>
        /// Object last assigned through the Properties setter, or a new default object if the
        /// assigned value was unusable.
        /// </summary>
        private RDPLocalResourcesProperties m_OrgProperties;
        /// <summary>
        /// Custom drive list, kept independent of the caller's object because SetProperties fills
        /// it with clones; GetProperties hands this same list to m_Properties when the disk drive
        /// box is indeterminate.
        /// </summary>
        private List<RdpDrive> m_Drives;
        private bool m_ReadOnly;
        /// <summary>
        /// Stays true until SetProperties or an OK from the customize dialog replaces it.
        /// </summary>
        private bool m_DynamicLocalDrives = true;

        /// <summary>
        /// Constructor for the Control.
        /// Inits the control.
        /// </summary>
        public LocalResourcesPropertiesControl()
        {
            // The designer controls must exist before LocalizeControls sets their texts and fills
            // the combo boxes.
            InitializeComponent();
            // Fills the combo boxes; this must happen before any SetProperties call, because that
            // method selects items by index.
            LocalizeControls();

            // catch ValueChanged events
            RegisterFocusLostHandlers(Controls);
        }

        /// <summary>
        /// Register LostFocus event for all controls contained within the Controls collection.
        /// </summary>
        /// <param name="controls">Controls collection of controls to register LostFocus events for.</param>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            // Recurses into each child's own Controls first, so controls nested inside
            // tableLayoutPanel1 get the handler too, not just the panel.
            foreach (Control c in controls)
            {
                RegisterFocusLostHandlers(c.Controls);
                // Each lost focus re-reads every control, so m_Properties stays current without
                // per-control change handlers.
                c.LostFocus += ValueChanged;
            }
        }

        /// <summary>
        /// Update the properties for every value change.
        /// </summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">Arguments.</param>
        private void ValueChanged(object sender, EventArgs e)
        {
            GetProperties();
        }

        /// <summary>
        /// Set texts with localized strings.
        /// </summary>
        private void LocalizeControls()
        {
            labelXRedirect.Text         = Resources.Properties_LocalResources_RedirectTheFollowing;
            labelXKeyboard.Text         = Resources.Properties_LocalResources_Keyboard;
            labelXRemoteAudioSettings.Text  = Resources.Properties_LocalResources_AudioSettings;
            labelKeyboardCombinations.Text  = Resources.Properties_LocalResources_KeyboardCombinations;
            // Items are cleared and re-added in a fixed order because GetProperties and
            // SetProperties convert between SelectedIndex and the enum values by a plain cast.
            // Example: the second item added here is index 1, which is stored as KeyboardMode
            // value 1.
            comboBoxExKeyboard.Items.Clear();
            comboBoxExKeyboard.Items.Add(Resources.Properties_LocalResources_Keyboard_ApplyLocally);
            comboBoxExKeyboard.Items.Add(Resources.Properties_LocalResources_Keyboard_ApplyRemote);
            comboBoxExKeyboard.Items.Add(Resources.Properties_LocalResources_Keyboard_OnlyInFullScreen);
            comboBoxExPlayback.Items.Clear();
            comboBoxExPlayback.Items.Add(Resources.Properties_LocalResources_RemoteAudio_Redirect);
            comboBoxExPlayback.Items.Add(Resources.Properties_LocalResources_RemoteAudio_PlayOnServer);
            comboBoxExPlayback.Items.Add(Resources.Properties_LocalResources_RemoteAudio_None);
            labelRemoteAudioPlayback.Text   = Resources.Properties_LocalResources_AudioPlayback;
            labelRemoteAudioRecording.Text  = Resources.Properties_LocalResources_AudioRecording;
            comboBoxExRecording.Items.Clear();
            comboBoxExRecording.Items.Add(Resources.Properties_LocalResources_AudioRecording_RecordFromThisComputer);
            comboBoxExRecording.Items.Add(Resources.Properties_LocalResources_AudioRecording_DoNotRecord);
            checkBoxPrinter.Text                = Resources.Properties_LocalResources_Printer;
            checkBoxClipboard.Text              = Resources.Properties_LocalResources_Clipboard;
            checkBoxDiskDrives.Text             = Resources.Properties_LocalResources_LocalDrives;
            checkBoxPnpDevices.Text             = Resources.Properties_LocalResources_PlugAndPlay;
            checkBoxSerialPorts.Text            = Resources.Properties_LocalResources_Serial;
            checkBoxSmartCards.Text             = Resources.Properties_LocalResources_SmartCard;
            buttonCustomizeLocalResources.Text  = Resources.LocalResources_CustomizeDevicesResources;
        }

        #region IPropertiesControl implementation

        /// <summary>
        /// Currently chosen properties for this control.
        /// </summary>
        public object Properties
        {
            get
            {
                // Refreshes m_Properties from the controls so the caller never gets values older
                // than the visible state.
                GetProperties();
                return m_Properties;
            }
            set
            {
                // Check if the new value is valid
                if (value != null && value is RDPLocalResourcesProperties)
                {
                    // Set the new value
                    m_OrgProperties = (RDPLocalResourcesProperties)value;
                }
                else
                {
                    // A null value or any other type resets the controls to the defaults of a
                    // newly constructed settings object.
                    m_OrgProperties = new RDPLocalResourcesProperties();
                }

                // Update the controls
                SetProperties(m_OrgProperties);
            }
        }

        /// <summary>
        /// ReadOnly state called from the host.
        /// </summary>
        public bool ReadOnly
        {
            set
            {
                // Only the editing controls and their field labels are disabled; the three section
                // headers stay enabled.
                m_ReadOnly = value;
                checkBoxClipboard.Enabled           = !m_ReadOnly;
                checkBoxDiskDrives.Enabled          = !m_ReadOnly;
                checkBoxPnpDevices.Enabled          = !m_ReadOnly;
                checkBoxPrinter.Enabled             = !m_ReadOnly;
                checkBoxSerialPorts.Enabled         = !m_ReadOnly;
                checkBoxSmartCards.Enabled          = !m_ReadOnly;

                comboBoxExKeyboard.Enabled          = !m_ReadOnly;
                comboBoxExPlayback.Enabled          = !m_ReadOnly;
                comboBoxExRecording.Enabled         = !m_ReadOnly;

                labelKeyboardCombinations.Enabled   = !m_ReadOnly;
                labelRemoteAudioPlayback.Enabled    = !m_ReadOnly;
                labelRemoteAudioRecording.Enabled   = !m_ReadOnly;
                buttonCustomizeLocalResources.Enabled = !m_ReadOnly;
            }
        }

        /// <summary>
        /// Update the controls with the specified properties.
        /// </summary>
        /// <param name="props">Properties to use when updating the controls.</param>
        private void SetProperties(RDPLocalResourcesProperties props)
        {
            // The three-state disk drive box is derived from two fields. Example: LocalDrives true
            // with two entries in RdpDrives gives Indeterminate, LocalDrives true with a null or
            // empty list gives Checked, and LocalDrives false gives Unchecked whatever the list
            // holds.
            checkBoxClipboard.Checked           = props.ClipBoard;
            if (props.LocalDrives)
            {
                if (props.RdpDrives != null && props.RdpDrives.Count > 0)
                    checkBoxDiskDrives.CheckState = CheckState.Indeterminate;
                else
                    checkBoxDiskDrives.CheckState = CheckState.Checked;
            }
            else
                checkBoxDiskDrives.CheckState = CheckState.Unchecked;

            // Drives are cloned one by one into a new list, so changes in the customize dialog do
            // not reach the caller's object until it reads Properties again.
            m_Drives                            = new List<RdpDrive>();
            if (props.RdpDrives != null)
            {
                foreach(RdpDrive drive in props.RdpDrives)
                {
                    m_Drives.Add((RdpDrive)drive.Clone());
                }
            }
            m_DynamicLocalDrives                = props.DynamicLocalDrives;
            checkBoxPnpDevices.Checked          = props.PlugAndPlayDevices;
            checkBoxPrinter.Checked             = props.Printer;
            checkBoxSerialPorts.Checked         = props.Serial;
            checkBoxSmartCards.Checked          = props.SmartCard;

            // The enum value is used directly as the item index, relying on the item order set in
            // LocalizeControls.
            comboBoxExKeyboard.SelectedIndex    = (int)props.KeyboardMode;
            comboBoxExPlayback.SelectedIndex    = (int)props.RemoteAudioPlayback;
            comboBoxExRecording.SelectedIndex   = (int)props.RemoteAudioRecording;
            
        }

        /// <summary>
        /// Get the current properties specified by the controls.
        /// </summary>
        private void GetProperties()
        {
            // Lazily created so that reading Properties before any assignment still yields an
            // object.
            if (m_Properties == null)
                m_Properties                        = new RDPLocalResourcesProperties();
            m_Properties.ClipBoard                  = checkBoxClipboard.Checked;
            // Both Checked and Indeterminate count as redirecting drives.
            m_Properties.LocalDrives                = checkBoxDiskDrives.CheckState != CheckState.Unchecked;
            if (m_Properties.LocalDrives)
            {
                // Checked means all drives, stored as an empty list; Indeterminate keeps the
                // custom selection from m_Drives.
                if (checkBoxDiskDrives.CheckState == CheckState.Checked)
                    m_Properties.RdpDrives          = new List<RdpDrive>();
                else
                    m_Properties.RdpDrives          = m_Drives;
                m_Properties.DynamicLocalDrives     = m_DynamicLocalDrives;
            }
            else
            {
                // With drive redirection off, the custom list is dropped from the result but
                // m_Drives itself is kept, so checking the box again later restores nothing unless
                // the state returns to Indeterminate.
                m_Properties.RdpDrives              = new List<RdpDrive>();
                m_Properties.DynamicLocalDrives     = m_DynamicLocalDrives;
            }
            m_Properties.PlugAndPlayDevices         = checkBoxPnpDevices.Checked;
            m_Properties.Printer                    = checkBoxPrinter.Checked;
            m_Properties.Serial                     = checkBoxSerialPorts.Checked;
            m_Properties.SmartCard                  = checkBoxSmartCards.Checked;

            m_Properties.KeyboardMode               = (RDPLocalResourcesProperties.RDPKeyboardMode)comboBoxExKeyboard.SelectedIndex;
            m_Properties.RemoteAudioPlayback        = (RDPLocalResourcesProperties.RDPRemoteAudioPlayback)comboBoxExPlayback.SelectedIndex;
            m_Properties.RemoteAudioRecording       = (RDPLocalResourcesProperties.RDPRemoteAudioRecording)comboBoxExRecording.SelectedIndex;


        }
        #endregion

        #region Handling of multiedit properties

        /// <summary>
        /// Customize the old properties using the oldProperties, customizedProperties and the multiEditTags.
        /// </summary>
        /// <param name="oldProperties">Original values</param>
        /// <param name="customizedProperties">Customized values</param>
        /// <param name="multiEditTags">Tags for all properties selected to change.</param>
        /// <returns>The oldProperties plus the customizations defined by the multiEditTags.</returns>
        public object CustomizePropertiesWithMultiEditTags(object oldProperties, object customizedProperties, List<string> multiEditTags)
        {
            //Ensure that we have valid objects
            if (oldProperties is RDPLocalResourcesProperties && customizedProperties is RDPLocalResourcesProperties)
            {
                // Works on a clone, so oldProperties itself is never changed. The strings checked
                // below match the Tag values of the designer's hidden multi-edit check boxes
                // without their prefix.
                RDPLocalResourcesProperties retProps    = (RDPLocalResourcesProperties)((RDPLocalResourcesProperties)oldProperties).Clone();
                RDPLocalResourcesProperties newProps    = (RDPLocalResourcesProperties)customizedProperties;

                if (multiEditTags.Contains("RdpApplyWindowsKeys"))
                {
                    retProps.KeyboardMode           = newProps.KeyboardMode;
                }
                if (multiEditTags.Contains("RdpRemoteAudio"))
                {
                    retProps.RemoteAudioPlayback    = newProps.RemoteAudioPlayback;
                }
                if (multiEditTags.Contains("RdpRemoteAudioRecording"))
                {
                    retProps.RemoteAudioRecording   = newProps.RemoteAudioRecording;
                }
                if (multiEditTags.Contains("RdpPrinter"))
                {
                    retProps.Printer                = newProps.Printer;
                }
                if (multiEditTags.Contains("RdpClipboard"))
                {
                    retProps.ClipBoard              = newProps.ClipBoard;
                }
                if (multiEditTags.Contains("RdpDiskDrives"))
                {
                    // Only the LocalDrives flag is copied; RdpDrives and DynamicLocalDrives keep
                    // the values from the clone of oldProperties.
                    retProps.LocalDrives            = newProps.LocalDrives;
                }
                if (multiEditTags.Contains("RdpSerialPorts"))
                {
                    retProps.Serial                 = newProps.Serial;
                }
                if (multiEditTags.Contains("RdpSmartCard"))
                {
                    retProps.SmartCard              = newProps.SmartCard;
                }
                return retProps;
            }
            // Returned when either argument is not an RDPLocalResourcesProperties, including when
            // it is null.
            return null;
        }
        #endregion

        #region Event handlers
        private void buttonCustomizeLocalResources_Click(object sender, EventArgs e)
        {
            // Brings m_Properties up to date first, so the dialog starts from what the controls
            // currently show.
            GetProperties();
            RdpControl rdpControl = null;
            try
            {
                // If constructing the RDP control throws, the exception is swallowed and the
                // handler returns below without showing the dialog or changing anything.
                rdpControl = new RdpControl();
            }
            catch (Exception)
            {
            }
            if(rdpControl == null)
                return;

            LocalResourcesDialog localResourcesForm = new LocalResourcesDialog(m_Properties, rdpControl);
            // On any result other than OK the check box state, drive list and dynamic flag stay as
            // they were.
            if(localResourcesForm.ShowDialog(this) == DialogResult.OK)
            {
                // The dialog decides the three-state value, so the next GetProperties applies the
                // new check state together with the new drive list and flag.
                checkBoxDiskDrives.CheckState       = localResourcesForm.DriveMapping;
                m_Drives                            = localResourcesForm.RdpDrives;
                m_DynamicLocalDrives                = localResourcesForm.DynamicDrives;
            }
        }
        #endregion
    }
}
