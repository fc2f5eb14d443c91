-- Stored procedures of the vRD store (MariaDB). InstallDb runs this file batch by batch; a line
-- holding only GO ends a batch. Parameters carry the names the code binds (@Name -> Name), so
-- columns are always written with their table alias. UserN is the logged-on user: his private
-- credentials, his default connection and his sorting. Dates are kept in UTC, a server's logbook
-- in local time (its reader shows the time as it is).

-- index table and tree

CREATE OR REPLACE PROCEDURE vRDReadIndexTable()
    SELECT i.Id, i.ParentItemId, i.Type, IFNULL(p.Type, '') AS ParentType
    FROM vRDIndexTable i LEFT JOIN vRDIndexTable p ON p.Id = i.ParentItemId
    ORDER BY i.Id
GO

-- The root folders are made once; the connection root uses its own credentials (none yet).
CREATE OR REPLACE PROCEDURE vRDInitialize(Name VARCHAR(255), CredName VARCHAR(255), AppName VARCHAR(255))
BEGIN
    INSERT IGNORE INTO vRDFolder (Id, Name, FolderType, LastUpdate) VALUES
        (0, Name, 0, UTC_TIMESTAMP()), (-1, CredName, 1, UTC_TIMESTAMP()), (-2, AppName, 2, UTC_TIMESTAMP());
    INSERT IGNORE INTO vRDCredPlace (HostId, UserName, CredUsage, CredId) VALUES (0, '', 3, 0);
END
GO

-- Id with its parent, type and order (the order of an item is its id until it is moved).
CREATE OR REPLACE PROCEDURE vRDGetParentItemId(Id INT)
    SELECT i.Id, i.ParentItemId, i.Type, IFNULL(o.OrderNum, i.Id) AS OrderNum
    FROM vRDIndexTable i LEFT JOIN vRDIndexTableOrder o ON o.Id = i.Id
    WHERE i.Id = Id
GO

CREATE OR REPLACE PROCEDURE vRDMoveItem(Id INT, ParentItemId INT)
    UPDATE vRDIndexTable i SET i.ParentItemId = ParentItemId WHERE i.Id = Id
GO

CREATE OR REPLACE PROCEDURE vRDSetIndexTableOrder(Id INT, OrderNum INT)
    INSERT INTO vRDIndexTableOrder (Id, OrderNum) VALUES (Id, OrderNum)
    ON DUPLICATE KEY UPDATE OrderNum = VALUES(OrderNum)
GO

CREATE OR REPLACE PROCEDURE vRDSetIndexTableSort(Id INT, UserName VARCHAR(255), SortAlpha BOOLEAN)
    INSERT INTO vRDIndexTableSort (Id, UserName, SortAlpha) VALUES (Id, UserName, SortAlpha)
    ON DUPLICATE KEY UPDATE SortAlpha = VALUES(SortAlpha)
GO

-- The item and everything below it.
CREATE OR REPLACE PROCEDURE vRDGetAllSubItems(Id INT)
    WITH RECURSIVE t AS (
        SELECT i.Id, i.ParentItemId, i.Type FROM vRDIndexTable i WHERE i.Id = Id
        UNION SELECT i.Id, i.ParentItemId, i.Type FROM vRDIndexTable i JOIN t ON i.ParentItemId = t.Id)
    SELECT t.Id, t.ParentItemId, t.Type FROM t
GO

-- Deletes the item, everything below it and all that is kept for them.
CREATE OR REPLACE PROCEDURE vRDDeleteItemTree(Id INT)
BEGIN
    DROP TEMPORARY TABLE IF EXISTS vRDDeleted;
    CREATE TEMPORARY TABLE vRDDeleted (Id INT NOT NULL PRIMARY KEY)
        WITH RECURSIVE t AS (
            SELECT i.Id FROM vRDIndexTable i WHERE i.Id = Id
            UNION SELECT i.Id FROM vRDIndexTable i JOIN t ON i.ParentItemId = t.Id)
        SELECT t.Id FROM t;
    DELETE x FROM vRDConnection x JOIN vRDDeleted d ON d.Id = x.Id;
    DELETE x FROM vRDCredential x JOIN vRDDeleted d ON d.Id = x.Id;
    DELETE x FROM vRDFolder x JOIN vRDDeleted d ON d.Id = x.Id;
    DELETE x FROM vRDExternalApplication x JOIN vRDDeleted d ON d.Id = x.Id;
    DELETE x FROM vRDCredPlace x JOIN vRDDeleted d ON d.Id = x.HostId;
    DELETE x FROM vRDIndexTableOrder x JOIN vRDDeleted d ON d.Id = x.Id;
    DELETE x FROM vRDIndexTableSort x JOIN vRDDeleted d ON d.Id = x.Id;
    DELETE x FROM vRDLogbook x JOIN vRDDeleted d ON d.Id = x.ServerId;
    DELETE x FROM vConsoleSecurityIdents x JOIN vRDDeleted d ON d.Id = x.DataId
    WHERE x.ObjectType IN (8601, 8602, 8603, 8605, 8606, 8621, 8622);
    DELETE x FROM vRDIndexTable x JOIN vRDDeleted d ON d.Id = x.Id;
    DROP TEMPORARY TABLE vRDDeleted;
END
GO

CREATE OR REPLACE PROCEDURE vRDDeleteConnection(Id INT)
    CALL vRDDeleteItemTree(Id)
GO

CREATE OR REPLACE PROCEDURE vRDDeleteCredentials(Id INT)
    CALL vRDDeleteItemTree(Id)
GO

CREATE OR REPLACE PROCEDURE vRDDeleteFolder(Id INT)
    CALL vRDDeleteItemTree(Id)
GO

CREATE OR REPLACE PROCEDURE vRDDeleteExternalApplication(Id INT)
    CALL vRDDeleteItemTree(Id)
GO

-- Type: as in the index table; "Credential" counts the shared and the user's private ones.
CREATE OR REPLACE PROCEDURE vRDGetNumberOfObjects(Type VARCHAR(32), UserN VARCHAR(255), OUT Count INT)
    SELECT COUNT(*) INTO Count FROM vRDIndexTable i LEFT JOIN vRDCredential c ON c.Id = i.Id
    WHERE i.Type = Type OR (Type = 'Credential' AND i.Type = 'CredentialPrivate' AND c.OwnerName = UserN)
GO

-- Colour a folder hands down: its own, or that of the first folder above it that has one;
-- "Random" for a random one.
CREATE OR REPLACE FUNCTION vRDInheritedTabColor(FolderId INT) RETURNS VARCHAR(20) READS SQL DATA
    RETURN IFNULL((
        WITH RECURSIVE up AS (
            SELECT f.Id, IFNULL(i.ParentItemId, f.Id) AS ParentItemId, f.TabColorStyle, f.TabColor, 0 AS Depth
            FROM vRDFolder f LEFT JOIN vRDIndexTable i ON i.Id = f.Id WHERE f.Id = FolderId
            UNION SELECT f.Id, IFNULL(i.ParentItemId, f.Id), f.TabColorStyle, f.TabColor, up.Depth + 1
            FROM up JOIN vRDFolder f ON f.Id = up.ParentItemId LEFT JOIN vRDIndexTable i ON i.Id = f.Id
            WHERE up.TabColorStyle = 0 AND up.Id <> up.ParentItemId AND up.Depth < 100)
        SELECT IF(up.TabColorStyle = 2, 'Random', up.TabColor) FROM up ORDER BY up.Depth DESC LIMIT 1), '')
GO

-- credentials used by connections and folders

-- The user's own row for private credentials and for his default connection (-1), else the shared one.
CREATE OR REPLACE PROCEDURE vRDSetCredPlace(Id INT, UserN VARCHAR(255), CredentialsUsage INT, CredentialsId INT)
BEGIN
    DECLARE own BOOLEAN DEFAULT Id = -1 OR (CredentialsUsage = 3 AND EXISTS (SELECT 1 FROM vRDCredential c WHERE c.Id = CredentialsId AND c.Private));
    DELETE p FROM vRDCredPlace p WHERE p.HostId = Id AND p.UserName = UserN;
    INSERT INTO vRDCredPlace (HostId, UserName, CredUsage, CredId) VALUES (Id, IF(own, UserN, ''), CredentialsUsage, CredentialsId)
    ON DUPLICATE KEY UPDATE CredUsage = VALUES(CredUsage), CredId = VALUES(CredId);
