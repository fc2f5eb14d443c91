-- Stored procedures of the vCC core (MariaDB). InstallDb runs this file batch by batch; a line
-- holding only GO ends a batch. Parameters carry the names the code binds (@Name -> Name), so
-- columns are always written with their table alias.

-- configuration

CREATE OR REPLACE PROCEDURE vConsoleGetCurrentDate()
    SELECT NOW() AS CurrentDate
GO

CREATE OR REPLACE PROCEDURE vConsoleGetConfigTableDate()
    SELECT t.CREATE_TIME AS ConfigTableDate FROM information_schema.TABLES t
    WHERE t.TABLE_SCHEMA = DATABASE() AND t.TABLE_NAME = 'vConsoleConfig'
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectConfiguration(Username VARCHAR(150))
    SELECT c.ConfigKey, c.ConfigValue, c.Username FROM vConsoleConfig c
    WHERE c.Username = '' OR c.Username = Username
    ORDER BY c.Username
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectConfigValue(ConfigKey VARCHAR(100), Username VARCHAR(150))
    SELECT c.ConfigValue FROM vConsoleConfig c
    WHERE c.ConfigKey = ConfigKey AND (c.Username = '' OR c.Username = Username)
    ORDER BY c.Username DESC LIMIT 1
GO

CREATE OR REPLACE PROCEDURE vConsoleSaveConfigValue(ConfigKey VARCHAR(100), ConfigValue LONGTEXT, Username VARCHAR(150))
    INSERT INTO vConsoleConfig (ConfigKey, Username, ConfigValue) VALUES (ConfigKey, Username, ConfigValue)
    ON DUPLICATE KEY UPDATE ConfigValue = VALUES(ConfigValue)
GO

-- modules

CREATE OR REPLACE PROCEDURE vConsoleSelectCustomModules()
    SELECT m.ModuleId, m.DllName FROM vConsoleModules m WHERE m.IsCustom ORDER BY m.ModuleId
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectDeactivatedModules()
    SELECT m.ModuleId, CASE WHEN m.IsCustom THEN m.DllName ELSE m.ModuleName END AS ModuleName
    FROM vConsoleModules m WHERE m.Deactivated ORDER BY m.ModuleId
GO

CREATE OR REPLACE PROCEDURE vConsoleRegisterModuleVersion(ModuleId INT, Version VARCHAR(50))
    INSERT INTO vConsoleModuleVersions (ModuleId, Version, InstallDate) VALUES (ModuleId, Version, NOW())
    ON DUPLICATE KEY UPDATE Version = VALUES(Version), InstallDate = VALUES(InstallDate)
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectModuleVersion(ModuleId INT)
    SELECT v.Version FROM vConsoleModuleVersions v WHERE v.ModuleId = ModuleId
GO

-- data items

CREATE OR REPLACE PROCEDURE vConsoleSelectDataItemById(Id INT)
    SELECT d.* FROM vConsoleDataItems d WHERE d.Id = Id
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectDataItemByName(ObjectType INT, Name VARCHAR(255))
    SELECT d.* FROM vConsoleDataItems d WHERE d.ObjectType = ObjectType AND d.Name = Name ORDER BY d.Id
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectDataItems(ObjectType INT, ParentId INT)
    SELECT d.* FROM vConsoleDataItems d WHERE d.ObjectType = ObjectType AND d.ParentId = ParentId ORDER BY d.Name
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectDataItemsByType(ObjectType INT)
    SELECT d.* FROM vConsoleDataItems d WHERE d.ObjectType = ObjectType ORDER BY d.Name
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectDataItemsByTypeAndTabPage(ObjectType INT, TabPageType INT)
    SELECT d.* FROM vConsoleDataItems d
    WHERE d.ObjectType = ObjectType
      AND EXISTS (SELECT 1 FROM vConsoleDataItemTabPages t WHERE t.DataId = d.Id AND t.TabPageType = TabPageType)
    ORDER BY d.Name
GO

