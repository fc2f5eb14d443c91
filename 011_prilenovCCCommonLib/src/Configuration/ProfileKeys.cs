namespace prileno.vCCCommonLib.Configuration
{
    /// <summary>
    /// Keys to access the profile settings
    /// </summary>
    public enum ProfileKeys
    {
        /// <summary>
        /// Each key is identified by its number; new keys go at the end with the next free value,
        /// and existing numbers must stay unchanged so stored profiles keep mapping to the same
        /// setting.
        /// </summary>
        License = 0,
        IconSize = 1,
        LCID = 2,
        ExpertMode = 3,
        LastWindowState = 4,
        LastWidth = 5,
        LastHeight = 6,
        LastLocationX = 7,
        LastLocationY = 8,
        /// <summary>
        /// The Restored keys hold the window bounds separately from the LastWidth to LastLocationY
        /// keys, so both sets exist side by side.
        /// </summary>
        LastWidthRestored = 9,
        LastHeightRestored = 10,
        LastLocationXRestored = 11,
        LastLocationYRestored = 12,
        LastLogonMethod = 13,
        LastLogonIntegrated = 14,
        LastLogonUser = 15,
        LastLogonDomain = 16,
        CurrentConnection = 17,
        PassThroughAuthentication = 18,
        ColorStyle = 19,
        ShowDetailHeader = 20,
        UpgradeConfigFiles = 21,
        OfflineExit = 22,
        OfflineLicense = 23,
        ImportExportDelimiter = 24,
        SaveTree = 25,
        SaveLastSelected = 26,
        SaveGrid = 27,
        ErrorLogStackTrace = 28,
        /// <summary>
        /// Values run from 0 to 80 without gaps; code that sizes or loops over keys by number
        /// relies on that range.
        /// </summary>
        ColoredTabs = 29,
        ShowLogonInformationOnTabs = 30,
        ShowProtocolOnTabs = 31,
        ShowSysTrayIcon = 32,
        ImproveConnect = 33,
        SingleClickSelectsConnection = 34,
        SelectItemInTreeView = 35,
        SessionRefreshInterval = 36,
        ThumbnailRefreshInterval = 37,
        ToolbarPositionTabView = 38,
        ToolbarPositionFullscreen = 39,
        ThumbnailSize = 40,
        HideStatusBar = 41,
        DisableMultipleConnections = 42,
        AutoDisconnect = 43,
        UsePuttyForSSH_Telnet = 44,
        MaxConnectedServers = 45,
        HideConnectAll = 46,
        PinConnectionBar = 47,
        ReconnectCustomized = 48,
        ReconnectUseStoredConnectionSettings = 49,
        ConfirmScreenshot = 50,
        CopyScreenshotToClipboard = 51,
        DeactivateDockingConnections = 52,
        AutoRestoreConnections = 53,
        RestoreConnections = 54,
        RefreshCache = 55,
        SupressJavaScriptMessages = 56,
        DisableCaching = 57,
        UseMessagesWindow = 58,
        LastNewsUpdateId = 59,
        LastNewsUpdateDate = 60,
        CheckForNewsOnStartup = 61,
        ExtendAppTitle = 62,
        ShowLocalTaskbarOnFullscreen = 63,
        DoNotShowConnectedIcon = 64,
        VideoRecordingResolutionHeight = 65,
        VideoRecordingResolutionWidth = 66,
        VideoRecordingFPS = 67,
        VideoRecordingUseDefaultLocation = 68,
        VideoRecordingCustomLocation = 69,
        ScreenshotUseDefaultLocation = 70,
        ScreenshotCustomLocation = 71,
        AcquireExtAppNameForTabTitle = 72,
        ExtendedShortcuts = 73,
        QuickConnectCloseAfterConnect = 74,
        HoverConnectionTooltip = 75,
        RetryConnectFails = 76,
        /// <summary>
        /// The member name is spelled as it stands; renaming it changes the name of the key
        /// wherever it is written by name.
        /// </summary>
        RetryConnectAttemps = 77,
        RetryConnectWaitTime = 78,
        RetryConnectErrorCodes = 79,
        ADSyncFieldMapping = 80
    }
}
