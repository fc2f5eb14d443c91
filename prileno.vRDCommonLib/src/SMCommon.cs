/*
 * Holds the work items of session manager actions. Each SMConnectionItem pairs a connection's
 * parameters with a session id, the requested operation and the status fields filled in as it is
 * processed. ItemName, ServerName, UserName and Password all read through ConnectionParam, so it
 * must be set. SMBackgroundWorker only carries the list of items to process on its background
 * thread.
 */
using System.Collections.Generic;
using System.ComponentModel;

using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib
{
    #region SMConnectionItem
    /// <summary>
    /// Hält die für Session Manager Verbindungen notwendigen Parameter sowie
    /// den Status der einzelnen Verbindung vor.
    /// </summary>
    public class SMConnectionItem
    {
        public int Id;
        public IConnectionDocument ConnectionDocument = null;
        public ConnectionParams ConnectionParam;
        public int SessionID = 0;
        public bool NeedConnect = false;
        public string[] MessageTexts;
        public SMOperation Operation;
        public SMReturnCode ReturnCode;
        public string ErrorMessage;
        public byte[] OrigShutdownTime;
        public bool Restarted;
        public bool LastItem;

        public string ItemName
        {
            get
            {
                return ConnectionParam.GeneralParams.ConnectionName;
            }
        }

        public string ServerName
        {
            get
            {
                return ConnectionParam.GeneralParams.ServerName;
            }
        }

        public string UserName
        {
            get
            {
                // The domain is prefixed with a backslash only when it is not empty: Domain "CORP"
                // and UserName "admin" give "CORP\admin", while an empty Domain gives "admin".
                return ConnectionParam.Credentials.Domain + (ConnectionParam.Credentials.Domain != "" ? @"\" : "") + ConnectionParam.Credentials.UserName;
            }
        }

        public byte[] Password
        {
            get
            {
                return ConnectionParam.Credentials.Password;
            }
        }

        public SMConnectionItem(ConnectionParams connParams, int sessionID, bool needConnect, string[] messageTexts, SMOperation operation)
        {
            ConnectionParam = connParams;
            // The id is copied once here, so a null connParams throws at this point, and later
            // changes to connParams.Id are not reflected in Id.
            Id = connParams.Id;
            SessionID = sessionID;
            NeedConnect = needConnect;
            MessageTexts = messageTexts;
            Operation = operation;
            // Every status field starts in its not-yet-processed state before the operation runs.
            ReturnCode = SMReturnCode.Unknown;
            ErrorMessage = "";
            OrigShutdownTime = null;
            Restarted = false;
            LastItem = false;
        }
    }
    #endregion

    #region SMBackgroundWorker
    /// <summary>
    /// Diese BackgroundWorker ist für die Session Manager Aktionen, da 
    /// außer der Liste mit den zu bearbeitenden Verbindungsinformationen
    /// keine weiteren Parameter benötigt werden.
    /// </summary>
    public class SMBackgroundWorker : BackgroundWorker
    {
        /// <summary>
        /// Holds the caller's list itself, not a copy, so changes made by the worker to the items
        /// are visible to the caller.
        /// </summary>
        public List<SMConnectionItem> ConnItemList;

        public SMBackgroundWorker(List<SMConnectionItem> connItemList)
            : base()
        {
            ConnItemList = connItemList;
        }
    }
    #endregion
}