END
GO

-- The connections whose credentials come from CredentialsId, or (CredentialsId 0) that inherit
-- them from folder ParentItemId.
CREATE OR REPLACE PROCEDURE vRDGetAffectedConnections(CredentialsId INT, ParentItemId INT, UserN VARCHAR(255))
    WITH RECURSIVE host AS (
        SELECT f.Id, f.DefaultCredId, 'Folder' AS Kind FROM vRDFolder f WHERE f.FolderType = 0
        UNION ALL SELECT c.Id, c.DefaultCredId, 'Connection' FROM vRDConnection c WHERE c.Id > 0),
    place AS (
        SELECT h.Id, h.Kind, h.DefaultCredId, IFNULL(i.ParentItemId, h.Id) AS ParentItemId,
            COALESCE(u.CredUsage, s.CredUsage, 0) AS CredUsage, COALESCE(u.CredId, s.CredId, 0) AS CredId
        FROM host h LEFT JOIN vRDIndexTable i ON i.Id = h.Id
        LEFT JOIN vRDCredPlace u ON u.HostId = h.Id AND u.UserName = UserN
        LEFT JOIN vRDCredPlace s ON s.HostId = h.Id AND s.UserName = ''),
    tree AS (
        SELECT p.Id, p.Kind FROM place p
        WHERE (CredentialsId > 0 AND ((p.CredUsage = 3 AND p.CredId = CredentialsId)
                OR ((p.CredUsage = 1 OR (p.CredUsage = 0 AND p.DefaultCredId > 0)) AND p.DefaultCredId = CredentialsId)))
           OR (CredentialsId <= 0 AND p.Id = ParentItemId AND p.Kind = 'Folder')
        UNION SELECT p.Id, p.Kind FROM tree t JOIN place p ON p.ParentItemId = t.Id AND p.Id <> t.Id
        WHERE t.Kind = 'Folder' AND NOT (p.CredUsage IN (1, 3) OR (p.CredUsage = 0 AND p.DefaultCredId > 0)))
    SELECT t.Id AS HostId FROM tree t WHERE t.Kind = 'Connection'
GO

-- connections

-- ParentItemId -1: the default connection of OwnerName, which replaces his former one.
CREATE OR REPLACE PROCEDURE vRDAddNewConnection(
    LastUpdateBy VARCHAR(100), ConnectionName VARCHAR(255), ServerName VARCHAR(255),
    ExternalIdent VARCHAR(100), MACAddress VARCHAR(255), MgmtBoardUrl VARCHAR(255), Description LONGTEXT,
    ConnectionPlace INT, AutoSize BOOLEAN, ResolutionX INT, ResolutionY INT, DefaultProtocol INT,
    IconId VARCHAR(50), PreExtAppId INT, PostExtAppId INT, Monitor INT, TabColorStyle INT,
    TabColor VARCHAR(20), DefaultCredId INT, Port VARCHAR(10), Console BOOLEAN, Compression BOOLEAN,
    UseMultimon BOOLEAN, DisableCredSspSupport BOOLEAN, DisplayConnBar BOOLEAN, ClipBoard BOOLEAN,
    Printer BOOLEAN, Serial BOOLEAN, LocalDrives BOOLEAN, PlugAndPlayDevices BOOLEAN, SmartCard BOOLEAN,
    DesktopBackground BOOLEAN, WindowDrag BOOLEAN, Themes BOOLEAN, BitmapCaching BOOLEAN,
    ReconnectIfDropped BOOLEAN, DirectX BOOLEAN, DesktopComposition BOOLEAN, SmartSizing BOOLEAN,
    FontSmoothing BOOLEAN, RemoteAudio INT, RemoteAudioRecording INT, KeyboardMode INT, RDPColorDepth INT,
    TSGUsageMethod INT, TSGServerName VARCHAR(255), TSGBypass BOOLEAN, TSGCredId INT, TSGCredMode INT,
    AuthenticationLevel INT, UseStartProgram BOOLEAN, StartProgram VARCHAR(255), WorkDir VARCHAR(255),
    ICAPort VARCHAR(10), ICAEncryption INT, ICALocalDrives BOOLEAN, ICAPrinter BOOLEAN, ICALPTPort BOOLEAN,
    ICACOMPort BOOLEAN, ICASmartSizing BOOLEAN, ICACompression BOOLEAN, ICABitmapCaching BOOLEAN,
    ICAQueue BOOLEAN, ICASessionReliability BOOLEAN, ICARemoteAudio INT, ICAColorDepth INT,
    VNCPort VARCHAR(10), VNCAuthentication INT, VNCEncoding INT, VNCCopyRect BOOLEAN,
    VNCSharedConnection BOOLEAN, VNCViewOnly BOOLEAN, VNCCursor INT, VNCCursorShape INT, VNCAutoSizeMode INT,
    VNCCustomCompression BOOLEAN, VNCCustomCompressionValue INT, VNCJPEGCompression BOOLEAN,
    VNCJPEGCompressionValue INT, VNCEnable8BitColor BOOLEAN, VNCEmulate3Button BOOLEAN,
    VNCSwapButtons BOOLEAN, VNCClipboard BOOLEAN, VNCProxyType INT, VNCProxyIP VARCHAR(100), VNCProxyPort INT,
    VNCProxyCredId INT, VNCDSMKeyStorage INT, VNCDSMKeyPath VARCHAR(50), VNCDSMKeyHex VARCHAR(50),
    SSHPuTTYSession VARCHAR(255), SSHPort VARCHAR(10), SSHCompression BOOLEAN,
    TelnetPuTTYSession VARCHAR(255), TelnetPort VARCHAR(10), ExtAppId INT, ExtAppPort INT,
    ParentItemId INT, Private BOOLEAN, OwnerName VARCHAR(255), OUT NewItemID INT)
