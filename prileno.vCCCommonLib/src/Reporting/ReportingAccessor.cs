/*
 * Gives the modules one shared reporting store and implements it on stored procedures.
 * ReportingAccessor.Report creates a ReportingDb on first read unless another IReporting has been
 * set; setting null makes the next read create a new one. Every ReportingDb method passes its
 * procedure name and a parameter callback to a single private Execute. That method skips the call
 * in file or offline mode. The methods cover servers, command results and previews, history values
 * and alerts.
 */
using System;
using System.Data;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCCommonLib.Reporting
{
    /// <summary>
    /// The reporting store the modules write server commands, history and alerts to.
    /// </summary>
    public static class ReportingAccessor
    {
        /// <summary>
        /// Stays null until the first read or assignment of Report.
        /// </summary>
        private static IReporting m_Report;

        public static IReporting Report
        {
            get { return m_Report ?? (m_Report = new ReportingDb()); }
            set { m_Report = value; }
        }
    }

    /// <summary>
    /// Reporting in the database; file and offline mode keep no reports.
    /// </summary>
    public class ReportingDb : IReporting
    {
        /// <summary>
        /// All writes pass through here. The parameter callback runs only if DataItemsDb.Execute
        /// runs it, so in file or offline mode no parameters are built and nothing is sent.
        /// </summary>
        private static void Execute(string procedure, Action<CommonLib.Provider.Database.IDbProvider> parameters)
        {
            if (!GetXmlConfiguration.FileMode && !GetXmlConfiguration.OfflineMode)
            {
                DataItemsDb.Execute(procedure, parameters);
            }
        }

        public void InsertServer(int ServerID, string ServerName)
        {
            Execute("vConsoleReportInsertServer", p =>
            {
                p.AddParameter("@ServerId", DbType.Int32, 4, ServerID);
                p.AddParameter("@ServerName", DbType.String, 255, ServerName);
            });
        }

        /// <summary>
        /// successfull and percentageStatus are sent as plain integers; their meaning is left to
        /// the caller and the procedure. Texts are declared with 255 or 4000 characters, and the
        /// time as an 8-byte DateTime.
        /// </summary>
        public void InsertCommand(string serverName, string commandName, string command, int commandType, int returnCode, string returnCodeDescription, DateTime executionTime, int successfull, int percentageStatus)
        {
            Execute("vConsoleReportInsertCommand", p =>
            {
                p.AddParameter("@ServerName", DbType.String, 255, serverName);
                p.AddParameter("@CommandName", DbType.String, 255, commandName);
                p.AddParameter("@Command", DbType.String, 4000, command);
                p.AddParameter("@CommandType", DbType.Int32, 4, commandType);
                p.AddParameter("@ReturnCode", DbType.Int32, 4, returnCode);
                p.AddParameter("@ReturnCodeDescription", DbType.String, 4000, returnCodeDescription);
                p.AddParameter("@ExecutionTime", DbType.DateTime, 8, executionTime);
                p.AddParameter("@Successful", DbType.Int32, 4, successfull);
                p.AddParameter("@PercentageStatus", DbType.Int32, 4, percentageStatus);
            });
        }

        /// <summary>
        /// Sends the same fields as InsertCommand, except that reportingMode takes the place of the
        /// command text.
        /// </summary>
        public void UpdateCommand(string serverName, string commandName, int reportingMode, int commandType, int returnCode, string returnCodeDescription, DateTime executionTime, int successfull, int percentageStatus)
        {
            Execute("vConsoleReportUpdateCommand", p =>
            {
                p.AddParameter("@ServerName", DbType.String, 255, serverName);
                p.AddParameter("@CommandName", DbType.String, 255, commandName);
                p.AddParameter("@ReportingMode", DbType.Int32, 4, reportingMode);
                p.AddParameter("@CommandType", DbType.Int32, 4, commandType);
                p.AddParameter("@ReturnCode", DbType.Int32, 4, returnCode);
                p.AddParameter("@ReturnCodeDescription", DbType.String, 4000, returnCodeDescription);
                p.AddParameter("@ExecutionTime", DbType.DateTime, 8, executionTime);
                p.AddParameter("@Successful", DbType.Int32, 4, successfull);
                p.AddParameter("@PercentageStatus", DbType.Int32, 4, percentageStatus);
            });
        }

        /// <summary>
        /// A preview is tied to a data item id, not to a server name.
        /// </summary>
        public void InsertPreviewCommand(int DataItemID, string Command, int CommandType, string CommandName, DateTime exeTime)
        {
            Execute("vConsoleReportInsertPreviewCommand", p =>
            {
                p.AddParameter("@DataId", DbType.Int32, 4, DataItemID);
                p.AddParameter("@Command", DbType.String, 4000, Command);
                p.AddParameter("@CommandType", DbType.Int32, 4, CommandType);
                p.AddParameter("@CommandName", DbType.String, 255, CommandName);
                p.AddParameter("@ExecutionTime", DbType.DateTime, 8, exeTime);
            });
        }

        /// <summary>
        /// Only the server name is sent; the procedure decides what changes.
        /// </summary>
        public void UpdateHistoryValue(string serverName)
        {
            Execute("vConsoleReportUpdateHistory", p => p.AddParameter("@ServerName", DbType.String, 255, serverName));
        }

        /// <summary>
        /// DeleteAlert and InsertAlert send only the server id. UpdateAlert also sends the two
        /// message values.
        /// </summary>
        public void DeleteAlert(int serverID)
        {
            Execute("vConsoleReportDeleteAlert", p => p.AddParameter("@ServerId", DbType.Int32, 4, serverID));
        }

        public void InsertAlert(int serverID)
        {
            Execute("vConsoleReportInsertAlert", p => p.AddParameter("@ServerId", DbType.Int32, 4, serverID));
        }

        public void UpdateAlert(int ServerID, int OSMessage, int PackageMessage)
        {
            Execute("vConsoleReportUpdateAlert", p =>
            {
                p.AddParameter("@ServerId", DbType.Int32, 4, ServerID);
                p.AddParameter("@OSMessage", DbType.Int32, 4, OSMessage);
                p.AddParameter("@PackageMessage", DbType.Int32, 4, PackageMessage);
            });
        }
    }
}
