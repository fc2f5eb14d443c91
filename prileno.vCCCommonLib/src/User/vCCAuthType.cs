namespace prileno.vCCCommonLib.User
{
	/// <summary>Defines the kind of authentication for a user</summary>
	public enum vCCAuthType
	{
		/// <summary>
		/// Zero is the default, so an unset value means domain-integrated login.
		/// </summary>
		DomainIntegrated = 0,
		DomainUsernamePassword = 1,
		StandaloneUsernamePassword = 2,

		// names the other parts use
		NT = DomainIntegrated,
		Native = StandaloneUsernamePassword
	}
}
