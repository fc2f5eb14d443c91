/*
 * Keeps one shared record per connection id (server, credentials and the sessions read last) and
 * rereads the sessions on each connection's host through TerminalServer.EnumerateSessions. Callers
 * register connections with SetConnection before refreshing. RefreshMultiple reads the ids one
 * after another on the calling thread, collects an error text per id and then calls the completion
 * callback. A read whose list differs from the stored one raises SessionListChanged for that id.
 * StartWatching or ChangeSessionRefreshInterval run a Windows Forms timer that refreshes every
 * registered connection, with no callback.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using prileno.vCCCommonLib.Configuration;
using RDClients;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// errorMessages maps each id, boxed as int, to its error text, which is "" when the read
    /// succeeded.
    /// </summary>
    public delegate void SessionWatcherRefreshCompletedDelegate(List<int> connIds, Hashtable errorMessages, object userParam);
    public delegate void SessionListChangedDelegate(int connId);

    /// <summary>
    /// Reads the user sessions on the hosts of the connections in the tree and reports when the
    /// sessions of a connection change.
    /// </summary>
    public class SessionWatcher
    {
        /// <summary>
        /// A connection the watcher reads the sessions of.
        /// </summary>
        public class ConnectionItem
        {
            public string ServerName;
            public string UserName;
            /// <summary>
            /// The array passed to SetConnection is stored as a reference, not copied.
            /// </summary>
            public byte[] Password;
            /// <summary>
            /// Starts empty, so the first successful read that finds sessions counts as a change;
            /// each successful Refresh replaces the whole list.
            /// </summary>
            public List<SessionItem> Sessions = new List<SessionItem>();
        }

        /// <summary>
        /// Created on the first access to Instance and kept for the life of the process.
        /// </summary>
        private static SessionWatcher m_Instance;
        private readonly Dictionary<int, ConnectionItem> m_ConnectionItems = new Dictionary<int, ConnectionItem>();
        private System.Windows.Forms.Timer m_Timer;

        public event SessionListChangedDelegate SessionListChanged;

        public static SessionWatcher Instance
        {
            get
            {
                if (m_Instance == null)
                    m_Instance = new SessionWatcher();
                return m_Instance;
            }
        }

        /// <summary>
        /// This is the live dictionary, so changes made through it also change what the timer
        /// refreshes.
        /// </summary>
        public Dictionary<int, ConnectionItem> ConnectionItems
        {
            get { return m_ConnectionItems; }
        }

        /// <summary>
        /// An existing item keeps its Sessions list, so the next refresh still compares against the
        /// previous read.
        /// </summary>
        public void SetConnection(int connId, string serverName, string userName, byte[] password)
        {
            ConnectionItem item;
            if (!m_ConnectionItems.TryGetValue(connId, out item))
            {
                item = new ConnectionItem();
                m_ConnectionItems.Add(connId, item);
            }
            item.ServerName = serverName;
            item.UserName = userName;
            item.Password = password;
        }

        /// <summary>
        /// Unknown ids are ignored here, whereas SetConnection would add them.
        /// </summary>
        public void SetUserNamePassword(int connId, string userName, byte[] password)
        {
            ConnectionItem item;
            if (m_ConnectionItems.TryGetValue(connId, out item))
            {
                item.UserName = userName;
                item.Password = password;
            }
        }

        /// <summary>
        /// Removing an id that is not present does nothing.
        /// </summary>
        public void DeleteConnection(int connId)
        {
            m_ConnectionItems.Remove(connId);
        }

        public void DeleteAllConnections()
        {
            m_ConnectionItems.Clear();
        }

        /// <summary>
        /// The sessions read at the last refresh; an unknown connection has none.
        /// </summary>
        public List<SessionItem> GetSessions(int connId)
        {
            ConnectionItem item;
            // Returns a new list, so a caller that edits it leaves the stored list unchanged; the
            // SessionItem objects themselves are shared.
            return m_ConnectionItems.TryGetValue(connId, out item) ? new List<SessionItem>(item.Sessions) : new List<SessionItem>();
        }

        /// <summary>
        /// Reads the sessions of the connections again and hands the connections with the error
        /// text of each ("" when the read succeeded) to the callback.
        /// </summary>
        public void RefreshMultiple(List<int> connIds, SessionWatcherRefreshCompletedDelegate completed, bool detailed, object userParam)
        {
            Hashtable errorMessages = new Hashtable();
            foreach (int connId in connIds)
            {
                // If an id appears twice in connIds, it is refreshed twice and the later result
                // overwrites the earlier one.
                errorMessages[connId] = Refresh(connId);
            }
            // A null callback is allowed; the timer passes one.
            if (completed != null)
                completed(connIds, errorMessages, userParam);
        }

        public void RefreshOne(int connId, SessionWatcherRefreshCompletedDelegate completed, bool detailed, object userParam)
        {
            RefreshMultiple(new List<int> { connId }, completed, detailed, userParam);
        }

        private string Refresh(int connId)
        {
            ConnectionItem item;
            // An unknown id yields the generic error text, not "", and raises no event.
            if (!m_ConnectionItems.TryGetValue(connId, out item))
                return prileno.vRDControls.Properties.Resources.Message_ErrorOccurred;
            List<SessionItem> sessions = new List<SessionItem>();
            // If the enumeration throws, the exception message is returned, the stored list is
            // left as it was and no event is raised.
            try
            {
                foreach (TerminalSession session in TerminalServer.EnumerateSessions(item.ServerName))
                {
                    // Any protocol string other than "ICA" or "RDP" is mapped to Console.
                    sessions.Add(new SessionItem
                    {
                        SessionID = session.SessionId,
                        UserName = session.UserName,
                        ClientName = session.ClientName,
                        SessionState = session.Active ? SessionState.Active : SessionState.Disconnected,
                        ClientProtocolType = session.Protocol == "ICA" ? SessionItem.ProtocolType.ICA : session.Protocol == "RDP" ? SessionItem.ProtocolType.RDP : SessionItem.ProtocolType.Console,
                        LogonTime = session.LogonTime
                    });
                }
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
            // A change is detected by comparing the counts, then the session id and state at each
            // position; changes to user, client name or logon time alone don't count. Example:
            // stored [3 Active, 5 Disconnected] and read [3 Active, 5 Active] gives a change at i
            // = 1, and a reordered list also counts as a change.
            bool changed = sessions.Count != item.Sessions.Count;
            for (int i = 0; !changed && i < sessions.Count; i++)
            {
                changed = sessions[i].SessionID != item.Sessions[i].SessionID || sessions[i].SessionState != item.Sessions[i].SessionState;
            }
            // The new list is stored even when nothing changed, so the other fields stay current.
            item.Sessions = sessions;
            // The event fires after the new list is stored, so a handler that calls GetSessions
            // sees the new sessions.
            if (changed && SessionListChanged != null)
                SessionListChanged(connId);
            return "";
        }

        /// <summary>
        /// Reads all connections every WTS_SessionWatchInterval seconds; 0 stops the watching.
        /// </summary>
        public void StartWatching()
        {
            // The profile value is in seconds.
            ChangeSessionRefreshInterval(ProfileData.GetValueAsInt32(ProfileKeys.WTS_SessionWatchInterval));
        }

        public void ChangeSessionRefreshInterval(int interval)
        {
            // The old timer is stopped first so that two timers never tick at once.
            if (m_Timer != null)
            {
                m_Timer.Stop();
                m_Timer = null;
            }
            if (interval > 0)
            {
                m_Timer = new System.Windows.Forms.Timer();
                // Converts seconds to milliseconds, for example 30 becomes 30000.
                m_Timer.Interval = interval * 1000;
                // The key list is copied at each tick, so a tick covers the connections registered
                // at that moment and does not iterate the dictionary itself. Ticks run on the UI
                // thread.
                m_Timer.Tick += delegate { RefreshMultiple(new List<int>(m_ConnectionItems.Keys), null, false, null); };
                m_Timer.Start();
            }
        }
    }
}