BEGIN
    IF ParentItemId = -1 THEN
        DELETE c FROM vRDConnection c WHERE c.Id = -1 AND c.OwnerName = OwnerName;
        SET NewItemID = -1;
    ELSE
        INSERT INTO vRDIndexTable (ParentItemId, Type) VALUES (ParentItemId, 'Connection');
        SET NewItemID = LAST_INSERT_ID();
    END IF;
    INSERT INTO vRDConnection SET Id = NewItemID, OwnerName = OwnerName, IsDefault = (ParentItemId = -1), Private = Private,
        LastUpdate = UTC_TIMESTAMP(),
        LastUpdateBy = LastUpdateBy, ConnectionName = ConnectionName, ServerName = ServerName,
        ExternalIdent = ExternalIdent, MACAddress = MACAddress, MgmtBoardUrl = MgmtBoardUrl,
        Description = Description, ConnectionPlace = ConnectionPlace, AutoSize = AutoSize,
        ResolutionX = ResolutionX, ResolutionY = ResolutionY, DefaultProtocol = DefaultProtocol,
        IconId = IconId, PreExtAppId = PreExtAppId, PostExtAppId = PostExtAppId, Monitor = Monitor,
        TabColorStyle = TabColorStyle, TabColor = TabColor, DefaultCredId = DefaultCredId, Port = Port,
        Console = Console, Compression = Compression, UseMultimon = UseMultimon,
        DisableCredSspSupport = DisableCredSspSupport, DisplayConnBar = DisplayConnBar, ClipBoard = ClipBoard,
        Printer = Printer, Serial = Serial, LocalDrives = LocalDrives,
        PlugAndPlayDevices = PlugAndPlayDevices, SmartCard = SmartCard, DesktopBackground = DesktopBackground,
        WindowDrag = WindowDrag, Themes = Themes, BitmapCaching = BitmapCaching,
        ReconnectIfDropped = ReconnectIfDropped, DirectX = DirectX, DesktopComposition = DesktopComposition,
        SmartSizing = SmartSizing, FontSmoothing = FontSmoothing, RemoteAudio = RemoteAudio,
        RemoteAudioRecording = RemoteAudioRecording, KeyboardMode = KeyboardMode,
        RDPColorDepth = RDPColorDepth, TSGUsageMethod = TSGUsageMethod, TSGServerName = TSGServerName,
        TSGBypass = TSGBypass, TSGCredId = TSGCredId, TSGCredMode = TSGCredMode,
        AuthenticationLevel = AuthenticationLevel, UseStartProgram = UseStartProgram,
        StartProgram = StartProgram, WorkDir = WorkDir, ICAPort = ICAPort, ICAEncryption = ICAEncryption,
        ICALocalDrives = ICALocalDrives, ICAPrinter = ICAPrinter, ICALPTPort = ICALPTPort,
        ICACOMPort = ICACOMPort, ICASmartSizing = ICASmartSizing, ICACompression = ICACompression,
        ICABitmapCaching = ICABitmapCaching, ICAQueue = ICAQueue,
        ICASessionReliability = ICASessionReliability, ICARemoteAudio = ICARemoteAudio,
        ICAColorDepth = ICAColorDepth, VNCPort = VNCPort, VNCAuthentication = VNCAuthentication,
        VNCEncoding = VNCEncoding, VNCCopyRect = VNCCopyRect, VNCSharedConnection = VNCSharedConnection,
        VNCViewOnly = VNCViewOnly, VNCCursor = VNCCursor, VNCCursorShape = VNCCursorShape,
        VNCAutoSizeMode = VNCAutoSizeMode, VNCCustomCompression = VNCCustomCompression,
        VNCCustomCompressionValue = VNCCustomCompressionValue, VNCJPEGCompression = VNCJPEGCompression,
        VNCJPEGCompressionValue = VNCJPEGCompressionValue, VNCEnable8BitColor = VNCEnable8BitColor,
        VNCEmulate3Button = VNCEmulate3Button, VNCSwapButtons = VNCSwapButtons, VNCClipboard = VNCClipboard,
        VNCProxyType = VNCProxyType, VNCProxyIP = VNCProxyIP, VNCProxyPort = VNCProxyPort,
        VNCProxyCredId = VNCProxyCredId, VNCDSMKeyStorage = VNCDSMKeyStorage, VNCDSMKeyPath = VNCDSMKeyPath,
        VNCDSMKeyHex = VNCDSMKeyHex, SSHPuTTYSession = SSHPuTTYSession, SSHPort = SSHPort,
        SSHCompression = SSHCompression, TelnetPuTTYSession = TelnetPuTTYSession, TelnetPort = TelnetPort,
        ExtAppId = ExtAppId, ExtAppPort = ExtAppPort;
END
GO

CREATE OR REPLACE PROCEDURE vRDSetConnection(Id INT,
    LastUpdateBy VARCHAR(100), ConnectionName VARCHAR(255), ServerName VARCHAR(255),
    ExternalIdent VARCHAR(100), MACAddress VARCHAR(255), MgmtBoardUrl VARCHAR(255), Description LONGTEXT,
    ConnectionPlace INT, AutoSize BOOLEAN, ResolutionX INT, ResolutionY INT, DefaultProtocol INT,
    IconId VARCHAR(50), PreExtAppId INT, PostExtAppId INT, Monitor INT, TabColorStyle INT,
    TabColor VARCHAR(20), DefaultCredId INT, Port VARCHAR(10), Console BOOLEAN, Compression BOOLEAN,
    UseMultimon BOOLEAN, DisableCredSspSupport BOOLEAN, DisplayConnBar BOOLEAN, ClipBoard BOOLEAN,
    Printer BOOLEAN, Serial BOOLEAN, LocalDrives BOOLEAN, PlugAndPlayDevices BOOLEAN, SmartCard BOOLEAN,
    DesktopBackground BOOLEAN, WindowDrag BOOLEAN, Themes BOOLEAN, BitmapCaching BOOLEAN,
    ReconnectIfDropped BOOLEAN, DirectX BOOLEAN, DesktopComposition BOOLEAN, SmartSizing BOOLEAN,
    FontSmoothing BOOLEAN, RemoteAudio INT, RemoteAudioRecording INT, KeyboardMode INT, RDPColorDepth INT,
    TSGUsageMethod INT, TSGServerName VARCHAR(255), TSGBypass BOOLEAN, TSGCredId INT, TSGCredMode INT,
    AuthenticationLevel INT, UseStartProgram BOOLEAN, StartProgram VARCHAR(255), WorkDir VARCHAR(255),
    ICAPort VARCHAR(10), ICAEncryption INT, ICALocalDrives BOOLEAN, ICAPrinter BOOLEAN, ICALPTPort BOOLEAN,
    ICACOMPort BOOLEAN, ICASmartSizing BOOLEAN, ICACompression BOOLEAN, ICABitmapCaching BOOLEAN,
    ICAQueue BOOLEAN, ICASessionReliability BOOLEAN, ICARemoteAudio INT, ICAColorDepth INT,
    VNCPort VARCHAR(10), VNCAuthentication INT, VNCEncoding INT, VNCCopyRect BOOLEAN,
    VNCSharedConnection BOOLEAN, VNCViewOnly BOOLEAN, VNCCursor INT, VNCCursorShape INT, VNCAutoSizeMode INT,
    VNCCustomCompression BOOLEAN, VNCCustomCompressionValue INT, VNCJPEGCompression BOOLEAN,
    VNCJPEGCompressionValue INT, VNCEnable8BitColor BOOLEAN, VNCEmulate3Button BOOLEAN,
    VNCSwapButtons BOOLEAN, VNCClipboard BOOLEAN, VNCProxyType INT, VNCProxyIP VARCHAR(100), VNCProxyPort INT,
    VNCProxyCredId INT, VNCDSMKeyStorage INT, VNCDSMKeyPath VARCHAR(50), VNCDSMKeyHex VARCHAR(50),
    SSHPuTTYSession VARCHAR(255), SSHPort VARCHAR(10), SSHCompression BOOLEAN,
    TelnetPuTTYSession VARCHAR(255), TelnetPort VARCHAR(10), ExtAppId INT, ExtAppPort INT,
    Private BOOLEAN, OwnerName VARCHAR(255))
    UPDATE vRDConnection c SET c.Private = Private, c.OwnerName = OwnerName, c.LastUpdate = UTC_TIMESTAMP(),
        c.LastUpdateBy = LastUpdateBy, c.ConnectionName = ConnectionName, c.ServerName = ServerName,
        c.ExternalIdent = ExternalIdent, c.MACAddress = MACAddress, c.MgmtBoardUrl = MgmtBoardUrl,
        c.Description = Description, c.ConnectionPlace = ConnectionPlace, c.AutoSize = AutoSize,
        c.ResolutionX = ResolutionX, c.ResolutionY = ResolutionY, c.DefaultProtocol = DefaultProtocol,
        c.IconId = IconId, c.PreExtAppId = PreExtAppId, c.PostExtAppId = PostExtAppId, c.Monitor = Monitor,
        c.TabColorStyle = TabColorStyle, c.TabColor = TabColor, c.DefaultCredId = DefaultCredId,
        c.Port = Port, c.Console = Console, c.Compression = Compression, c.UseMultimon = UseMultimon,
        c.DisableCredSspSupport = DisableCredSspSupport, c.DisplayConnBar = DisplayConnBar,
        c.ClipBoard = ClipBoard, c.Printer = Printer, c.Serial = Serial, c.LocalDrives = LocalDrives,
        c.PlugAndPlayDevices = PlugAndPlayDevices, c.SmartCard = SmartCard,
        c.DesktopBackground = DesktopBackground, c.WindowDrag = WindowDrag, c.Themes = Themes,
        c.BitmapCaching = BitmapCaching, c.ReconnectIfDropped = ReconnectIfDropped, c.DirectX = DirectX,
        c.DesktopComposition = DesktopComposition, c.SmartSizing = SmartSizing,
        c.FontSmoothing = FontSmoothing, c.RemoteAudio = RemoteAudio,
        c.RemoteAudioRecording = RemoteAudioRecording, c.KeyboardMode = KeyboardMode,
        c.RDPColorDepth = RDPColorDepth, c.TSGUsageMethod = TSGUsageMethod, c.TSGServerName = TSGServerName,
        c.TSGBypass = TSGBypass, c.TSGCredId = TSGCredId, c.TSGCredMode = TSGCredMode,
        c.AuthenticationLevel = AuthenticationLevel, c.UseStartProgram = UseStartProgram,
        c.StartProgram = StartProgram, c.WorkDir = WorkDir, c.ICAPort = ICAPort,
        c.ICAEncryption = ICAEncryption, c.ICALocalDrives = ICALocalDrives, c.ICAPrinter = ICAPrinter,
        c.ICALPTPort = ICALPTPort, c.ICACOMPort = ICACOMPort, c.ICASmartSizing = ICASmartSizing,
        c.ICACompression = ICACompression, c.ICABitmapCaching = ICABitmapCaching, c.ICAQueue = ICAQueue,
        c.ICASessionReliability = ICASessionReliability, c.ICARemoteAudio = ICARemoteAudio,
        c.ICAColorDepth = ICAColorDepth, c.VNCPort = VNCPort, c.VNCAuthentication = VNCAuthentication,
        c.VNCEncoding = VNCEncoding, c.VNCCopyRect = VNCCopyRect, c.VNCSharedConnection = VNCSharedConnection,
        c.VNCViewOnly = VNCViewOnly, c.VNCCursor = VNCCursor, c.VNCCursorShape = VNCCursorShape,
        c.VNCAutoSizeMode = VNCAutoSizeMode, c.VNCCustomCompression = VNCCustomCompression,
        c.VNCCustomCompressionValue = VNCCustomCompressionValue, c.VNCJPEGCompression = VNCJPEGCompression,
        c.VNCJPEGCompressionValue = VNCJPEGCompressionValue, c.VNCEnable8BitColor = VNCEnable8BitColor,
        c.VNCEmulate3Button = VNCEmulate3Button, c.VNCSwapButtons = VNCSwapButtons,
        c.VNCClipboard = VNCClipboard, c.VNCProxyType = VNCProxyType, c.VNCProxyIP = VNCProxyIP,
        c.VNCProxyPort = VNCProxyPort, c.VNCProxyCredId = VNCProxyCredId,
        c.VNCDSMKeyStorage = VNCDSMKeyStorage, c.VNCDSMKeyPath = VNCDSMKeyPath, c.VNCDSMKeyHex = VNCDSMKeyHex,
        c.SSHPuTTYSession = SSHPuTTYSession, c.SSHPort = SSHPort, c.SSHCompression = SSHCompression,
        c.TelnetPuTTYSession = TelnetPuTTYSession, c.TelnetPort = TelnetPort, c.ExtAppId = ExtAppId,
        c.ExtAppPort = ExtAppPort
    WHERE c.Id = Id AND NOT c.IsDefault
