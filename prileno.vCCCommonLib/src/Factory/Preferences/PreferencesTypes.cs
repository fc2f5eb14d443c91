using System;

namespace prileno.vCCCommonLib.Factory.Preferences
{
    /// <summary>
    /// Type to access the prefernces dictionaries globalPreferences or userPreferences
    /// </summary>
    public enum PreferencesPageTypes
    {
        /// <summary>
        /// Schlüssel für globale Einstellungen
        /// </summary>
        Global = 0,

        /// <summary>
        /// Schlüssel für benutzer- und computerbezogene Einstellungen
        /// </summary>
        User = 1,

        // names the other parts use
        General = Global,
        CommonPreferences = Global,
        ClientConnections = Global,
        Icons = Global,
        UserSpecificPreferences = User,
        TreeView = User
    }

    /// <summary>
    /// keys to access the preferences dictionaries.
    /// </summary>
    public enum PreferencesTypes
    {
        /// <summary>Global: Flag for License</summary>
        CoreLicense = 0,
        /// <summary>Global: Setting for deletion of error log entries</summary>
        CoreDeleteErrorLogEntries = 1,
        /// <summary>Global: Delete days for error log entries</summary>
        CoreDeleteErrorLogDays = 2,
        /// <summary>Global: Setting for deletion of Change log entries</summary>
        CoreDeleteChangeLogEntries = 3,
        /// <summary>Global: Delete days for change log entries</summary>
        CoreDeleteChangeLogDays = 4,
        /// <summary>Global: Setting to activate security log</summary>
        CoreActivateSecurityLog = 5,
        /// <summary>Global: Setting for deletion of security log entries</summary>
        CoreDeleteSecurityLogEntries = 6,
        /// <summary>Global: Delete days for security log entries</summary>
        CoreDeleteSecurityLogDays = 7,
        /// <summary>Global: Allow Local Accounts</summary>
        CoreAllowLocalAccounts = 8,
        /// <summary>Global: Navigation pane configuration</summary>
        NavigationPane = 9,
        /// <summary>Global: Docking layout configuration</summary>
        DockingLayout = 10,
        /// <summary>Global: DotNetBar manager</summary>
        DotNetBarManager = 11,

        /// <summary>Global: Remoting HTTP Serverport</summary>
        RemotingHttpPort = 12,
        /// <summary>Global: Remoting Log directory</summary>
        RemotingLogDir = 13,
        /// <summary>Global: Remoting Telnet Serverport</summary>
        RemotingTelnetPort = 14,
        /// <summary>Global: Macht den Remoting Telnet-Server wählbar</summary>
        RemotingTelnetHostOrIP = 38,

        /// <summary>Global: vAP 4.4.5 Farm Configured</summary>
        vAPExpressFarmConfigured = 15,
        /// <summary>Global: vAP 4.4.5 App Configured</summary>
        vAPExpressAppConfigured = 16,
        /// <summary>Global: vAP 4.4.5 Auto Start Init Wizard</summary>
        vAPAutoInitWizard = 17,

        /// <summary>Global: vTT AutoAdmin UserName</summary>
        vTTAutoAdmin_UserName = 18,
        /// <summary>Global: vTT AutoAdmin Password</summary>
        vTTAutoAdmin_Password = 19,
        /// <summary>Global: vTT Preview a automatic package installation</summary>
        vTTInstallation_Preview = 20,
        /// <summary>Global: vTT AutoAdmin Enabled</summary>
        vTTAutoAdmin_Enable = 21,

        /// <summary>Global: Printing Flag if files will kept or not after sending to printing</summary>
        PrintingKeepFiles = 22,

        /// <summary>RDP Port</summary>
        RemotingRDPPort = 23,

        /// <summary>Default OS for deployment </summary>
        Default_OS_Installation = 24,
        /// <summary>Default SW for deployment </summary>
        Default_SW_Installation = 25,
        /// <summary>Knows, if the express wizard has been finished by user</summary>
        ExpressWizardFinished = 26,


        /// <summary>Global: Ping-Wdh-1</summary>
        vBMFirstPing = 27,
        /// <summary>Global: Ping-Wdh-2</summary>
        vBMSecondPing = 28,
        /// <summary>Global: Ping-Wdh-3</summary>
        vBMThirdPing = 29,
        /// <summary>Global: Ping-Timeout</summary>
        vBMPingTimeout = 30,
        /// <summary>Global: Wol-Port</summary>
        vBMDefaultWolPort = 31,

        /// <summary>Global: Stages</summary>
        vICMStages = 32,
        /// <summary>Global: Release-Management vICM</summary>
        vICMReleaseManagementActivated = 33,
        /// <summary>Global: Surface Update Service vICM</summary>
        vSUSEnabled = 34,
        /// <summary>Global: Surface Update Service vICM</summary>
        vSUSTimeFrame = 35,
        /// <summary>Global: Defaultsetting in release management keep state after release-set-disenable</summary>
        vICMReleaseManagementKeepStaging = 36,

        /// <summary>Default timeframe-ID. If not found, all schedules are set</summary>
        DefaultTimeFrameID = 37,

        /// <summary>Automatisch Zeitsynschronisation vWDS</summary>
        vWDSSitesToUpdate = 39,

