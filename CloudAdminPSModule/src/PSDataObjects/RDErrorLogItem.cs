/*
 * Plain field container for one error log entry; Username and Computername start empty, while
 * type, message and stack trace start null.
 */
using System;

namespace CloudAdminPSModule.PSDataObjects
{
   public class RDErrorLogItem
    {
        public Guid LogId;
        public DateTime Timestamp;
        public string ErrorLogType;
        public string Message;
        public string StackTrace;

        public string Username = string.Empty;
        public string Computername = string.Empty;
    }
}