GO

-- ItemId / ParentId NULL: any; ParentId -1: all connections.
CREATE OR REPLACE PROCEDURE vRDSelectConnections(ItemId INT, ParentId INT, UserN VARCHAR(255))
    SELECT c.*, i.ParentItemId, IFNULL(o.OrderNum, i.Id) AS OrderNum,
        IFNULL(u.CredUsage, s.CredUsage) AS CredUsage, IFNULL(u.CredId, s.CredId) AS CredId
    FROM vRDConnection c JOIN vRDIndexTable i ON i.Id = c.Id
    LEFT JOIN vRDIndexTableOrder o ON o.Id = c.Id
    LEFT JOIN vRDCredPlace u ON u.HostId = c.Id AND u.UserName = UserN
    LEFT JOIN vRDCredPlace s ON s.HostId = c.Id AND s.UserName = ''
    WHERE NOT c.IsDefault AND (ItemId IS NULL OR c.Id = ItemId) AND (ParentId IS NULL OR ParentId = -1 OR i.ParentItemId = ParentId)
GO

-- The connection, then the tab colour it inherits.
CREATE OR REPLACE PROCEDURE vRDGetConnection(Id INT, UserN VARCHAR(255))
BEGIN
    CALL vRDSelectConnections(Id, NULL, UserN);
    SELECT IFNULL((SELECT vRDInheritedTabColor(i.ParentItemId) FROM vRDIndexTable i WHERE i.Id = Id), '') AS InheritedTabColor;
END
GO

CREATE OR REPLACE PROCEDURE vRDGetSubConnections(ParentItemId INT, UserN VARCHAR(255))
    CALL vRDSelectConnections(NULL, ParentItemId, UserN)
GO

CREATE OR REPLACE PROCEDURE vRDGetDefaultConnection(UserN VARCHAR(255))
    SELECT c.*, -1 AS ParentItemId, u.CredUsage, u.CredId
    FROM vRDConnection c LEFT JOIN vRDCredPlace u ON u.HostId = -1 AND u.UserName = UserN
    WHERE c.IsDefault AND c.OwnerName = UserN
GO

-- credentials: the shared ones and the user's private ones

CREATE OR REPLACE PROCEDURE vRDAddNewCredential(LastUpdateBy VARCHAR(100), Name VARCHAR(255), Description LONGTEXT,
    UserName VARCHAR(255), Domain VARCHAR(255), PasswordPrompt BOOLEAN, UseLocalComputer BOOLEAN, Password LONGTEXT,
    ParentItemId INT, Private BOOLEAN, OwnerName VARCHAR(255), OUT NewItemID INT)
BEGIN
    INSERT INTO vRDIndexTable (ParentItemId, Type) VALUES (ParentItemId, IF(Private, 'CredentialPrivate', 'Credential'));
    SET NewItemID = LAST_INSERT_ID();
    INSERT INTO vRDCredential SET Id = NewItemID, LastUpdate = UTC_TIMESTAMP(), LastUpdateBy = LastUpdateBy, Name = Name,
        Description = Description, UserName = UserName, Domain = Domain, PasswordPrompt = PasswordPrompt,
        UseLocalComputer = UseLocalComputer, Password = Password, Private = Private, OwnerName = OwnerName;
END
GO

CREATE OR REPLACE PROCEDURE vRDSetCredentials(Id INT, LastUpdateBy VARCHAR(100), Name VARCHAR(255), Description LONGTEXT,
    UserName VARCHAR(255), Domain VARCHAR(255), PasswordPrompt BOOLEAN, UseLocalComputer BOOLEAN, Password LONGTEXT,
    Private BOOLEAN, OwnerName VARCHAR(255))
BEGIN
    UPDATE vRDCredential c SET c.LastUpdate = UTC_TIMESTAMP(), c.LastUpdateBy = LastUpdateBy, c.Name = Name,
        c.Description = Description, c.UserName = UserName, c.Domain = Domain, c.PasswordPrompt = PasswordPrompt,
        c.UseLocalComputer = UseLocalComputer, c.Password = Password, c.Private = Private, c.OwnerName = OwnerName
    WHERE c.Id = Id;
    UPDATE vRDIndexTable i SET i.Type = IF(Private, 'CredentialPrivate', 'Credential') WHERE i.Id = Id;
END
GO

-- Always one row; its Id is NULL when there are no such credentials for the user.
CREATE OR REPLACE PROCEDURE vRDGetCredentials(Id INT, UserN VARCHAR(255))
    SELECT c.*, i.ParentItemId, IFNULL(o.OrderNum, i.Id) AS OrderNum
    FROM (SELECT Id AS WantedId) w
    LEFT JOIN vRDCredential c ON c.Id = w.WantedId AND (NOT c.Private OR c.OwnerName = UserN)
    LEFT JOIN vRDIndexTable i ON i.Id = c.Id
    LEFT JOIN vRDIndexTableOrder o ON o.Id = c.Id
GO

-- ParentItemId -2: all of them.
CREATE OR REPLACE PROCEDURE vRDGetSubCredentials(ParentItemId INT, UserN VARCHAR(255))
    SELECT c.*, i.ParentItemId, IFNULL(o.OrderNum, i.Id) AS OrderNum
    FROM vRDCredential c JOIN vRDIndexTable i ON i.Id = c.Id
    LEFT JOIN vRDIndexTableOrder o ON o.Id = c.Id
    WHERE (NOT c.Private OR c.OwnerName = UserN) AND (ParentItemId = -2 OR i.ParentItemId = ParentItemId)
GO

CREATE OR REPLACE PROCEDURE vRDGetPrivateCredsFromOtherUser(ParentItemId INT, UserN VARCHAR(255))
    SELECT c.Id FROM vRDCredential c JOIN vRDIndexTable i ON i.Id = c.Id
    WHERE i.ParentItemId = ParentItemId AND c.Private AND c.OwnerName <> UserN
