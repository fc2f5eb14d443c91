/*
 * Shows every lock from LockDb in a read-only grid with full-row selection. Unlock deletes each
 * selected lock by its LockId and then reloads the grid from the database.
 */
using System;
using System.Data;
using System.Windows.Forms;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// Lists the locked items; the selected locks can be removed.
    /// </summary>
    public class DialogLockAdministration : Form
    {
        private DataGridView dataGridViewLocks = new DataGridView();
        private Button buttonUnlock = new Button();

        public DialogLockAdministration()
        {
            Text = GetResources.Res("DialogLockAdministration.Title");
            Size = new System.Drawing.Size(700, 400);
            StartPosition = FormStartPosition.CenterParent;
            dataGridViewLocks.Dock = DockStyle.Fill;
            dataGridViewLocks.ReadOnly = true;
            dataGridViewLocks.AllowUserToAddRows = false;
            dataGridViewLocks.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            buttonUnlock.Dock = DockStyle.Bottom;
            buttonUnlock.Text = GetResources.Res("DialogLockAdministration.Unlock");
            buttonUnlock.Click += new EventHandler(buttonUnlock_Click);
            Controls.Add(dataGridViewLocks);
            Controls.Add(buttonUnlock);
            LoadLocks();
        }

        private void LoadLocks()
        {
            dataGridViewLocks.DataSource = LockDb.GetAllLocks();
        }

        private void buttonUnlock_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in dataGridViewLocks.SelectedRows)
                LockDb.DeleteLockById(Convert.ToInt32(((DataRowView)row.DataBoundItem)["LockId"]));
            // The grid is reloaded once after the loop rather than inside it, so SelectedRows
            // stays unchanged while it is being enumerated.
            LoadLocks();
        }
    }
}
