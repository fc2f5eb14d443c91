// Stand-in for the maker's SSH wrapper (prileno.SshLib): runs a command on a host over SSH version 2 through the SSH.NET package.
using System;
using System.Collections.Generic;
using System.IO;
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

        /// <summary>Logs on with user name and password, or with the user's own keys as an SSH client offers them, and runs the command; its output and error lines go to the receiver.</summary>
        public void ExecuteSSHv2(string host, string userName, string password, string command, int port)
        {
            List<AuthenticationMethod> methods = new List<AuthenticationMethod> { new PasswordAuthenticationMethod(userName, password) };
            string keys = Path.Combine(Environment.GetEnvironmentVariable("HOME") ?? Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".ssh");
            foreach (string key in new[] { "id_ed25519", "id_ecdsa", "id_rsa" })
            {
                if (File.Exists(Path.Combine(keys, key)))
                    methods.Add(new PrivateKeyAuthenticationMethod(userName, new PrivateKeyFile(Path.Combine(keys, key))));
            }
            using (SshClient client = new SshClient(new ConnectionInfo(host, port, userName, methods.ToArray())))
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