GO

-- folders (FolderType 0 connections, 1 credentials, 2 external applications)

CREATE OR REPLACE PROCEDURE vRDAddNewFolder(LastUpdateBy VARCHAR(100), Name VARCHAR(255), Description LONGTEXT,
    DefaultCredId INT, FolderType INT, ImageId VARCHAR(40), TabColorStyle INT, TabColor VARCHAR(20), SynchType INT,
    SynchMethod INT, SynchCredId INT, SynchField VARCHAR(100), SynchSource VARCHAR(500), SynchExclude LONGTEXT,
    SynchDeleteOption INT, SynchStructure BOOLEAN, ExternalIdent VARCHAR(100), ParentItemId INT, OUT NewItemID INT)
BEGIN
    INSERT INTO vRDIndexTable (ParentItemId, Type) VALUES (ParentItemId, ELT(FolderType + 1, 'Folder', 'CredFolder', 'AppFolder'));
    SET NewItemID = LAST_INSERT_ID();
    INSERT INTO vRDFolder SET Id = NewItemID, LastUpdate = UTC_TIMESTAMP(), LastUpdateBy = LastUpdateBy, Name = Name,
        Description = Description, DefaultCredId = DefaultCredId, FolderType = FolderType, ImageId = ImageId,
        TabColorStyle = TabColorStyle, TabColor = TabColor, SynchType = SynchType, SynchMethod = SynchMethod,
        SynchCredId = SynchCredId, SynchField = SynchField, SynchSource = SynchSource, SynchExclude = SynchExclude,
        SynchDeleteOption = SynchDeleteOption, SynchStructure = SynchStructure, ExternalIdent = ExternalIdent;
END
GO

CREATE OR REPLACE PROCEDURE vRDSetFolder(Id INT, LastUpdateBy VARCHAR(100), Name VARCHAR(255), Description LONGTEXT,
    DefaultCredId INT, FolderType INT, TabColorStyle INT, TabColor VARCHAR(20), SynchType INT, SynchMethod INT,
    SynchCredId INT, SynchField VARCHAR(100), SynchSource VARCHAR(500), SynchExclude LONGTEXT, SynchDeleteOption INT,
    SynchStructure BOOLEAN, ExternalIdent VARCHAR(100), ImageId VARCHAR(40))
    UPDATE vRDFolder f SET f.LastUpdate = UTC_TIMESTAMP(), f.LastUpdateBy = LastUpdateBy, f.Name = Name,
        f.Description = Description, f.DefaultCredId = DefaultCredId, f.FolderType = FolderType, f.ImageId = ImageId,
        f.TabColorStyle = TabColorStyle, f.TabColor = TabColor, f.SynchType = SynchType, f.SynchMethod = SynchMethod,
        f.SynchCredId = SynchCredId, f.SynchField = SynchField, f.SynchSource = SynchSource, f.SynchExclude = SynchExclude,
        f.SynchDeleteOption = SynchDeleteOption, f.SynchStructure = SynchStructure, f.ExternalIdent = ExternalIdent
    WHERE f.Id = Id
GO

-- ItemId / ParentId NULL: any; ParentId -100: all folders of the type. A root is its own parent.
CREATE OR REPLACE PROCEDURE vRDSelectFolders(ItemId INT, ParentId INT, FolderType INT, UserN VARCHAR(255))
    SELECT f.*, IFNULL(i.ParentItemId, f.Id) AS ParentItemId, IFNULL(o.OrderNum, i.Id) AS OrderNum,
        IFNULL(so.SortAlpha, TRUE) AS SortAlpha, IFNULL(sp.SortAlpha, TRUE) AS ParentSortAlpha,
        IFNULL(u.CredUsage, s.CredUsage) AS CredUsage, IFNULL(u.CredId, s.CredId) AS CredId
    FROM vRDFolder f LEFT JOIN vRDIndexTable i ON i.Id = f.Id
    LEFT JOIN vRDIndexTableOrder o ON o.Id = f.Id
    LEFT JOIN vRDIndexTableSort so ON so.Id = f.Id AND so.UserName = UserN
    LEFT JOIN vRDIndexTableSort sp ON sp.Id = i.ParentItemId AND sp.UserName = UserN
    LEFT JOIN vRDCredPlace u ON u.HostId = f.Id AND u.UserName = UserN
    LEFT JOIN vRDCredPlace s ON s.HostId = f.Id AND s.UserName = ''
    WHERE (ItemId IS NULL OR f.Id = ItemId) AND (FolderType IS NULL OR f.FolderType = FolderType)
      AND (ParentId IS NULL OR (f.Id > 0 AND (ParentId = -100 OR i.ParentItemId = ParentId)))
GO

-- The folder, then the tab colour it inherits.
CREATE OR REPLACE PROCEDURE vRDGetFolder(Id INT, UserN VARCHAR(255))
BEGIN
    CALL vRDSelectFolders(Id, NULL, NULL, UserN);
    SELECT vRDInheritedTabColor(IFNULL((SELECT i.ParentItemId FROM vRDIndexTable i WHERE i.Id = Id), Id)) AS InheritedTabColor;
END
GO

CREATE OR REPLACE PROCEDURE vRDGetSubFolders(ParentItemId INT, FolderType INT, UserN VARCHAR(255))
    CALL vRDSelectFolders(NULL, ParentItemId, FolderType, UserN)
GO

-- external applications

CREATE OR REPLACE PROCEDURE vRDAddNewExternalApplication(INOUT NewItemId INT, ParentItemId INT, DisplayName VARCHAR(255),
    FileName VARCHAR(500), Arguments VARCHAR(255), ImageId VARCHAR(40), WaitForExit BOOLEAN, TryToIntegrate BOOLEAN,
    UseShellExecute BOOLEAN, MinimumWaitIntegrate INT, MaximumWaitIntegrate INT, MaximumWaitExit INT, WorkDir VARCHAR(255))
BEGIN
    INSERT INTO vRDIndexTable (ParentItemId, Type) VALUES (ParentItemId, 'ExternalApp');
    SET NewItemId = LAST_INSERT_ID();
    INSERT INTO vRDExternalApplication SET Id = NewItemId, DisplayName = DisplayName, FileName = FileName,
        Arguments = Arguments, ImageId = ImageId, WaitForExit = WaitForExit, TryToIntegrate = TryToIntegrate,
        UseShellExecute = UseShellExecute, MinimumWaitIntegrate = MinimumWaitIntegrate,
        MaximumWaitIntegrate = MaximumWaitIntegrate, MaximumWaitExit = MaximumWaitExit, WorkDir = WorkDir;
END
GO

CREATE OR REPLACE PROCEDURE vRDSetExternalApplication(Id INT, DisplayName VARCHAR(255), FileName VARCHAR(500),
    Arguments VARCHAR(255), ImageId VARCHAR(40), WaitForExit BOOLEAN, TryToIntegrate BOOLEAN, UseShellExecute BOOLEAN,
    MinimumWaitIntegrate INT, MaximumWaitIntegrate INT, MaximumWaitExit INT, WorkDir VARCHAR(255))
    UPDATE vRDExternalApplication a SET a.DisplayName = DisplayName, a.FileName = FileName, a.Arguments = Arguments,
        a.ImageId = ImageId, a.WaitForExit = WaitForExit, a.TryToIntegrate = TryToIntegrate,
        a.UseShellExecute = UseShellExecute, a.MinimumWaitIntegrate = MinimumWaitIntegrate,
        a.MaximumWaitIntegrate = MaximumWaitIntegrate, a.MaximumWaitExit = MaximumWaitExit, a.WorkDir = WorkDir
    WHERE a.Id = Id
GO

CREATE OR REPLACE PROCEDURE vRDGetExternalApplication(Id INT)
    SELECT a.*, i.ParentItemId, IFNULL(o.OrderNum, i.Id) AS OrderNum
    FROM vRDExternalApplication a JOIN vRDIndexTable i ON i.Id = a.Id LEFT JOIN vRDIndexTableOrder o ON o.Id = a.Id
    WHERE a.Id = Id
GO

