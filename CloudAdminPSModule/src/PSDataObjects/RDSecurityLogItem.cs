/*
 * Plain field container for one security log entry with its action and status text plus user and
 * computer.
 */
using System;

namespace CloudAdminPSModule.PSDataObjects
{
   public class RDSecurityLogItem
    {
        public Guid LogId;
        public DateTime Timestamp;
        public string Action;
        public string Status;

        public string Username = string.Empty;
        public string Computername = string.Empty;
    }
}
