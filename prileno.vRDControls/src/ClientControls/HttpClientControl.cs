/*
 * Hosts a docked web browser that opens the connection's management board URL on connect and stops
 * loading on disconnect.
 */
using System;
using System.Windows.Forms;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// A web page of a connection (its management board URL) in the browser control.
    /// </summary>
    public class HttpClientControl : UserControl, IClientControl
    {
        /// <summary>
        /// Fills the whole control and suppresses script error dialogs raised by loaded pages.
        /// </summary>
        private readonly WebBrowser m_Browser = new WebBrowser { Dock = DockStyle.Fill, ScriptErrorsSuppressed = true };
        private readonly ConnectionParams m_Params;

        public HttpClientControl(ConnectionParams connParams)
        {
            m_Params = connParams;
            Controls.Add(m_Browser);
        }

        public event EventHandler Connected;

        public void Connect()
        {
            GoTo(m_Params.GeneralParams.MgmtBoardUrl);
            // Navigate only starts loading, so Connected fires before the page has finished
            // loading.
            Connected?.Invoke(this, EventArgs.Empty);
        }

        public void GoTo(string url)
        {
            m_Browser.Navigate(url);
        }

        public void Disconnect()
        {
            // Stop cancels pending navigation; any page already shown stays visible.
            m_Browser.Stop();
        }

        public void FullScreen()
        {
        }
    }
}
