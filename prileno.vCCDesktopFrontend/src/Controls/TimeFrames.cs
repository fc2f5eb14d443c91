/*
 * Sets up a dialog form with no controls, taking its caption from GetResources.Res under the key
 * TimeFrames.Title and centring it over its parent.
 */
using System.Windows.Forms;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCDesktopFrontend.Controls
{
    /// <summary>
    /// The time frames administration dialog.
    /// </summary>
    public class TimeFrames : Form
    {
        public TimeFrames()
        {
            Text = GetResources.Res("TimeFrames.Title");
            // WinForms reliably applies CenterParent when the form is shown modally with
            // ShowDialog.
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
