/*
 * Plain field container for one history log entry recording an action on an item, with the user,
 * computer, connection target and protocol involved.
 */
using System;

namespace CloudAdminPSModule.PSDataObjects
{
   public class RDHistoryLogItem
    {
        public Guid LogId;
        public DateTime Timestamp;
        public Guid ItemId;
        public string Action;

        public string Username = string.Empty;
        public string ItemName = string.Empty;
        public string Computername = string.Empty;
        public string ConnectWithUser = string.Empty;
        public string ConnectToComputer = string.Empty;
        public string ConnectionProtocol = string.Empty;
    }
}
