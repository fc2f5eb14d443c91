// Stand-in for the Windows terminal-server session and remote-shutdown APIs (wtsapi32, advapi32) of the hosts the connections reach: the sessions live in memory, opened by the client stand-ins.
using System;
using System.Collections.Generic;

namespace RDClients
{
    /// <summary>One user session on a host.</summary>
    public class TerminalSession
    {
        public int SessionId;
        public string UserName;
        public string ClientName;
        public string Protocol;
        public bool Active;
        public DateTime LogonTime;
        public readonly List<string> Messages = new List<string>();
    }

    /// <summary>The hosts and their sessions, as their session and shutdown APIs report them.</summary>
    public static class TerminalServer
    {
        private static readonly Dictionary<string, List<TerminalSession>> m_Hosts = new Dictionary<string, List<TerminalSession>>(StringComparer.OrdinalIgnoreCase);
        private static int m_NextSessionId = 1;

        private static List<TerminalSession> GetHost(string server, bool create)
        {
            if (string.IsNullOrEmpty(server))
                throw new ArgumentException("No server name given.");
            List<TerminalSession> sessions;
            if (!m_Hosts.TryGetValue(server, out sessions) && create)
            {
                sessions = new List<TerminalSession>();
                m_Hosts.Add(server, sessions);
            }
            return sessions;
        }

        private static TerminalSession GetSession(string server, int sessionId)
        {
            List<TerminalSession> sessions = GetHost(server, false);
            TerminalSession session = sessions == null ? null : sessions.Find(s => s.SessionId == sessionId);
            if (session == null)
                throw new InvalidOperationException("Session " + sessionId + " does not exist on " + server + ".");
            return session;
        }

        /// <summary>A client logs on: the user's disconnected session is taken up again, else a new one starts.</summary>
        public static int Logon(string server, string userName, string clientName, string protocol)
        {
            lock (m_Hosts)
            {
                List<TerminalSession> sessions = GetHost(server, true);
                TerminalSession session = sessions.Find(s => !s.Active && string.Equals(s.UserName, userName, StringComparison.OrdinalIgnoreCase));
                if (session == null)
                {
                    // Session ids come from one counter shared by every host, while Windows
                    // numbers the sessions of each machine on its own.
                    session = new TerminalSession { SessionId = m_NextSessionId++, UserName = userName, LogonTime = DateTime.Now };
                    sessions.Add(session);
                }
                session.ClientName = clientName;
                session.Protocol = protocol;
                session.Active = true;
                return session.SessionId;
            }
        }

        /// <summary>The client goes away; the session stays, disconnected.</summary>
        public static void Disconnect(string server, int sessionId)
        {
            lock (m_Hosts)
            {
                List<TerminalSession> sessions = GetHost(server, false);
                TerminalSession session = sessions == null ? null : sessions.Find(s => s.SessionId == sessionId);
                if (session != null)
                    session.Active = false;
            }
        }

        public static List<TerminalSession> EnumerateSessions(string server)
        {
            lock (m_Hosts)
            {
                List<TerminalSession> sessions = GetHost(server, false);
                return sessions == null ? new List<TerminalSession>() : new List<TerminalSession>(sessions);
            }
        }

        public static void Logoff(string server, int sessionId)
        {
            lock (m_Hosts)
            {
                GetHost(server, false).Remove(GetSession(server, sessionId));
            }
        }

        public static void SendMessage(string server, int sessionId, string title, string message)
        {
            lock (m_Hosts)
            {
                // The message is only added to the session's list; the Windows API shows it as a
                // message box on the session's desktop.
                GetSession(server, sessionId).Messages.Add(title + ": " + message);
            }
        }

        /// <summary>Shutting down or restarting a host ends all its sessions.</summary>
        public static void Shutdown(string server, bool restart)
        {
            lock (m_Hosts)
            {
                // Only the in-memory sessions of the host are dropped, and its entry stays; unlike
                // the remote-shutdown API, no machine is shut down or restarted.
                List<TerminalSession> sessions = GetHost(server, false);
                if (sessions != null)
                    sessions.Clear();
            }
        }
    }
}