CREATE OR REPLACE PROCEDURE vConsoleInsertDataItem(INOUT Id INT, ParentId INT, ObjectType INT, Name VARCHAR(255),
    Description VARCHAR(4000), ExternalId VARCHAR(100), ExtraTag VARCHAR(255), TemplateId INT, Username VARCHAR(150))
BEGIN
    INSERT INTO vConsoleDataItems (ParentId, ObjectType, Name, Description, ExternalId, ExtraTag, TemplateId, LastUpdate, LastUpdateBy)
    VALUES (ParentId, ObjectType, Name, Description, ExternalId, ExtraTag, TemplateId, NOW(), Username);
    SET Id = LAST_INSERT_ID();
END
GO

CREATE OR REPLACE PROCEDURE vConsoleUpdateDataItem(Id INT, ParentId INT, ObjectType INT, Name VARCHAR(255),
    Description VARCHAR(4000), ExternalId VARCHAR(100), ExtraTag VARCHAR(255), TemplateId INT, Username VARCHAR(150))
    UPDATE vConsoleDataItems d
    SET d.ParentId = ParentId, d.ObjectType = ObjectType, d.Name = Name, d.Description = Description, d.ExternalId = ExternalId,
        d.ExtraTag = ExtraTag, d.TemplateId = TemplateId, d.LastUpdate = NOW(), d.LastUpdateBy = Username
    WHERE d.Id = Id
GO

-- The item goes with everything kept for it, all or nothing.
CREATE OR REPLACE PROCEDURE vConsoleDeleteDataItem(Id INT)
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION BEGIN ROLLBACK; RESIGNAL; END;
    START TRANSACTION;
    DELETE t FROM vConsoleDataItemTabPages t WHERE t.DataId = Id;
    DELETE h FROM vConsoleDynamicHideObjectTypes h WHERE h.DataId = Id;
    DELETE e FROM vConsoleDataItemExtensions e WHERE e.DataId = Id;
    DELETE l FROM vConsoleLocks l WHERE l.DataId = Id;
    DELETE s FROM vConsoleSecurityIdents s WHERE s.DataId = Id;
    DELETE d FROM vConsoleDataItems d WHERE d.Id = Id;
    COMMIT;
END
GO

CREATE OR REPLACE PROCEDURE vConsoleUpdateDataItemImageId(Id INT, ImageId INT)
    UPDATE vConsoleDataItems d SET d.ImageId = ImageId WHERE d.Id = Id
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectObjectAmount()
    SELECT COUNT(*) AS Amount FROM vConsoleDataItems
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectObjectTypeAmount(ObjectType INT)
    SELECT COUNT(*) AS Amount FROM vConsoleDataItems d WHERE d.ObjectType = ObjectType
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectDataItemTabPages(Id INT)
    SELECT t.TabPageType, t.TemplateId, t.VersionId, t.RoleId FROM vConsoleDataItemTabPages t WHERE t.DataId = Id
GO

CREATE OR REPLACE PROCEDURE vConsoleInsertDataItemTabPage(Id INT, TabPageType INT, TemplateId INT, VersionId INT, RoleId INT)
    INSERT IGNORE INTO vConsoleDataItemTabPages (DataId, TabPageType, TemplateId, VersionId, RoleId)
    VALUES (Id, TabPageType, TemplateId, VersionId, RoleId)
GO

CREATE OR REPLACE PROCEDURE vConsoleDeleteDataItemTabPage(Id INT, TabPageType INT, TemplateId INT, VersionId INT, RoleId INT)
    DELETE t FROM vConsoleDataItemTabPages t
    WHERE t.DataId = Id AND t.TabPageType = TabPageType AND t.TemplateId = TemplateId AND t.VersionId = VersionId AND t.RoleId = RoleId
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectDynamicHideObjectTypes(Id INT)
    SELECT h.ObjectType FROM vConsoleDynamicHideObjectTypes h WHERE h.DataId = Id
GO

CREATE OR REPLACE PROCEDURE vConsoleInsertDynamicHideObjectType(Id INT, ObjectType INT)
    INSERT IGNORE INTO vConsoleDynamicHideObjectTypes (DataId, ObjectType) VALUES (Id, ObjectType)
