/*
 * Shows the connection history as a six-column list under a filter box. The list is rebuilt from
 * the store on every keystroke in the box and whenever ResetFilter is called, and a row is kept
 * when any of its cells contains the filter text, ignoring case.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// The history of connects and disconnects, filtered by a text in any of its columns. Only the
    /// database store keeps a history.
    /// </summary>
    public class HistoryControl : UserControl, IFloatExtension
    {
        private readonly ListView m_List = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
        private readonly TextBox m_Filter = new TextBox { Dock = DockStyle.Top };

        public HistoryControl()
        {
            // Six columns with empty header text. The widths are in pixels, in the same order as
            // the row cells built in LoadHistory: date, connection, server, user, protocol and
            // client.
            foreach (int width in new int[] { 130, 150, 150, 120, 60, 120 })
                m_List.Columns.Add(string.Empty, width);
            m_Filter.TextChanged += delegate { LoadHistory(); };
            Controls.Add(m_List);
            Controls.Add(m_Filter);
        }

        public Icon FloatWindowIcon { get; set; }

        /// <summary>
        /// Clears the filter and reads the history again.
        /// </summary>
        public void ResetFilter()
        {
            m_Filter.Text = string.Empty;
            LoadHistory();
        }

        private void LoadHistory()
        {
            m_List.Items.Clear();
            SQLStoreProvider store = StoreManager.StoreProvider as SQLStoreProvider;
            // With any store other than SQLStoreProvider the list is simply left empty.
            if (store == null)
                return;
            store.OpenConnection();
            foreach (HistoryParams entry in store.GetHistory())
            {
                string[] row = new string[] { entry.ConnectionDate.ToString("G"), entry.ConnectionName, entry.ServerName, entry.UserName, entry.Protocol.ToString(), entry.ClientName };
                // A row stays if any cell contains the filter text, ignoring case. An empty filter
                // matches every cell, because IndexOf of an empty string returns 0, so ResetFilter
                // shows the whole history.
                if (Array.Exists(row, s => s.IndexOf(m_Filter.Text, StringComparison.OrdinalIgnoreCase) >= 0))
                    m_List.Items.Add(new ListViewItem(row));
            }
            store.CloseConnection();
        }
    }
}
