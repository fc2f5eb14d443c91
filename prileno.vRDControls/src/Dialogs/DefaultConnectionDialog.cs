/*
 * Dialog that loads the default connection settings from the store into a connection properties
 * control and writes them back as the defaults when OK is clicked. The store connection is open
 * only around the read. Cancel closes the dialog without writing anything.
 */
using System.Windows.Forms;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.Properties;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// Edits the default connection, the settings new connections start from.
    /// </summary>
    public class DefaultConnectionDialog : Form
    {
        private readonly ConnectionPropertiesControl m_ConnectionPropertiesControl = new ConnectionPropertiesControl { Dock = DockStyle.Fill };

        public DefaultConnectionDialog()
        {
            Text = Resources.DefaultConnectionDialog_Title_Text;
            Width = 700;
            Height = 550;
            StartPosition = FormStartPosition.CenterParent;
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            buttons.Controls.AddRange(new Control[] { cancel, ok });
            // The fill control is added before the bottom panel, so the docked button row is laid
            // out first and the properties take the remaining space.
            Controls.Add(m_ConnectionPropertiesControl);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;

            // Makes the properties control editable.
            m_ConnectionPropertiesControl.Modify = true;
            StoreManager.StoreProvider.OpenConnection();
            // The read happens between OpenConnection and CloseConnection.
            ConnectionParams defaultParams = StoreManager.StoreProvider.GetDefaultConnection();
            StoreManager.StoreProvider.CloseConnection();
            // a store without a default connection starts from the built-in settings
            m_ConnectionPropertiesControl.ConnectionParams = defaultParams ?? new ConnectionParams(null);
            // Pressing Enter goes through AcceptButton and raises this Click too, so the defaults
            // are saved both ways; the object saved is the one the control holds at that moment.
            ok.Click += delegate { ConnectionParams.SetDefaults(m_ConnectionPropertiesControl.ConnectionParams); };
        }
    }
}
