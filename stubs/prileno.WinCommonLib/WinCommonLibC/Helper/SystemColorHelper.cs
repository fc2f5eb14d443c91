// Stand-in for the maker's shared library prileno.WinCommonLibC (colour depth of the display); written from the callers in this program.
using System.Windows.Forms;

namespace prileno.WinCommonLibC.Helper
{
    public static class SystemColorHelper
    {
        /// <summary>The image list colour depth that fits the primary screen.</summary>
        public static ColorDepth GetColorDepth()
        {
            int bits = Screen.PrimaryScreen.BitsPerPixel;
            if (bits >= 32)
            {
                return ColorDepth.Depth32Bit;
            }
            if (bits >= 24)
            {
                return ColorDepth.Depth24Bit;
            }
            return bits >= 16 ? ColorDepth.Depth16Bit : ColorDepth.Depth8Bit;
        }
    }
}