-- ParentItemId -1: all of them.
CREATE OR REPLACE PROCEDURE vRDGetSubExternalApps(ParentItemId INT)
    SELECT a.*, i.ParentItemId, IFNULL(o.OrderNum, i.Id) AS OrderNum
    FROM vRDExternalApplication a JOIN vRDIndexTable i ON i.Id = a.Id LEFT JOIN vRDIndexTableOrder o ON o.Id = a.Id
    WHERE ParentItemId = -1 OR i.ParentItemId = ParentItemId
GO

-- history

CREATE OR REPLACE PROCEDURE vRDAddNewHistoryItem(Id INT, ServerName VARCHAR(255), ConnectionName VARCHAR(255),
    Disconnect BOOLEAN, Protocol INT, UserName VARCHAR(255), ConsoleUser VARCHAR(255), ClientName VARCHAR(255))
    INSERT INTO vRDHistory (Id, ServerName, ConnectionName, Disconnect, Protocol, UserName, ConsoleUser, ClientName, ConnectionDate)
    VALUES (Id, ServerName, ConnectionName, Disconnect, Protocol, UserName, ConsoleUser, ClientName, UTC_TIMESTAMP())
GO

CREATE OR REPLACE PROCEDURE vRDGetHistory()
    SELECT h.Id, h.ConnectionName, h.ServerName, h.UserName, h.Protocol, h.ClientName, h.ConsoleUser, h.Disconnect, h.ConnectionDate
    FROM vRDHistory h ORDER BY h.ConnectionDate DESC, h.HistoryId DESC
GO

-- Drops the entries before OlderThanDate (local time; NULL: none), then all but the newest
-- MaxItems (0: no limit).
CREATE OR REPLACE PROCEDURE vRDClearHistory(MaxItems INT, OlderThanDate DATETIME)
BEGIN
    DELETE h FROM vRDHistory h
    WHERE h.ConnectionDate < OlderThanDate + INTERVAL TIMESTAMPDIFF(SECOND, NOW(), UTC_TIMESTAMP()) SECOND;
    IF MaxItems > 0 THEN
        DELETE h FROM vRDHistory h JOIN (
            SELECT n.HistoryId FROM (SELECT x.HistoryId, ROW_NUMBER() OVER (ORDER BY x.ConnectionDate DESC, x.HistoryId DESC) AS RowNum
                                     FROM vRDHistory x) n
            WHERE n.RowNum > MaxItems) d ON d.HistoryId = h.HistoryId;
    END IF;
END
GO

-- log book of a server

-- LogId 0: a new entry.
CREATE OR REPLACE PROCEDURE vRDSaveServerLogEntry(ServerId INT, LogId INT, Username VARCHAR(100), Details VARCHAR(500))
    INSERT INTO vRDLogbook (LogId, ServerId, Username, Details, LogDateTime) VALUES (NULLIF(LogId, 0), ServerId, Username, Details, NOW())
    ON DUPLICATE KEY UPDATE Username = VALUES(Username), Details = VALUES(Details)
GO

CREATE OR REPLACE PROCEDURE vRDDeleteServerLog(ServerId INT, LogId INT)
    DELETE l FROM vRDLogbook l WHERE l.ServerId = ServerId AND l.LogId = LogId
GO

CREATE OR REPLACE PROCEDURE vRDGetServerLogEntries(ServerId INT)
    SELECT l.LogId, l.Username, l.Details, l.LogDateTime FROM vRDLogbook l WHERE l.ServerId = ServerId ORDER BY l.LogId
GO

-- login user renamed

-- One count a table; more than 0 means the new user is already there.
CREATE OR REPLACE PROCEDURE vRDCheckUpdateLoginUser(UserNew VARCHAR(255), AuthDomainNew VARCHAR(100), AuthSidNew VARCHAR(100), AuthUserNew VARCHAR(100))
BEGIN
    SELECT COUNT(*) AS C FROM vRDCredential c WHERE c.OwnerName = UserNew;
    SELECT COUNT(*) AS C FROM vConsoleSecurityGroupUsers u
    WHERE u.Domain = AuthDomainNew AND u.SID = AuthSidNew AND u.Username = AuthUserNew;
END
GO

CREATE OR REPLACE PROCEDURE vRDUpdateLoginUser(UserOld VARCHAR(255), UserNew VARCHAR(255), AuthDomainNew VARCHAR(100),
    AuthSidNew VARCHAR(100), AuthUserNew VARCHAR(100), AuthDomainOld VARCHAR(100), AuthSidOld VARCHAR(100), AuthUserOld VARCHAR(100))
BEGIN
    UPDATE vRDCredential c SET c.OwnerName = UserNew WHERE c.OwnerName = UserOld;
    UPDATE vRDConnection c SET c.OwnerName = UserNew WHERE c.OwnerName = UserOld;
    UPDATE vRDCredPlace p SET p.UserName = UserNew WHERE p.UserName = UserOld;
    UPDATE vRDIndexTableSort s SET s.UserName = UserNew WHERE s.UserName = UserOld;
    UPDATE vConsoleSecurityGroupUsers u SET u.Domain = AuthDomainNew, u.SID = AuthSidNew, u.Username = AuthUserNew
    WHERE u.Domain = AuthDomainOld AND u.SID = AuthSidOld AND u.Username = AuthUserOld;
END
GO

-- consistency: items whose parent is gone are hidden; repairing moves them to their root

CREATE OR REPLACE PROCEDURE vRDConsistencyCheck()
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION BEGIN DROP TEMPORARY TABLE IF EXISTS vRDHidden; RESIGNAL; END;
    DROP TEMPORARY TABLE IF EXISTS vRDHidden;
    CREATE TEMPORARY TABLE vRDHidden
        SELECT i.Type FROM vRDIndexTable i LEFT JOIN vRDIndexTable p ON p.Id = i.ParentItemId
        WHERE p.Id IS NULL AND i.ParentItemId NOT IN (0, -1, -2);
    SELECT COUNT(*) AS HiddenConnectionFolders FROM vRDHidden h WHERE h.Type = 'Folder';
    SELECT COUNT(*) AS HiddenCredFolders FROM vRDHidden h WHERE h.Type = 'CredFolder';
    SELECT COUNT(*) AS HiddenAppFolders FROM vRDHidden h WHERE h.Type = 'AppFolder';
    SELECT COUNT(*) AS HiddenConnections FROM vRDHidden h WHERE h.Type = 'Connection';
    SELECT COUNT(*) AS HiddenCreds FROM vRDHidden h WHERE h.Type IN ('Credential', 'CredentialPrivate');
    SELECT COUNT(*) AS HiddenExtApps FROM vRDHidden h WHERE h.Type = 'ExternalApp';
    DROP TEMPORARY TABLE vRDHidden;
END
GO

CREATE OR REPLACE PROCEDURE vRDConsistencyRepair()
    UPDATE vRDIndexTable i LEFT JOIN vRDIndexTable p ON p.Id = i.ParentItemId
    SET i.ParentItemId = CASE WHEN i.Type IN ('Connection', 'Folder') THEN 0 WHEN i.Type = 'ExternalApp' OR i.Type = 'AppFolder' THEN -2 ELSE -1 END
    WHERE p.Id IS NULL AND i.ParentItemId NOT IN (0, -1, -2)
GO

-- backup and restore: the whole store with the settings, files and security groups it uses

-- Also the vRD security assignments; with IncludeSecurityGroups the security groups themselves.
CREATE OR REPLACE PROCEDURE vRDClearAll(IncludeSecurityGroups BOOLEAN)
BEGIN
    DELETE FROM vRDIndexTable;
    DELETE FROM vRDIndexTableOrder;
    DELETE FROM vRDIndexTableSort;
    DELETE FROM vRDConnection;
    DELETE FROM vRDCredential;
    DELETE FROM vRDFolder;
    DELETE FROM vRDCredPlace;
    DELETE FROM vRDExternalApplication;
    DELETE FROM vRDHistory;
    DELETE FROM vRDLogbook;
    DELETE s FROM vConsoleSecurityIdents s WHERE s.ObjectType IN (8601, 8602, 8603, 8605, 8606, 8621, 8622);
    IF IncludeSecurityGroups THEN
        DELETE FROM vConsoleSecurityGroupUsers;
        DELETE FROM vConsoleSecurityGroups;
    END IF;
END
GO

