/*
 * Builds a two-column form of label and field rows for a server name, a protocol, stored
 * credentials and where the window opens, and hands a one-off connection to the menu handler.
 * Connect_Click builds a ConnectionParams with the fixed QUICKCONNECT_ID, using the trimmed server
 * name as server, connection name and management URL. Its options always force the protocol and
 * the place, and they force credentials only when a stored credential is chosen. LoadData clears
 * the server name and refills the credentials from the store through RefreshCreds.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.Properties;
using prileno.vRDControls.TabPages;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// Connects to a server that is not in the store: server name, protocol, credentials and
    /// where the window opens.
    /// </summary>
    public class QuickConnectControl : UserControl, IFloatExtension
    {
        /// <summary>
        /// Id of the connections opened here.
        /// </summary>
        public const int QUICKCONNECT_ID = -998;

        /// <summary>
        /// Column 0 holds the labels and column 1 the fields. AddRow grows RowCount by one row per
        /// call.
        /// </summary>
        private readonly TableLayoutPanel m_Layout = new TableLayoutPanel { Dock = DockStyle.Top, ColumnCount = 2, AutoSize = true };
        private readonly TextBox m_ServerName = new TextBox { Dock = DockStyle.Fill };
        private readonly ComboBox m_Protocol = new ComboBox { Dock = DockStyle.Fill, DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly ComboBox m_Credentials = new ComboBox { Dock = DockStyle.Fill, DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly ComboBox m_Display = new ComboBox { Dock = DockStyle.Fill, DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly Button m_Connect = new Button { Text = Resources.QuickConnectDialog_ButtonConnect_Text, AutoSize = true };

        public QuickConnectControl()
        {
            AddRow(Resources.QuickConnectDialog_LabelServerName_Text, m_ServerName);
            AddRow(Resources.QuickConnectDialog_LabelProtocol_Text, m_Protocol);
            AddRow(Resources.QuickConnectDialog_LabelCred_Text, m_Credentials);
            AddRow(Resources.QuickConnectDialog_LabelDisplay_Text, m_Display);
            // The button goes into row 4, below the four rows 0 to 3 that the AddRow calls above
            // filled, since RowCount starts at 0.
            m_Layout.Controls.Add(m_Connect, 1, 4);
            // These six protocols are listed in this order, and index 0 makes RDP the default
            // choice.
            m_Protocol.Items.AddRange(new object[] { ConnectionProtocol.RDP, ConnectionProtocol.ICA, ConnectionProtocol.VNC, ConnectionProtocol.SSH, ConnectionProtocol.Telnet, ConnectionProtocol.HTTP });
            m_Protocol.SelectedIndex = 0;
            // The three entries have indices 0, 1 and 2, and Connect_Click maps these indices to
            // tab view, separate window and full screen. The order here must stay in step with
            // that mapping.
            m_Display.Items.AddRange(new object[] { Resources.QuickConnect_Display_TabView, Resources.QuickConnect_Display_Window, Resources.QuickConnect_Display_Fullscreen });
            m_Display.SelectedIndex = 0;
            m_Connect.Click += Connect_Click;
            // Pressing Enter in the server name box connects exactly as the button does.
            m_ServerName.KeyDown += delegate(object sender, KeyEventArgs e) { if (e.KeyCode == Keys.Enter) Connect_Click(sender, e); };
            Controls.Add(m_Layout);
        }

        private void AddRow(string label, Control control)
        {
            // The label and the control both go into the row numbered by the current RowCount, and
            // then the count advances. Calls therefore fill rows from the top, in call order.
            m_Layout.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left }, 0, m_Layout.RowCount);
            m_Layout.Controls.Add(control, 1, m_Layout.RowCount);
            m_Layout.RowCount++;
        }

        public Icon FloatWindowIcon { get; set; }

        public IConnectionPanel ConnectionPanel { get; set; }

        /// <summary>
        /// Reads the choices again: the credentials, and an empty server name.
        /// </summary>
        public void LoadData()
        {
            m_ServerName.Text = string.Empty;
            RefreshCreds();
        }

        /// <summary>
        /// Fills the credentials with the credentials of the store; the first entry is none.
        /// </summary>
        public void RefreshCreds()
        {
            m_Credentials.Items.Clear();
            // The empty string at index 0 is the no-credentials choice. It is not a
            // CredentialsParams, so Connect_Click sends CredId -1 for it.
            m_Credentials.Items.Add(string.Empty);
            if (StoreManager.StoreProvider != null)
            {
                StoreManager.StoreProvider.OpenConnection();
                // The credentials returned for -2 are added as objects, not strings, so
                // Connect_Click can read their Id back from the selection.
                foreach (CredentialsParams creds in StoreManager.StoreProvider.GetSubCredentials(-2))
                    m_Credentials.Items.Add(creds);
                StoreManager.StoreProvider.CloseConnection();
            }
            // Each CredentialsParams is shown by its DisplayName, and the empty string entry shows
            // as a blank line.
            m_Credentials.DisplayMember = "DisplayName";
            m_Credentials.SelectedIndex = 0;
        }

        private void Connect_Click(object sender, EventArgs e)
        {
            // A blank or whitespace-only server name does nothing.
            if (m_ServerName.Text.Trim() == string.Empty)
                return;
            ConnectionParams connParams = new ConnectionParams();
            // Every quick connection carries the same id, since it has no record in the store.
            connParams.Id = QUICKCONNECT_ID;
            connParams.GeneralParams.ServerName = m_ServerName.Text.Trim();
            connParams.GeneralParams.ConnectionName = m_ServerName.Text.Trim();
            connParams.GeneralParams.MgmtBoardUrl = m_ServerName.Text.Trim();
            ConnectionOptions options = new ConnectionOptions();
            options.SetProtocol = true;
            options.Protocol = (ConnectionProtocol)m_Protocol.SelectedItem;
            options.SetPlace = true;
            // Index 0 gives tab view, 1 gives a separate window, and anything else gives full
            // screen.
            options.Place = m_Display.SelectedIndex == 0 ? ConnectionPlace.TabView : m_Display.SelectedIndex == 1 ? ConnectionPlace.SeparateWindow : ConnectionPlace.FullScreen;
            CredentialsParams creds = m_Credentials.SelectedItem as CredentialsParams;
            options.SetCreds = creds != null;
            // With no stored credential chosen, SetCreds is false and CredId is -1.
            options.CredId = creds != null ? creds.Id : -1;
            MenuHandler.OnConnectToServer(connParams, options);
        }
    }
}
