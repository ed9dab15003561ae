-- 004: what the administration and designer processes of SysProcess read and write: the system settings (Web API
-- switch, maintenance date, the request keys of the webhooks), the Power BI reports, the objects of the catalogue
-- that SysProcess names (settings, Power BI reports, process parameters), the cloning of an object's configuration
-- and the scripting of the database.

-- System settings, one row a setting (SettingName), of a user (Id) and an application (AppsName) where it is theirs.
-- Value1 holds the setting (the request key for a webhook's Bearer setting, whose Value2 is the key's type and
-- Value5 its expiry).
CREATE TABLE IF NOT EXISTS SysSettings (
  SettingName varchar(128) NOT NULL,
  Id varchar(128) NOT NULL DEFAULT '',
  AppsName varchar(256) NOT NULL DEFAULT '',
  Value1 varchar(2000) NULL,
  Value2 varchar(2000) NULL,
  Value3 varchar(2000) NULL,
  Value4 varchar(2000) NULL,
  Value5 datetime NULL,
  PRIMARY KEY (SettingName, Id, AppsName)
);

INSERT IGNORE INTO SysSettings (SettingName, Value1) VALUES ('WebApiEnabled', '0'), ('MaintenanceDate', NULL);

-- Power BI reports by name: the workspace collection, and the queries (on DataConnectionString, the user's variables
-- written I{name}I) that give the workspace and the report.
CREATE TABLE IF NOT EXISTS PowerBIReports (
  ReportName varchar(128) NOT NULL PRIMARY KEY,
  WorkspaceCollection varchar(256) NOT NULL DEFAULT '',
  WorkspaceIdQuery text NULL,
  ReportIdQuery text NULL
);

DELIMITER //

-- Keeps the request key of a webhook (AppsName) for a user (Id), replacing the one before.
DROP PROCEDURE IF EXISTS SysSettings_ReplaceRequestAuth //
CREATE PROCEDURE SysSettings_ReplaceRequestAuth(OUT RETURN_VALUE int, IN Id varchar(128), IN SettingName varchar(128),
                                                IN Value1 varchar(4000), IN Value2 varchar(4000), IN Value3 varchar(4000),
                                                IN Value4 varchar(4000), IN Value5 datetime, IN AppsName varchar(256))
BEGIN
  REPLACE INTO SysSettings (SettingName, Id, AppsName, Value1, Value2, Value3, Value4, Value5)
  VALUES (SettingName, COALESCE(Id, ''), COALESCE(AppsName, ''), Value1, Value2, Value3, Value4, Value5);
  SET RETURN_VALUE = 1;
END //

-- Copies the rows of table t whose column col is oldName into rows where it is newName (through a temporary table,
-- so that all columns come along).
DROP PROCEDURE IF EXISTS Objects_CloneRows //
CREATE PROCEDURE Objects_CloneRows(IN t varchar(64), IN col varchar(64), IN oldName varchar(128), IN newName varchar(128))
BEGIN
  EXECUTE IMMEDIATE CONCAT('CREATE TEMPORARY TABLE CloneRows AS SELECT * FROM `', t, '` WHERE `', col, '` = ?') USING oldName;
  EXECUTE IMMEDIATE CONCAT('UPDATE CloneRows SET `', col, '` = ?') USING newName;
  EXECUTE IMMEDIATE CONCAT('INSERT INTO `', t, '` SELECT * FROM CloneRows');
  DROP TEMPORARY TABLE CloneRows;
END //

-- Clones object oid as onid (description nodid) with its collection cid (description cdescript), and the sections
-- asked for: relations (rel), properties (pro), their dependencies (prod), views (vie), templates (templ) and the
-- searches of its collection (sea). Image (sis) and document (sds) settings are kept by the file managers, not here.
DROP PROCEDURE IF EXISTS Objects_Clone //
CREATE PROCEDURE Objects_Clone(OUT RETURN_VALUE int, IN oid varchar(128), IN onid varchar(128), IN nodid varchar(256),
                               IN cid varchar(128), IN cdescript varchar(256), IN rel tinyint(1), IN pro tinyint(1),
                               IN prod tinyint(1), IN vie tinyint(1), IN templ tinyint(1), IN sea tinyint(1),
                               IN sis tinyint(1), IN sds tinyint(1))