-- Table .. Table14, in the order the restore reads them: the index table first.
CREATE OR REPLACE PROCEDURE vRDBackupGetTables()
BEGIN
    SELECT i.Id, i.ParentItemId, i.Type FROM vRDIndexTable i ORDER BY i.Id;
    SELECT c.* FROM vRDConnection c;
    SELECT c.* FROM vRDCredential c;
    SELECT f.* FROM vRDFolder f;
    SELECT p.* FROM vRDCredPlace p;
    SELECT h.Id, h.ConnectionName, h.ServerName, h.UserName, h.Protocol, h.ClientName, h.ConsoleUser, h.Disconnect, h.ConnectionDate
    FROM vRDHistory h ORDER BY h.HistoryId;
    SELECT a.* FROM vRDExternalApplication a;
    SELECT l.ServerId, l.LogId, l.Username, l.Details, l.LogDateTime FROM vRDLogbook l;
    SELECT c.ConfigKey, c.Username, IFNULL(c.ConfigValue, '') AS ConfigValue FROM vConsoleConfig c WHERE c.ConfigKey LIKE 'vRD\_%';
    SELECT f.FileType, f.FileId, f.FileData FROM vConsoleFiles f WHERE f.FileType = 70 AND f.FileData IS NOT NULL;
    SELECT o.* FROM vRDIndexTableOrder o;
    SELECT s.* FROM vRDIndexTableSort s;
    SELECT g.GroupId, g.Groupname, g.Description FROM vConsoleSecurityGroups g;
    SELECT u.UserId, u.GroupId, u.SID, u.Domain, u.Username, u.Type FROM vConsoleSecurityGroupUsers u;
    SELECT s.DataId, s.ObjectType, s.ExternalId, s.GroupId, s.SecurityIdent FROM vConsoleSecurityIdents s
    WHERE s.ObjectType IN (8601, 8602, 8603, 8605, 8606, 8621, 8622);
END
GO

-- The item gets a new id; its parent is set by vRDRestoreAdjustIndexTableTable once all ids are known.
CREATE OR REPLACE PROCEDURE vRDRestoreSetIndexTableTable(OUT NewItemID INT, ParentItemId INT, Type VARCHAR(20))
BEGIN
    INSERT INTO vRDIndexTable (ParentItemId, Type) VALUES (ParentItemId, Type);
    SET NewItemID = LAST_INSERT_ID();
END
GO

