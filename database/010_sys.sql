-- 010: what the designer and administrator jobs of SysController write to the configuration database: objects of the
-- catalogue created and changed (ConfigObjects, 012_catalogue.sql; the program creates the new table itself), the
-- filters that users save on a collection (ConfigObjectSearches and ConfigObjectSearchProperties, 012_objects.sql),
-- the data views that designers save (ConfigObjectViews and ConfigObjectViewProperties), and the bookkeeping of the
-- versions that the auto-updater installs: after an update, the values of the configuration that the user had
-- changed and the new version changed too wait here until a designer says which value to keep.
-- The tables of 012 are created by files that load after this one; the procedures read them when they run.
-- A list of properties (Properties) comes as the JSON array of the program's rows (FilterSaveHelper: ObjectName,
-- PropertyName, ObjectPath, Size, Order, Label, PropertySearchType), values as text.

-- Versions of the application that the auto-updater installed; PendingReview while changes of it wait for a designer.
CREATE TABLE IF NOT EXISTS Versions (
  Version varchar(50) NOT NULL PRIMARY KEY,
  PendingReview tinyint(1) NOT NULL DEFAULT 0,
  UpdateDate datetime NULL
);

-- A value of the configuration (column FieldName of the row of TableName whose key columns and values RowKey gives as
-- a JSON object) that the user had changed from OldValue to UserValue and that the version sets to NewValue. The
-- designer's choice (ActionId): 0 the version's value, 1 the user's value, 2 ManualValue; Revised once chosen.
CREATE TABLE IF NOT EXISTS VersionPendingChanges (
  DifId varchar(50) NOT NULL PRIMARY KEY,
  Version varchar(50) NOT NULL,
  TableName varchar(128) NOT NULL,
  FieldName varchar(128) NOT NULL,
  RowKey varchar(2000) NOT NULL,
  OldValue mediumtext NULL,
  UserValue mediumtext NULL,
  NewValue mediumtext NULL,
  ManualValue mediumtext NULL,
  ActionId int NOT NULL DEFAULT 0,
  Revised tinyint(1) NOT NULL DEFAULT 0,
  KEY VersionPendingChangesVersion (Version)
);

DELIMITER //

-- A new entity ObjectName on TableName (or NewTableName, the table that the program has just created) read over
-- ConnStringId, and its collection ParentName when that is given and new. Answers the rows made.
DROP PROCEDURE IF EXISTS Objects_Create //
CREATE PROCEDURE Objects_Create(OUT RETURN_VALUE int, IN ObjectName varchar(128), IN Description varchar(256),
                                IN ParentName varchar(128), IN TableName varchar(128), IN NewTableName varchar(128),
                                IN ConnStringId varchar(100), IN KeyFields varchar(1000))
BEGIN
  DECLARE tname varchar(128) DEFAULT COALESCE(NULLIF(TableName, ''), NULLIF(NewTableName, ''));
  IF COALESCE(ObjectName, '') = '' OR tname IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'An object needs a name and a table.';
  END IF;
  IF EXISTS (SELECT 1 FROM ConfigObjects o WHERE o.ObjectName = ObjectName) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The catalogue already has an object of that name.';
  END IF;
  INSERT INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, TableName, ConnStringId, KeyFields)
  VALUES (ObjectName, COALESCE(Description, ObjectName), 0, NULLIF(ParentName, ''), tname,
          COALESCE(NULLIF(ConnStringId, ''), 'DataConnectionString'), NULLIF(KeyFields, ''));
  IF COALESCE(ParentName, '') <> '' THEN
    INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, DefaultChild, TableName, ConnStringId, KeyFields)
    VALUES (ParentName, ParentName, 1, ObjectName, tname, COALESCE(NULLIF(ConnStringId, ''), 'DataConnectionString'),
            NULLIF(KeyFields, ''));
  END IF;
  SELECT o.ObjectName, o.Description, o.IsCollection, o.ParentName, o.DefaultChild, o.TableName, o.ConnStringId,
         o.KeyFields
  FROM ConfigObjects o
  WHERE o.ObjectName IN (ObjectName, ParentName)
  ORDER BY o.IsCollection, o.ObjectName;
  SET RETURN_VALUE = 1;
END //

