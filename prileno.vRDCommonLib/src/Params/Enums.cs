using System;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// Result of a store operation. Ok is 0; the other spellings used by the callers are aliases.
    /// </summary>
    public enum SPResult
    {
        Ok = 0,
        No_Error = Ok,
        SPResult_Success = Ok,
        Fail = 1,
        SPResult_Access = Fail,
        Fail_FileFormat = 2,
        SPResult_ImportFileTypeError = Fail_FileFormat,
        Fail_WrongVersion = 3,
        SPResult_ImportFileWrongVersionError = Fail_WrongVersion,
        SPResult_ImportPassword = 4
    }

    /// <summary>
    /// Kind of a folder; stored as int.
    /// </summary>
    public enum FolderTypes
    {
        ConnectionFolder = 0,
        NormalFolder = ConnectionFolder,
        Connections = ConnectionFolder,
        Leaf = ConnectionFolder,
        CredFolder = 1,
        PrivateCredentialFolder = CredFolder,
        // the spelling of the credentials tab page, which looks for the sub folders of a credentials folder
        Folder = CredFolder,
        AppFolder = 2
    }

    /// <summary>
    /// Which credentials a connection or folder uses.
    /// </summary>
    public enum CredentialsUsage
    {
        None = 0,
        Default = 1,
        Inherit = 2,
        Personal = 3
    }

    /// <summary>
    /// Order of the protocol combo box in the connection properties (RDP = index 0).
    /// </summary>
    public enum ConnectionProtocol
    {
        Default = -1,
        RDP = 0,
        ICA = 1,
        VNC = 2,
        SSH = 3,
        Telnet = 4,
        TELNET = Telnet,
        HTTP = 5,
        Weblink = HTTP,
        ExtApp = 6,
        ExternalApp = ExtApp,
        RDPConsole = 7
    }

    public enum ConnectionPlace
    {
        AnyPosition = 0,
        TabView = 1,
        Workspace = TabView,
        SeparateWindow = 2,
        Separate = SeparateWindow,
        ExternalWindow = SeparateWindow,
        FullScreen = 3,
        Fullscreen = FullScreen,
        MainScreen = FullScreen,
        Private = 4
    }

    /// <summary>
    /// Order of the tab colour combo boxes: 0 Inherit, 1 Custom, 2 Random.
    /// </summary>
    public enum TabColorStyle
    {
        Inherit = 0,
        NoColor = Inherit,
        Custom = 1,
        Random = 2
    }

    public enum HoverConnectionTooltip
    {
        Description = 0,
        Protocol = 1,
        ProtocolDescription = 2,
        Servername = 3,
        ServernameDescription = 4,
        ServernameProtocol = 5,
        ServernameProtocolDescription = 6
    }

    #region RDP
    public enum RDPColorDepth
    {
        ColorDepth8bpp = 8,
        ColorDepth15bpp = 15,
        ColorDepth16bpp = 16,
        ColorDepth24bpp = 24,
        ColorDepth32bpp = 32
    }

    public enum RDPKeyboardMode
    {
        ApplyLocally = 0,
        ApplyRemote = 1,
        OnlyInFullScreen = 2
    }

    public enum RDPRemoteAudioPlayback
    {
        Redirect = 0,
        PlayOnServer = 1,
        None = 2
    }

    public enum RDPRemoteAudioRecording
    {
        RecordFromThisComputer = 0,
        DoNotRecord = 1
    }

    public enum AuthenticationLevel
    {
        NoAuthentication = 0,
        RequireAuthentication = 1,
        AttemptAuthentication = 2
    }

    public enum TSGUsageMethod
    {
        DoNotUse = 0,
        UseThese = 1,
        AutoDetect = 2
    }

    public enum TSGCredMode
    {
        UserPass = 0,
        SmartCard = 1,
        Auto = 4
    }
    #endregion

    #region ICA
    public enum ICAEncryption
    {
        Basic = 0,
        RC5_128Login = 1,
        RC5_40 = 2,
        RC5_56 = 3,
        RC5_128 = 4
    }

    public enum ICAColorDepth
    {
        Colors16 = 0,
        Colors256 = 1,
        Colors16Bit = 2,
        Colors24Bit = 3
    }

    public enum ICARemoteAudio
    {
        High = 0,
        Medium = 1,
        Low = 2,
        Off = 3
    }
    #endregion

    #region VNC
    public enum VNCAuthentication
    {
        Prompt = 0,
        MSWIN = 1
    }

    public enum VNCEncoding
    {
        RAW = 0,
        RRE = 1,
        CORRE = 2,
        HEXTILE = 3,
        ZLIB = 4,
        TIGHT = 5,
        ZLIBHEX = 6,
        ZRLE = 7
    }

    public enum VNCCursor
    {
        Local = 0,
        Remote = 1,
        DontShow = 2
    }

    public enum VNCCursorShape
    {
        NoCursor = 0,
        DotCursor = 1,
        NormalCursor = 2
    }

    public enum VNCAutoSizeMode
    {
        AlwaysAdjust = 0,
        AspectAdjust = 1,
        NoAdjust = 2
    }

    public enum VNCProxyType
    {
        NONE = 0,
        SOCKS5 = 1,
        HTTP = 2,
        ULTRAVNC = 3
    }

    public enum VNCDSMKeyStorage
    {
        Disabled = 0,
        Local = 1,
        File = 2
    }
    #endregion

    #region folder synchronisation
    /// <summary>
    /// Order of the type combo box on the folder synch page: none, directory, host, CSV file.
    /// </summary>
    public enum FolderSyncType
    {
        None = 0,
        ADSync = 1,
        ESXSync = 2,
        CSV = 3
    }

    public enum FolderSyncMethod
    {
        Manual = 0
    }

    /// <summary>
    /// The first three follow the delete option combo box on the folder synch page.
    /// </summary>
    public enum FolderSyncDeleteOptions
    {
        DeleteItems = 0,
        Ignore = 1,
        ShowIcon = 2,
        DeleteFirst = 3
    }

    public enum FolderADSyncNameMapping
    {
        Name = 0,
        NameFQDN = 1,
        FQDNFQDN = 2
    }

    public enum FolderADSyncField
    {
        objectSid,
        Name
    }

    public enum FolderVMSyncField
    {
        moID
    }

    public enum FolderCSVSyncField
    {
        ConnectionName,
        IPAddress
    }
    #endregion

    #region session manager
    public enum SMOperation
    {
        LogOff,
        SendMessage,
        Shutdown,
        Restart
    }

    public enum SMReturnCode
    {
        Unknown,
        Success,
        Error,
        WaitTimeOut
    }
    #endregion
}
