// Stand-in for the maker's shared library prileno.CommonLib (event log source registration); written from the callers in this program.
using System;
using System.Diagnostics;

namespace prileno.CommonLib.Helper
{
    public static class RegistryHelper
    {
        /// <summary>
        /// Registers the event log source in the Application log if it is not there yet. Without
        /// the right to register (or without an event log) nothing is registered.
        /// </summary>
        public static void CheckForEventSource(string source)
        {
            try
            {
                if (!EventLog.SourceExists(source))
                {
                    EventLog.CreateEventSource(source, "Application");
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine("Event source " + source + " not registered: " + ex.Message);
            }
        }
    }
}
