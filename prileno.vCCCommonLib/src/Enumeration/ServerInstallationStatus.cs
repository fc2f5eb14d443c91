namespace prileno.vCCCommonLib.Enumeration
{
    /// <summary>
    /// Enumeration zum Erkennen des Serverinstallationsstatus
    /// </summary>
    public enum ServerInstallationStatus
    {
        /// <summary>Status unbekannt</summary>
        UnKnown,
        /// <summary>Läuft gerade im OS-Deployment</summary>
        OSInstallation,
        /// <summary>OS-Deployment abgeschlossen</summary>
        OSInstallationComplete,
        /// <summary>Läuft gerade Updates</summary>
        PacketInstallation,
        /// <summary>Updates abgeschlossen</summary>
        PacketInstallationComplete,
        /// <summary>Update-Installation abgebrochen</summary>
        PacketInstallationAborted,
        /// <summary>Update-Installation pausiert</summary>
        PacketInstallationPaused,
        /// <summary>Update-Installation mit Warning angehalten</summary>
        PacketInstallationWarning,
        /// <summary>OS-Installation geplant</summary>
        OSPlaned,
        /// <summary>OS-Installation aborted</summary>
        OSAborted

    }
}
