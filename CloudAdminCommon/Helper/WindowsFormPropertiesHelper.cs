using System.Drawing;
using System.Windows.Forms;

namespace CloudAdminCommon.Helper
{
    /// <summary>
    /// State and bounds of a window.
    /// </summary>
    public class WindowProperties
    {
        public FormWindowState WindowState;
        public Rectangle Bounds;
    }

    /// <summary>
    /// Saves and restores window positions.
    /// </summary>
    public static class WindowsFormPropertiesHelper
    {
        public static WindowProperties SaveWindowProperties(Form form)
        {
            return new WindowProperties { WindowState = form.WindowState, Bounds = form.WindowState == FormWindowState.Normal ? form.Bounds : form.RestoreBounds };
        }

        /// <summary>
        /// Restores the window state only (a minimized window opens normal).
        /// </summary>
        public static void LoadWindowPropertiesOnlyState(Form form, WindowProperties properties)
        {
            form.WindowState = properties.WindowState == FormWindowState.Minimized ? FormWindowState.Normal : properties.WindowState;
        }

        /// <summary>
        /// Moves the window to its saved position, keeping its size, when that position lies on a screen.
        /// </summary>
        public static void CheckForValidScreenWithoutResize(Form form, WindowProperties properties)
        {
            foreach (Screen screen in Screen.AllScreens)
                if (screen.WorkingArea.Contains(properties.Bounds.Location))
                {
                    form.StartPosition = FormStartPosition.Manual;
                    form.Location = properties.Bounds.Location;
                    return;
                }
        }
    }
}
