/*
 * Records one change log entry through the stored procedure vConsoleInsertChangeLog, with the
 * item, topic, module, action, a resource key, details and the current user. The three shorter
 * overloads all call the full one. They fill a missing item id and object type with 0, and a
 * missing name and external id with an empty string. In file or offline mode nothing is written
 * and the call simply returns.
 */
using System.Data;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCCommonLib.Helper
{
    /// <summary>
    /// Writes the change log (who changed which item how) to the database; file and offline mode
    /// keep none.
    /// </summary>
    public class ChangeLogHelper : IChangeLogHelper
    {
        public void InsertChangeLog(TopicTypes topicType, ModuleTypes moduleType, ChangeLogActions action, string resourceKey, string details)
        {
            InsertChangeLog(0, string.Empty, 0, string.Empty, topicType, moduleType, action, resourceKey, details);
        }

        public void InsertChangeLog(int itemId, TopicTypes topicType, ModuleTypes moduleType, ChangeLogActions action, string resourceKey, string details)
        {
            InsertChangeLog(itemId, string.Empty, 0, string.Empty, topicType, moduleType, action, resourceKey, details);
        }

        public void InsertChangeLog(string itemName, TopicTypes topicType, ModuleTypes moduleType, ChangeLogActions action, string resourceKey, string details)
        {
            InsertChangeLog(0, itemName, 0, string.Empty, topicType, moduleType, action, resourceKey, details);
        }

        public void InsertChangeLog(int itemId, string itemName, int objectType, string externalId, TopicTypes topicType, ModuleTypes moduleType, ChangeLogActions action, string resourceKey, string details)
        {
            // This check comes before the database is touched. In these modes the caller gets no
            // error and no entry is kept.
            if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
            {
                return;
            }
            DataItemsDb.Execute("vConsoleInsertChangeLog", p =>
            {
                p.AddParameter("@DataId", DbType.Int32, 4, itemId);
                // A null text goes in as an empty string. The sizes 255, 100, 4000 and 150 are the
                // parameter lengths declared to the provider.
                p.AddParameter("@ItemName", DbType.String, 255, itemName ?? string.Empty);
                p.AddParameter("@ObjectType", DbType.Int32, 4, objectType);
                p.AddParameter("@ExternalId", DbType.String, 100, externalId ?? string.Empty);
                p.AddParameter("@TopicType", DbType.Int32, 4, (int)topicType);
                p.AddParameter("@ModuleType", DbType.Int32, 4, (int)moduleType);
                p.AddParameter("@Action", DbType.Int32, 4, (int)action);
                p.AddParameter("@ResourceKey", DbType.String, 255, resourceKey ?? string.Empty);
                p.AddParameter("@Details", DbType.String, 4000, details ?? string.Empty);
                // The user name is read from ConfigDb when the call runs; the caller cannot supply
                // it.
                p.AddParameter("@Username", DbType.String, 150, ConfigDb.CurrentUserName);
            });
        }
    }
}
