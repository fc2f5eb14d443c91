/*
 * Implements Get-RDLogs, which fetches log entries of one chosen kind and writes them to the
 * pipeline as typed PowerShell objects. ProcessRecord does nothing until Connect-RDEnvironment has
 * set CmdLetEnvironment.Connected. It then parses the LogType text into a LogTypes value and turns
 * the optional date strings into a date range. It asks DataAccessor.LogsGet for the raw entries
 * and hands them to the converter that matches the log type. Each converter has LogHelper build a
 * DataTable from the entries and the cmdlet's filter fields, then copies selected columns of each
 * row into a new item object.
 */
using System;
using System.Collections.Generic;
using System.Management.Automation;

using CloudAdminAPI.Access;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminCommon.Helper;

using CloudAdminPSModule.PSDataObjects;
using CloudAdminPSModule.Properties;

namespace CloudAdminPSModule
{
    public class CmdLetLogs
    {

        #region Constructor

        public CmdLetLogs()
        {
        }

        #endregion

        #region Methods

        [Cmdlet("Get", "RDLogs")]
        public class RDLogssGetCommand : PSCmdlet
        {
            /// <summary>
            /// Matched case-insensitively against the LogTypes names, so 'error' selects
            /// LogTypes.Error; Enum.Parse also accepts a numeric string.
            /// </summary>
            [Parameter(ParameterSetName = "LogType", Mandatory = true)]
            public string LogType;

            /// <summary>
            /// When no item is given, Guid.Empty is passed unchanged to LogsGet.
            /// </summary>
            [Parameter]
            public Guid ItemId = Guid.Empty;

            /// <summary>
            /// Kept as text and converted in ProcessRecord; if it is omitted or cannot be parsed,
            /// the default bound applies.
            /// </summary>
            [Parameter]
            public string StartDate = string.Empty;

            [Parameter]
            public string EndDate = string.Empty;

            [Parameter]
            public string ItemName = string.Empty;

            /// <summary>
            /// Username and Computer go to LogsGet and again to every table builder except the
            /// computer-log one; ItemName reaches LogsGet and only the change and history builders.
            /// </summary>
            [Parameter]
            public string Username = string.Empty;

            [Parameter]
            public string Computer = string.Empty;

            protected override void ProcessRecord()
            {
                // Without a successful Connect-RDEnvironment, only a warning is written and no
                // objects are returned.
                if (!CmdLetEnvironment.Connected)
                {
                    WriteWarning(Resources.NoEnvironmentConnected);
                    return;
                }

                LogTypes logType;

                // Any failure to parse, such as an unknown name, ends the call with a warning and
                // no output.
                try
                {
                    logType = (LogTypes)Enum.Parse(typeof(LogTypes), LogType , true);
                }
                catch (Exception)
                {
                    WriteWarning(Resources.NoValidLogType);

                    return;
                }

                // Defaults lie far in the past and far in the future, so an omitted bound leaves
                // that side of the range effectively open.
                var fromDateTime = new DateTime(1900, 1, 1);
                var toDateTime = new DateTime(5555,1,1);

                if (!string.IsNullOrEmpty(StartDate))
                {
                    // A string that Convert.ToDateTime cannot read, such as 'yesterday', is
                    // ignored and the default bound stays; parsing follows the current culture's
                    // date format.
                    try
                    {
                        fromDateTime = Convert.ToDateTime(StartDate);
                    }
                    catch (Exception)
                    {
                    }
                }

                if (!string.IsNullOrEmpty(EndDate))
                {
                    try
                    {
                        // Handled like StartDate; a date-only string becomes midnight at the start
                        // of that day.
                        toDateTime = Convert.ToDateTime(EndDate);
                    }
                    catch (Exception)
                    {
                    }
                }

                // Get logs

                List<LogItem> logs = DataAccessor.LogsGet(logType, ItemId, fromDateTime, toDateTime, ItemName, Username, Computer);

                // Write objects

                switch (logType)
                {
                    // Each branch writes its items one at a time, so downstream commands receive
                    // separate objects rather than one list.
                    case LogTypes.Change:

                        List<RDChangeLogItem> rdChangeLogs = GetChangeLogItems(logs);

                        foreach (var rdChangeLogItem in rdChangeLogs)
                        {
                            WriteObject(rdChangeLogItem, true);
                        }

                        break;
                    case LogTypes.Error:

                        List<RDErrorLogItem> errorLogs = GetErrorLogItems(logs);

                        foreach (var errorLogItem in errorLogs)
                        {
                            WriteObject(errorLogItem, true);
                        }

                        break;
                    case LogTypes.Security:

                        List<RDSecurityLogItem> securityLogs = GetSecurityLogItems(logs);

                        foreach (var securityLogItem in securityLogs)
                        {
                            WriteObject(securityLogItem, true);
                        }

                        break;
                    case LogTypes.History:

                        List<RDHistoryLogItem> historyLogs = GetHistoryLogItems(logs);

                        foreach (var historyLogItem in historyLogs)
                        {
                            WriteObject(historyLogItem, true);
                        }

                        break;
                    // Computer logs are written as RDLogbookItem objects.
                    case LogTypes.Computer:

                        List<RDLogbookItem> logbookItem = GetLogbookItems(logs);

                        foreach (var logbookItem1 in logbookItem)
                        {
                            WriteObject(logbookItem1, true);
                        }

                        break;
                    // A LogTypes value that parses but has no branch produces no output and no
                    // warning.
                    default:
                        break;
                }
            }

