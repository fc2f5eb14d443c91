/*
 * Lets the user view, check, copy and remove saved terminal sessions in two places: the current
 * user's sessions registry key, and a settings entry in the data store that PuttySessions reads
 * and writes as XML. The two radio buttons choose the source. Each reload fills m_RegistrySessions
 * or m_DatasourceSessions and passes it to LoadPuttySessionsToListView, whose items carry their
 * PuttySession in Tag. Copy and Remove act on the checked items of the current source: the data
 * store is changed in memory and written back as a whole list, while the registry is changed key
 * by key.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using PlugInSSHTelnet.DataObjects;
using PlugInSSHTelnet.Helper;
using PlugInSSHTelnet.Properties;
using static CloudAdminAPI.BaseIds;
using CloudAdminCommon.Access;
using CloudAdminCommon.Helper;
using CommonHelper.Helper;
using DevComponents.DotNetBar;
using Microsoft.Win32;

namespace PlugInSSHTelnet.Dialogs
{
    public partial class PuttyStoreDialog : Office2007Form
    {
        /// <summary>
        /// Filled by LoadFromRegistry. Copying to the registry checks membership here with
        /// List.Contains, which compares using PuttySession's Equals.
        /// </summary>
        private List<PuttySession> m_RegistrySessions = new List<PuttySession>();
        /// <summary>
        /// The working copy of the stored list. LoadFromDataSource replaces it, and copy and remove
        /// change it before it is written back through PuttySessions.
        /// </summary>
        private List<PuttySession> m_DatasourceSessions = new List<PuttySession>();

        /// <summary>
        /// Every get reads and deserializes the stored XML again, and every set serializes and
        /// writes the whole list. A change to a returned list is kept only once the list is
        /// assigned back.
        /// </summary>
        public static List<PuttySession> PuttySessions
        {
            get
            {
                var result = (List<PuttySession>)SerializerFunctions.GetObjectFromXmlString(typeof(List<PuttySession>),
                    DataAccessor.PropertiesGet(ConfigDataAccessor.SettingsId, NodeTypeIds.Settings, NodeRolePropertyIds.EnvironmentSettings_PuttySessions));
                // A null result becomes an empty list, so callers never get null and can add to
                // the result directly.
                if (result == null)
                    return new List<PuttySession>();
                return result;
            }
            set
            {
                var serializationItem = new CloudAdminAPI.DataObjects.PropertiesItemData();
                serializationItem.ItemId = ConfigDataAccessor.SettingsId;
                serializationItem.PropertiesId = NodeRolePropertyIds.EnvironmentSettings_PuttySessions;
                serializationItem.UserId = Guid.Empty;
                serializationItem.XmlData = SerializerFunctions.GetXmlStringForObject(typeof(List<PuttySession>), value);
                // The whole list replaces the stored XML; no single session is updated on its own.
                DataAccessor.PropertiesSet(serializationItem);
            }
        }

        public PuttyStoreDialog()
        {
            InitializeComponent();
            LocalizeControls();
            // The designer marks the registry option as checked before it attaches the
            // CheckedChanged handler, so no event fired. This call loads the registry sessions and
            // sets the Copy button text for that mode.
            radioButtonRegistry_CheckedChanged(null, null);
            listView1.ItemChecked += listView1_ItemChecked;
            // This sets the button state from the checked items, so the buttons do not keep their
            // designer state.
            listView1_ItemChecked(null, null);

            HelpButtonClicked += PuttyStoreDialog_HelpButtonClicked;
            HelpRequested += PuttyStoreDialog_HelpRequested;
        }


        private void PuttyStoreDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 shares the help-button path. Passing null skips the cancel step, which applies
            // only to the title-bar button event.
            PuttyStoreDialog_HelpButtonClicked(null, null);
        }

        private void PuttyStoreDialog_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Cancelling keeps the form out of its question-mark help mode, so the click only
            // opens the help topic.
            if (e != null)
                e.Cancel = true;
            HelpFileCaller.OpenHelpTopic(HelpTopicIds.JALVOTROAppsPuttyStore);
        }

        void listView1_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            // Remove and Copy need at least one checked item. This runs on each check change and
            // after each reload.
            bool bEnabled = listView1.CheckedItems.Count > 0;
            buttonRemove.Enabled = bEnabled;
            buttonCopyTo.Enabled = bEnabled;
        }

        private void LocalizeControls()
        {
            Text = Resources.PuttyStoreTitle;
            labelInfo.Text = Resources.PuttyStoreInfo;
            buttonSelectAll.Text = Resources.PuttyStoreCheckAll;
            buttonSelectNone.Text = Resources.PuttyStoreUncheckAll;
            buttonRemove.Text = CloudAdminResources.Resources.ButtonRemove;
            buttonClose.Text = CloudAdminResources.Resources.ButtonClose;
            radioButtonDataStore.Text = Resources.PuttyStoreDatasource;
            radioButtonRegistry.Text = Resources.PuttyStoreRegistry;
        }

        private void LoadPuttySessionsToListView(List<PuttySession> sessions)
        {
            listView1.Items.Clear();
            // A null list leaves the view empty.
            if (sessions == null) return;

            foreach (PuttySession session in sessions)
            {
                // The view shows the URL-decoded name, so a key named My%20Host appears as My
                // Host. The session keeps the raw name, which SaveSessionToRegistry and
                // RemoveSessionFromRegistry use as the registry key name.
                var item = new ListViewItem(System.Web.HttpUtility.UrlDecode(session.Name));
                item.Tag = session;
                
                listView1.Items.Add(item);
            }

            // Items.Clear and the new unchecked items leave nothing checked, so this turns Remove
            // and Copy off after every reload.
            listView1_ItemChecked(null, null);
        }

        private void LoadFromRegistry()
        {
            // The list starts empty on each load, so sessions deleted outside the dialog disappear
            // on reload.
            m_RegistrySessions.Clear();
            RegistryKey sessionsKey = Registry.CurrentUser.OpenSubKey("Software\\SimonTatham\\PuTTY\\Sessions");
            // With no sessions key, the view is still cleared and shown empty.
            if (sessionsKey == null) { LoadPuttySessionsToListView(m_RegistrySessions); return; }

            string[] sessionsNames = sessionsKey.GetSubKeyNames();
            if (sessionsKey != null)
                sessionsKey.Close();
            if (sessionsNames == null) return;

            foreach (string sessionsName in sessionsNames)
            {
                RegistryKey sessionKey = Registry.CurrentUser.OpenSubKey("Software\\SimonTatham\\PuTTY\\Sessions\\" + sessionsName);
                // A subkey that cannot be opened is skipped.
                if (sessionKey != null)
                {
                    var session = new PuttySession();
                    session.Name = sessionsName;
                    string[] paramNames = sessionKey.GetValueNames();
                    foreach (string paramName in paramNames)
                    {
                        // Each value keeps its name, registry kind and raw value, so
                        // SaveSessionToRegistry can recreate it with the same type.
                        var param = new PuttySessionItem();
                        param.Name = paramName;
                        param.Kind = sessionKey.GetValueKind(paramName);
                        param.Value = sessionKey.GetValue(paramName);
                        session.Items.Add(param);
                    }
                    m_RegistrySessions.Add(session);
                }
            }

            LoadPuttySessionsToListView(m_RegistrySessions);
        }

        private void LoadFromDataSource()
        {
            // Replaces the working list with a fresh read, which drops any change that was made in
            // memory but not written back.
            m_DatasourceSessions = PuttySessions;
            LoadPuttySessionsToListView(m_DatasourceSessions);
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            // The button's designer result, Cancel, is applied before Click runs. This line turns
            // every close through the button into OK, and Enter and Escape also map to this
            // button.
            DialogResult = DialogResult.OK;
        }

        private void radioButtonRegistry_CheckedChanged(object sender, EventArgs e)
        {
            // Switching options raises CheckedChanged on both radio buttons. The Checked test
            // makes only the newly selected one reload.
            if (radioButtonRegistry.Checked)
            { 
                LoadFromRegistry();
                buttonCopyTo.Text = Resources.PuttyStoreCopyToDatastore;
            }
        }

        private void radioButtonDataStore_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonDataStore.Checked)
            {
                LoadFromDataSource();
                buttonCopyTo.Text = Resources.PuttyStoreCopyToRegistry;
            }
        }

        /// <summary>
        /// Worked case: A and B are checked and the target already has B. Yes replaces B and adds
        /// A, No adds only A, and Cancel changes nothing. With no duplicates, the result stays No
        /// and every checked session is copied without a prompt.
        /// </summary>
        private void buttonCopyTo_Click(object sender, EventArgs e)
        {
            bool hasExisting = false;

            if (radioButtonRegistry.Checked)
            {
                foreach (ListViewItem item in listView1.CheckedItems)
                {
                    PuttySession session = (PuttySession)item.Tag;
                    // Duplicates are found with List.Contains, so detection follows PuttySession's
                    // Equals.
                    if (m_DatasourceSessions.Contains(session))
                        hasExisting = true;
                }
                eTaskDialogResult result = eTaskDialogResult.No;
                if (hasExisting)
                {
                    var td = new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.Exclamation,
                        Resources.PuttyStoreCopyOverwrite, Resources.PuttyStoreCopyOverwriteDetails,
                        eTaskDialogButton.Yes | eTaskDialogButton.No | eTaskDialogButton.Cancel);
                    result = TaskDialog.Show(this, td);
                }
                if (result == eTaskDialogResult.Cancel) return;
                if (result == eTaskDialogResult.Yes)
                {
                    foreach (ListViewItem item in listView1.CheckedItems)
                    {
                        PuttySession session = (PuttySession)item.Tag;
                        // Remove and then Add puts the checked version in place of the stored one,
                        // at the end of the list.
                        if (m_DatasourceSessions.Contains(session))
                            m_DatasourceSessions.Remove(session);
                        m_DatasourceSessions.Add(session);
                    }
                }
                if (result == eTaskDialogResult.No)
                {
                    foreach (ListViewItem item in listView1.CheckedItems)
                    {
                        PuttySession session = (PuttySession)item.Tag;
                        if (!m_DatasourceSessions.Contains(session))
                            m_DatasourceSessions.Add(session);
                    }
                }
                // The data store is written once, after all checked sessions are merged; the
                // Cancel return above skips this write.
                PuttySessions = m_DatasourceSessions;

                var td1 = new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.Information,
                        Resources.PuttyStoreCopySuccessful, Resources.PuttyStoreCopySuccessfulDetails, eTaskDialogButton.Ok);
                TaskDialog.Show(this, td1);
            }
            else
            {
                foreach (ListViewItem item in listView1.CheckedItems)
                {
                    PuttySession session = (PuttySession)item.Tag;
                    if (m_RegistrySessions.Contains(session))
                        hasExisting = true;
                }
                eTaskDialogResult result = eTaskDialogResult.No;
                if (hasExisting)
                {
                    var td = new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.Exclamation,
                        Resources.PuttyStoreCopyOverwrite, Resources.PuttyStoreCopyOverwriteDetails,
                        eTaskDialogButton.Yes | eTaskDialogButton.No | eTaskDialogButton.Cancel);
                    result = TaskDialog.Show(this, td);
                }
                if (result == eTaskDialogResult.Cancel) return;
                if (result == eTaskDialogResult.Yes)
                {
                    foreach (ListViewItem item in listView1.CheckedItems)
                    {
                        PuttySession session = (PuttySession)item.Tag;
                        // Deleting the key first drops values that the copied session does not
                        // have, since CreateSubKey on an existing key keeps its old values.
                        RemoveSessionFromRegistry(session);
                        SaveSessionToRegistry(session);
                    }
                }
                if (result == eTaskDialogResult.No)
                {
                    foreach (ListViewItem item in listView1.CheckedItems)
                    {
                        PuttySession session = (PuttySession)item.Tag;
                        // With No, sessions already in m_RegistrySessions keep their registry
                        // values untouched.
                        if (!m_RegistrySessions.Contains(session))
                            SaveSessionToRegistry(session);
                    }
                }

                var td1 = new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.Information,
                        Resources.PuttyStoreCopySuccessful, Resources.PuttyStoreCopySuccessfulDetails, eTaskDialogButton.Ok);
                TaskDialog.Show(this, td1);
            }
        }

        private bool RemoveSessionFromRegistry(PuttySession session)
        {
            try
            {
                // The key is opened writable, which DeleteSubKey requires.
                RegistryKey sessionsKey = Registry.CurrentUser.OpenSubKey("Software\\SimonTatham\\PuTTY\\Sessions", true);
                // Passing false means a session key that is already gone is not an error.
                sessionsKey.DeleteSubKey(session.Name, false);
            }
            catch (Exception ex)
            {
                // Any exception is shown with its message and reported as false.
                var td = new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.Exclamation, Resources.PuttyStoreRemoveFailed,
                    ex.Message, eTaskDialogButton.Ok);
                TaskDialog.Show(this, td);
                return false;
            }
            return true;
        }

        private bool SaveSessionToRegistry(PuttySession session)
        {
            try
            {
                RegistryKey sessionsKey = Registry.CurrentUser.OpenSubKey("Software\\SimonTatham\\PuTTY\\Sessions", true);
                // Creates the sessions key on first use, so copying also works when no session was
                // ever saved.
                if (sessionsKey == null)
                    sessionsKey = Registry.CurrentUser.CreateSubKey("Software\\SimonTatham\\PuTTY\\Sessions");
                // CreateSubKey opens the key if it already exists, so its values are added to or
                // overwritten, not cleared.
                RegistryKey sessionKey = sessionsKey.CreateSubKey(session.Name);
                foreach (var param in session.Items)
                {
                    // Writing with the stored kind keeps each value's registry type; for example,
                    // a DWord stays a DWord.
                    sessionKey.SetValue(param.Name, param.Value, param.Kind);
                }
            }
            catch (Exception ex)
            {
                var td = new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.Exclamation, Resources.PuttyStoreSaveFailed,
                    ex.Message, eTaskDialogButton.Ok);
                TaskDialog.Show(this, td);
                return false;
            }

            return true;
        }

        private void buttonRemove_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listView1.CheckedItems)
            {
                PuttySession session = (PuttySession)item.Tag;
                // In registry mode each key is deleted at once. In data store mode only the
                // working list shrinks until the write below.
                if (radioButtonRegistry.Checked) RemoveSessionFromRegistry(session); else m_DatasourceSessions.Remove(session);
            }
            
            if (radioButtonDataStore.Checked)
            {
                // The reduced list is written back and then read again, so the view shows what was
                // stored.
                PuttySessions = m_DatasourceSessions;
                LoadFromDataSource();
            }
            else
                LoadFromRegistry();
        }

        private void buttonSelectAll_Click(object sender, EventArgs e)
        {
            // Setting Checked raises ItemChecked for each item, which keeps Remove and Copy
            // enabled in step with the checks.
            foreach (ListViewItem item in listView1.Items)
                item.Checked = true;
        }

        private void buttonSelectNone_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listView1.Items)
                item.Checked = false;
        }
    }
}
