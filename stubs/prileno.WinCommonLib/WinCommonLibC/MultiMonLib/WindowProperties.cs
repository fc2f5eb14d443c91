// Stand-in for the maker's shared library prileno.WinCommonLibC (saved window placement); written from the callers in this program.
using System.Windows.Forms;

namespace prileno.WinCommonLibC.MultiMonLib
{
    /// <summary>
    /// Window state, bounds and the bounds the window has when it is restored.
    /// </summary>
    public class WindowProperties
    {
        public FormWindowState State { get; set; }

        public int Width { get; set; }

        public int Height { get; set; }

        public int PosX { get; set; }

        public int PosY { get; set; }

        public int WidthRestored { get; set; }

        public int HeightRestored { get; set; }

        public int PosXRestored { get; set; }

        public int PosYRestored { get; set; }
    }
}