GO

CREATE OR REPLACE PROCEDURE vConsoleDeleteDynamicHideObjectTypes(Id INT)
    DELETE h FROM vConsoleDynamicHideObjectTypes h WHERE h.DataId = Id
GO

-- Values: "a,b," (each value followed by a comma).
CREATE OR REPLACE PROCEDURE vConsoleSetDataItemExtensions(DataId INT, ExtensionType INT, `Values` VARCHAR(4000))
BEGIN
    DECLARE rest VARCHAR(4000) DEFAULT `Values`;
    DECLARE pos INT;
    DECLARE EXIT HANDLER FOR SQLEXCEPTION BEGIN ROLLBACK; RESIGNAL; END;
    START TRANSACTION;
    DELETE e FROM vConsoleDataItemExtensions e WHERE e.DataId = DataId AND e.ExtensionType = ExtensionType;
    SET pos = LOCATE(',', rest);
    WHILE pos > 0 DO
        IF pos > 1 THEN
            INSERT INTO vConsoleDataItemExtensions (DataId, ExtensionType, ExtensionValue) VALUES (DataId, ExtensionType, LEFT(rest, pos - 1));
        END IF;
        SET rest = SUBSTRING(rest, pos + 1);
        SET pos = LOCATE(',', rest);
    END WHILE;
    COMMIT;
END
GO

-- locks

CREATE OR REPLACE PROCEDURE vConsoleSelectItemLock(DataId INT, ObjectType INT)
    SELECT l.LockId, l.LockedBy, l.LockedDateTime FROM vConsoleLocks l
    WHERE l.DataId = DataId AND l.ObjectType = ObjectType ORDER BY l.LockId LIMIT 1
GO

-- Result 0: the item is locked (Locked) or unlocked for the user; 1: another user holds the lock.
CREATE OR REPLACE PROCEDURE vConsoleUpdateItemLock(DataId INT, ObjectType INT, Locked BOOLEAN, Username VARCHAR(150), INOUT Result INT)
BEGIN
    IF EXISTS (SELECT 1 FROM vConsoleLocks l WHERE l.DataId = DataId AND l.ObjectType = ObjectType AND l.LockedBy <> Username) THEN
        SET Result = 1;
    ELSE
        SET Result = 0;
        IF Locked THEN
            IF NOT EXISTS (SELECT 1 FROM vConsoleLocks l WHERE l.DataId = DataId AND l.ObjectType = ObjectType) THEN
                INSERT INTO vConsoleLocks (DataId, ObjectType, LockedBy, LockedDateTime) VALUES (DataId, ObjectType, Username, NOW());
            END IF;
        ELSE
            DELETE l FROM vConsoleLocks l WHERE l.DataId = DataId AND l.ObjectType = ObjectType;
        END IF;
    END IF;
END
GO

CREATE OR REPLACE PROCEDURE vConsoleUnlockItem(DataId INT, ObjectType INT, ExternalId VARCHAR(100))
    DELETE l FROM vConsoleLocks l WHERE l.DataId = DataId AND l.ObjectType = ObjectType AND l.ExternalId = ExternalId
GO

CREATE OR REPLACE PROCEDURE vConsoleDeleteLock(LockId INT)
    DELETE l FROM vConsoleLocks l WHERE l.LockId = LockId
GO

-- Locks of the given type on the items below the parent, at any depth.
CREATE OR REPLACE PROCEDURE vConsoleSelectLocksForParent(ParentId INT, ObjectType INT)
    WITH RECURSIVE below (Id) AS (
        SELECT d.Id FROM vConsoleDataItems d WHERE d.ParentId = ParentId
        UNION SELECT d.Id FROM vConsoleDataItems d JOIN below b ON d.ParentId = b.Id)
    SELECT l.LockId, l.DataId, l.LockedBy, l.LockedDateTime FROM vConsoleLocks l JOIN below b ON l.DataId = b.Id
    WHERE l.ObjectType = ObjectType
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectAllLocks()
    SELECT l.LockId, l.DataId, d.Name, l.ObjectType, l.LockedBy, l.LockedDateTime
    FROM vConsoleLocks l LEFT JOIN vConsoleDataItems d ON d.Id = l.DataId ORDER BY l.LockedDateTime
