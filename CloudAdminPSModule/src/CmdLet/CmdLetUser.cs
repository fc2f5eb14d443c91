/*
 * Get-RDUser cmdlet. When an environment is connected, it fetches every console user from the data
 * accessor. It writes each user that passes all supplied filters to the pipeline as an RDUser
 * converted by TransformPSObjects. Without a connection it only writes a warning, and a null user
 * list produces no output.
 */
using System;
using System.Management.Automation;

using CloudAdminPSModule.Helper;

namespace CloudAdminPSModule.CmdLet
{
	/// <summary>
	/// Represents users.
	/// </summary>
	public class CmdLetUser
	{

		#region Cmdlets
		/// <summary>
		/// Get-RDUser.
        /// Returns a list of RD users that have logged in to the environment.
		/// </summary>
		[Cmdlet(VerbsCommon.Get, "RDUser")]
		public class RDUserGetCommand : PSCmdlet
		{
			[Parameter]
			public Guid UserId = Guid.Empty;

			[Parameter]
			public string Username = string.Empty;

			[Parameter]
			public string Domain = string.Empty;

			[Parameter]
			public string Sid = string.Empty;

			protected override void ProcessRecord()
			{
				if (CmdLetEnvironment.Connected == false)
				{
					WriteWarning(Properties.Resources.NoEnvironmentConnected);
					return;
				}

				var consoleUsers = CloudAdminCommon.Access.DataAccessor.ConsoleUserGetAll();
				if (consoleUsers == null)
					return;

				foreach (var user in consoleUsers)
				{
					// The four filters are combined with AND, and a filter left at its default
					// (Guid.Empty or an empty string) matches every user. String matches use
					// string.Equals, which is ordinal and case-sensitive, so -Domain "corp" does
					// not match a user whose domain is "CORP".
					if (UserId.Equals(Guid.Empty) || user.Id.Equals(UserId))
					{
						if ((string.IsNullOrEmpty(Username)) || (user.Username.Equals(Username)))
						{
							if ((string.IsNullOrEmpty(Domain)) ||(user.Domain.Equals(Domain)))
							{
								if ((string.IsNullOrEmpty(Sid)) || user.Sid.Equals(Sid))
								{
									PSDataObjects.RDUser item = TransformPSObjects.GetRDUser(user);
									WriteObject(item, true);
								}
							}
						}
					}
				}
			}
		}

        #endregion
    }
}
