/*
 * Runs log-off, message, restart and shutdown requests for connection items on a BackgroundWorker
 * and reports every item once the whole list is done. DoOperation records each item id in
 * m_Requested, marks the last item and starts the worker. DoWork handles the items in order on the
 * worker thread, storing a return code and error text in each item and carrying on after a
 * failure. WorkCompleted then removes each id and raises OperationCompleted per item. m_Requested
 * is locked because both callers and the completion handler read and change it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using prileno.vRDCommonLib.Params;
using RDClients;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// lastItem is true only for the final item of a list, which tells handlers that the batch has
    /// finished.
    /// </summary>
    public delegate void OperationCompletedDelegate(int connId, string itemName, SMOperation operation, SMReturnCode retCode, string errorMessage, bool needConnect, bool lastItem);

    /// <summary>
    /// Logs off, sends messages to, restarts and shuts down the hosts of connections in the
    /// background, one list at a time per connection, and reports each finished item.
    /// </summary>
    public class ShutdownManager
    {
        /// <summary>
        /// A list rather than a set, so an id added twice is removed once per completed item.
        /// </summary>
        private readonly List<int> m_Requested = new List<int>();

        public event OperationCompletedDelegate OperationCompleted;

        /// <summary>
        /// True while an operation for the connection is still running.
        /// </summary>
        public bool IsAlreadyRequested(int connId)
        {
            lock (m_Requested)
            {
                return m_Requested.Contains(connId);
            }
        }

        public void DoOperation(List<SMConnectionItem> connItemList)
        {
            // An empty list starts no worker and raises no event.
            if (connItemList.Count == 0)
                return;
            lock (m_Requested)
            {
                foreach (SMConnectionItem item in connItemList)
                    m_Requested.Add(item.Id);
            }
            // Set before the worker starts, so both DoWork and WorkCompleted see the flag.
            connItemList[connItemList.Count - 1].LastItem = true;
            SMBackgroundWorker worker = new SMBackgroundWorker(connItemList);
            worker.DoWork += DoWork;
            worker.RunWorkerCompleted += WorkCompleted;
            worker.RunWorkerAsync();
        }

        private static void DoWork(object sender, DoWorkEventArgs e)
        {
            foreach (SMConnectionItem item in ((SMBackgroundWorker)sender).ConnItemList)
            {
                try
                {
                    switch (item.Operation)
                    {
                        case SMOperation.LogOff:
                            TerminalServer.Logoff(item.ServerName, item.SessionID);
                            break;
                        case SMOperation.SendMessage:
                            // The first two entries of MessageTexts are passed, in that order;
                            // fewer than two entries throw and are recorded as an error for the
                            // item.
                            TerminalServer.SendMessage(item.ServerName, item.SessionID, item.MessageTexts[0], item.MessageTexts[1]);
                            break;
                        case SMOperation.Restart:
                        case SMOperation.Shutdown:
                            // One call serves both operations; the flag chooses a restart.
                            TerminalServer.Shutdown(item.ServerName, item.Operation == SMOperation.Restart);
                            item.Restarted = item.Operation == SMOperation.Restart;
                            break;
                    }
                    // Set after the switch, so an operation value matching no case still reports
                    // Success.
                    item.ReturnCode = SMReturnCode.Success;
                }
                catch (Exception ex)
                {
                    // The loop goes on with the next item.
                    item.ReturnCode = SMReturnCode.Error;
                    item.ErrorMessage = ex.Message;
                }
            }
        }

        private void WorkCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            foreach (SMConnectionItem item in ((SMBackgroundWorker)sender).ConnItemList)
            {
                lock (m_Requested)
                {
                    // The id is removed before its event, so IsAlreadyRequested called inside a
                    // handler is false for it unless another batch still lists it.
                    m_Requested.Remove(item.Id);
                }
                if (OperationCompleted != null)
                    OperationCompleted(item.Id, item.ItemName, item.Operation, item.ReturnCode, item.ErrorMessage, item.NeedConnect, item.LastItem);
            }
        }
    }
}
