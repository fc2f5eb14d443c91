/*
 * Static helpers produce colors, either from a fixed palette of 41 entries or with random channel
 * values. All methods share one Random instance and one palette cursor, so every caller draws from
 * the same sequence and advances the same index.
 */
using System;
using System.Drawing;

namespace prileno.vRDCommonLib.Helper
{
    public class RandomColorGenerator
    {
        private static Random r = new Random();
        /// <summary>
        /// This is the index of the palette color last returned by GetNextColorFromSet. It is
        /// shared by all callers.
        /// </summary>
        private static int count = 0;
        private static Color[] colors = {
            Color.FromArgb(255, 104, 242),
            Color.FromArgb(255, 147, 190),
            Color.FromArgb(255, 161, 127),
            Color.FromArgb(255, 174, 74),
            Color.FromArgb(255, 212, 147),
            Color.FromArgb(240, 255, 30),
            Color.FromArgb(182, 255, 0),
            Color.FromArgb(76, 255, 0),
            Color.FromArgb(218, 255, 0),
            Color.FromArgb(255, 216, 0),
            Color.FromArgb(255, 106, 0),
            Color.FromArgb(192, 192, 192),
            Color.FromArgb(0, 255, 144),
            Color.FromArgb(182, 255, 0),
            Color.FromArgb(127, 255, 144),
            Color.FromArgb(127, 255, 197),
            Color.FromArgb(165, 255, 127),
            Color.FromArgb(0, 255, 255),
            Color.FromArgb(234, 255, 160),
            Color.FromArgb(127, 201, 255),
            Color.FromArgb(255, 127, 237),
            Color.FromArgb(127, 146, 255),
            Color.FromArgb(255, 151, 0),
            Color.FromArgb(255, 216, 159),
            Color.FromArgb(221, 255, 255),
            Color.FromArgb(201, 212, 255),
            Color.FromArgb(235, 173, 255),
            Color.FromArgb(219, 255, 137),
            Color.FromArgb(255, 211, 79),
            Color.FromArgb(255, 255, 155),
            Color.FromArgb(168, 255, 163),
            Color.FromArgb(99, 255, 117),
            Color.FromArgb(255, 252, 76),
            Color.FromArgb(255, 229, 240),
            Color.FromArgb(72, 255, 66),
            Color.FromArgb(84, 255, 200),
            Color.FromArgb(0, 148, 255),
            Color.FromArgb(214, 127, 255),
            Color.FromArgb(255, 255, 186),
            Color.FromArgb(255, 139, 137),
            Color.FromArgb(150, 209, 255),
        };

        /// <summary>
        /// Random.Next excludes its upper bound, so the index runs from 0 to 40.
        /// </summary>
        public static Color GetRandomColorFromSet() { return colors[r.Next(0, colors.Length)]; }

        /// <summary>
        /// The cursor advances before the read, so the first call returns colors[1]. When count is
        /// 40 it wraps to 0, giving the order 1, 2, …, 40, 0, 1, and so on.
        /// </summary>
        public static Color GetNextColorFromSet() { if (count >= colors.Length - 1) { count = 0; } else { count++; } return colors[count]; }

        /// <summary>
        /// Each upper bound of 255 is exclusive, so every channel lies in 0..254 and 255 never
        /// occurs.
        /// </summary>
        public static Color GetRandomColor() { return Color.FromArgb(r.Next(0, 255), r.Next(0, 255), r.Next(0, 255)); }

        /// <summary>
        /// Alpha falls in [minAlpha, maxAlpha), so (128, 256) gives 128..255. Next throws if min
        /// exceeds max, and FromArgb throws if the result lies outside 0..255.
        /// </summary>
        public static Color GetRandomColor(int minAlpha, int maxAlpha) { return Color.FromArgb(r.Next(minAlpha, maxAlpha), r.Next(0, 255), r.Next(0, 255), r.Next(0, 255)); }

        public static Color GetRandomColor(int minRed, int maxRed, int minGreen, int maxGreen, int minBlue, int maxBlue) { return Color.FromArgb(r.Next(minRed, maxRed), r.Next(minGreen, maxGreen), r.Next(minBlue, maxBlue)); }

        /// <summary>
        /// The values are drawn in the order alpha, red, green, blue. Each max is exclusive and
        /// each pair follows the same throwing rules as the alpha-only overload.
        /// </summary>
        public static Color GetRandomColor(int minAlpha, int maxAlpha, int minRed, int maxRed, int minGreen, int maxGreen, int minBlue, int maxBlue) { return Color.FromArgb(r.Next(minAlpha, maxAlpha), r.Next(minRed, maxRed), r.Next(minGreen, maxGreen), r.Next(minBlue, maxBlue)); }
    }
}
