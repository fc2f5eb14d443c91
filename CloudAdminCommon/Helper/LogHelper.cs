/*
 * Turns lists of LogItem into DataTable objects for the log views. Each builder keeps only the
 * logs whose fields pass DataAccessor.Matches for the given filters. The username and computer
 * filters share one helper. The columns come from CreateTable, and each builder passes the values
 * to Rows.Add in the same order as its column names.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CloudAdminCommon.Access;

namespace CloudAdminCommon.Helper
{
    /// <summary>
    /// Builds the tables the log views show; empty filters match all rows.
    /// </summary>
    public static class LogHelper
    {
        public static DataTable GetChangeLogDataTable(List<LogItem> logs, string username, string computer, string itemName, string action)
        {
            // The change and history tables name the computer column SourceComputer, while the
            // error, security and computer tables call it Computer; views bind by these names.
            DataTable table = CreateTable("LogId", "Timestamp", "Username", "SourceComputer", "ItemId", "ItemName", "Action");
            foreach (LogItem log in logs)
                if (Matches(log, username, computer) && DataAccessor.Matches(itemName, log.ItemName) && DataAccessor.Matches(action, log.Action))
                    table.Rows.Add(log.LogId, log.Timestamp, log.Username, log.Computer, log.ItemId, log.ItemName, log.Action);
            return table;
        }

        public static DataTable GetErrorLogDataTable(List<LogItem> logs, string username, string computer, string errorType, string message, int maxRows)
        {
            // The column TypeLocalized holds log.ErrorType as stored.
            DataTable table = CreateTable("LogId", "Timestamp", "Username", "Computer", "TypeLocalized", "Message", "Stacktrace");
            foreach (LogItem log in logs)
                if (Matches(log, username, computer) && DataAccessor.Matches(errorType, log.ErrorType) && DataAccessor.Matches(message, log.Message)
                    && (maxRows == 0 || table.Rows.Count < maxRows))
                    table.Rows.Add(log.LogId, log.Timestamp, log.Username, log.Computer, log.ErrorType, log.Message, log.Stacktrace);
            return table;
        }

        public static DataTable GetSecurityLogDataTable(List<LogItem> logs, string username, string computer, string action, string status, bool failedOnly)
        {
            DataTable table = CreateTable("LogId", "Timestamp", "Username", "Computer", "Action", "Status");
            foreach (LogItem log in logs)
                if (Matches(log, username, computer) && DataAccessor.Matches(action, log.Action) && DataAccessor.Matches(status, log.Status)
                    && (!failedOnly || log.Status != "Success"))
                    table.Rows.Add(log.LogId, log.Timestamp, log.Username, log.Computer, log.Action, log.Status);
            return table;
        }

        public static DataTable GetHistoryLogDataTable(List<LogItem> logs, string username, string computer, string itemName, string protocol)
        {
            DataTable table = CreateTable("LogId", "Timestamp", "Username", "SourceComputer", "ItemId", "ItemName", "Action", "Protocol", "Destination", "UsedCred");
            foreach (LogItem log in logs)
                if (Matches(log, username, computer) && DataAccessor.Matches(itemName, log.ItemName) && DataAccessor.Matches(protocol, log.Protocol))
                    table.Rows.Add(log.LogId, log.Timestamp, log.Username, log.Computer, log.ItemId, log.ItemName, log.Action, log.Protocol, log.Destination, log.UsedCred);
            return table;
        }

        public static DataTable GetComputerLogDataTable(List<LogItem> logs)
        {
            DataTable table = CreateTable("LogId", "Timestamp", "Username", "Details");
            foreach (LogItem log in logs)
                table.Rows.Add(log.LogId, log.Timestamp, log.Username, log.Details);
            return table;
        }

        private static bool Matches(LogItem log, string username, string computer)
        {
            // Each filter goes first and the log value second in DataAccessor.Matches; both must
            // pass.
            return DataAccessor.Matches(username, log.Username) && DataAccessor.Matches(computer, log.Computer);
        }

        /// <summary>
        /// Timestamp is a DateTime column, every other column text.
        /// </summary>
        private static DataTable CreateTable(params string[] columns)
        {
            var table = new DataTable();
            foreach (string column in columns)
                table.Columns.Add(column, column == "Timestamp" ? typeof(DateTime) : typeof(string));
            return table;
        }
    }
}
