// Stand-in for the maker's SSH wrapper (prileno.SshLib): runs a command on a host over SSH version 2 through the SSH.NET package.
using Renci.SshNet;

namespace prileno.SshLib
{
    /// <summary>Runs commands on a host over SSH and hands their output on line by line.</summary>
    public class SshExecutor
    {
        public delegate void LogOutputReceiver(string output);

        private readonly LogOutputReceiver m_Receiver;

        public SshExecutor(LogOutputReceiver receiver)
        {
            m_Receiver = receiver;
        }

        /// <summary>Logs on with user name and password and runs the command; its output and error lines go to the receiver.</summary>
        public void ExecuteSSHv2(string host, string userName, string password, string command, int port)
        {
            using (SshClient client = new SshClient(host, port, userName, password))
            {
                client.Connect();
                SshCommand result = client.RunCommand(command);
                foreach (string line in (result.Result + result.Error).Split('\n'))
                {
                    if (line.Trim().Length > 0)
                        m_Receiver?.Invoke(line.TrimEnd('\r'));
                }
                client.Disconnect();
            }
        }
    }
}
