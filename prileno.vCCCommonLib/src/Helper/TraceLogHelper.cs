/*
 * Appends time-stamped lines to the trace file when a path was given. When the path is null or
 * empty, it does nothing.
 */
using System;
using System.IO;
using prileno.vCCAPI.Helper;

namespace prileno.vCCCommonLib.Helper
{
    /// <summary>
    /// Trace log to the file given on the command line (/trace:); inactive without one.
    /// </summary>
    public class TraceLogHelper : ITraceLog
    {
        private readonly string m_TraceFile;
        private readonly object m_Lock = new object();

        public TraceLogHelper(string traceFile)
        {
            m_TraceFile = traceFile;
        }

        public bool TraceActivated
        {
            get { return !string.IsNullOrEmpty(m_TraceFile); }
        }

        public void LogTrace(string message)
        {
            if (!TraceActivated)
            {
                return;
            }
            // The lock stops calls from several threads on this instance from mixing their lines.
            // Each call opens the file, appends one line that starts with the date and the time to
            // the millisecond, and closes it.
            lock (m_Lock)
            {
                File.AppendAllText(m_TraceFile, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") + " " + message + Environment.NewLine);
            }
        }
    }
}
