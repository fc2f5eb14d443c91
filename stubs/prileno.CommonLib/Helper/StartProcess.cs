// Stand-in for the maker's shared library prileno.CommonLib (starting URLs); written from the callers in this program.
using System;
using System.Diagnostics;

namespace prileno.CommonLib.Helper
{
    public static class StartProcess
    {
        /// <summary>
        /// Opens the URL with the system's default handler. Nothing happens when the URL is empty
        /// or no handler can be started.
        /// </summary>
        public static void StartUrlProcess(string url)
        {
            if (string.IsNullOrEmpty(url))
            {
                return;
            }
            try
            {
                Process.Start(url);
            }
            catch (Exception)
            {
                Trace.WriteLine("No program could open " + url);
            }
        }
    }
}
