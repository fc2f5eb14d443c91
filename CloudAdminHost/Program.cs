using System;
using System.Windows.Forms;
using CloudAdminCommon.Access;
using CloudAdminCommon.Helper;
using CloudAdminUI.Dialogs;

namespace CloudAdminHost
{
    /// <summary>
    /// A short example of the CloudAdmin host program, which is not part of this project: it opens the
    /// environment named by its argument, shows 002's login dialog and, once a login succeeds, the host
    /// window. The login checks the environment's licence, which stays in force.
    /// </summary>
    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            DataAccessor.StartEnvironment = args.Length > 0 ? args[0] : "Default";
            // The environment is the argument's: the login dialog offers no other.
            ConfigDataAccessor.NoEnvironmentSwitch = true;
            if (!DataAccessor.Initialize())
            {
                MessageBox.Show(string.Join(Environment.NewLine, MessagesAccessor.Messages.Messages), ProgramName.Fullname);
                return;
            }
            using (var login = new LoginDialog(true, new CmdLineArguments()))
                if (login.ShowDialog() != DialogResult.OK)
                    return;
            Application.Run(new HostWindow());
        }
    }
}
