namespace prileno.vCCCommonLib.Helper
{
	/// <summary>Defines the security loggin possibilities</summary>
	public enum SecurityLogActions
	{
		/// <summary>
		/// Values start at 1, so a zero value matches no action.
		/// </summary>
		Logon = 1,
		Logout = 2,

		// names the other parts use
		StartDesktop = 3
	}
}