            /// <summary>
            /// Turns the change-log table into RDChangeLogItem objects; a null table gives an empty
            /// list, so nothing is written. The id columns are re-read from text with new Guid,
            /// which throws unless the cell holds a GUID string, and Timestamp is cast directly, so
            /// that column must hold DateTime values.
            /// </summary>
            private List<RDChangeLogItem> GetChangeLogItems(List<LogItem> logs)
            {
                var logTable = LogHelper.GetChangeLogDataTable(logs, Username, Computer, ItemName, string.Empty);

                var logItems = new List<RDChangeLogItem>();

                if (logTable == null)
                {
                    return logItems;
                }

                RDChangeLogItem logItem;

                foreach (System.Data.DataRow row in logTable.Rows)
                {
                    logItem = new RDChangeLogItem();

                    logItem.ActionText = row["Action"].ToString();
                    logItem.Computername = row["SourceComputer"].ToString();
                    logItem.ItemId = new Guid(row["ItemId"].ToString());
                    logItem.ItemName = row["ItemName"].ToString();
                    logItem.LogId = new Guid(row["LogId"].ToString());
                    logItem.Timestamp = (DateTime)row["Timestamp"];
                    logItem.Username = row["Username"].ToString();

                    logItems.Add(logItem);
                }

                return logItems;
            }

            /// <summary>
            /// Error and security tables name the machine column Computer, while the change and
            /// history tables use SourceComputer; the type text comes from the TypeLocalized
            /// column.
            /// </summary>
            private List<RDErrorLogItem> GetErrorLogItems(List<LogItem> logs)
            {
                var logTable = LogHelper.GetErrorLogDataTable(logs, Username, Computer, string.Empty, string.Empty, 0);

                var logItems = new List<RDErrorLogItem>();

                if (logTable == null)
                {
                    return logItems;
                }

                RDErrorLogItem logItem;

                foreach (System.Data.DataRow row in logTable.Rows)
                {
                    logItem = new RDErrorLogItem();

                    logItem.ErrorLogType = row["TypeLocalized"].ToString();
                    logItem.Message = row["Message"].ToString();
                    logItem.StackTrace = row["Stacktrace"].ToString();
                    logItem.Computername = row["Computer"].ToString();
                    logItem.LogId = new Guid(row["LogId"].ToString());
                    logItem.Timestamp = (DateTime)row["Timestamp"];
                    logItem.Username = row["Username"].ToString();

                    logItems.Add(logItem);
                }

                return logItems;
            }
            /// <summary>
            /// Security rows are mapped without item id or name; only action, status and the common
            /// columns are copied.
            /// </summary>
            private List<RDSecurityLogItem> GetSecurityLogItems(List<LogItem> logs)
            {
                var logTable = LogHelper.GetSecurityLogDataTable(logs, Username, Computer, string.Empty, string.Empty, false);

                var logItems = new List<RDSecurityLogItem>();

                if (logTable == null)
                {
                    return logItems;
                }

                RDSecurityLogItem logItem;

                foreach (System.Data.DataRow row in logTable.Rows)
                {
                    logItem = new RDSecurityLogItem();

                    logItem.Action = row["Action"].ToString();
                    logItem.Status = row["Status"].ToString();
                    logItem.Computername = row["Computer"].ToString();
                    logItem.LogId = new Guid(row["LogId"].ToString());
                    logItem.Timestamp = (DateTime)row["Timestamp"];
                    logItem.Username = row["Username"].ToString();

                    logItems.Add(logItem);
                }

                return logItems;
            }
            /// <summary>
            /// History rows carry protocol, destination and used-credential columns in addition to
            /// the item and source-computer columns of the change log.
            /// </summary>
            private List<RDHistoryLogItem> GetHistoryLogItems(List<LogItem> logs)
            {
                var logTable = LogHelper.GetHistoryLogDataTable(logs, Username, Computer, ItemName, string.Empty);

                var logItems = new List<RDHistoryLogItem>();

                if (logTable == null)
                {
                    return logItems;
                }

                RDHistoryLogItem logItem;

                foreach (System.Data.DataRow row in logTable.Rows)
                {
                    logItem = new RDHistoryLogItem();

                    logItem.Action = row["Action"].ToString();
                    logItem.ConnectionProtocol = row["Protocol"].ToString();
                    logItem.ConnectToComputer = row["Destination"].ToString();
                    logItem.ConnectWithUser = row["UsedCred"].ToString();
                    logItem.Username = row["Username"].ToString();
                    logItem.Computername = row["SourceComputer"].ToString();
                    logItem.ItemId = new Guid(row["ItemId"].ToString());
                    logItem.ItemName = row["ItemName"].ToString();
                    logItem.LogId = new Guid(row["LogId"].ToString());
                    logItem.Timestamp = (DateTime)row["Timestamp"];
                    logItem.Username = row["Username"].ToString();

                    logItems.Add(logItem);
                }

                return logItems;
            }
            /// <summary>
            /// The computer-log builder receives no filter values, so only the arguments already
            /// given to LogsGet narrow these entries.
            /// </summary>
            private List<RDLogbookItem> GetLogbookItems(List<LogItem> logs)
            {
                var logTable = LogHelper.GetComputerLogDataTable(logs);

                var logItems = new List<RDLogbookItem>();

                if (logTable == null)
                {
                    return logItems;
                }

                RDLogbookItem logItem;

                foreach (System.Data.DataRow row in logTable.Rows)
                {
                    logItem = new RDLogbookItem();

                    logItem.Details = row["Details"].ToString();
                    logItem.LogId = new Guid(row["LogId"].ToString());
                    logItem.Timestamp = (DateTime)row["Timestamp"];
                    logItem.Username = row["Username"].ToString();

                    logItems.Add(logItem);
                }

                return logItems;
            }

            #endregion
        }
    }
}