GO

-- logs

CREATE OR REPLACE PROCEDURE vConsoleInsertChangeLog(DataId INT, ItemName VARCHAR(255), ObjectType INT, ExternalId VARCHAR(100),
    TopicType INT, ModuleType INT, Action INT, ResourceKey VARCHAR(255), Details VARCHAR(4000), Username VARCHAR(150))
    INSERT INTO vConsoleLogs (LogType, LogDate, Username, DataId, ItemName, ObjectType, ExternalId, TopicType, ModuleType, Action, ResourceKey, Details)
    VALUES (0, NOW(), Username, DataId, ItemName, ObjectType, ExternalId, TopicType, ModuleType, Action, ResourceKey, Details)
GO

CREATE OR REPLACE PROCEDURE vConsoleInsertSecurityLog(Username VARCHAR(150), Action INT, Successful BOOLEAN, Machine VARCHAR(100))
    INSERT INTO vConsoleLogs (LogType, LogDate, Username, Action, Successful, Machine)
    VALUES (2, NOW(), Username, Action, Successful, Machine)
GO

CREATE OR REPLACE PROCEDURE vConsoleInsertErrorLog(Username VARCHAR(150), Machine VARCHAR(100), Source VARCHAR(100),
    Message TEXT, Details TEXT)
    INSERT INTO vConsoleLogs (LogType, LogDate, Username, Machine, Source, Message, Details)
    VALUES (1, NOW(), Username, Machine, Source, LEFT(Message, 4000), LEFT(Details, 4000))
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectLogs(LogType INT)
    SELECT l.LogId, l.LogDate, l.Username, l.Machine, l.DataId, l.ItemName, l.ObjectType, l.ExternalId, l.TopicType, l.ModuleType,
           l.Action, l.Successful, l.ResourceKey, l.Source, l.Message, l.Details
    FROM vConsoleLogs l WHERE l.LogType = LogType ORDER BY l.LogDate DESC, l.LogId DESC
GO

-- Days > 0: removes the entries older than Days days; Days 0: all but the newest MaxEntries.
-- A user name limits it to that user's entries.
CREATE OR REPLACE PROCEDURE vConsoleDeleteHistoryLogs(LogType INT, Days INT, MaxEntries INT, Username VARCHAR(150))
BEGIN
    DECLARE lastKept INT DEFAULT 0;
    IF Days > 0 THEN
        DELETE l FROM vConsoleLogs l
        WHERE l.LogType = LogType AND (Username = '' OR l.Username = Username) AND l.LogDate < NOW() - INTERVAL Days DAY;
    ELSE
        SELECT MIN(k.LogId) INTO lastKept FROM (
            SELECT l.LogId FROM vConsoleLogs l WHERE l.LogType = LogType AND (Username = '' OR l.Username = Username)
            ORDER BY l.LogId DESC LIMIT MaxEntries) k;
        DELETE l FROM vConsoleLogs l
        WHERE l.LogType = LogType AND (Username = '' OR l.Username = Username) AND l.LogId < IFNULL(lastKept, 2147483647);
    END IF;
END
GO

-- user settings

CREATE OR REPLACE PROCEDURE vConsoleSelectUserSettings(Username VARCHAR(150), SettingType INT)
    SELECT s.UserSetting1, s.UserSetting2, s.UserSetting3, s.UserSetting4, s.UserSetting5 FROM vConsoleUserSettings s
    WHERE s.Username = Username AND s.SettingType = SettingType
GO

