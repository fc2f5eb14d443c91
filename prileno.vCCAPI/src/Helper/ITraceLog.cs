namespace prileno.vCCAPI.Helper
{
    /// <summary>
    /// Writes the trace log.
    /// </summary>
    public interface ITraceLog
    {
        /// <summary>
        /// Gets if the trace log is activated.
        /// </summary>
        bool TraceActivated { get; }

        /// <summary>
        /// Writes a line to the trace log.
        /// </summary>
        /// <param name="message">the line to write</param>
        void LogTrace(string message);
    }
}
