namespace CloudAdminPSModule.PSDataObjects
{
	/// <summary>
	/// Credentials Properties.
	/// </summary>
	public class RDCredentialsProperties
	{
		/// <summary>
		/// The username.
		/// </summary>
		public string Username = string.Empty;
		
		/// <summary>
		/// The password.
		/// </summary>
		public string Password;
		
		/// <summary>
		/// The domain.
		/// </summary>
		public string Domain = string.Empty;
		
		/// <summary>
		/// Indicates whether to always prompt for the password.
		/// </summary>
		public bool AlwaysPromptForPassword;
		
		/// <summary>
		/// Indicates whether to use the local computer.
		/// </summary>
		public bool UseLocalComputer;
	}
}
