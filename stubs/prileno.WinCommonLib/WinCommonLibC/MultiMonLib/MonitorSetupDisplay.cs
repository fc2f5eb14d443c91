// Stand-in for the maker's shared library prileno.WinCommonLibC (picture of the monitor layout); written from the callers in this program.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace prileno.WinCommonLibC.MultiMonLib
{
    /// <summary>
    /// Shows the monitors of this machine as numbered rectangles in their arrangement, the
    /// primary one highlighted; Image holds the picture.
    /// </summary>
    public class MonitorSetupDisplay : PictureBox
    {
        public MonitorSetupDisplay()
        {
            SizeMode = PictureBoxSizeMode.Normal;
        }

        /// <summary>Whether more than one monitor may be selected in the picture.</summary>
        public bool MultiSelect { get; set; }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (Width > 0 && Height > 0)
            {
                Image old = Image;
                Image = Draw(Width, Height);
                if (old != null)
                {
                    old.Dispose();
                }
            }
        }

        private static Image Draw(int width, int height)
        {
            Bitmap bitmap = new Bitmap(width, height);
            Rectangle overall = MonitorTools.GetOverallMonitorBounds();
            float scale = Math.Min((width - 4f) / overall.Width, (height - 4f) / overall.Height);
            using (Graphics graphics = Graphics.FromImage(bitmap))
            using (Font font = new Font(FontFamily.GenericSansSerif, 10f, FontStyle.Bold))
            using (StringFormat center = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
            {
                foreach (Screen screen in Screen.AllScreens)
                {
                    RectangleF box = new RectangleF(2 + (screen.Bounds.X - overall.X) * scale, 2 + (screen.Bounds.Y - overall.Y) * scale,
                        screen.Bounds.Width * scale - 2, screen.Bounds.Height * scale - 2);
                    graphics.FillRectangle(screen.Primary ? Brushes.SteelBlue : Brushes.LightSteelBlue, box);
                    graphics.DrawRectangle(Pens.Black, box.X, box.Y, box.Width, box.Height);
                    graphics.DrawString(MonitorTools.GetMonitorNumber(screen).ToString(), font, Brushes.White, box, center);
                }
            }
            return bitmap;
        }
    }
}