-- Changes an object of the catalogue; a parameter left out (NULL) keeps the object's value.
DROP PROCEDURE IF EXISTS Objects_Update //
CREATE PROCEDURE Objects_Update(OUT RETURN_VALUE int, IN ObjectName varchar(128), IN Description varchar(256),
                                IN ParentName varchar(128), IN DefaultChild varchar(128), IN TableName varchar(128),
                                IN ConnStringId varchar(100), IN KeyFields varchar(1000), IN WhereClause text,
                                IN SortExpression varchar(1000), IN IconName varchar(256), IN IconClass varchar(256),
                                IN HelpId varchar(128), IN DefaultPageSize int, IN CanView tinyint(1),
                                IN CanInsert tinyint(1), IN CanUpdate tinyint(1), IN CanDelete tinyint(1),
                                IN CanPrint tinyint(1), IN CanClone tinyint(1), IN Active tinyint(1))
BEGIN
  IF NOT EXISTS (SELECT 1 FROM ConfigObjects o WHERE o.ObjectName = ObjectName) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The object is not in the catalogue.';
  END IF;
  UPDATE ConfigObjects o
  SET o.Description = COALESCE(Description, o.Description), o.ParentName = COALESCE(ParentName, o.ParentName),
      o.DefaultChild = COALESCE(DefaultChild, o.DefaultChild), o.TableName = COALESCE(TableName, o.TableName),
      o.ConnStringId = COALESCE(ConnStringId, o.ConnStringId), o.KeyFields = COALESCE(KeyFields, o.KeyFields),
      o.WhereClause = COALESCE(WhereClause, o.WhereClause), o.SortExpression = COALESCE(SortExpression, o.SortExpression),
      o.IconName = COALESCE(IconName, o.IconName), o.IconClass = COALESCE(IconClass, o.IconClass),
      o.HelpId = COALESCE(HelpId, o.HelpId), o.DefaultPageSize = COALESCE(DefaultPageSize, o.DefaultPageSize),
      o.CanView = COALESCE(CanView, o.CanView), o.CanInsert = COALESCE(CanInsert, o.CanInsert),
      o.CanUpdate = COALESCE(CanUpdate, o.CanUpdate), o.CanDelete = COALESCE(CanDelete, o.CanDelete),
      o.CanPrint = COALESCE(CanPrint, o.CanPrint), o.CanClone = COALESCE(CanClone, o.CanClone),
      o.Active = COALESCE(Active, o.Active)
  WHERE o.ObjectName = ObjectName;
  SET RETURN_VALUE = 1;
END //

-- The types of a saved search (Types: a filter of a list, or a search of the search box), then the ways a filter
-- compares a property (FilterTypes), as OBRIVIA.Filtering.Search (003) runs them.
DROP PROCEDURE IF EXISTS Filters_GetTypes //
CREATE PROCEDURE Filters_GetTypes(OUT RETURN_VALUE int)
BEGIN
  SELECT 'filter' AS Id, 'Filter' AS Descrip UNION ALL SELECT 'search', 'Search';
  SELECT 'text' AS Id, 'Text' AS Descrip UNION ALL SELECT 'range', 'Range'
  UNION ALL SELECT 'daterange', 'Date range' UNION ALL SELECT 'datetimerange', 'Date and time range'
  UNION ALL SELECT 'listall', 'All of the list' UNION ALL SELECT 'listany', 'Any of the list'
  UNION ALL SELECT 'combo', 'Value of the list' UNION ALL SELECT 'check', 'Check';
  SET RETURN_VALUE = 1;
END //

-- Saves a filter of the object ObjectName (kept against its collection) with its properties in their order; a new
-- filter (SearchId NULL) gets its id, answered in SearchId. A search (Type 'search') is offered by the search box
-- (SearchCriterias, 003_search.sql), its clause built again from the new properties on next use; a filter is not.
DROP PROCEDURE IF EXISTS Object_SaveSearch //
CREATE PROCEDURE Object_SaveSearch(OUT RETURN_VALUE int, INOUT SearchId varchar(100), IN SearchName varchar(256),
                                   IN ObjectName varchar(128), IN `Type` varchar(50), IN Generic tinyint(1),
                                   IN Properties mediumtext)
