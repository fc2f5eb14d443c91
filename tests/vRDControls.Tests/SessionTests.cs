/*
 * Drives SessionWatcher and ShutdownManager against the sessions TerminalServer holds for one
 * host. A user logs on and disconnects, leaving one disconnected ICA session. The watcher reads
 * that session back for the connection id it knows, and reports an error for an id it was never
 * given. Two log-offs of the same session then run through ShutdownManager, and the test waits for
 * the completion event of the last one.
 */
using System.Collections;
using System.Collections.Generic;
using System.Threading;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using RDClients;
using Xunit;

namespace prileno.vRDControls.Tests
{
    public class SessionTests
    {
        [Fact]
        public void SessionWatcher_ReadsTheSessionsAndShutdownManagerLogsThemOff()
        {
            TerminalServer.Disconnect("host-b", TerminalServer.Logon("host-b", "user1", "client1", "ICA"));
            SessionWatcher watcher = new SessionWatcher();
            // Only connection 7 is given to the watcher; id 8 is refreshed below without any
            // connection set.
            watcher.SetConnection(7, "host-b", "user1", null);
            Hashtable errors = null;
            // The callback stores the table of error messages keyed by connection id; it is read
            // right after this call, so it must have run by the time RefreshMultiple returns.
            watcher.RefreshMultiple(new List<int> { 7, 8 }, (ids, errorMessages, userParam) => errors = errorMessages, false, null);

            // An empty message means id 7 was read without error, while the unknown id 8 gets a
            // non-empty one.
            Assert.Equal("", errors[7]);
            Assert.NotEqual("", errors[8]);
            SessionItem session = Assert.Single(watcher.GetSessions(7));
            Assert.Equal(new object[] { "user1", SessionState.Disconnected, SessionItem.ProtocolType.ICA }, new object[] { session.UserName, session.SessionState, session.ClientProtocolType });

            ConnectionParams connection = new ConnectionParams();
            connection.Id = 7;
            connection.GeneralParams.ServerName = "host-b";
            ShutdownManager shutdownManager = new ShutdownManager();
            List<SMReturnCode> results = new List<SMReturnCode>();
            ManualResetEvent done = new ManualResetEvent(false);
            // Each finished operation adds its return code, and the one flagged lastItem releases
            // the wait below.
            shutdownManager.OperationCompleted += (connId, name, operation, retCode, error, needConnect, lastItem) => { results.Add(retCode); if (lastItem) done.Set(); };
            // the second log-off finds the session gone
            shutdownManager.DoOperation(new List<SMConnectionItem> { new SMConnectionItem(connection, session.SessionID, false, null, SMOperation.LogOff), new SMConnectionItem(connection, session.SessionID, false, null, SMOperation.LogOff) });

            Assert.True(done.WaitOne(10000));
            // The first log-off succeeds and the second, on the same session id, reports Error.
            Assert.Equal(new[] { SMReturnCode.Success, SMReturnCode.Error }, results.ToArray());
            Assert.Empty(TerminalServer.EnumerateSessions("host-b"));
        }
    }
}