CREATE OR REPLACE PROCEDURE vConsoleSaveUserSettings(Username VARCHAR(150), SettingType INT, UserSetting1 INT, UserSetting2 INT,
    UserSetting3 INT, UserSetting4 VARCHAR(4000), UserSetting5 DATETIME)
    INSERT INTO vConsoleUserSettings (Username, SettingType, UserSetting1, UserSetting2, UserSetting3, UserSetting4, UserSetting5)
    VALUES (Username, SettingType, UserSetting1, UserSetting2, UserSetting3, UserSetting4, UserSetting5)
    ON DUPLICATE KEY UPDATE UserSetting1 = VALUES(UserSetting1), UserSetting2 = VALUES(UserSetting2), UserSetting3 = VALUES(UserSetting3),
        UserSetting4 = VALUES(UserSetting4), UserSetting5 = VALUES(UserSetting5)
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectUserTreeState(Username VARCHAR(150), TopicType INT)
    SELECT s.TreeState FROM vConsoleUserTreeState s WHERE s.Username = Username AND s.TopicType = TopicType
GO

CREATE OR REPLACE PROCEDURE vConsoleSaveUserTreeState(Username VARCHAR(150), TopicType INT, TreeState LONGTEXT)
    INSERT INTO vConsoleUserTreeState (Username, TopicType, TreeState) VALUES (Username, TopicType, TreeState)
    ON DUPLICATE KEY UPDATE TreeState = VALUES(TreeState)
GO

-- files

CREATE OR REPLACE PROCEDURE vConsoleSelectFile(FileType INT, FileId VARCHAR(100))
    SELECT f.FileId, f.FileData FROM vConsoleFiles f WHERE f.FileType = FileType AND f.FileId = FileId
GO

CREATE OR REPLACE PROCEDURE vConsoleSaveFile(FileType INT, FileId VARCHAR(100), FileData LONGBLOB)
    INSERT INTO vConsoleFiles (FileType, FileId, FileData) VALUES (FileType, FileId, FileData)
    ON DUPLICATE KEY UPDATE FileData = VALUES(FileData)
GO

-- security

CREATE OR REPLACE PROCEDURE vConsoleSecurityAddGroup(INOUT GroupId INT, Groupname VARCHAR(100), Description VARCHAR(255))
BEGIN
    INSERT INTO vConsoleSecurityGroups (Groupname, Description) VALUES (Groupname, Description);
    SET GroupId = LAST_INSERT_ID();
END
GO

CREATE OR REPLACE PROCEDURE vConsoleSecurityUpdateGroup(GroupId INT, Groupname VARCHAR(100), Description VARCHAR(255))
    UPDATE vConsoleSecurityGroups g SET g.Groupname = Groupname, g.Description = Description WHERE g.GroupId = GroupId
GO

CREATE OR REPLACE PROCEDURE vConsoleSecurityDeleteGroup(GroupId INT)
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION BEGIN ROLLBACK; RESIGNAL; END;
    START TRANSACTION;
    DELETE s FROM vConsoleSecurityIdents s WHERE s.GroupId = GroupId;
    DELETE u FROM vConsoleSecurityGroupUsers u WHERE u.GroupId = GroupId;
    DELETE g FROM vConsoleSecurityGroups g WHERE g.GroupId = GroupId;
    COMMIT;
END
GO

CREATE OR REPLACE PROCEDURE vConsoleSecurityAddGroupUser(GroupId INT, INOUT UserId INT, SID VARCHAR(100), Domain VARCHAR(50),
    Username VARCHAR(100), Type INT)
BEGIN
    INSERT INTO vConsoleSecurityGroupUsers (GroupId, SID, Domain, Username, Type) VALUES (GroupId, SID, Domain, Username, Type);
    SET UserId = LAST_INSERT_ID();
END
GO

CREATE OR REPLACE PROCEDURE vConsoleSecurityDeleteGroupUser(GroupId INT, UserId INT)
    DELETE u FROM vConsoleSecurityGroupUsers u WHERE u.GroupId = GroupId AND u.UserId = UserId
GO