BEGIN
  DECLARE coll varchar(128);
  SELECT IF(o.IsCollection = 1, o.ObjectName, COALESCE(o.ParentName, o.ObjectName)) INTO coll
  FROM ConfigObjects o WHERE o.ObjectName = ObjectName;
  IF coll IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The object is not in the catalogue.';
  END IF;
  IF SearchId IS NULL THEN
    SET SearchId = UUID();
  END IF;
  INSERT INTO ConfigObjectSearches (SearchId, ObjectName, SearchName, SearchType, Generic)
  VALUES (SearchId, coll, COALESCE(SearchName, ''), `Type`, COALESCE(Generic, 0))
  ON DUPLICATE KEY UPDATE ConfigObjectSearches.SearchName = COALESCE(SearchName, ''), ConfigObjectSearches.SearchType = `Type`,
                          ConfigObjectSearches.Generic = COALESCE(Generic, 0);
  DELETE FROM ConfigObjectSearchProperties WHERE ConfigObjectSearchProperties.SearchId = SearchId;
  INSERT INTO ConfigObjectSearchProperties (SearchId, ObjectName, PropertyName, Label, ObjectPath, PropertyOrder,
                                            ControlType, Size)
  SELECT SearchId, j.ObjectName, j.PropertyName, COALESCE(j.Label, ''), j.ObjectPath,
         COALESCE(CAST(NULLIF(j.PropertyOrder, '') AS SIGNED), j.n), NULLIF(j.PropertySearchType, ''),
         COALESCE(CAST(NULLIF(j.Size, '') AS SIGNED), 0)
  FROM JSON_TABLE(COALESCE(NULLIF(Properties, ''), '[]'), '$[*]' COLUMNS (n FOR ORDINALITY,
         ObjectName varchar(128) PATH '$.ObjectName', PropertyName varchar(128) PATH '$.PropertyName',
         ObjectPath varchar(1000) PATH '$.ObjectPath', Size varchar(20) PATH '$.Size', PropertyOrder varchar(20) PATH '$.Order',
         Label varchar(256) PATH '$.Label', PropertySearchType varchar(50) PATH '$.PropertySearchType')) j;
  IF `Type` = 'search' THEN
    INSERT INTO SearchCriterias (SearchId) VALUES (SearchId) ON DUPLICATE KEY UPDATE SearchCriterias.SearchClause = NULL;
  ELSE
    DELETE FROM SearchCriterias WHERE SearchCriterias.SearchId = SearchId;
  END IF;
  SET RETURN_VALUE = 1;
END //

