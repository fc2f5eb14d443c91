using System;
using System.Collections.Generic;

namespace prileno.vRDCommonLib.Helper
{
    /// <summary>
    /// A window size of the resolution combo box; the list is kept in the preferences.
    /// </summary>
    [Serializable]
    public class SizeComboItem : IComparable
    {
        public int ResX;
        public int ResY;

        public SizeComboItem()
        {
        }

        public SizeComboItem(int resX, int resY)
        {
            ResX = resX;
            ResY = resY;
        }

        /// <summary>
        /// The sizes offered when the preferences hold none.
        /// </summary>
        public static List<SizeComboItem> DefaultSizes()
        {
            return new List<SizeComboItem>() { new SizeComboItem(640, 480), new SizeComboItem(800, 600), new SizeComboItem(1024, 768),
                                               new SizeComboItem(1280, 1024), new SizeComboItem(1600, 1200) };
        }

        public int CompareTo(object obj)
        {
            SizeComboItem other = (SizeComboItem)obj;
            return ResX != other.ResX ? ResX.CompareTo(other.ResX) : ResY.CompareTo(other.ResY);
        }

        public override string ToString()
        {
            return ResX + " x " + ResY;
        }
    }
}