-- One row a group member, one row with empty user columns for a group without members.
CREATE OR REPLACE PROCEDURE vConsoleSelectAllSecurityGroups()
    SELECT g.GroupId, g.Groupname, g.Description, u.UserId, u.Domain, u.SID, u.Username
    FROM vConsoleSecurityGroups g LEFT JOIN vConsoleSecurityGroupUsers u ON u.GroupId = g.GroupId
    ORDER BY g.GroupId, u.UserId
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectSecurityGroupAssignmentsForItem(DataId INT, ObjectType INT, ExternalId VARCHAR(100))
    SELECT s.GroupId, g.Groupname, s.SecurityIdent
    FROM vConsoleSecurityIdents s LEFT JOIN vConsoleSecurityGroups g ON g.GroupId = s.GroupId
    WHERE s.DataId = DataId AND s.ObjectType = ObjectType AND s.ExternalId = ExternalId ORDER BY s.GroupId
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectSecurityGroupAssignmentsForAllItems()
    SELECT s.DataId, s.GroupId, s.ObjectType, s.ExternalId, g.Groupname, s.SecurityIdent
    FROM vConsoleSecurityIdents s LEFT JOIN vConsoleSecurityGroups g ON g.GroupId = s.GroupId
    ORDER BY s.DataId, s.ObjectType, s.ExternalId, s.GroupId
GO

CREATE OR REPLACE PROCEDURE vConsoleSecurityDeleteGroupAssignmentsForItem(DataId INT, ObjectType INT, ExternalId VARCHAR(100), GroupId VARCHAR(11))
    DELETE s FROM vConsoleSecurityIdents s
    WHERE s.DataId = DataId AND s.ObjectType = ObjectType AND s.ExternalId = ExternalId AND s.GroupId = CAST(GroupId AS INT)
GO

CREATE OR REPLACE PROCEDURE vConsoleSelectSecurityIdentsForGroup(GroupId INT, DataId INT)
    SELECT s.SecurityIdent FROM vConsoleSecurityIdents s WHERE s.GroupId = GroupId AND s.DataId = DataId
GO

-- Replaces the group's permissions on the item, all or nothing. Idents: "a,b," (each ident
-- followed by a comma); empty keeps the group assigned without permissions.
CREATE OR REPLACE PROCEDURE vConsoleSecurityUpdateIdentsForGroup(DataId INT, ObjectType INT, ExternalId VARCHAR(100), GroupId INT, Idents VARCHAR(4000))
BEGIN
    DECLARE rest VARCHAR(4000) DEFAULT Idents;
    DECLARE pos INT;
    DECLARE EXIT HANDLER FOR SQLEXCEPTION BEGIN ROLLBACK; RESIGNAL; END;
    START TRANSACTION;
    DELETE s FROM vConsoleSecurityIdents s
    WHERE s.DataId = DataId AND s.ObjectType = ObjectType AND s.ExternalId = ExternalId AND s.GroupId = GroupId;
    IF rest NOT LIKE '%,%' THEN
        INSERT INTO vConsoleSecurityIdents (DataId, ObjectType, ExternalId, GroupId, SecurityIdent) VALUES (DataId, ObjectType, ExternalId, GroupId, '');
    END IF;
    SET pos = LOCATE(',', rest);
    WHILE pos > 0 DO
        INSERT INTO vConsoleSecurityIdents (DataId, ObjectType, ExternalId, GroupId, SecurityIdent) VALUES (DataId, ObjectType, ExternalId, GroupId, LEFT(rest, pos - 1));
        SET rest = SUBSTRING(rest, pos + 1);
        SET pos = LOCATE(',', rest);
    END WHILE;
    COMMIT;
END
GO