        /// <summary>Debug-Modus für vWDS</summary>
        vWDSEnableDebugMode = 40,


        /// <summary>vRD Prüfung Authentifizierung aktiviert.</summary>
        vRD_ActivateAuthentication = 41,

        /// <summary>vRD Defaultwert für global deaktiviertes Parsen von pub-Passwörtern</summary>
        vRD_AllowParsePublicPwd = 42,

        /// <summary>vRD Globale Einstellung für das Protokollieren von Console-Verbindungsdaten</summary>
        vRD_LogConsoleUserInConnectionHistory = 43,

        /// <summary>vRD Wahlweise alte oder neue Icons verwenden</summary>
        vRD_Icons = 44,

        /// <summary>vRD Doppelten Einträge in AD berücksichtigen oder ignorieren.</summary>
        vRD_DeleteDuplicateItemsAD = 45,

        /// <summary>vRD Docking-Layout des Framewindow</summary>
        vRD_DockingLayout = 46,

        /// <summary>vRD Tage bis zur Löschung des Connection-Eintrags in der Datenbank</summary>
        vRD_ConnectionHistoryDeleteDays = 47,

        /// <summary>vRD Anzahl der Einträge bis zur Löschung des Connection-Eintrags in der Datenbank</summary>
        vRD_ConnectionHistoryDeleteEntries = 48,


        /// <summary>vRD Screwdriver-Unterstützung aktivieren</summary>
        vRD_EnableScrewdriverSupport = 49,


        /// <summary>vRD WakeOnLan-Funktion (alter oder neuer Standard)</summary>
        vRD_WOL_Method = 50,

        /// <summary>vRD WakeOnLan-Portimplementierung (alt-Port="9" oder Server) (neu-Port="7")</summary>
        vRD_WOL_Port = 51,

        /// <summary>vRD WindowsSizes</summary>
        vRD_WindowSizes = 52,

        /// <summary>vRD MaxQuickConnectItems</summary>
        vRD_MaxQuickConnectItems = 53,

        /// <summary>vRD QuickConnectList</summary>
        vRD_QuickConnectList = 54,


        /// <summary>Nicht zu berücksichtigende Domänen beim Anmelden</summary>
        NonTrustedDomains = 55,


        /// <summary>vRD Verbindungszustände des aktuellen Benutzers</summary>
        ConnectionStates = 56,

        /// <summary>Die aktuell genutzte Profile-Config</summary>
        UPConfig = 57,

        /// <summary>Die Protection des Systems</summary>
        ProtectionMode = 58,

        /// <summary>Die Profileinformationen</summary>
        ProtectionInfo = 59,

        /// <summary>SetUpgradePasword</summary>
        SetUpgradePasword = 60,

        /// <summary>UpgradePassword</summary>
        UpgradePassword = 61,

        /// <summary>
        /// This is the highest value and the last member; new keys go after it with the next free
        /// number.
        /// </summary>
        FactoryFoundation = 62,

        // names the other parts use
        LICENSE_KEY = CoreLicense,
        LOGGING = CoreActivateSecurityLog,
        SecurityGeneral_EnableSecurityLog = CoreActivateSecurityLog,
        SecurityLogAutomaticRemove = CoreDeleteSecurityLogEntries,
        SecurityLogRemoveLogsOlderThan = CoreDeleteSecurityLogDays,
        ErrorLogAutomaticRemove = CoreDeleteErrorLogEntries,
        ErrorLogRemoveLogsOlderThan = CoreDeleteErrorLogDays,
        ChangeLogAutomaticRemove = CoreDeleteChangeLogEntries,
        ChangeLogRemoveLogsOlderThan = CoreDeleteChangeLogDays,
        AllowLocalAccounts = CoreAllowLocalAccounts,
        UseAuthorization = vRD_ActivateAuthentication,
        UseActiveDirectoryGroups = vRD_ActivateAuthentication,
        AllowParsePublicPwd = vRD_AllowParsePublicPwd,
        vRDSaveUserInformationInHistoryList = vRD_LogConsoleUserInConnectionHistory,
        vRDIconListXml = vRD_Icons,
        ConnHistorySize_MaxAge = vRD_ConnectionHistoryDeleteDays,
        ConnHistorySize_MaxCount = vRD_ConnectionHistoryDeleteEntries,
        WakeOnLanMode = vRD_WOL_Method,
        WakeOnLanPortNumber = vRD_WOL_Port,
        ClientWindowSizes = vRD_WindowSizes,
        vRD_QuickConnect = vRD_QuickConnectList,
        DesktopClient_NonTrustedDomains = NonTrustedDomains,
        General_ConnState = ConnectionStates,
        ConnectionsLastState = ConnectionStates,
        vRD_TabStates_XML = ConnectionStates,
        Config = UPConfig,
        UpgradeDbPassword = UpgradePassword,
        DesktopLayoutDefinition = DockingLayout,
        Layout_DockControls = DockingLayout,
        NavigationPaneLayoutDefinition = NavigationPane,
        GeneralUi_ToolstripLayout = DotNetBarManager,
        GeneralUi_ShowOverviewGroup = 63,
        USERMANTYPE = 64,
        vRDConvertLegacyData = 65,
        /// <summary>vRD: the user's personal connection profile</summary>
        vRD_PersonalProfile = 66
    }
}
