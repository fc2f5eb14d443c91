/*
 * Declares the reporting contract that an implementer must provide: recording servers, executed
 * and previewed commands with their return codes and times, history updates and per-server alerts.
 */
using System;

namespace prileno.vCCCommonLib.Reporting
{
	public interface IReporting
	{
		void InsertServer(int ServerID, string ServerName);
		void InsertCommand(string serverName, string commandName, string command, int commandType, int returnCode, string returnCodeDescription, DateTime executionTime, int successfull, int percentageStatus);
		/// <summary>
		/// Takes the same arguments as InsertCommand, except that a reportingMode replaces the
		/// command text.
		/// </summary>
		void UpdateCommand(string serverName, string commandName, int reportingMode, int commandType, int returnCode, string returnCodeDescription, DateTime executionTime, int successfull, int percentageStatus);
		void InsertPreviewCommand(int DataItemID, string Command, int CommandType, string CommandName, DateTime exeTime);
		void UpdateHistoryValue(string serverName);
		void DeleteAlert(int serverID);
		void InsertAlert(int serverID);
		void UpdateAlert(int ServerID, int OSMessage, int PackageMessage);
	}
}
