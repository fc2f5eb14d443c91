-- Tables of the vCC core (MariaDB). InstallDb runs this file batch by batch; a line holding only
-- GO ends a batch.

CREATE TABLE IF NOT EXISTS vConsoleConfig (
    ConfigKey VARCHAR(100) NOT NULL,
    Username VARCHAR(150) NOT NULL DEFAULT '',
    ConfigValue LONGTEXT NULL,
    PRIMARY KEY (ConfigKey, Username)
)
GO

-- A new database shows the security groups and keeps the security log.
INSERT IGNORE INTO vConsoleConfig (ConfigKey, Username, ConfigValue) VALUES
    ('GeneralUi_ShowOverviewGroup', '', 'True'), ('CoreActivateSecurityLog', '', 'True')
GO

CREATE TABLE IF NOT EXISTS vConsoleModules (
    ModuleId INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    ModuleName VARCHAR(255) NOT NULL DEFAULT '',
    DllName VARCHAR(255) NOT NULL DEFAULT '',
    IsCustom BOOLEAN NOT NULL DEFAULT FALSE,
    Deactivated BOOLEAN NOT NULL DEFAULT FALSE
)
GO

CREATE TABLE IF NOT EXISTS vConsoleModuleVersions (
    ModuleId INT NOT NULL PRIMARY KEY,
    Version VARCHAR(50) NOT NULL,
    InstallDate DATETIME NOT NULL
)
GO

