-- Tables of the vVE module (MariaDB). InstallDb runs this file batch by batch; a line holding only
-- GO ends a batch. The objects the settings belong to are the vCC data items (vConsoleDataItems).

-- The settings of an object, one row a setting (VESettings) under the type of its virtual
-- environment (VirtualEnvironmentType); a setting may stand in several rows (the run-once commands).
CREATE TABLE IF NOT EXISTS vVESettings (
    ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    ObjectID INT NOT NULL,
    VEType INT NOT NULL,
    SettingID INT NOT NULL,
    SettingValue LONGTEXT NULL,
    Modified DATETIME NULL,
    ModifiedFrom VARCHAR(150) NOT NULL DEFAULT '',
    KEY (ObjectID, VEType),
    KEY (SettingID)
)
GO

-- The account a user (Identity) works with in an environment; the password comes as the caller
-- gives it.
CREATE TABLE IF NOT EXISTS vVESessionAccounts (
    EnvironmentID INT NOT NULL,
    Identity VARCHAR(255) NOT NULL,
    Username VARCHAR(500) NULL,
    Accountword VARCHAR(500) NULL,
    PRIMARY KEY (EnvironmentID, Identity)
)
GO
