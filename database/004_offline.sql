-- 004: the mobile ("offline") apps, the documents and images of the rows of the configured objects, and the push
-- messages of the mobile devices.
-- An app (sysOfflineApps) names the process that applies its synchronized rows (FullName) and, in RolesView, the
-- view of the mobile roles that lists the apps a user may use (blank: no list). Its forms, their properties, its
-- custom fields (JS functions and texts, IsText), its push settings and the image settings of its objects are what
-- sysOfflineAppConfig hands to the app. The result sets keep the key columns of their own tables (the program loads
-- them into a DataSet whose tables take the key columns as primary key).
CREATE TABLE IF NOT EXISTS sysOfflineApps (
  AppName varchar(100) NOT NULL PRIMARY KEY,
  FullName varchar(128) NULL,
  FallBackLogo varchar(1000) NOT NULL DEFAULT '',
  RolesView varchar(128) NULL
);

CREATE TABLE IF NOT EXISTS sysOfflineForms (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AppName varchar(100) NOT NULL,
  Form varchar(128) NOT NULL,
  Title varchar(256) NOT NULL DEFAULT '',
  FormOrder int NOT NULL DEFAULT 0,
  ResourceName varchar(1000) NULL,
  IsGlobalCall tinyint(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS sysOfflineProperties (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AppName varchar(100) NOT NULL,
  Form varchar(128) NOT NULL,
  Field varchar(128) NOT NULL,
  Label varchar(256) NOT NULL DEFAULT '',
  Text varchar(1000) NOT NULL DEFAULT '',
  FieldValue varchar(1000) NOT NULL DEFAULT '',
  Entity varchar(1000) NULL,
  EntityName varchar(128) NULL
);

CREATE TABLE IF NOT EXISTS sysOfflineCustomFields (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AppName varchar(100) NOT NULL,
  Field varchar(128) NOT NULL,
  Text varchar(1000) NOT NULL DEFAULT '',
  IsText tinyint(1) NOT NULL DEFAULT 0,
  IsFxCallBack tinyint(1) NOT NULL DEFAULT 0,
  JSFunction mediumtext NULL,
  JSFileName varchar(1000) NULL,
  IsFileText tinyint(1) NOT NULL DEFAULT 0,
  TextContent mediumtext NULL,
  FileName varchar(1000) NULL
);

CREATE TABLE IF NOT EXISTS sysOfflinePushSettings (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AppName varchar(100) NOT NULL,
  Title varchar(256) NOT NULL DEFAULT '',
  SendTo varchar(1000) NULL
);

CREATE TABLE IF NOT EXISTS sysOfflineImagesConfig (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AppName varchar(100) NOT NULL,
  ObjectName varchar(128) NOT NULL,
  ImageClassId varchar(50) NULL,
  MaxWidth int NOT NULL DEFAULT 0,
  MaxHeight int NOT NULL DEFAULT 0
);

-- A synchronization (SyncId, started by the app) and the pages of rows it sent, one row per table, page and
-- operation: the page's rows flagged _isInserted (INJ), _isUpdated (MOD) and _isDeleted (DEL), as a JSON array.
CREATE TABLE IF NOT EXISTS sysOfflineSync (
  SyncId varchar(50) NOT NULL PRIMARY KEY,
  AppName varchar(100) NOT NULL,
  UserName varchar(256) NOT NULL,
  SyncType varchar(20) NOT NULL DEFAULT 'Sync',
  InsertDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  IsSynchronized tinyint(1) NOT NULL DEFAULT 0,
  IsSyncError tinyint(1) NOT NULL DEFAULT 0,
  LastSendError mediumtext NULL,
  SyncDate datetime NULL
);

CREATE TABLE IF NOT EXISTS sysOfflineSyncTables (
  SyncId varchar(50) NOT NULL,
  TableName varchar(128) NOT NULL,
  PageNumber int NOT NULL,
  Operation char(3) NOT NULL,
  JsonValue mediumtext NOT NULL,
  PRIMARY KEY (SyncId, TableName, PageNumber, Operation)
);

-- The documents and images of a row (ObjectId) of a configured object (ObjectName), their files under the
-- documents and images folders; the images in OrderNumber, one of them the main image.
CREATE TABLE IF NOT EXISTS ObjectDocuments (
  DocGuid varchar(36) NOT NULL PRIMARY KEY,
  ObjectName varchar(128) NOT NULL,
  ObjectId varchar(128) NOT NULL,
  Name varchar(256) NOT NULL,
  Description varchar(1000) NULL,
  DocumentType varchar(128) NULL,
  CategoryId varchar(50) NULL,
  CloudId varchar(256) NULL,
  CloudLink varchar(1000) NULL,
  DownloadLink varchar(1000) NULL,
  Source varchar(50) NULL,
  IsPartial tinyint(1) NOT NULL DEFAULT 0,
  FilePath varchar(1000) NULL,
  UserName varchar(256) NULL,
  CreationDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY ObjectDocumentsRow (ObjectName, ObjectId)
);

CREATE TABLE IF NOT EXISTS ObjectImages (
  ImageId varchar(36) NOT NULL PRIMARY KEY,
  ObjectName varchar(128) NOT NULL,
  ObjectId varchar(128) NOT NULL,
  Name varchar(256) NOT NULL,
  Descrip varchar(1000) NULL,
  ImageClassId varchar(50) NULL,
  MainImage tinyint(1) NOT NULL DEFAULT 0,
  OrderNumber int NOT NULL DEFAULT 0,
  CreationDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  FilePath varchar(1000) NULL,
  UserName varchar(256) NULL,
  KEY ObjectImagesRow (ObjectName, ObjectId)
);

CREATE TABLE IF NOT EXISTS ObjectRecognitionImages LIKE ObjectImages;

-- The mobile devices of the users and the push messages that wait for them (SendDate blank).
CREATE TABLE IF NOT EXISTS AD_PushDevices (
  DeviceID varchar(200) NOT NULL PRIMARY KEY,
  UserName varchar(256) NOT NULL,
  DeviceToken varchar(1000) NOT NULL,
  DevicePlatform varchar(20) NOT NULL
);

CREATE TABLE IF NOT EXISTS AD_PushPending (
  SysId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  EntityGUID varchar(50) NOT NULL,
  OBJType varchar(128) NULL,
  Value varchar(256) NULL,
  ActionJsFunction mediumtext NULL,
  UserName varchar(256) NOT NULL,
  Title varchar(256) NOT NULL DEFAULT '',
  PushData mediumtext NOT NULL DEFAULT '',
  CausesSync tinyint(1) NOT NULL DEFAULT 0,
  CreationDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  SendDate datetime NULL,
  SendError mediumtext NULL
);

DELIMITER //

-- Starts the synchronization SyncId of an app's user, once.
DROP PROCEDURE IF EXISTS sysOfflineReceiveInit //
CREATE PROCEDURE sysOfflineReceiveInit(OUT RETURN_VALUE int, IN SyncId varchar(50), IN AppName varchar(100), IN UserName varchar(256), IN SyncType varchar(20))
BEGIN
  INSERT INTO sysOfflineSync (SyncId, AppName, UserName, SyncType)
  SELECT SyncId, AppName, UserName, SyncType FROM DUAL
  WHERE NOT EXISTS (SELECT 1 FROM sysOfflineSync s WHERE s.SyncId = SyncId);
  SET RETURN_VALUE = 1;
END //

-- Keeps a page (JsonValue, an array of rows) of a table sent in the synchronization SyncId, its rows split by their
-- flags into the operations INJ, MOD and DEL; a page sent again replaces the one before.
DROP PROCEDURE IF EXISTS sysOfflineReceiveTable //
CREATE PROCEDURE sysOfflineReceiveTable(OUT RETURN_VALUE int, IN SyncId varchar(50), IN AppName varchar(100), IN UserName varchar(256),
                                        IN TableName varchar(128), IN PageNumber int, IN JsonValue mediumtext, IN SyncType varchar(20))
BEGIN
  DELETE FROM sysOfflineSyncTables WHERE sysOfflineSyncTables.SyncId = SyncId AND sysOfflineSyncTables.TableName = TableName
    AND sysOfflineSyncTables.PageNumber = PageNumber;
  INSERT INTO sysOfflineSyncTables (SyncId, TableName, PageNumber, Operation, JsonValue)
  SELECT SyncId, TableName, PageNumber, o.Operation,
         CONCAT('[', GROUP_CONCAT(JSON_EXTRACT(JsonValue, CONCAT('$[', j.n - 1, ']')) ORDER BY j.n SEPARATOR ','), ']')
  FROM JSON_TABLE(JsonValue, '$[*]' COLUMNS (n FOR ORDINALITY, ins varchar(10) PATH '$._isInserted',
                                              upd varchar(10) PATH '$._isUpdated', del varchar(10) PATH '$._isDeleted')) j
  JOIN (SELECT 'INJ' AS Operation UNION ALL SELECT 'MOD' UNION ALL SELECT 'DEL') o
    ON (o.Operation = 'INJ' AND j.ins IN ('true', '1')) OR (o.Operation = 'MOD' AND j.upd IN ('true', '1'))
    OR (o.Operation = 'DEL' AND j.del IN ('true', '1'))
  GROUP BY o.Operation;
  SET RETURN_VALUE = 1;
END //

-- The configuration of an app, in the order that the program names the result sets: the forms in order, the app,
-- the properties, the custom field functions, the custom field texts, the push settings, the forms and the global
-- calls with their resources, and the view of the allowed apps (one row, Value).
DROP PROCEDURE IF EXISTS sysOfflineAppConfig //
CREATE PROCEDURE sysOfflineAppConfig(OUT RETURN_VALUE int, IN AppName varchar(100), IN UserId varchar(128), IN UserName varchar(256), IN SyncType varchar(20))
BEGIN
  SELECT f.Id, f.Form, f.Title, f.FormOrder FROM sysOfflineForms f WHERE f.AppName = AppName ORDER BY f.FormOrder;
  SELECT a.AppName, a.FallBackLogo FROM sysOfflineApps a WHERE a.AppName = AppName;
  SELECT p.Id, p.Form, p.Field, p.Label, p.Text, p.FieldValue, p.Entity, p.EntityName FROM sysOfflineProperties p WHERE p.AppName = AppName;
  SELECT c.Id, c.Field, c.Text, c.IsFxCallBack, c.JSFunction, c.JSFileName FROM sysOfflineCustomFields c WHERE c.AppName = AppName AND c.IsText = 0;
  SELECT c.Id, c.Field, c.IsFileText, c.TextContent, c.FileName FROM sysOfflineCustomFields c WHERE c.AppName = AppName AND c.IsText = 1;
  SELECT s.Id, s.Title, s.SendTo FROM sysOfflinePushSettings s WHERE s.AppName = AppName;
  SELECT f.Id, f.Form, f.ResourceName FROM sysOfflineForms f WHERE f.AppName = AppName AND f.IsGlobalCall = 0;
  SELECT f.Id, f.Form, f.ResourceName FROM sysOfflineForms f WHERE f.AppName = AppName AND f.IsGlobalCall = 1;
  SELECT (SELECT a.RolesView FROM sysOfflineApps a WHERE a.AppName = AppName) AS Value;
  SET RETURN_VALUE = 1;
END //

-- The push messages still to send, one row for each device of their user.
DROP PROCEDURE IF EXISTS AD_sel_PushPending //
CREATE PROCEDURE AD_sel_PushPending(OUT RETURN_VALUE int)
BEGIN
  SELECT p.SysId, d.DeviceID, p.EntityGUID, p.OBJType, p.Value, p.ActionJsFunction, d.DeviceToken, d.DevicePlatform,
         p.Title, p.PushData, p.CausesSync
  FROM AD_PushPending p JOIN AD_PushDevices d ON d.UserName = p.UserName
  WHERE p.SendDate IS NULL
  ORDER BY p.SysId, d.DeviceID;
  SET RETURN_VALUE = 1;
END //

-- Marks the push message SysId sent, with the service's error (blank when it was sent).
DROP PROCEDURE IF EXISTS AD_upd_PushPending //
CREATE PROCEDURE AD_upd_PushPending(OUT RETURN_VALUE int, IN EntityGUID varchar(50), IN SysId int, IN OBJType varchar(128), IN Value varchar(256),
                                    IN ActionJsFunction mediumtext, IN SendError mediumtext)
BEGIN
  UPDATE AD_PushPending p SET p.SendDate = NOW(), p.SendError = SendError WHERE p.SysId = SysId;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
