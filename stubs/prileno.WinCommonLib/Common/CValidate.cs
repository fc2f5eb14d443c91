// Stand-in for the maker's shared library prileno.WinCommonLib (input validation); written from the callers in this program.
using System.Text.RegularExpressions;

namespace prileno.WinCommonLib.Common
{
    public static class CValidate
    {
        /// <summary>Six hex pairs separated all by ':' or all by '-', or twelve hex digits.</summary>
        public static bool IsMacAddress(string text)
        {
            return text != null && Regex.IsMatch(text, "^([0-9A-Fa-f]{2}(:[0-9A-Fa-f]{2}){5}|[0-9A-Fa-f]{2}(-[0-9A-Fa-f]{2}){5}|[0-9A-Fa-f]{12})$");
        }
    }
}
