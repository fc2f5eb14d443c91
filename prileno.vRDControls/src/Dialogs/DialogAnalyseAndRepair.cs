/*
 * Dialog that lists, for each kind of stored item, how many items the database store reports as
 * hidden, and lets the user repair them. Analyse asks the store for a consistency check and adds
 * one row per count. With a store other than the SQL store, the list stays empty and the repair
 * button is disabled. The repair button calls RepairConsistency and then analyses again, so the
 * counts show the result.
 */
using System.Windows.Forms;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Providers;
using prileno.vRDControls.Properties;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// Counts the items of the database store that no folder shows any more and repairs them.
    /// </summary>
    public class DialogAnalyseAndRepair : Form
    {
        private readonly ListView m_List = new ListView { Dock = DockStyle.Fill, View = View.Details };
        private readonly Button m_Repair = new Button { Text = Resources.DialogAnalyseAndRepair_RepairNow, Dock = DockStyle.Bottom };

        public DialogAnalyseAndRepair()
        {
            Text = Resources.DialogAnalyseAndRepair_Title;
            Width = 400;
            Height = 300;
            StartPosition = FormStartPosition.CenterParent;
            m_List.Columns.Add(Resources.DialogAnalyseAndRepair_HiddenItems, 250);
            // The second column holds the count and has no header.
            m_List.Columns.Add(string.Empty, 80);
            m_Repair.Click += delegate
            {
                ((SQLStoreProvider)StoreManager.StoreProvider).RepairConsistency();
                Analyse();
            };
            Controls.Add(m_List);
            Controls.Add(m_Repair);
            Analyse();
        }

        private void Analyse()
        {
            // Cleared so that each analysis replaces the earlier rows.
            m_List.Items.Clear();
            SQLStoreProvider store = StoreManager.StoreProvider as SQLStoreProvider;
            SQLStoreProvider.DatabaseConsistencyParams result = store != null ? store.CheckConsistency() : null;
            m_Repair.Enabled = result != null;
            if (result == null)
                return;
            AddRow(Resources.DialogAnalyseAndRepair_HiddenConnectionFolders, result.HiddenConnectionFolders);
            AddRow(Resources.DialogAnalyseAndRepair_HiddenCredFolders, result.HiddenCredFolders);
            AddRow(Resources.DialogAnalyseAndRepair_HiddenAppFolders, result.HiddenAppFolders);
            AddRow(Resources.DialogAnalyseAndRepair_HiddenConnections, result.HiddenConnections);
            AddRow(Resources.DialogAnalyseAndRepair_HiddenCredentials, result.HiddenCreds);
            AddRow(Resources.DialogAnalyseAndRepair_HiddenApplications, result.HiddenExtApps);
        }

        private void AddRow(string text, int count)
        {
            // The count is shown as plain decimal text.
            m_List.Items.Add(new ListViewItem(new string[] { text, count.ToString() }));
        }
    }
}