CREATE TABLE IF NOT EXISTS vConsoleDataItems (
    Id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    ParentId INT NOT NULL DEFAULT 0,
    ObjectType INT NOT NULL,
    Name VARCHAR(255) NOT NULL,
    Description VARCHAR(4000) NOT NULL DEFAULT '',
    ExternalId VARCHAR(100) NOT NULL DEFAULT '',
    ExtraTag VARCHAR(255) NOT NULL DEFAULT '',
    TemplateId INT NOT NULL DEFAULT 0,
    ImageId INT NOT NULL DEFAULT 0,
    LastUpdate DATETIME NULL,
    LastUpdateBy VARCHAR(150) NOT NULL DEFAULT '',
    KEY (ParentId),
    KEY (ObjectType)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleDataItemTabPages (
    DataId INT NOT NULL,
    TabPageType INT NOT NULL,
    TemplateId INT NOT NULL DEFAULT 0,
    VersionId INT NOT NULL DEFAULT 0,
    RoleId INT NOT NULL DEFAULT 0,
    PRIMARY KEY (DataId, TabPageType, TemplateId, VersionId, RoleId)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleDynamicHideObjectTypes (
    DataId INT NOT NULL,
    ObjectType INT NOT NULL,
    PRIMARY KEY (DataId, ObjectType)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleDataItemExtensions (
    DataId INT NOT NULL,
    ExtensionType INT NOT NULL,
    ExtensionValue VARCHAR(255) NOT NULL,
    KEY (DataId, ExtensionType)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleLocks (
    LockId INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    DataId INT NOT NULL,
    ObjectType INT NOT NULL,
    ExternalId VARCHAR(100) NOT NULL DEFAULT '',
    LockedBy VARCHAR(150) NOT NULL,
    LockedDateTime DATETIME NOT NULL,
    KEY (DataId, ObjectType)
)
GO

-- One table for the three logs (LogType 0 change, 1 error, 2 security).
CREATE TABLE IF NOT EXISTS vConsoleLogs (
    LogId INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    LogType INT NOT NULL,
    LogDate DATETIME NOT NULL,
    Username VARCHAR(150) NOT NULL DEFAULT '',
    Machine VARCHAR(100) NOT NULL DEFAULT '',
    DataId INT NOT NULL DEFAULT 0,
    ItemName VARCHAR(255) NOT NULL DEFAULT '',
    ObjectType INT NOT NULL DEFAULT 0,
    ExternalId VARCHAR(100) NOT NULL DEFAULT '',
    TopicType INT NOT NULL DEFAULT 0,
    ModuleType INT NOT NULL DEFAULT 0,
    Action INT NOT NULL DEFAULT 0,
    Successful BOOLEAN NOT NULL DEFAULT TRUE,
    ResourceKey VARCHAR(255) NOT NULL DEFAULT '',
    Source VARCHAR(100) NOT NULL DEFAULT '',
    Message VARCHAR(4000) NOT NULL DEFAULT '',
    Details VARCHAR(4000) NOT NULL DEFAULT '',
    KEY (LogType, LogDate)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleUserSettings (
    Username VARCHAR(150) NOT NULL,
    SettingType INT NOT NULL,
    UserSetting1 INT NOT NULL DEFAULT 0,
    UserSetting2 INT NOT NULL DEFAULT 0,
    UserSetting3 INT NOT NULL DEFAULT 0,
    UserSetting4 VARCHAR(4000) NOT NULL DEFAULT '',
    UserSetting5 DATETIME NULL,
    PRIMARY KEY (Username, SettingType)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleUserTreeState (
    Username VARCHAR(150) NOT NULL,
    TopicType INT NOT NULL,
    TreeState LONGTEXT NULL,
    PRIMARY KEY (Username, TopicType)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleFiles (
    FileType INT NOT NULL,
    FileId VARCHAR(100) NOT NULL,
    FileData LONGBLOB NULL,
    PRIMARY KEY (FileType, FileId)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleSecurityGroups (
    GroupId INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    Groupname VARCHAR(100) NOT NULL,
    Description VARCHAR(255) NOT NULL DEFAULT ''
)
GO

-- Type: SecurityGroupUserTypes (0 Active Directory, 1 local account, 2 internal user name).
CREATE TABLE IF NOT EXISTS vConsoleSecurityGroupUsers (
    UserId INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    GroupId INT NOT NULL,
    SID VARCHAR(100) NOT NULL DEFAULT '',
    Domain VARCHAR(50) NOT NULL DEFAULT '',
    Username VARCHAR(100) NOT NULL DEFAULT '',
    Type INT NOT NULL DEFAULT 0,
    KEY (GroupId)
)
GO

-- The permissions (SecurityIdent) a group has on an item; a row with an empty SecurityIdent
-- assigns the group without any. DataId -1 with ObjectType 0 holds the global permissions.
CREATE TABLE IF NOT EXISTS vConsoleSecurityIdents (
    DataId INT NOT NULL,
    ObjectType INT NOT NULL,
    ExternalId VARCHAR(100) NOT NULL DEFAULT '',
    GroupId INT NOT NULL,
    SecurityIdent VARCHAR(100) NOT NULL DEFAULT '',
    KEY (DataId, ObjectType, ExternalId, GroupId)
)
GO

-- Reporting: the servers, the commands run on them (history: replaced by newer ones) and their alerts.
CREATE TABLE IF NOT EXISTS vConsoleReportServers (
    ServerId INT NOT NULL PRIMARY KEY,
    ServerName VARCHAR(255) NOT NULL
)
GO

CREATE TABLE IF NOT EXISTS vConsoleReportCommands (
    CommandId INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    DataId INT NOT NULL DEFAULT 0,
    ServerName VARCHAR(255) NOT NULL,
    CommandName VARCHAR(255) NOT NULL,
    Command VARCHAR(4000) NOT NULL DEFAULT '',
    CommandType INT NOT NULL DEFAULT 0,
    ReportingMode INT NOT NULL DEFAULT 0,
    ReturnCode INT NOT NULL DEFAULT 0,
    ReturnCodeDescription VARCHAR(4000) NOT NULL DEFAULT '',
    ExecutionTime DATETIME NULL,
    Successful INT NOT NULL DEFAULT 0,
    PercentageStatus INT NOT NULL DEFAULT 0,
    Preview BOOLEAN NOT NULL DEFAULT FALSE,
    History BOOLEAN NOT NULL DEFAULT FALSE,
    KEY (ServerName, CommandName)
)
GO

CREATE TABLE IF NOT EXISTS vConsoleReportAlerts (
    ServerId INT NOT NULL PRIMARY KEY,
    OSMessage INT NOT NULL DEFAULT 0,
    PackageMessage INT NOT NULL DEFAULT 0
)
GO