BEGIN
  DECLARE parent varchar(128);
  DECLARE EXIT HANDLER FOR SQLEXCEPTION
  BEGIN
    ROLLBACK;
    DROP TEMPORARY TABLE IF EXISTS CloneRows;
    RESIGNAL;
  END;
  IF NOT EXISTS (SELECT 1 FROM ConfigObjects o WHERE o.ObjectName = oid AND o.IsCollection = 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The object to clone is not an entity of the catalogue.';
  END IF;
  SELECT o.ParentName INTO parent FROM ConfigObjects o WHERE o.ObjectName = oid;
  START TRANSACTION;
  CALL Objects_CloneRows('ConfigObjects', 'ObjectName', oid, onid);
  UPDATE ConfigObjects o SET o.Description = COALESCE(nodid, o.Description), o.ParentName = NULLIF(cid, '')
  WHERE o.ObjectName = onid;
  IF COALESCE(cid, '') <> '' THEN
    INSERT INTO ConfigObjects (ObjectName, Description, IsCollection, DefaultChild, TableName, ConnStringId, KeyFields, Configuration)
    SELECT cid, COALESCE(cdescript, cid), 1, onid, o.TableName, o.ConnStringId, o.KeyFields, o.Configuration
    FROM ConfigObjects o WHERE o.ObjectName = oid;
  END IF;
  IF rel THEN CALL Objects_CloneRows('ConfigObjectRelations', 'ParentName', oid, onid); END IF;
  IF pro THEN CALL Objects_CloneRows('ConfigObjectProperties', 'ObjectName', oid, onid); END IF;
  IF prod THEN CALL Objects_CloneRows('ConfigObjectDependencies', 'ObjectName', oid, onid); END IF;
  IF vie THEN
    CALL Objects_CloneRows('ConfigObjectViews', 'ObjectName', oid, onid);
    CALL Objects_CloneRows('ConfigObjectViewProperties', 'ObjectName', oid, onid);
  END IF;
  IF templ THEN
    CALL Objects_CloneRows('ConfigObjectTemplates', 'ObjectName', oid, onid);
    CALL Objects_CloneRows('ConfigObjectTemplateGroups', 'ObjectName', oid, onid);
  END IF;
  IF sea AND COALESCE(cid, '') <> '' AND parent IS NOT NULL THEN
    INSERT INTO ConfigObjectSearchProperties (SearchId, ObjectName, PropertyName, Label, ObjectPath, PropertyOrder, ControlType, WebComponent, Size)
    SELECT CONCAT(cid, '.', p.SearchId), IF(p.ObjectName = oid, onid, p.ObjectName), p.PropertyName, p.Label, p.ObjectPath,
           p.PropertyOrder, p.ControlType, p.WebComponent, p.Size
    FROM ConfigObjectSearchProperties p JOIN ConfigObjectSearches s ON s.SearchId = p.SearchId WHERE s.ObjectName = parent;
    INSERT INTO ConfigObjectSearches (SearchId, ObjectName, SearchName, SearchType, IsDefault, Generic)
    SELECT CONCAT(cid, '.', s.SearchId), cid, s.SearchName, s.SearchType, s.IsDefault, s.Generic
    FROM ConfigObjectSearches s WHERE s.ObjectName = parent;
  END IF;
  COMMIT;
  SET RETURN_VALUE = 1;
END //

-- Scripts the database, one result set (FieldName, DataScript) for each table or view, with its definition when
-- WithSchema, then INSERT statements for its rows; with WithSchema also one for each procedure.
DROP PROCEDURE IF EXISTS Database_Script //
CREATE PROCEDURE Database_Script(IN WithSchema tinyint(1))
BEGIN
  DECLARE done int DEFAULT 0;
  DECLARE tname varchar(64);
  DECLARE ttype varchar(64);
  DECLARE script mediumtext;
  DECLARE cur CURSOR FOR SELECT t.TABLE_NAME, t.TABLE_TYPE FROM information_schema.TABLES t
                         WHERE t.TABLE_SCHEMA = DATABASE() ORDER BY t.TABLE_TYPE, t.TABLE_NAME;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
  SET SESSION group_concat_max_len = 16777216;
  OPEN cur;
  tables: LOOP
    FETCH cur INTO tname, ttype;
    IF done THEN LEAVE tables; END IF;
    SET script = '';
    IF WithSchema AND ttype = 'VIEW' THEN
      SELECT CONCAT('CREATE OR REPLACE VIEW `', tname, '` AS ', v.VIEW_DEFINITION, ';\n') INTO script
      FROM information_schema.VIEWS v WHERE v.TABLE_SCHEMA = DATABASE() AND v.TABLE_NAME = tname;
    ELSEIF WithSchema THEN
      SELECT CONCAT('CREATE TABLE IF NOT EXISTS `', tname, '` (\n',
                    GROUP_CONCAT(CONCAT('  `', c.COLUMN_NAME, '` ', c.COLUMN_TYPE, IF(c.IS_NULLABLE = 'NO', ' NOT NULL', ' NULL'),
                                        IF(c.COLUMN_DEFAULT IS NULL OR c.COLUMN_DEFAULT = 'NULL', '', CONCAT(' DEFAULT ', c.COLUMN_DEFAULT)),
                                        IF(c.EXTRA LIKE '%auto_increment%', ' AUTO_INCREMENT', ''))
                                 ORDER BY c.ORDINAL_POSITION SEPARATOR ',\n'),
                    COALESCE((SELECT CONCAT(',\n  PRIMARY KEY (', GROUP_CONCAT(CONCAT('`', k.COLUMN_NAME, '`') ORDER BY k.SEQ_IN_INDEX SEPARATOR ', '), ')')
                              FROM information_schema.STATISTICS k
                              WHERE k.TABLE_SCHEMA = DATABASE() AND k.TABLE_NAME = tname AND k.INDEX_NAME = 'PRIMARY'), ''),
                    '\n);\n')
      INTO script
      FROM information_schema.COLUMNS c WHERE c.TABLE_SCHEMA = DATABASE() AND c.TABLE_NAME = tname;
    END IF;
    IF ttype = 'BASE TABLE' THEN
      SET @rows = NULL;
      SELECT CONCAT('SELECT GROUP_CONCAT(CONCAT(''INSERT INTO `', tname, '` VALUES ('', ',
                    GROUP_CONCAT(CONCAT('QUOTE(`', c.COLUMN_NAME, '`)') ORDER BY c.ORDINAL_POSITION SEPARATOR ', '', '', '),
                    ', '');'') SEPARATOR ''\\n'') INTO @rows FROM `', tname, '`')
      INTO @sql
      FROM information_schema.COLUMNS c WHERE c.TABLE_SCHEMA = DATABASE() AND c.TABLE_NAME = tname;
      PREPARE rowsOf FROM @sql;
      EXECUTE rowsOf;
      DEALLOCATE PREPARE rowsOf;
      IF @rows IS NOT NULL THEN SET script = CONCAT(script, @rows, '\n'); END IF;
    END IF;
    IF script <> '' THEN
      SELECT tname AS FieldName, script AS DataScript;
    END IF;
  END LOOP;
  CLOSE cur;
  IF WithSchema THEN
    SET done = 0;
    BEGIN
      DECLARE pname varchar(64);
      DECLARE procs CURSOR FOR SELECT p.name, CONCAT('DROP PROCEDURE IF EXISTS `', p.name, '`;\nDELIMITER //\nCREATE PROCEDURE `', p.name,
                                                     '`(', CONVERT(p.param_list USING utf8mb4), ')\n', CONVERT(p.body USING utf8mb4), ' //\nDELIMITER ;\n')
                               FROM mysql.proc p WHERE p.db = DATABASE() AND p.type = 'PROCEDURE' ORDER BY p.name;
      DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
      OPEN procs;
      routines: LOOP
        FETCH procs INTO pname, script;
        IF done THEN LEAVE routines; END IF;
        SELECT pname AS FieldName, script AS DataScript;
      END LOOP;
      CLOSE procs;
    END;
  END IF;
END //

DELIMITER ;
