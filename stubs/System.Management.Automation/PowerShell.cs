// Stand-in for the PowerShell remoting API of System.Management.Automation (PowerShell, runspaces, WSMan connection):
// a pool opens against a registered in-memory SCVMM server (ScvmmStandIn.ScvmmServers) and runs the command text there.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Management.Automation.Remoting;
using System.Management.Automation.Runspaces;
using ScvmmStandIn;

namespace System.Management.Automation
{
    public sealed class PSDataStreams
    {
        public PSDataCollection<ErrorRecord> Error { get; } = new PSDataCollection<ErrorRecord>();
    }

    public sealed class PSCommand
    {
        internal readonly List<Command> Items = new List<Command>();
        public PSCommand AddScript(string script) { Items.Add(new Command(script, true)); return this; }
        public PSCommand AddCommand(Command command) { Items.Add(command); return this; }
    }

    public sealed class PowerShell : IDisposable
    {
        private PowerShell() { }
        public static PowerShell Create() => new PowerShell();

        public RunspacePool RunspacePool { get; set; }
        public Runspace Runspace { get; set; }
        public PSCommand Commands { get; } = new PSCommand();
        public PSDataStreams Streams { get; } = new PSDataStreams();

        /// <summary>Runs the commands as one pipeline in the remote session and returns its output.</summary>
        public Collection<PSObject> Invoke()
        {
            // With neither RunspacePool nor Runspace set, this throws; PowerShell's Invoke would
            // run the commands in a new local runspace.
            ScvmmServer server = RunspacePool?.Server ?? Runspace?.Server;
            if (server == null) throw new InvalidOperationException("The runspace pool is not open.");
            var engine = new ScriptEngine(server);
            List<object> pipe = null;
            foreach (Command command in Commands.Items)
            {
                pipe = command.IsScript
                    ? engine.RunScript(command.CommandText, pipe)
                    : engine.RunCommand(command.CommandText, command.Parameters.ToDictionary(p => p.Name, p => p.Value, StringComparer.OrdinalIgnoreCase), pipe);
            }
            foreach (ErrorRecord record in engine.Errors) Streams.Error.Add(record);
            var results = new Collection<PSObject>();
            foreach (object item in pipe ?? new List<object>()) results.Add(Serializer.Remote(item));
            return results;
        }

        public void Dispose() { }
    }
}

namespace System.Management.Automation.Runspaces
{
    public enum AuthenticationMechanism { Default, Basic, Negotiate, NegotiateWithImplicitCredential, Credssp, Digest, Kerberos }

    public enum RunspaceState { BeforeOpen, Opening, Opened, Closed, Closing, Broken, Disconnecting, Disconnected, Connecting }
    public enum RunspacePoolState { BeforeOpen, Opening, Opened, Closed, Closing, Broken, Disconnecting, Disconnected, Connecting }

    public sealed class RunspaceStateInfo { internal RunspaceStateInfo(RunspaceState state) { State = state; } public RunspaceState State { get; } }
    public sealed class RunspacePoolStateInfo { internal RunspacePoolStateInfo(RunspacePoolState state) { State = state; } public RunspacePoolState State { get; } }

    public abstract class RunspaceConnectionInfo { }

    public sealed class WSManConnectionInfo : RunspaceConnectionInfo
    {
        public WSManConnectionInfo(Uri uri, string shellUri, PSCredential credential)
        {
            ConnectionUri = uri; ShellUri = shellUri; Credential = credential;
        }
        public Uri ConnectionUri { get; }
        public string ShellUri { get; }
        public PSCredential Credential { get; }
        public AuthenticationMechanism AuthenticationMechanism { get; set; }
        public AuthenticationMechanism ProxyAuthentication { get; set; }

        /// <summary>Logs on to the server the URI names; throws as a WinRM client does when it can't.</summary>
        internal ScvmmServer Connect()
        {
            ScvmmServer server = ScvmmServers.Find(ConnectionUri.Host);
            // Only a host registered in ScvmmServers on port 5985 connects; a real WinRM client
            // tries whatever host and port the URI names.
            if (server == null || ConnectionUri.Port != 5985)
                throw new PSRemotingTransportException($"Connecting to remote server {ConnectionUri.Host} failed with the following error message : The WinRM client cannot complete the operation. Verify that the specified computer name is valid.");
            // AuthenticationMechanism and ProxyAuthentication are never read, and a null
            // credential is refused; WinRM would log on as the calling user.
            if (Credential == null || !server.Authenticate(Credential.UserName, Credential.PlainPassword()))
                throw new PSRemotingTransportException($"Connecting to remote server {ConnectionUri.Host} failed with the following error message : Access is denied.");
            return server;
        }
    }

    public sealed class RunspacePool
    {
        private readonly WSManConnectionInfo m_connection;
        private RunspacePoolState m_state = RunspacePoolState.BeforeOpen;
        internal RunspacePool(WSManConnectionInfo connection) { m_connection = connection; }
        internal ScvmmServer Server { get; private set; }
        public RunspacePoolStateInfo RunspacePoolStateInfo => new RunspacePoolStateInfo(m_state);

        public void Open()
        {
            m_state = RunspacePoolState.Opening;
            try { Server = m_connection.Connect(); m_state = RunspacePoolState.Opened; }
            catch { m_state = RunspacePoolState.Broken; throw; }
        }

        public void Close() { Server = null; m_state = RunspacePoolState.Closed; }
    }

    public sealed class Runspace
    {
        private readonly WSManConnectionInfo m_connection;
        private RunspaceState m_state = RunspaceState.BeforeOpen;
        internal Runspace(WSManConnectionInfo connection) { m_connection = connection; }
        internal ScvmmServer Server { get; private set; }
        public RunspaceStateInfo RunspaceStateInfo => new RunspaceStateInfo(m_state);

        public void Open()
        {
            m_state = RunspaceState.Opening;
            try { Server = m_connection.Connect(); m_state = RunspaceState.Opened; }
            catch { m_state = RunspaceState.Broken; throw; }
        }

        public void Close() { Server = null; m_state = RunspaceState.Closed; }
    }

    public static class RunspaceFactory
    {
        /// <summary>
        /// minRunspaces and maxRunspaces are ignored here; PowerShell throws on a count below one
        /// or on a minimum above the maximum.
        /// </summary>
        public static RunspacePool CreateRunspacePool(int minRunspaces, int maxRunspaces, RunspaceConnectionInfo connectionInfo) => new RunspacePool((WSManConnectionInfo)connectionInfo);
        public static Runspace CreateRunspace(RunspaceConnectionInfo connectionInfo) => new Runspace((WSManConnectionInfo)connectionInfo);
    }

    public sealed class CommandParameter
    {
        internal CommandParameter(string name, object value) { Name = name; Value = value; }
        public string Name { get; }
        public object Value { get; }
    }

    public sealed class CommandParameterCollection : Collection<CommandParameter>
    {
        public void Add(string name, object value) => Add(new CommandParameter(name, value));
    }

    public sealed class Command
    {
        public Command(string command) : this(command, false) { }
        public Command(string command, bool isScript) { CommandText = command; IsScript = isScript; }
        public string CommandText { get; }
        public bool IsScript { get; }
        public CommandParameterCollection Parameters { get; } = new CommandParameterCollection();
    }
}
