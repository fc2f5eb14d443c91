/*
 * Shows the log entries of one computer in a three-column list, and lets the user add an entry by
 * typing a line and pressing Enter. RefreshServerLogDocument stores the computer id, reads its
 * entries from the SQL store and enables the entry box only for a positive id with that store.
 * After an entry is saved, the control reloads itself with the same id and title so the new entry
 * appears.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCCommonLib.Database;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// The logbook of the selected computer: its entries and a line to add one. Only the
    /// database store keeps logbooks.
    /// </summary>
    public class ServerLogControl : UserControl, IServerLogDocument, IFloatExtension
    {
        private readonly ListView m_List = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
        private readonly TextBox m_NewEntry = new TextBox { Dock = DockStyle.Bottom };
        /// <summary>
        /// This stays -1 until RefreshServerLogDocument is called, and NewEntry_KeyDown saves new
        /// entries under this id.
        /// </summary>
        private int m_ServerId = -1;

        public ServerLogControl()
        {
            m_List.Columns.Add(string.Empty, 130);
            m_List.Columns.Add(string.Empty, 120);
            m_List.Columns.Add(string.Empty, 400);
            m_NewEntry.KeyDown += NewEntry_KeyDown;
            Controls.Add(m_List);
            Controls.Add(m_NewEntry);
        }

        public Icon FloatWindowIcon { get; set; }

        private static SQLStoreProvider SqlStore
        {
            // This is null for any store other than SQLStoreProvider, which keeps the entry box
            // disabled.
            get { return StoreManager.StoreProvider as SQLStoreProvider; }
        }

        /// <summary>
        /// Shows the logbook of the computer id; id -1 shows none.
        /// </summary>
        public void RefreshServerLogDocument(int id, string serverName)
        {
            m_ServerId = id;
            Text = serverName;
            m_List.Items.Clear();
            // An id of 0 or below, or a store without logbooks, disables the box and leaves the
            // list empty.
            m_NewEntry.Enabled = id > 0 && SqlStore != null;
            if (!m_NewEntry.Enabled)
                return;
            foreach (ServerLogData entry in SqlStore.GetServerLogEntries(id))
            {
                m_List.Items.Add(new ListViewItem(new string[] { entry.ServerLogDate.ToString("G"), entry.Username, entry.Details }));
            }
        }

        private void NewEntry_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter && m_NewEntry.Text != string.Empty)
            {
                // The text is saved under the current user name from ConfigDb. Then the box is
                // cleared, and the list is reloaded with the same id and title.
                SqlStore.SaveServerLogEntry(m_ServerId, 0, ConfigDb.CurrentUserName, m_NewEntry.Text);
                m_NewEntry.Text = string.Empty;
                RefreshServerLogDocument(m_ServerId, Text);
            }
        }
    }
}
