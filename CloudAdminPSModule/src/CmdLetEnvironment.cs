/*
 * Implements the Connect-RDEnvironment cmdlet, which logs in to an environment and records the
 * result in the static Connected flag that the module's other cmdlets check before doing any work.
 * ProcessRecord copies the bound parameters into static DataAccessor settings and a
 * CmdLineArguments object, switches the configuration into PowerShell mode and performs a silent
 * login. On success it installs a fresh message handler, clears the data cache and reloads root
 * items and properties. On failure it writes a warning and sets Connected to false.
 */
using System;
using System.Management.Automation;
using CloudAdminAPI.Access;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminCommon.Helper;
using CloudAdminConsole.Helper;

using CloudAdminPSModule.Properties;

namespace CloudAdminPSModule
{
    public class CmdLetEnvironment
    {
        #region Commands

        [Cmdlet("Connect", "RDEnvironment")]
        public class RDBaseItemChildsGetCommand : PSCmdlet
        {
            /// <summary>
            /// Pipeline input binds here, so piping several environment names runs ProcessRecord
            /// once per name; each run logs in again, and Connected reflects the last run.
            /// </summary>
            [Parameter(ParameterSetName = "Environment", Mandatory = true, ValueFromPipeline = true)]
            public string Environment = string.Empty;

            [Parameter]
            public SwitchParameter PassThrough = false;

            [Parameter]
            public SwitchParameter InternalUser = false;

            [Parameter]
            public string Username = string.Empty;

            [Parameter]
            public string Password = string.Empty;

            [Parameter]
            public string Domain = string.Empty;

            protected override void ProcessRecord()
            {
                var args = new CmdLineArguments();

                PlugInAccessor.InitializeForPS();

                if (this.MyInvocation.BoundParameters.ContainsKey("Environment"))
                {
                    DataAccessor.StartEnvironment = this.Environment;
                }

                // The pass-through settings are static and are written only when the switch is
                // present, so without it they keep whatever an earlier call in the same session
                // set.
                if (PassThrough)
                {
                    DataAccessor.StartPassThrough = PassThrough;
                    DataAccessor.StartPassThroughArgs = true;
                }

                if (InternalUser)
                {
                    args.LoginMethod = "1";
                }

                // Only supplied credentials are copied, so an omitted one keeps the default of the
                // new CmdLineArguments instance.
                if (this.MyInvocation.BoundParameters.ContainsKey("Username"))
                {
                    args.LoginUsername = this.Username;
                }

                if (this.MyInvocation.BoundParameters.ContainsKey("Password"))
                {
                    args.LoginPassword = this.Password;
                }

                if (this.MyInvocation.BoundParameters.ContainsKey("Domain"))
                {
                    args.LoginDomain = this.Domain;
                }

                ConfigDataAccessor.RunInPowershellMode = true;

                var loginReturnValue = EnvironmentLogin.LoginSilent(args);

                // A negative return value means the login failed; zero and positive values take
                // the success path.
                if (loginReturnValue < 0)
                {
                    // Cleared even if an earlier connect succeeded, so a failed reconnect also
                    // blocks the other cmdlets.
                    CmdLetEnvironment.Connected = false;

                    if (EnvironmentLogin.TimeBombError)
                    {
                        WriteWarning(Resources.EnvironmentConnectFailedTimebomb);
                    }
                    else
                    {
                        WriteWarning(Resources.EnvironmentConnectFailed);
                    }

                    return;
                }

                MessagesAccessor.Messages = new CloudAdminCommon.Access.MessageHandler();

                // The cache is cleared before the reload, so data from a previous connection is
                // not mixed with the new environment's items.
                DataAccessor.ClearCache();
                DataAccessor.GetRootItems();
                DataAccessor.LoadProperties();

                // Set only after all three loads return, so an exception in any of them leaves the
                // flag at its previous value.
                CmdLetEnvironment.Connected = true;
            }
        }

        #endregion

        /// <summary>
        /// Static and false by default; every other cmdlet's ProcessRecord reads it before doing
        /// any work.
        /// </summary>
        public static bool Connected;

    }
}
