/*
 * Builds a read-only grid of the common change log and narrows it to one item with a DataView row
 * filter. The constructor does all the work, so no further calls are needed.
 */
using System.Data;
using System.Windows.Forms;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// Shows the change log entries of one data item (for dynamic data items: of its external
    /// object type and identifier).
    /// </summary>
    public class DialogChangeLog : Form
    {
        private DataGridView dataGridViewLogs = new DataGridView();

        public DialogChangeLog(int dataId, string itemText, int externalObjectType, string externalIdentifier)
        {
            Text = GetResources.Res("DialogLogs.common.Title") + " - " + itemText;
            Size = new System.Drawing.Size(800, 500);
            StartPosition = FormStartPosition.CenterParent;
            dataGridViewLogs.Dock = DockStyle.Fill;
            dataGridViewLogs.ReadOnly = true;
            dataGridViewLogs.AllowUserToAddRows = false;
            dataGridViewLogs.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;

            DataView view = new DataView(LogsDb.GetLogs(LogsDb.LogTypes.common));
            // With externalObjectType 0 the filter matches by DataId, e.g. "DataId = 42".
            // Otherwise it matches ObjectType and ExternalId. Each single quote is doubled, so
            // O'Neil becomes 'O''Neil' inside the expression, and a null identifier is filtered as
            // an empty one.
            view.RowFilter = externalObjectType == 0
                ? string.Format("DataId = {0}", dataId)
                : string.Format("ObjectType = {0} AND ExternalId = '{1}'", externalObjectType, (externalIdentifier ?? string.Empty).Replace("'", "''"));
            dataGridViewLogs.DataSource = view;
            Controls.Add(dataGridViewLogs);
        }
    }
}
