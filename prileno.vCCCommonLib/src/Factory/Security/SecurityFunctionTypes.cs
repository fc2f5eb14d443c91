using System;

namespace prileno.vCCCommonLib.Factory.Security
{
    /// <summary>
    /// Role security functions
    /// </summary>
	public enum SecurityFunctionTypes
	{
		/// <summary>Fixed function for module vCC</summary>
		SecurityAdmin = 0,
		/// <summary>Fixed function for module vCC</summary>
		LogAdmin = 1,
		/// <summary>Fixed function for module vCC</summary>
		ImportLicense = 2,
		/// <summary>Fixed function for module vCC</summary>
		ModuleActivation = 3,
		/// <summary>Fixed function for module vCC</summary>
		CustomModulAdmin = 4,
		/// <summary>Fixed function for module vCC</summary>
		DatabaseManagerAdmin = 5,
		/// <summary>Fixed function for module vCC</summary>
		OverwriteTimeFrame = 6,
		/// <summary>Fixed function for module vCC</summary>
		OverviewEditExclusiveAdmin = 7,
		/// <summary>Fixed function for module vCC</summary>
		OverviewEditExclusiveReader = 8,
		/// <summary>Fixed function for module vCC</summary>
		LogReaderError = 9,
		/// <summary>Fixed function for module vCC</summary>
		LogReaderChange = 10,
		/// <summary>Fixed function for module vCC</summary>
		LogReaderSecurity = 11,
		/// <summary>Fixed function for module vCC</summary>
        EnvironmentSwitcher = 12,

		/// <summary>Neuer Installationsstart</summary>
		InstallationStartStop = 101,

		/// <summary>Fixed function for module vAP</summary>
		InstallationParameter = 102,

		/// <summary>Fixed function for module vAP</summary>
		InstallationServices = 103,

		/// <summary>Fixed function for module vAP</summary>
		ReportingDelete = 201,

		/// <summary>Fixed function for module vAP</summary>
		ReportingChange = 202,
		/// <summary>Berechtigung für Remote-Konfiguration</summary>
		RemoteAdmin = 301,

		/// <summary>Fixed function for module vICM</summary>
		ITIL_ExportEnvironment = 501,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_ImportEnvironment = 502,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_EnableChecksum = 503,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_ImportRelease = 504,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_CreateRelease = 505,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_ArchiveRelease = 506,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_TransferRelease = 507,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_ExecutionTime = 508,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_KeepStaging = 509,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_Emergency = 510,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_EnforceInstallation = 511,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_EnableReleaseStatus = 512,
		/// <summary>Fixed function for module vICM</summary>
		ITIL_ChangeFarmstage = 513,

		/// <summary>Fixed function for module vPD</summary>
		PackagesMoveTo = 521,
		/// <summary>Fixed function for module vPD</summary>
		PackagesRemove = 522,
		/// <summary>Fixed function for module vPD</summary>
        PackagesAdd = 523,
        /// <summary>Fixed function for module vPD</summary>
        QuickInstall = 524,

		/// <summary>Fixed function for module vWDS</summary>
		ReplicationServiceAssign = 530,
		/// <summary>Fixed function for module vWDS</summary>
		ReplicationServiceEdit = 531,
        /// <summary>Fixed function for module vWDS</summary>
		ChangeMasterShare = 532,

        /// <summary>vVM Operator</summary>
        vVEVMOperator = 601,
        /// <summary>vVM Administrator</summary>
        vVEVMAdministrator = 602,
        /// <summary>vVM Account Save enabled</summary>
        vVEVMSaveAccount = 603,

        /// <summary>vVM Commandausführung</summary>
        vVECXSCommands = 611,
        /// <summary>vVM Command-Löschung</summary>
        vVECXSDeleteCommand = 612,
        /// <summary>vVM Command Account Save enabled</summary>
        vVECXSSaveAccount = 613,

        /// <summary>vVM Commandausführung</summary>
        vVEMSHCommands = 621,
        /// <summary>vVM Command-Löschung</summary>
        vVEMSHDeleteCommand = 622,
        /// <summary>vVM Command Account Save enabled</summary>
        vVEMSHSaveAccount = 623,


        /// <summary>vRD Backup and Restore</summary>
        vRDBackupAndRestore = 801,
        /// <summary>vRD Computer administration</summary>
        vRDComputerAdministration = 802,
        /// <summary>vRD Connect with options</summary>
        vRDConnectWithOptions = 803,
        /// <summary>vRD Editing and deleting of connection protocols</summary>
        vRDConnectWithProtocols = 804,
        /// <summary>vRD Connect as</summary>
        vRDConnectAs = 805,
        /// <summary>vRD Administration of connection credentials</summary>
        vRDConnectionCredentialAdmin = 806,
        /// <summary>vRD Administration of connection folder credentials</summary>
        vRDConnectionFolderCredentialAdmin = 807,
        /// <summary>vRD Protokollbuch Dialog zur Bearbeitung aktivieren</summary>
        vRDLogbookCreateEntries = 808,
        /// <summary>vRD Protokollbuch Dialog zum (Massen) Löschen von Einträgen aktivieren</summary>
        vRDLogbookDeleteEntries = 809,
        /// <summary>vRD Protokollbuch Felder in Listview zum direkten Editieren freigeben</summary>
        vRDLogbookEditEntries = 811,
        /// <summary>vRD Delete connection history</summary>
        vRDConnectionHistoryDelete = 810,
        //vRD Portable Version (alles leer machen, Optionen verstecken)
        /// <summary>vRD Portable Version</summary>
        vRDPortableVerson = 812,
        //vRD Benutzerdefinierte Default Felder befüllen (vermerk: wenn das nicht aktiv ausgewählt wird unterbleibt das Auswerten)
        /// <summary>vRD Default-Credential befüllen nach User-Credential-Vorgabe</summary>
        vRDConnectionDefaultCredAdmin = 813,
        /// <summary>vRD Rolle für Import/Export von Daten</summary>
        vRDExportAndImport = 814,
        /// <summary>vRD Rolle für automatisch wiederherstellen der Verbindungen nach letztem Stand</summary>
        vRDConnectAll = 815,

        // names the other parts use
        VMWareOperator = vVEVMOperator,
        VMWareAdministrator = vVEVMAdministrator,
        vVEEditGlobalSessionAccountVMware = vVEVMSaveAccount,
        XenServerOperator = vVECXSCommands,
        XenServerAdministrator = vVECXSDeleteCommand,
        vVEEditGlobalSessionAccountXen = vVECXSSaveAccount,
        HyperVOperator = vVEMSHCommands,
        HyperVAdministrator = vVEMSHDeleteCommand,
        vVEEditGlobalSessionAccountMSH = vVEMSHSaveAccount,
        VirtualEnvironmentDesktop = 631,
        VirtualEnvironmentAdmin = 632
	}
}
