/*
 * Opens the TimeFrames window as a modal dialog with a caller-supplied icon.
 */
using System.Windows.Forms;
using prileno.vCCAPI;

namespace prileno.vCCDesktopFrontend.Controls
{
    public class TimeFramesObject
    {
        public void ShowTimeFrameAdministration(System.Drawing.Icon icoWindow)
        {
            TimeFrames timeFrames = new TimeFrames();
            timeFrames.Icon = icoWindow;
            // Blocks until the user closes the dialog.
            timeFrames.ShowDialog();
        }
    }
}
