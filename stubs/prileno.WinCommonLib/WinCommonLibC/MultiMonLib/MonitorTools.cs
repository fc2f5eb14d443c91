// Stand-in for the maker's shared library prileno.WinCommonLibC (multi-monitor helpers); written from the callers in this program.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Management;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using prileno.WinCommonLibC.MultiMonLib.Wmi;

namespace prileno.WinCommonLibC.MultiMonLib
{
    /// <summary>
    /// Facts about the monitors of this machine. Monitors are numbered from 1 in the order the
    /// system lists them.
    /// </summary>
    public static class MonitorTools
    {
        #region Counting and comparing

        public static int GetMonitorCount()
        {
            return Screen.AllScreens.Length;
        }

        public static bool AllMonitorsSameBounds()
        {
            return Screen.AllScreens.All(s => s.Bounds.Size == Screen.AllScreens[0].Bounds.Size);
        }

        public static bool AllMonitorsSameWorkingArea()
        {
            return Screen.AllScreens.All(s => s.WorkingArea.Size == Screen.AllScreens[0].WorkingArea.Size);
        }

        public static Rectangle GetOverallMonitorBounds()
        {
            Rectangle bounds = Screen.AllScreens[0].Bounds;
            foreach (Screen screen in Screen.AllScreens)
            {
                bounds = Rectangle.Union(bounds, screen.Bounds);
            }
            return bounds;
        }

        public static Screen GetMonitorWithLargestBounds()
        {
            return Screen.AllScreens.OrderByDescending(s => Area(s.Bounds)).First();
        }

        public static Screen GetMonitorWithSmallestBounds()
        {
            return Screen.AllScreens.OrderBy(s => Area(s.Bounds)).First();
        }

        public static Screen GetMonitorWithLargestWorkingArea()
        {
            return Screen.AllScreens.OrderByDescending(s => Area(s.WorkingArea)).First();
        }

        public static Screen GetMonitorWithSmallestWorkingArea()
        {
            return Screen.AllScreens.OrderBy(s => Area(s.WorkingArea)).First();
        }

        /// <summary>
        /// True when all monitors have the same size and together fill a full grid, for example
        /// two side by side or four in two rows.
        /// </summary>
        public static bool SymetricMonitorSetup()
        {
            return GetMonitorSetupString().Length > 0;
        }

        /// <summary>
        /// "columns x rows" of a symmetric setup, for example "2x1"; empty for any other setup.
        /// </summary>
        public static string GetMonitorSetupString()
        {
            Screen[] screens = Screen.AllScreens;
            Size size = screens[0].Bounds.Size;
            Rectangle overall = GetOverallMonitorBounds();
            if (!AllMonitorsSameBounds() || overall.Width % size.Width != 0 || overall.Height % size.Height != 0)
            {
                return string.Empty;
            }
            int columns = overall.Width / size.Width;
            int rows = overall.Height / size.Height;
            bool onGrid = screens.All(s => (s.Bounds.X - overall.X) % size.Width == 0 && (s.Bounds.Y - overall.Y) % size.Height == 0);
            return onGrid && columns * rows == screens.Length ? columns + "x" + rows : string.Empty;
        }

        public static bool IsPointOnScreen(Point point)
        {
            return Screen.AllScreens.Any(s => s.Bounds.Contains(point));
        }

        #endregion

        #region One monitor

        public static int GetMonitorNumber(Screen screen)
        {
            return Array.FindIndex(Screen.AllScreens, s => s.DeviceName == screen.DeviceName) + 1;
        }

        public static string GetDeviceName(Screen screen)
        {
            return screen.DeviceName;
        }

        /// <summary>The name of the monitor device; the system gives no other name than its device name.</summary>
        public static string GetRealDeviceName(Screen screen)
        {
            return screen.DeviceName.Trim('\\', '.');
        }

        public static bool IsPrimary(Screen screen)
        {
            return screen.Primary;
        }

        public static string GetReadableResolution(Screen screen)
        {
            return screen.Bounds.Width + " x " + screen.Bounds.Height;
        }

        public static string GetReadableWorkingArea(Screen screen)
        {
            return screen.WorkingArea.Width + " x " + screen.WorkingArea.Height;
        }

        public static string GetReadableColorDepth(Screen screen)
        {
            return screen.BitsPerPixel + " Bit";
        }

        #endregion

        #region System

        /// <summary>The graphics cards WMI lists; none where WMI is missing.</summary>
        public static List<Win32_DisplayConfiguration> GetGraphicCards()
        {
            List<Win32_DisplayConfiguration> cards = new List<Win32_DisplayConfiguration>();
            try
            {
                using (ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT DeviceName FROM Win32_DisplayConfiguration"))
                {
                    foreach (ManagementBaseObject card in searcher.Get())
                    {
                        cards.Add(new Win32_DisplayConfiguration { DeviceName = Convert.ToString(card["DeviceName"]) });
                    }
                }
            }
            catch (Exception)
            {
                cards.Clear();
            }
            return cards;
        }

        public static float GetDpi()
        {
            using (Graphics graphics = Graphics.FromHwnd(IntPtr.Zero))
            {
                return graphics.DpiX;
            }
        }

        public static string GetThemeName()
        {
            return VisualStyleRenderer.IsSupported ? VisualStyleInformation.DisplayName : "Classic";
        }

        #endregion

        private static long Area(Rectangle rectangle)
        {
            return (long)rectangle.Width * rectangle.Height;
        }
    }
}
