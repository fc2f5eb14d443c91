/*
 * Read-only dialog that shows one SessionItem as two-column rows: id, user name, client name,
 * state and logon time. All the values are copied into the list in the constructor, so later
 * changes to the item are not shown.
 */
using System.Windows.Forms;
using prileno.vRDCommonLib;
using prileno.vRDControls.Properties;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// Shows the details of one session.
    /// </summary>
    public class SessionInfoDialog : Form
    {
        public SessionInfoDialog(SessionItem item)
        {
            Text = Resources.SessionInfoDialog_Title_Text;
            Width = 400;
            Height = 250;
            StartPosition = FormStartPosition.CenterParent;
            ListView list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            list.Columns.Add(Resources.SessionInfoDialog_SessionInfo_Text, 150);
            list.Columns.Add(string.Empty, 220);
            list.Items.Add(new ListViewItem(new string[] { Resources.SessionInfoDialog_SessionId_Text, item.SessionID.ToString() }));
            list.Items.Add(new ListViewItem(new string[] { Resources.SessionInfoDialog_Username_Text, item.UserName }));
            list.Items.Add(new ListViewItem(new string[] { Resources.SessionInfoDialog_ClientName_Text, item.ClientName }));
            // Any state other than Active is shown with the disconnected text.
            list.Items.Add(new ListViewItem(new string[] { Resources.SessionInfoDialog_State_Text, item.SessionState == SessionState.Active ? Resources.SessionInfoDialog_State_Active_Text : Resources.SessionInfoDialog_State_Disconnected_Text }));
            // "G" uses the current culture's short date and long time.
            list.Items.Add(new ListViewItem(new string[] { Resources.SessionInfoDialog_LogonTime_Text, item.LogonTime.ToString("G") }));
            Controls.Add(list);
        }
    }
}
