// Stand-in for the maker's shared library prileno.WinCommonLib (stored setting values); written from the callers in this program.
using System;

namespace prileno.WinCommonLib.Helper
{
    public static class DataHelper
    {
        /// <summary>"1" for true, "0" for false.</summary>
        public static string BooleanToString(bool value)
        {
            return value ? "1" : "0";
        }

        /// <summary>True for "1" and for "true" in any case; false for everything else.</summary>
        public static bool StringToBoolean(string value)
        {
            string text = (value ?? string.Empty).Trim();
            return text == "1" || string.Equals(text, bool.TrueString, StringComparison.OrdinalIgnoreCase);
        }
    }
}
