/*
 * Shows the entries of one log type in a read-only grid bound directly to LogsDb.GetLogs, without
 * filtering.
 */
using System.Windows.Forms;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// Shows the entries of one log: the change log, the error log or the security log.
    /// </summary>
    public class DialogLogs : Form
    {
        private DataGridView dataGridViewLogs = new DataGridView();

        public DialogLogs(LogsDb.LogTypes logType)
        {
            // The title key is built from the enum name, e.g. LogTypes.common gives
            // "DialogLogs.common.Title". Each log type therefore needs a matching resource entry.
            Text = GetResources.Res("DialogLogs." + logType + ".Title");
            Size = new System.Drawing.Size(800, 500);
            StartPosition = FormStartPosition.CenterParent;
            dataGridViewLogs.Dock = DockStyle.Fill;
            dataGridViewLogs.ReadOnly = true;
            dataGridViewLogs.AllowUserToAddRows = false;
            dataGridViewLogs.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            dataGridViewLogs.DataSource = LogsDb.GetLogs(logType);
            Controls.Add(dataGridViewLogs);
        }
    }
}