-- Saves the data view ViewName of the object ObjectName (a collection's go to its DefaultChild) with its SQL, run on
-- the object's connection, and its columns: each column of the view is named by its Label.
DROP PROCEDURE IF EXISTS Object_SaveDataView //
CREATE PROCEDURE Object_SaveDataView(OUT RETURN_VALUE int, IN ObjectName varchar(128), IN ViewName varchar(128),
                                     IN Descrip varchar(256), IN `SQL` mediumtext, IN Properties mediumtext)
BEGIN
  DECLARE entity varchar(128);
  DECLARE conn varchar(100);
  DECLARE pkeys varchar(1000);
  SELECT IF(o.IsCollection = 1, o.DefaultChild, o.ObjectName) INTO entity FROM ConfigObjects o WHERE o.ObjectName = ObjectName;
  SELECT o.ConnStringId, o.KeyFields INTO conn, pkeys FROM ConfigObjects o WHERE o.ObjectName = entity;
  IF conn IS NULL OR COALESCE(ViewName, '') = '' THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'A view needs a name and an entity of the catalogue.';
  END IF;
  INSERT INTO ConfigObjectViews (ObjectName, ViewName, Description, ConnStringId, `SQL`, PrimaryKeys)
  VALUES (entity, ViewName, COALESCE(Descrip, ViewName), conn, `SQL`, pkeys)
  ON DUPLICATE KEY UPDATE ConfigObjectViews.Description = COALESCE(Descrip, ViewName), ConfigObjectViews.ConnStringId = conn,
                          ConfigObjectViews.`SQL` = `SQL`;
  IF Properties IS NOT NULL THEN
    DELETE FROM ConfigObjectViewProperties
    WHERE ConfigObjectViewProperties.ObjectName = entity AND ConfigObjectViewProperties.ViewName = ViewName;
    INSERT INTO ConfigObjectViewProperties (ObjectName, ViewName, ObjectPropertyName, PropertyName, ObjectPath, Label,
                                            PropertyOrder)
    SELECT entity, ViewName, COALESCE(NULLIF(j.Label, ''), j.PropertyName), j.PropertyName, j.ObjectPath,
           COALESCE(j.Label, ''), COALESCE(CAST(NULLIF(j.PropertyOrder, '') AS SIGNED), j.n)
    FROM JSON_TABLE(COALESCE(NULLIF(Properties, ''), '[]'), '$[*]' COLUMNS (n FOR ORDINALITY,
           PropertyName varchar(128) PATH '$.PropertyName', ObjectPath varchar(1000) PATH '$.ObjectPath',
           PropertyOrder varchar(20) PATH '$.Order', Label varchar(256) PATH '$.Label')) j;
  END IF;
  SET RETURN_VALUE = 1;
END //

-- The changes of Version that wait for a designer (none once the version's review is over).
DROP PROCEDURE IF EXISTS Versions_GetPendingChanges //
CREATE PROCEDURE Versions_GetPendingChanges(OUT RETURN_VALUE int, IN Version varchar(50))
BEGIN
  SELECT c.DifId, c.TableName, c.FieldName, c.RowKey, c.OldValue, c.UserValue, c.NewValue, c.ManualValue, c.ActionId,
         c.Revised
  FROM VersionPendingChanges c
  JOIN Versions v ON v.Version = c.Version
  WHERE c.Version = Version AND v.PendingReview = 1
  ORDER BY c.TableName, c.FieldName, c.RowKey;
  SET RETURN_VALUE = 1;
END //

-- Writes the value that the designer chose for each revised change of Version into its row, drops those changes and
-- records whether the version's review is still pending.
DROP PROCEDURE IF EXISTS Versions_ApplyChanges //
CREATE PROCEDURE Versions_ApplyChanges(OUT RETURN_VALUE int, IN Version varchar(50), IN PendingReview tinyint(1))
BEGIN
  DECLARE done int DEFAULT 0;
  DECLARE id varchar(50);
  DECLARE tname, fname varchar(128);
  DECLARE rkey varchar(2000);
  DECLARE val mediumtext;
  DECLARE cond text;
  DECLARE k varchar(128);
  DECLARE i int;
  DECLARE changes CURSOR FOR
    SELECT c.DifId, c.TableName, c.FieldName, c.RowKey,
           CASE c.ActionId WHEN 1 THEN c.UserValue WHEN 2 THEN c.ManualValue ELSE c.NewValue END
    FROM VersionPendingChanges c WHERE c.Version = Version AND c.Revised = 1;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
  DECLARE EXIT HANDLER FOR SQLEXCEPTION
  BEGIN
    ROLLBACK;
    RESIGNAL;
  END;
  START TRANSACTION;
  OPEN changes;
  apply: LOOP
    FETCH changes INTO id, tname, fname, rkey, val;
    IF done THEN LEAVE apply; END IF;
    IF JSON_TYPE(rkey) <> 'OBJECT' OR JSON_LENGTH(rkey) = 0 THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'A pending change has no row key.';
    END IF;
    SET cond = '', i = 0;
    WHILE i < JSON_LENGTH(rkey) DO
      SET k = JSON_UNQUOTE(JSON_EXTRACT(JSON_KEYS(rkey), CONCAT('$[', i, ']')));
      SET cond = CONCAT(cond, IF(i = 0, '', ' AND '), '`', REPLACE(k, '`', '``'), '` = JSON_VALUE(@versions_key, ',
                        QUOTE(CONCAT('$."', REPLACE(k, '"', '\\"'), '"')), ')');
      SET i = i + 1;
    END WHILE;
    SET @versions_val = val, @versions_key = rkey;
    SET @versions_sql = CONCAT('UPDATE `', REPLACE(tname, '`', '``'), '` SET `', REPLACE(fname, '`', '``'),
                               '` = @versions_val WHERE ', cond);
    EXECUTE IMMEDIATE @versions_sql;
    DELETE FROM VersionPendingChanges WHERE VersionPendingChanges.DifId = id;
  END LOOP;
  CLOSE changes;
  INSERT INTO Versions (Version, PendingReview, UpdateDate) VALUES (Version, COALESCE(PendingReview, 0), NOW())
  ON DUPLICATE KEY UPDATE Versions.PendingReview = COALESCE(PendingReview, 0);
  COMMIT;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
