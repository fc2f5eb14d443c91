/*
 * Plain field container for one logbook entry: time, details text and user.
 */
using System;

namespace CloudAdminPSModule.PSDataObjects
{
   public class RDLogbookItem
    {
        public Guid LogId;
        public DateTime Timestamp;
        public string Details;
        public string Username = string.Empty;
    }
}
