/*
 * A WinForms user control that edits the settings of an Active Directory sync job and moves them
 * between an ActiveDirectoryProperties object and its controls. Assigning Properties writes the
 * values into the controls through SetProperties; reading Properties, or any control losing focus,
 * rebuilds the working copy from the controls through GetProperties. The sync type combo decides
 * how the OU row is laid out and whether the exclude row and flat sync option apply, while the
 * ReadOnly and CreateItem setters re-run CustomizeControls to enable or disable the inputs.
 * BaseItem has to be assigned before ReadOnly, CreateItem or Properties, because CustomizeControls
 * reads m_BaseItem.ItemId to gate the Sync button.
 */
using System;
using System.ComponentModel;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Dialogs;
using CloudAdminCommon.Dialogs.BrowseAD;
using CloudAdminCommon.Helper;
using CloudAdminCommon.Interfaces;
using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using PlugInSync.DataObjects;
using PlugInSync.Dialogs;
using PlugInSync.Helper;
using PlugInSync.Properties;
using CloudAdminResources;
using Resources = PlugInSync.Properties.Resources;

namespace PlugInSync.Controls
{
    public partial class ActiveDirectorySync : UserControl, IPropertiesControl, INodeRolePropertiesBaseItemAccess, IPropertiesItemCreate, IPropertiesItemAccessSave
    {
        /// <summary>
        /// Item being edited; its ItemId gates the Sync button and is passed to the sync run and
        /// the command line dialog.
        /// </summary>
        private IBaseItem m_BaseItem;
        private bool m_ReadOnly;
        /// <summary>
        /// When true, a sync click first saves the item through m_SaveOperator and stops if that
        /// save fails.
        /// </summary>
        private bool m_CreateItem;
        /// <summary>
        /// Working copy, created on first use by GetProperties and then overwritten field by field
        /// on every call, so callers of Properties always get this same instance back.
        /// </summary>
        private ActiveDirectoryProperties m_Properties;
        /// <summary>
        /// Object last handed to the Properties setter, or a fresh default one; it is only written
        /// into the controls, never refreshed from them.
        /// </summary>
        private ActiveDirectoryProperties m_OrgProperties;
        private ICustomPropertiesDialogSave m_SaveOperator;
        /// <summary>
        /// Stays at MinValue until SetProperties or a sync run supplies a time; GetProperties
        /// copies it into LastSync so edits in the form keep the stored time.
        /// </summary>
        private DateTime m_LastSynced = DateTime.MinValue;

        public ActiveDirectorySync()
        {
            // Controls must exist before they are localized and filled with items.
            InitializeComponent();
            LocalizeControls();
            ((ComboBoxEx)comboBoxExSyncType).SelectedIndexChanged += comboBoxExSyncType_SelectedIndexChanged;

            // Walks the whole control tree, so every child inside the table panel also updates
            // m_Properties when it loses focus.
            RegisterFocusLostHandlers(Controls);
        }

        /// <summary>
        /// Lays out the form for the selected sync type; SetProperties triggers this when it
        /// changes SyncType, and CustomizeControls runs afterwards to reapply the read-only state.
        /// </summary>
        void comboBoxExSyncType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index 0 is OU sync: a single-line OU box, a visible exclude row and a flat sync
            // checkbox the user can toggle.
            if (comboBoxExSyncType.SelectedIndex == 0)
            {
                labelOU.Text = Resources.Properties_OU;
                buttonXBrowseOU.Enabled = !m_ReadOnly;
                labelExcludeOU.Visible = true;
                textBoxExcludeOU.Visible = true;
                buttonXBrowseExcludeOU.Visible = true;
                // OU rows can span 2 rows depending on control type
                textBoxOU.Multiline = false;
                tableLayoutPanel1.SetRowSpan(textBoxOU, 1);
                checkBoxFlat.Enabled = true;
            }
            else if (comboBoxExSyncType.SelectedIndex == 1)
            {
                labelOU.Text = Resources.Properties_Group;
                buttonXBrowseOU.Enabled = !m_ReadOnly;
                labelExcludeOU.Visible = false;
                textBoxExcludeOU.Visible = false;
                buttonXBrowseExcludeOU.Visible = false;
                // OU rows can span 2 rows depending on control type
                textBoxOU.Multiline = true;
                tableLayoutPanel1.SetRowSpan(textBoxOU, 2);
                // Group sync always runs flat, so the checkbox is forced on and locked;
                // SetProperties later overwrites Checked with the stored FlatSync value.
                checkBoxFlat.Checked = true;
                checkBoxFlat.Enabled = false;
            }
            else if (comboBoxExSyncType.SelectedIndex == 2)
            {
                labelOU.Text = Resources.Properties_Query;
                buttonXBrowseOU.Enabled = false;
            }
        }

