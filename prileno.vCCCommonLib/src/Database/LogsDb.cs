/*
 * Writes security and error entries to the database log, reads a log of one type as a table, and
 * removes old entries. The write and delete methods do nothing in file or offline mode, so callers
 * can log without checking the mode first. InsertSecurityLog and DeleteHistoryLogs each open their
 * own provider and close it in finally. InsertErrorLog goes through DataItemsDb.Execute and
 * discards any exception, so a failed attempt to write an error does not raise a new one.
 */
using System;
using System.Data;
using prileno.CommonLib.Provider.Database;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Helper;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// The log table: change, error and security entries, and the removal of old entries.
    /// </summary>
    public static class LogsDb
    {
        public enum LogTypes
        {
            common = 0,
            error = 1,
            security = 2
        }

        public static void InsertSecurityLog(string userName, SecurityLogActions action, bool successful)
        {
            // In file or offline mode the call returns before any provider is created, and nothing
            // is logged.
            if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
            {
                return;
            }
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleInsertSecurityLog");
                // A null userName is sent as an empty string.
                provider.AddParameter("@Username", DbType.String, 150, userName ?? string.Empty);
                provider.AddParameter("@Action", DbType.Int32, 4, (int)action);
                provider.AddParameter("@Successful", DbType.Boolean, 1, successful);
                // Records the name of the computer the call runs on.
                provider.AddParameter("@Machine", DbType.String, 100, Environment.MachineName);
                provider.ExecuteNonQuery();
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        /// <summary>
        /// Adds an error to the error log of the database; an error that can't be written there
        /// raises no other.
        /// </summary>
        public static void InsertErrorLog(string source, string message, string detail)
        {
            if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
            {
                return;
            }
            try
            {
                // Any exception, whether from the provider or the procedure, is caught by the
                // empty catch below and discarded.
                DataItemsDb.Execute("vConsoleInsertErrorLog", p =>
                {
                    p.AddParameter("@Username", DbType.String, 150, ConfigDb.CurrentUserName);
                    p.AddParameter("@Machine", DbType.String, 100, Environment.MachineName);
                    p.AddParameter("@Source", DbType.String, 100, source);
                    // Message and details are each declared with size 4000, and null values are
                    // sent as empty strings.
                    p.AddParameter("@Message", DbType.String, 4000, message ?? string.Empty);
                    p.AddParameter("@Details", DbType.String, 4000, detail ?? string.Empty);
                });
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// The entries of the log, newest first.
        /// </summary>
        public static DataTable GetLogs(LogTypes logType)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectLogs");
                provider.AddParameter("@LogType", DbType.Int32, 4, (int)logType);
                // Returns the first table of the data set; the connection is closed in finally
                // once it has been built.
                return provider.ExecuteDataSet().Tables[0];
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        /// <summary>
        /// Removes entries older than the given days, or all but the newest maxEntries when days is 0.
        /// </summary>
        public static void DeleteHistoryLogs(LogTypes logType, int days, int maxEntries, string userName)
        {
            if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
            {
                return;
            }
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleDeleteHistoryLogs");
                provider.AddParameter("@LogType", DbType.Int32, 4, (int)logType);
                // Days and maxEntries are passed through unchanged, and the procedure chooses the
                // rule from them.
                provider.AddParameter("@Days", DbType.Int32, 4, days);
                provider.AddParameter("@MaxEntries", DbType.Int32, 4, maxEntries);
                // The user name is sent as @Username, or as an empty string when it is null.
                provider.AddParameter("@Username", DbType.String, 150, userName ?? string.Empty);
                provider.ExecuteNonQuery();
            }
            finally
            {
                provider.CloseConnection();
            }
        }
    }
}