CREATE OR REPLACE PROCEDURE vRDRestoreAdjustIndexTableTable(Id INT, ParentItemId INT)
    UPDATE vRDIndexTable i SET i.ParentItemId = ParentItemId WHERE i.Id = Id
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetConnectionTable(Id INT, OwnerName VARCHAR(255), IsDefault BOOLEAN, Private BOOLEAN,
    LastUpdate DATETIME,
    LastUpdateBy VARCHAR(100), ConnectionName VARCHAR(255), ServerName VARCHAR(255),
    ExternalIdent VARCHAR(100), MACAddress VARCHAR(255), MgmtBoardUrl VARCHAR(255), Description LONGTEXT,
    ConnectionPlace INT, AutoSize BOOLEAN, ResolutionX INT, ResolutionY INT, DefaultProtocol INT,
    IconId VARCHAR(50), PreExtAppId INT, PostExtAppId INT, Monitor INT, TabColorStyle INT,
    TabColor VARCHAR(20), DefaultCredId INT, Port VARCHAR(10), Console BOOLEAN, Compression BOOLEAN,
    UseMultimon BOOLEAN, DisableCredSspSupport BOOLEAN, DisplayConnBar BOOLEAN, ClipBoard BOOLEAN,
    Printer BOOLEAN, Serial BOOLEAN, LocalDrives BOOLEAN, PlugAndPlayDevices BOOLEAN, SmartCard BOOLEAN,
    DesktopBackground BOOLEAN, WindowDrag BOOLEAN, Themes BOOLEAN, BitmapCaching BOOLEAN,
    ReconnectIfDropped BOOLEAN, DirectX BOOLEAN, DesktopComposition BOOLEAN, SmartSizing BOOLEAN,
    FontSmoothing BOOLEAN, RemoteAudio INT, RemoteAudioRecording INT, KeyboardMode INT, RDPColorDepth INT,
    TSGUsageMethod INT, TSGServerName VARCHAR(255), TSGBypass BOOLEAN, TSGCredId INT, TSGCredMode INT,
    AuthenticationLevel INT, UseStartProgram BOOLEAN, StartProgram VARCHAR(255), WorkDir VARCHAR(255),
    ICAPort VARCHAR(10), ICAEncryption INT, ICALocalDrives BOOLEAN, ICAPrinter BOOLEAN, ICALPTPort BOOLEAN,
    ICACOMPort BOOLEAN, ICASmartSizing BOOLEAN, ICACompression BOOLEAN, ICABitmapCaching BOOLEAN,
    ICAQueue BOOLEAN, ICASessionReliability BOOLEAN, ICARemoteAudio INT, ICAColorDepth INT,
    VNCPort VARCHAR(10), VNCAuthentication INT, VNCEncoding INT, VNCCopyRect BOOLEAN,
    VNCSharedConnection BOOLEAN, VNCViewOnly BOOLEAN, VNCCursor INT, VNCCursorShape INT, VNCAutoSizeMode INT,
    VNCCustomCompression BOOLEAN, VNCCustomCompressionValue INT, VNCJPEGCompression BOOLEAN,
    VNCJPEGCompressionValue INT, VNCEnable8BitColor BOOLEAN, VNCEmulate3Button BOOLEAN,
    VNCSwapButtons BOOLEAN, VNCClipboard BOOLEAN, VNCProxyType INT, VNCProxyIP VARCHAR(100), VNCProxyPort INT,
    VNCProxyCredId INT, VNCDSMKeyStorage INT, VNCDSMKeyPath VARCHAR(50), VNCDSMKeyHex VARCHAR(50),
    SSHPuTTYSession VARCHAR(255), SSHPort VARCHAR(10), SSHCompression BOOLEAN,
    TelnetPuTTYSession VARCHAR(255), TelnetPort VARCHAR(10), ExtAppId INT, ExtAppPort INT)
    INSERT INTO vRDConnection SET Id = Id, OwnerName = OwnerName, IsDefault = IsDefault, Private = Private, LastUpdate = LastUpdate,
        LastUpdateBy = LastUpdateBy, ConnectionName = ConnectionName, ServerName = ServerName,
        ExternalIdent = ExternalIdent, MACAddress = MACAddress, MgmtBoardUrl = MgmtBoardUrl,
        Description = Description, ConnectionPlace = ConnectionPlace, AutoSize = AutoSize,
        ResolutionX = ResolutionX, ResolutionY = ResolutionY, DefaultProtocol = DefaultProtocol,
        IconId = IconId, PreExtAppId = PreExtAppId, PostExtAppId = PostExtAppId, Monitor = Monitor,
        TabColorStyle = TabColorStyle, TabColor = TabColor, DefaultCredId = DefaultCredId, Port = Port,
        Console = Console, Compression = Compression, UseMultimon = UseMultimon,
        DisableCredSspSupport = DisableCredSspSupport, DisplayConnBar = DisplayConnBar, ClipBoard = ClipBoard,
        Printer = Printer, Serial = Serial, LocalDrives = LocalDrives,
        PlugAndPlayDevices = PlugAndPlayDevices, SmartCard = SmartCard, DesktopBackground = DesktopBackground,
        WindowDrag = WindowDrag, Themes = Themes, BitmapCaching = BitmapCaching,
        ReconnectIfDropped = ReconnectIfDropped, DirectX = DirectX, DesktopComposition = DesktopComposition,
        SmartSizing = SmartSizing, FontSmoothing = FontSmoothing, RemoteAudio = RemoteAudio,
        RemoteAudioRecording = RemoteAudioRecording, KeyboardMode = KeyboardMode,
        RDPColorDepth = RDPColorDepth, TSGUsageMethod = TSGUsageMethod, TSGServerName = TSGServerName,
        TSGBypass = TSGBypass, TSGCredId = TSGCredId, TSGCredMode = TSGCredMode,
        AuthenticationLevel = AuthenticationLevel, UseStartProgram = UseStartProgram,
        StartProgram = StartProgram, WorkDir = WorkDir, ICAPort = ICAPort, ICAEncryption = ICAEncryption,
        ICALocalDrives = ICALocalDrives, ICAPrinter = ICAPrinter, ICALPTPort = ICALPTPort,
        ICACOMPort = ICACOMPort, ICASmartSizing = ICASmartSizing, ICACompression = ICACompression,
        ICABitmapCaching = ICABitmapCaching, ICAQueue = ICAQueue,
        ICASessionReliability = ICASessionReliability, ICARemoteAudio = ICARemoteAudio,
        ICAColorDepth = ICAColorDepth, VNCPort = VNCPort, VNCAuthentication = VNCAuthentication,
        VNCEncoding = VNCEncoding, VNCCopyRect = VNCCopyRect, VNCSharedConnection = VNCSharedConnection,
        VNCViewOnly = VNCViewOnly, VNCCursor = VNCCursor, VNCCursorShape = VNCCursorShape,
        VNCAutoSizeMode = VNCAutoSizeMode, VNCCustomCompression = VNCCustomCompression,
        VNCCustomCompressionValue = VNCCustomCompressionValue, VNCJPEGCompression = VNCJPEGCompression,
        VNCJPEGCompressionValue = VNCJPEGCompressionValue, VNCEnable8BitColor = VNCEnable8BitColor,
        VNCEmulate3Button = VNCEmulate3Button, VNCSwapButtons = VNCSwapButtons, VNCClipboard = VNCClipboard,
        VNCProxyType = VNCProxyType, VNCProxyIP = VNCProxyIP, VNCProxyPort = VNCProxyPort,
        VNCProxyCredId = VNCProxyCredId, VNCDSMKeyStorage = VNCDSMKeyStorage, VNCDSMKeyPath = VNCDSMKeyPath,
        VNCDSMKeyHex = VNCDSMKeyHex, SSHPuTTYSession = SSHPuTTYSession, SSHPort = SSHPort,
        SSHCompression = SSHCompression, TelnetPuTTYSession = TelnetPuTTYSession, TelnetPort = TelnetPort,
        ExtAppId = ExtAppId, ExtAppPort = ExtAppPort
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetCredentialTable(Id INT, LastUpdate DATETIME, LastUpdateBy VARCHAR(100), Name VARCHAR(255),
    Description LONGTEXT, UserName VARCHAR(255), Domain VARCHAR(255), PasswordPrompt BOOLEAN, UseLocalComputer BOOLEAN,
    Password LONGTEXT, Private BOOLEAN, OwnerName VARCHAR(255))
    INSERT INTO vRDCredential SET Id = Id, LastUpdate = LastUpdate, LastUpdateBy = LastUpdateBy, Name = Name,
        Description = Description, UserName = UserName, Domain = Domain, PasswordPrompt = PasswordPrompt,
        UseLocalComputer = UseLocalComputer, Password = Password, Private = Private, OwnerName = OwnerName
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetFolderTable(Id INT, LastUpdate DATETIME, LastUpdateBy VARCHAR(100), Name VARCHAR(255),
    Description LONGTEXT, DefaultCredId INT, FolderType INT, ImageId VARCHAR(40), TabColorStyle INT, TabColor VARCHAR(20),
    SynchType INT, SynchMethod INT, SynchCredId INT, SynchField VARCHAR(100), SynchSource VARCHAR(500), SynchExclude LONGTEXT,
    SynchDeleteOption INT, SynchStructure BOOLEAN, ExternalIdent VARCHAR(100))
    INSERT INTO vRDFolder SET Id = Id, LastUpdate = LastUpdate, LastUpdateBy = LastUpdateBy, Name = Name,
        Description = Description, DefaultCredId = DefaultCredId, FolderType = FolderType, ImageId = ImageId,
        TabColorStyle = TabColorStyle, TabColor = TabColor, SynchType = SynchType, SynchMethod = SynchMethod,
        SynchCredId = SynchCredId, SynchField = SynchField, SynchSource = SynchSource, SynchExclude = SynchExclude,
        SynchDeleteOption = SynchDeleteOption, SynchStructure = SynchStructure, ExternalIdent = ExternalIdent
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetCredPlaceTable(HostId INT, UserName VARCHAR(255), CredUsage INT, CredId INT)
    INSERT INTO vRDCredPlace (HostId, UserName, CredUsage, CredId) VALUES (HostId, UserName, CredUsage, CredId)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetHistoryTable(Id INT, ConnectionName VARCHAR(255), ServerName VARCHAR(255),
    UserName VARCHAR(255), Protocol INT, ClientName VARCHAR(255), ConsoleUser VARCHAR(255), Disconnect BOOLEAN, ConnectionDate DATETIME)
    INSERT INTO vRDHistory (Id, ConnectionName, ServerName, UserName, Protocol, ClientName, ConsoleUser, Disconnect, ConnectionDate)
    VALUES (Id, ConnectionName, ServerName, UserName, Protocol, ClientName, ConsoleUser, Disconnect, ConnectionDate)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetExternalApplicationTable(Id INT, DisplayName VARCHAR(255), FileName VARCHAR(500),
    Arguments VARCHAR(255), ImageId VARCHAR(40), WaitForExit BOOLEAN, TryToIntegrate BOOLEAN, UseShellExecute BOOLEAN,
    MinimumWaitIntegrate INT, MaximumWaitIntegrate INT, MaximumWaitExit INT, WorkDir VARCHAR(255))
    INSERT INTO vRDExternalApplication SET Id = Id, DisplayName = DisplayName, FileName = FileName,
        Arguments = Arguments, ImageId = ImageId, WaitForExit = WaitForExit, TryToIntegrate = TryToIntegrate,
        UseShellExecute = UseShellExecute, MinimumWaitIntegrate = MinimumWaitIntegrate,
        MaximumWaitIntegrate = MaximumWaitIntegrate, MaximumWaitExit = MaximumWaitExit, WorkDir = WorkDir
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetLogbookTable(ServerId INT, LogId INT, Username VARCHAR(100), Details VARCHAR(500), LogDateTime DATETIME)
    INSERT INTO vRDLogbook (ServerId, LogId, Username, Details, LogDateTime) VALUES (ServerId, LogId, Username, Details, LogDateTime)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreConfigTable(ConfigKey VARCHAR(100), Username VARCHAR(150), ConfigValue LONGTEXT)
    INSERT INTO vConsoleConfig (ConfigKey, Username, ConfigValue) VALUES (ConfigKey, Username, ConfigValue)
    ON DUPLICATE KEY UPDATE ConfigValue = VALUES(ConfigValue)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreFilesTable(FileType INT, FileId VARCHAR(100), FileData LONGBLOB)
    INSERT INTO vConsoleFiles (FileType, FileId, FileData) VALUES (FileType, FileId, FileData)
    ON DUPLICATE KEY UPDATE FileData = VALUES(FileData)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetIndexTableOrderTable(Id INT, OrderNum INT)
    INSERT INTO vRDIndexTableOrder (Id, OrderNum) VALUES (Id, OrderNum)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSetIndexTableSortTable(Id INT, UserName VARCHAR(255), SortAlpha BOOLEAN)
    INSERT INTO vRDIndexTableSort (Id, UserName, SortAlpha) VALUES (Id, UserName, SortAlpha)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSecurityGroups(GroupId INT, Groupname VARCHAR(100), Description VARCHAR(255))
    INSERT INTO vConsoleSecurityGroups (GroupId, Groupname, Description) VALUES (GroupId, Groupname, Description)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSecurityGroupUsers(UserId INT, GroupId INT, SID VARCHAR(100), Domain VARCHAR(50),
    Username VARCHAR(100), Type INT)
    INSERT INTO vConsoleSecurityGroupUsers (UserId, GroupId, SID, Domain, Username, Type) VALUES (UserId, GroupId, SID, Domain, Username, Type)
GO

CREATE OR REPLACE PROCEDURE vRDRestoreSecurityGroupAssignments(DataId INT, ObjectType INT, ExternalId VARCHAR(100), GroupId INT,
    SecurityIdent VARCHAR(100))
    INSERT INTO vConsoleSecurityIdents (DataId, ObjectType, ExternalId, GroupId, SecurityIdent) VALUES (DataId, ObjectType, ExternalId, GroupId, SecurityIdent)
GO
