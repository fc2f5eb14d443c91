using System;

namespace prileno.vCCDesktopFrontend.Controls.USB
{
	/// <summary>
	/// DatabaseMode decides whether the settings-file pair or the profile-file pair applies.
	/// </summary>
	public class UsbOptions
	{
		//default = false (stand-alone mode)
		public bool DatabaseMode;

		/// <summary>
		/// Paths default to empty strings, not null.
		/// </summary>
		public string DestinationDir = String.Empty;

		public bool CopyProgramFiles = true;

		//option only for stand-alone mode
		public bool CopySettingsFile = true;
		public string SettingsSourcePath = String.Empty;
		
		//option only for database mode
		public bool CopyProfileFile = true;
		public string ProfileSourcePath = String.Empty;

		//one option for both modes
		public bool OverwriteExistingFiles = true;

		public UsbOptions()
		{
		}
	}
}
