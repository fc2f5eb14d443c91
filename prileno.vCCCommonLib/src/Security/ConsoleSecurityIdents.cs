namespace prileno.vCCCommonLib.Security
{
	/// <summary>Defines security idents to apply to console(frontend) functions</summary>
	public static class ConsoleSecurityIdents
	{
		/// <summary>allows you to view the errorlog</summary>
		public const string ErrorLogRead = "ErrorLogRead";
		/// <summary>allows you to delete entries in the errorlog</summary>
		public const string ErrorLogDelete = "ErrorLogDelete";
		/// <summary>allows you to view the changelog</summary>
		public const string ChangeLogRead = "ChangeLogRead";
		/// <summary>allows you to delete entries in the changelog</summary>
		public const string ChangeLogDelete= "ChangeLogDelete";
		/// <summary>allows you to view the securitylog</summary>
		public const string SecurityLogRead = "SecurityLogRead";
		/// <summary>allows you to delete entries in the securitylog</summary>
		public const string SecurityLogDelete= "SecurityLogDelete";
		/// <summary>allows you to work on backup and restore the database</summary>
		public const string BackupRestore = "BackupRestore";
		/// <summary>allows you to work on export and import the database</summary>
		public const string ExportImport = "ExportImport";
		/// <summary>allows you to access the EnvironmentManager</summary>
		public const string EnvironmentManagerRead = "EnvironmentManagerRead";
		/// <summary>allows you to work on the environment configuration</summary>
		public const string EnvironmentManagerEdit= "EnvironmentManagerEdit";
		/// <summary>allows you to configure the portable version</summary>
		public const string PortableVersion= "PortableVersion";
		/// <summary>allows you to create, edit, delete and read securitygroups. you can assign sercurity ident already in use for the SecurityItemAssignment</summary>
		public const string SecurityGroupsAdministration = "SecurityGroupsAdmin";
		/// <summary>allows you to assign security idents to you domain users/groups</summary>
		public const string SecurityItemAssignment = "SecurityItemAdmin";
		/// <summary>allows you to create, edit, delete, rename and read useraccounts. you can add already in use SecurityGroups from SecurityGroupsAdministration</summary>
		public const string UserAccountsAdministration= "UserAccountsAdmin";
		/// <summary>allows you to run the console in an simulation mode without doing a commit</summary>
		public const string OfflineMode = "OfflineMode";
	}
}
