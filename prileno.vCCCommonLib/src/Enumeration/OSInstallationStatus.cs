namespace prileno.vCCCommonLib.Enumeration
{
    /// <summary>
    /// Enumeration zum Erkennen des OS-Installationsstatus
    /// </summary>
	public enum OSInstallationStatus
    {
        /// <summary>Keine OS-Installation aktiv</summary>
        None,

        /// <summary>Device-Installation aktiv</summary>
        DeviceInstallation,

        /// <summary>Komponenten-Installation aktiv</summary>
        SetInstallation,

        /// <summary>Capture aktiv</summary>
        Capture,

        /// <summary>Bootaktion aktiv</summary>
        BootAction,
        
        /// <summary>Aktionsstatus unbekannt</summary>
        Unknown = 9

    }
}
