-- Stored procedures of the vVE module (MariaDB). InstallDb runs this file batch by batch; a line
-- holding only GO ends a batch. Parameters carry the names the code binds (@Name -> Name), so
-- columns are always written with their table alias.

-- settings of one object

-- All columns of the one table, with ID as key, so that the caller can write the rows back.
CREATE OR REPLACE PROCEDURE vVEGetSettings(ObjectID INT, Type INT)
    SELECT s.ID, s.ObjectID, s.VEType, s.SettingID, s.SettingValue, s.Modified, s.ModifiedFrom
    FROM vVESettings s WHERE s.ObjectID = ObjectID AND s.VEType = Type
    ORDER BY s.ID
GO

CREATE OR REPLACE PROCEDURE vVESetSetting(ObjectID INT, Type INT, SettingID INT, SettingValue LONGTEXT, Modifier VARCHAR(150))
BEGIN
    IF EXISTS (SELECT 1 FROM vVESettings s WHERE s.ObjectID = ObjectID AND s.VEType = Type AND s.SettingID = SettingID) THEN
        UPDATE vVESettings s SET s.SettingValue = SettingValue, s.Modified = NOW(), s.ModifiedFrom = Modifier
        WHERE s.ObjectID = ObjectID AND s.VEType = Type AND s.SettingID = SettingID;
    ELSE
        INSERT INTO vVESettings (ObjectID, VEType, SettingID, SettingValue, Modified, ModifiedFrom)
        VALUES (ObjectID, Type, SettingID, SettingValue, NOW(), Modifier);
    END IF;
END
GO

CREATE OR REPLACE PROCEDURE vVECopySettings(SourceID INT, NewID INT, Modifier VARCHAR(150))
    INSERT INTO vVESettings (ObjectID, VEType, SettingID, SettingValue, Modified, ModifiedFrom)
    SELECT NewID, s.VEType, s.SettingID, s.SettingValue, NOW(), Modifier
    FROM vVESettings s WHERE s.ObjectID = SourceID ORDER BY s.ID
GO

CREATE OR REPLACE PROCEDURE vVEDeleteSettings(ObjectID INT, Type INT)
    DELETE s FROM vVESettings s WHERE s.ObjectID = ObjectID AND s.VEType = Type
GO

-- The module is in use while settings of its environment type are kept.
CREATE OR REPLACE PROCEDURE vVECheckInUse(INOUT InUse INT, VEType INT)
    SET InUse = (SELECT COUNT(*) FROM vVESettings s WHERE s.VEType = VEType)
GO

-- objects with their settings

-- ObjectType is the environment type of the settings here (the caller passes it under that name).
CREATE OR REPLACE PROCEDURE vVEGetObjectWithSettings(ObjectID INT, ObjectType INT)
    SELECT d.Name, s.SettingID, s.SettingValue
    FROM vConsoleDataItems d JOIN vVESettings s ON s.ObjectID = d.Id AND s.VEType = ObjectType
    WHERE d.Id = ObjectID
    ORDER BY s.ID
GO

CREATE OR REPLACE PROCEDURE vVEGetObjects(ObjectType INT)
    SELECT d.Id AS DataItemID, d.Name FROM vConsoleDataItems d WHERE d.ObjectType = ObjectType ORDER BY d.Name
GO

CREATE OR REPLACE PROCEDURE vVEGetSettings4Objects(ObjectType INT)
    SELECT s.ObjectID, s.SettingID, s.SettingValue
    FROM vVESettings s JOIN vConsoleDataItems d ON d.Id = s.ObjectID
    WHERE d.ObjectType = ObjectType
    ORDER BY s.ObjectID, s.ID
GO

-- The first item of the folder type that holds the templates.
CREATE OR REPLACE PROCEDURE vVEGetParentTemplateFolderID(ObjectType INT)
    SELECT d.Id FROM vConsoleDataItems d WHERE d.ObjectType = ObjectType ORDER BY d.Id LIMIT 1
GO

-- The machines of an environment assigned to vCC objects: the objects whose settings name the
-- environment (ClientServerEnvironmentID 201) and a machine (ClientServerVMIdentifier 202).
CREATE OR REPLACE PROCEDURE vVEGetAssignedVirtualMachines(EnvironmentID INT)
    SELECT EnvironmentID AS EnvironmentID, m.SettingValue AS VMIdentifier, d.Name
    FROM vVESettings e
    JOIN vVESettings m ON m.ObjectID = e.ObjectID AND m.VEType = e.VEType AND m.SettingID = 202
    JOIN vConsoleDataItems d ON d.Id = e.ObjectID
    WHERE e.SettingID = 201 AND e.SettingValue = CAST(EnvironmentID AS CHAR)
    ORDER BY d.Name
GO

-- session accounts

CREATE OR REPLACE PROCEDURE vVESetSessionAccount(EnvironmentID INT, Identity VARCHAR(255), Username VARCHAR(500), Accountword VARCHAR(500))
    INSERT INTO vVESessionAccounts (EnvironmentID, Identity, Username, Accountword)
    VALUES (EnvironmentID, Identity, Username, Accountword)
    ON DUPLICATE KEY UPDATE Username = VALUES(Username), Accountword = VALUES(Accountword)
GO

-- Both stay NULL when the user keeps no account for the environment.
CREATE OR REPLACE PROCEDURE vVEGetSessionAccount(EnvironmentID INT, Identity VARCHAR(255), OUT Username VARCHAR(500), OUT Accountword VARCHAR(500))
BEGIN
    SET Username = (SELECT a.Username FROM vVESessionAccounts a WHERE a.EnvironmentID = EnvironmentID AND a.Identity = Identity);
    SET Accountword = (SELECT a.Accountword FROM vVESessionAccounts a WHERE a.EnvironmentID = EnvironmentID AND a.Identity = Identity);
END
GO