-- Sids: "'S-1-...','S-1-...'" (each SID in quotes, comma-separated).
CREATE OR REPLACE PROCEDURE vConsoleSecuritySelectGroupsForSids(Sids VARCHAR(3500))
    SELECT DISTINCT u.GroupId FROM vConsoleSecurityGroupUsers u
    WHERE u.SID <> '' AND FIND_IN_SET(CONCAT('''', u.SID, ''''), Sids) > 0
GO

-- Username: "domain\user", or the name alone for an internal user name.
CREATE OR REPLACE PROCEDURE vConsoleSecuritySelectGroupsForUsername(Username VARCHAR(150))
    SELECT DISTINCT u.GroupId FROM vConsoleSecurityGroupUsers u
    WHERE (u.Domain = '' AND u.Username = Username) OR CONCAT(u.Domain, '\\', u.Username) = Username
GO

CREATE OR REPLACE PROCEDURE vConsoleSecurityGetSingleUsernames()
    SELECT DISTINCT u.Username FROM vConsoleSecurityGroupUsers u WHERE u.Type = 2 ORDER BY u.Username
GO

-- reporting

CREATE OR REPLACE PROCEDURE vConsoleReportInsertServer(ServerId INT, ServerName VARCHAR(255))
    INSERT INTO vConsoleReportServers (ServerId, ServerName) VALUES (ServerId, ServerName)
    ON DUPLICATE KEY UPDATE ServerName = VALUES(ServerName)
GO

CREATE OR REPLACE PROCEDURE vConsoleReportInsertCommand(ServerName VARCHAR(255), CommandName VARCHAR(255), Command VARCHAR(4000),
    CommandType INT, ReturnCode INT, ReturnCodeDescription VARCHAR(4000), ExecutionTime DATETIME, Successful INT, PercentageStatus INT)
    INSERT INTO vConsoleReportCommands (ServerName, CommandName, Command, CommandType, ReturnCode, ReturnCodeDescription, ExecutionTime, Successful, PercentageStatus)
    VALUES (ServerName, CommandName, Command, CommandType, ReturnCode, ReturnCodeDescription, ExecutionTime, Successful, PercentageStatus)
GO

-- A planned command of the item; the server is the item's name.
CREATE OR REPLACE PROCEDURE vConsoleReportInsertPreviewCommand(DataId INT, Command VARCHAR(4000), CommandType INT, CommandName VARCHAR(255), ExecutionTime DATETIME)
    INSERT INTO vConsoleReportCommands (DataId, ServerName, CommandName, Command, CommandType, ExecutionTime, Preview)
    SELECT DataId, IFNULL((SELECT d.Name FROM vConsoleDataItems d WHERE d.Id = DataId), ''), CommandName, Command, CommandType, ExecutionTime, TRUE
GO

-- Updates the server's current command of that name and type.
CREATE OR REPLACE PROCEDURE vConsoleReportUpdateCommand(ServerName VARCHAR(255), CommandName VARCHAR(255), ReportingMode INT, CommandType INT,
    ReturnCode INT, ReturnCodeDescription VARCHAR(4000), ExecutionTime DATETIME, Successful INT, PercentageStatus INT)
    UPDATE vConsoleReportCommands c
    SET c.ReportingMode = ReportingMode, c.ReturnCode = ReturnCode, c.ReturnCodeDescription = ReturnCodeDescription,
        c.ExecutionTime = ExecutionTime, c.Successful = Successful, c.PercentageStatus = PercentageStatus
    WHERE c.ServerName = ServerName AND c.CommandName = CommandName AND c.CommandType = CommandType AND NOT c.History
GO

-- The server's commands so far become history.
CREATE OR REPLACE PROCEDURE vConsoleReportUpdateHistory(ServerName VARCHAR(255))
    UPDATE vConsoleReportCommands c SET c.History = TRUE WHERE c.ServerName = ServerName
GO

CREATE OR REPLACE PROCEDURE vConsoleReportInsertAlert(ServerId INT)
    INSERT IGNORE INTO vConsoleReportAlerts (ServerId) VALUES (ServerId)
GO

CREATE OR REPLACE PROCEDURE vConsoleReportUpdateAlert(ServerId INT, OSMessage INT, PackageMessage INT)
    UPDATE vConsoleReportAlerts a SET a.OSMessage = OSMessage, a.PackageMessage = PackageMessage WHERE a.ServerId = ServerId
GO

CREATE OR REPLACE PROCEDURE vConsoleReportDeleteAlert(ServerId INT)
    DELETE a FROM vConsoleReportAlerts a WHERE a.ServerId = ServerId
GO