        /// <summary>
        /// Recurses into each control's children before hooking the control itself, so nested
        /// controls at any depth are covered.
        /// </summary>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control c in controls)
            {
                RegisterFocusLostHandlers(c.Controls);
                c.LostFocus += ValueChanged;
            }
        }

        /// <summary>
        /// Refreshes m_Properties from the controls; the returned object is not needed here.
        /// </summary>
        private void ValueChanged(object sender, EventArgs e)
        {
            GetProperties();
        }

        /// <summary>
        /// Item order in the enum-backed lists matters: GetProperties and SetProperties convert
        /// SelectedIndex straight to and from the enum value, so the second item added to
        /// comboBoxExDeleteObjects stands for SyncDeleteOptions value 1. Only comboBoxExSyncType is
        /// cleared first; the other lists are appended to, and the constructor is the only caller
        /// here.
        /// </summary>
        private void LocalizeControls()
        {
            labelSyncType.Text = Resources.Properties_ADSyncType;
            comboBoxExSyncType.Items.Clear();
            comboBoxExSyncType.Items.Add(Resources.Properties_SyncType_OU);
            comboBoxExSyncType.Items.Add(Resources.Properties_SyncType_Group);
            labelCompareField.Text = Resources.Properties_SynchField;
            labelCredentials.Text = Resources.Properties_Credentials;
            labelDeleteObjects.Text = CloudAdminResources.Resources.Sync_DeleteOptions;
            labelExcludeOU.Text = Resources.Properties_OUExcludes;
            labelNameMapping.Text = Resources.Properties_SyncMapping;
            labelOU.Text = Resources.Properties_OU;
            labelXOptions.Text = Resources.Properties_Options;
            labelXSource.Text = Resources.Properties_Source;
            labelProtocol.Text = Resources.Properties_Protocol;
            checkBoxStructure.Text = CloudAdminResources.Resources.Sync_SynchSubFolders;
            checkBoxSyncDeactivated.Text = CloudAdminResources.Resources.Sync_SyncDeactivatedObjects;
            checkBoxFlat.Text = Resources.Properties_FlatSync;
            buttonXSync.Text = CloudAdminResources.Resources.Sync_SynchNow;
            buttonXCommandLine.Text = CloudAdminResources.Resources.Button_CommandLineSync;

            comboBoxExNameMapping.Items.Add(Resources.Properties_SyncMapping_NameName);
            comboBoxExNameMapping.Items.Add(Resources.Properties_SyncMapping_NameFQDN);
            comboBoxExNameMapping.Items.Add(Resources.Properties_SyncMapping_FQDNFQDN);
            comboBoxExNameMapping.Items.Add(Resources.Properties_SyncMapping_NameDescName);
            comboBoxExNameMapping.Items.Add(Resources.Properties_SyncMapping_NameDescFQDN);

            comboBoxExDeleteObjects.Items.Add(CloudAdminResources.Resources.Sync_DeleteOptionDelete);
            comboBoxExDeleteObjects.Items.Add(CloudAdminResources.Resources.Sync_DeleteOptionShowDeleteIcon);
            comboBoxExDeleteObjects.Items.Add(CloudAdminResources.Resources.Sync_DeleteOptionIgnore);

            // These items are the enum values themselves, added in the order that
            // (SyncField)SelectedIndex expects.
            comboBoxExCompare.Items.Add(ActiveDirectoryProperties.SyncField.objectSid);
            comboBoxExCompare.Items.Add(ActiveDirectoryProperties.SyncField.Name);

            // Each protocol entry shows its name with an icon; the list position is cast to
            // ConnectionProtocols, so RDP at index 0 maps to value 0.
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem("RDP", CloudAdminResources.ProtocolImages.RDP));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem("ICA", CloudAdminResources.ProtocolImages.ICA));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem("VNC", CloudAdminResources.ProtocolImages.VNC));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem("SSH", CloudAdminResources.ProtocolImages.SSH));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem("Telnet", CloudAdminResources.ProtocolImages.Telnet));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem("HTTP/S", CloudAdminResources.ProtocolImages.HTTP));
            comboBoxExProtocol.Items.Add(new DevComponents.Editors.ComboItem("Ext.App.", CloudAdminResources.ProtocolImages.ExtApp));
        }

        private ActiveDirectoryProperties GetProperties()
        {
            // Created lazily, so the first caller, whether the focus handler or the Properties
            // getter, allocates it.
            if (m_Properties == null)
            {
                m_Properties = new ActiveDirectoryProperties();
            }
            // Converts every line break form to Environment.NewLine: the pattern matches \r\n or a
            // lone \r, then a lone \n, so "a\nb" becomes "a\r\nb" on Windows.
            m_Properties.OU = Regex.Replace(textBoxOU.Text, @"\r\n?|\n", Environment.NewLine);
            m_Properties.ExcludeOU = textBoxExcludeOU.Text;
            // A combo with no selection has SelectedIndex -1, which the cast turns into enum value
            // -1.
            m_Properties.CompareField = (ActiveDirectoryProperties.SyncField)comboBoxExCompare.SelectedIndex;
            m_Properties.DeleteOption = (SyncOptions.SyncDeleteOptions)comboBoxExDeleteObjects.SelectedIndex;
            m_Properties.NameMapping = (ActiveDirectoryProperties.SyncNameMapping)comboBoxExNameMapping.SelectedIndex;
            m_Properties.SyncType = (ActiveDirectoryProperties.ADSyncType)comboBoxExSyncType.SelectedIndex;
            m_Properties.Protocol = (CloudAdminAPI.DataObjects.ConnectionProtocols)comboBoxExProtocol.SelectedIndex;
            // Unboxes the selected credentials node's Tag as a Guid; a missing selection or a Tag
            // of another type throws here.
            m_Properties.CredentialsId = (Guid)comboTreeCredentials.SelectedNode.Tag;
            m_Properties.IncludeStructure = checkBoxStructure.Checked;
            m_Properties.FlatSync = checkBoxFlat.Checked;
            m_Properties.SyncDeactivatedObjects = checkBoxSyncDeactivated.Checked;
            // LastSync is not edited in the form; it comes from the stored or last synced time.
            m_Properties.LastSync = m_LastSynced;
            return m_Properties;
        }

        /// <summary>
        /// Writes each stored field into its control, mirroring GetProperties, with the same
        /// index-to-enum mapping and line break normalization.
        /// </summary>
        private void SetProperties(ActiveDirectoryProperties props)
        {
            textBoxOU.Text = Regex.Replace(props.OU, @"\r\n?|\n", Environment.NewLine);
            textBoxExcludeOU.Text = props.ExcludeOU;
            comboBoxExCompare.SelectedIndex = (int)props.CompareField;
            comboBoxExDeleteObjects.SelectedIndex = (int)props.DeleteOption;
            comboBoxExNameMapping.SelectedIndex = (int)props.NameMapping;
            // Changing this index fires comboBoxExSyncType_SelectedIndexChanged, which can force
            // checkBoxFlat on; the FlatSync assignment below runs later, so the stored value wins.
            comboBoxExSyncType.SelectedIndex = (int)props.SyncType;
            comboBoxExProtocol.SelectedIndex = (int)props.Protocol;
            checkBoxStructure.Checked = props.IncludeStructure;
            checkBoxFlat.Checked = props.FlatSync;
            checkBoxSyncDeactivated.Checked = props.SyncDeactivatedObjects;
            // The credentials tree is filled before the stored id is selected in it, since
            // selection needs the nodes to exist.
            ComboTreeHelper.FillWithCredentials(comboTreeCredentials);
            ComboTreeHelper.SetItem(comboTreeCredentials, props.CredentialsId);
            CommonSyncHelper.SetLastSyncLabel(labelLastSync, props.LastSync);
            m_LastSynced = props.LastSync;

            // Runs last so read-only rules override the Enabled changes made by the sync type
            // handler.
            CustomizeControls();
        }

        #region IPropertiesControl Members

        /// <summary>
        /// The getter rebuilds the working copy from the controls first. The setter treats null or
        /// any other type as a fresh default ActiveDirectoryProperties.
        /// </summary>
        public object Properties
        {
            get
            {
                GetProperties();
                return m_Properties;
            }
            set
            {
                if (value != null && value is ActiveDirectoryProperties)
                {
                    m_OrgProperties = (ActiveDirectoryProperties)value;
                }
                else
                {
                    m_OrgProperties = new ActiveDirectoryProperties();
                }
                SetProperties(m_OrgProperties);
            }
        }

        public bool ReadOnly
        {
            set
            {
                m_ReadOnly = value;
                CustomizeControls();
            }
        }

        #endregion

        /// <summary>
        /// Applies m_ReadOnly to each input. The flat checkbox is enabled only for OU sync, index
        /// 0, matching the group rule in the sync type handler, and the Sync button also needs the
        /// SyncRun right on m_BaseItem.ItemId.
        /// </summary>
        private void CustomizeControls()
        {
            comboBoxExCompare.Enabled = !m_ReadOnly;
            comboBoxExProtocol.Enabled = !m_ReadOnly;
            comboTreeCredentials.Enabled = !m_ReadOnly;
            checkBoxStructure.Enabled = !m_ReadOnly;
            checkBoxSyncDeactivated.Enabled = !m_ReadOnly;
            checkBoxFlat.Enabled = !m_ReadOnly && comboBoxExSyncType.SelectedIndex == 0;
            labelOU.Enabled = !m_ReadOnly;
            labelExcludeOU.Enabled = !m_ReadOnly;
            labelCredentials.Enabled = !m_ReadOnly;
            labelProtocol.Enabled = !m_ReadOnly;
            labelCompareField.Enabled = !m_ReadOnly;
            labelNameMapping.Enabled = !m_ReadOnly;
            labelDeleteObjects.Enabled = !m_ReadOnly;
            textBoxOU.ReadOnly = m_ReadOnly;
            textBoxExcludeOU.ReadOnly = m_ReadOnly;
            buttonXBrowseOU.Enabled = !m_ReadOnly;
            buttonXBrowseExcludeOU.Enabled = !m_ReadOnly;
            comboBoxExDeleteObjects.Enabled = !m_ReadOnly;
            comboBoxExNameMapping.Enabled = !m_ReadOnly;
            comboBoxExSyncType.Enabled = !m_ReadOnly;
            buttonXSync.Enabled = CloudAdminCommon.Access.DataAccessor.SecurityItemIsAllowedForIdent(m_BaseItem.ItemId, CloudAdminCommon.Security.SecurityIdents.SyncRun) && !m_ReadOnly;
        }

        /// <summary>
        /// Fills textBoxOU from a picker that suits the sync type; a cancelled dialog leaves the
        /// text as it was, and index 2 opens nothing.
        /// </summary>
        private void buttonXBrowseOU_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            if (comboBoxExSyncType.SelectedIndex == 0) // OU
            {
                DialogSelectActiveDirectoryOU dlg = new DialogSelectActiveDirectoryOU();
                // Containers and built-in domains are in the filter beside organizational units so
                // they also appear in the picker.
                dlg.LdapSearchFilter = "(|(objectClass=organizationalUnit)(objectClass=Container)(objectClass=builtInDomain))";
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    textBoxOU.Text = dlg.SelectedDirectoryPath;
                }
            }
            else if (comboBoxExSyncType.SelectedIndex == 1) // Group
            {
                DialogUsersAndGroups dlg = new DialogUsersAndGroups(ADBrowseType.Group, false, SecurityObjectDisplayType.None);
                dlg.LdapSearchFilter = "(|(objectClass=group)(objectClass=Container)(objectClass=builtInDomain))";
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    // Selected groups replace the previous text instead of being added to it.
                    textBoxOU.Text = string.Empty;
                    foreach (SecurityListViewItem item in dlg.ListViewSelectedItems.Items)
                    {
                        // A break goes only between entries, so two groups give "DN1" + NewLine +
                        // "DN2" with no trailing break, the format the multiline group box shows.
                        if (!string.IsNullOrEmpty(textBoxOU.Text))
                        {
                            textBoxOU.Text += Environment.NewLine;
                        }
                        textBoxOU.Text += item.DistinguishedName;
                    }
                }
            }
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// The dialog starts from the current exclude text and returns the edited list; Cancel
        /// keeps the old text.
        /// </summary>
        private void buttonXBrowseExcludeOU_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            SynchADExcludesDialog dlg = new SynchADExcludesDialog();
            dlg.OUList = textBoxExcludeOU.Text;
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                textBoxExcludeOU.Text = dlg.OUList;
            }
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Runs a sync from the values on screen: stops on a free license or a declined
        /// confirmation, saves first when the item is new, then syncs and shows the new time.
        /// </summary>
        private void buttonXSync_Click(object sender, EventArgs e)
        {
            if (CloudAdminCommon.Access.ConfigDataAccessor.License.ProdLicType == CommonHelper.License.ProductType.Free)
            {
                TaskDialog.Show(this, new TaskDialogInfo(CloudAdminCommon.Access.ProgramName.Fullname, eTaskDialogIcon.Information, CloudAdminResources.Resources.Information, CloudAdminResources.Resources.Sync_Freeware_NotAllowed, eTaskDialogButton.Ok));
                return;
            }

            eTaskDialogResult ydlgrRes = TaskDialog.Show(this, new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.Exclamation, Resources.RunSyncTitle, Resources.RunSyncAreYouSure, eTaskDialogButton.Yes | eTaskDialogButton.No));

            if (ydlgrRes != eTaskDialogResult.Yes)
            {
                return;
            }

            // A new item is saved before syncing; a missing save operator counts as a failed save
            // and stops the run.
            if (m_CreateItem)
            {
                if (m_SaveOperator == null || !m_SaveOperator.Save(false, false))
                {
                    TaskDialog.Show(this, new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.Exclamation, Resources.Sync_SaveFailedTitle, Resources.Sync_SaveFailedDetails, eTaskDialogButton.Ok));
                    return;
                }
            }

            // Reads the current controls, so unsaved edits are what the sync uses.
            ActiveDirectoryProperties props = GetProperties();
            SyncHelper.SyncAD(this, m_BaseItem.ItemId, props);
            // LastSync is read back from the same object passed to SyncAD, so any time that call
            // stores there is kept and displayed.
            m_LastSynced = props.LastSync;
            CommonSyncHelper.SetLastSyncLabel(labelLastSync, props.LastSync);
        }

        #region INodeRolePropertiesBaseItemAccess Members

        public IBaseItem BaseItem
        {
            set
            {
                m_BaseItem = value;
            }
            get
            {
                return m_BaseItem;
            }
        }

        #endregion

        #region IPropertiesItemCreate Members

        /// <summary>
        /// Re-running CustomizeControls keeps the enabled state current when this flag is assigned.
        /// </summary>
        public bool CreateItem
        {
            set
            {
                m_CreateItem = value;
                CustomizeControls();
            }
        }

        #endregion

        #region IPropertiesItemAccessSave Members

        /// <summary>
        /// Used only by buttonXSync_Click to save a new item before its first sync.
        /// </summary>
        public ICustomPropertiesDialogSave SaveOperator
        {
            set
            {
                m_SaveOperator = value;
            }
        }

        #endregion

        /// <summary>
        /// Opens the command line information dialog modally for this item, with "AD" passed as the
        /// sync kind.
        /// </summary>
        private void buttonXCommandLine_Click(object sender, EventArgs e)
        {
            SyncCommandLineInfo dlg = new SyncCommandLineInfo("AD", m_BaseItem.ItemId);
            dlg.ShowDialog();
        }
    }
}
