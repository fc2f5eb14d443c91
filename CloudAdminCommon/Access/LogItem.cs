using System;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// Kinds of log.
    /// </summary>
    public enum LogTypes
    {
        Change,
        Error,
        Security,
        History,
        Computer,
        /// <summary>The connection history, by the name Get-RDLogs's users type.</summary>
        Session = History,
        /// <summary>The server logbook, by the name Get-RDLogs's users type.</summary>
        Logbook = Computer
    }

    /// <summary>
    /// One log entry; each log type fills the fields it shows.
    /// </summary>
    public class LogItem
    {
        public Guid LogId;
        public LogTypes LogType;
        public DateTime Timestamp;
        public string Username = string.Empty;
        public string Computer = string.Empty;
        public Guid ItemId;
        public string ItemName = string.Empty;
        public string Action = string.Empty;
        public string Status = string.Empty;
        public string ErrorType = string.Empty;
        public string Message = string.Empty;
        public string Stacktrace = string.Empty;
        public string Protocol = string.Empty;
        public string Destination = string.Empty;
        public string UsedCred = string.Empty;
        public string Details = string.Empty;
    }
}
