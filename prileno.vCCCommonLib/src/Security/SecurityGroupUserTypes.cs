namespace prileno.vCCCommonLib.Security
{
	/// <summary>Defines type for securitygroup users</summary>
	public enum SecurityGroupUserTypes
	{
		/// <summary>Text for an active directory user</summary>
		ActiveDirectory= 0,
		/// <summary>Text for an local system user</summary>
		LocalAccount = 1,
		/// <summary>Text for an internal useraccount user</summary>
		InternalUsername= 2,

		// names the other parts use
		DomainUser = ActiveDirectory,
		Active = ActiveDirectory,
		LocalUser = LocalAccount,
		Username = InternalUsername,
		Native = InternalUsername
	}
}
