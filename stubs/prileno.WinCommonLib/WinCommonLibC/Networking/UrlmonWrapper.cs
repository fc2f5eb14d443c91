// Stand-in for the maker's shared library prileno.WinCommonLibC (URL check of urlmon.dll); written from the callers in this program.
using System;

namespace prileno.WinCommonLibC.Networking
{
    public static class UrlmonWrapper
    {
        /// <summary>True for an absolute URL with a scheme, such as http://host/path.</summary>
        public static bool IsValidURL(string url)
        {
            Uri uri;
            return Uri.TryCreate(url, UriKind.Absolute, out uri) && uri.Scheme.Length > 1;
        }
    }
}
