/*
 * Plain field container for one change log entry: when, by whom and from which computer an item
 * was changed, with the action as text.
 */
using System;

namespace CloudAdminPSModule.PSDataObjects
{
   public class RDChangeLogItem
    {
        public Guid LogId;
        public DateTime Timestamp;
        public string Username = string.Empty;
        public Guid ItemId;
        public string ItemName = string.Empty;
        public string Computername = string.Empty;
        public string ActionText = string.Empty;
    }
}
