-- 012: the catalogue of the configured objects, which SystemObjectSettings loads whole at the start of every
-- configuration token and again object by object on a reload. One row per object: a collection (IsCollection 1)
-- lists the rows of its DefaultChild; an entity (IsCollection 0) is one row of TableName, read over the connection
-- string named ConnStringId, and names its collection in ParentName. The sections of an object (properties,
-- searches, views, templates, relations, processes, reports) are in 012's other files.
-- The program loads the result sets into a DataSet that takes the key columns of the rows as the table's primary
-- key: each result set below keeps the key columns of its own table only.

-- Rights (Can*) are the object's own; the user's permissions are in 014's SecurityObjects. The Web API flags keep
-- an object out of the Web API until they are set. InsertType, UpdateType and DeleteType say how a row is written:
-- standard (the program's own INSERT, UPDATE or DELETE), storedprocedure, dllprocess, erpstoredprocedure or
-- donothing, with the procedure or class in the matching *ProcessName; Before*/After* and LoadProcessName name the
-- processes run around a write and on loading a row. KeyFields, a list such as Id|Code, names the key columns where
-- the table's own primary key does not serve (a view, say).
CREATE TABLE IF NOT EXISTS ConfigObjects (
  ObjectName varchar(128) NOT NULL PRIMARY KEY,
  Description varchar(256) NOT NULL DEFAULT '',
  IsCollection tinyint(1) NOT NULL DEFAULT 0,
  ParentName varchar(128) NULL,
  DefaultChild varchar(128) NULL,
  TableName varchar(128) NOT NULL DEFAULT '',
  ConnStringId varchar(100) NOT NULL DEFAULT 'DataConnectionString',
  KeyFields varchar(1000) NULL,
  WhereClause text NULL,
  SortExpression varchar(1000) NULL,
  ShowInDefaultMenu tinyint(1) NOT NULL DEFAULT 0,
  IconName varchar(256) NULL,
  IconClass varchar(256) NULL,
  ImagePath varchar(1000) NULL,
  HelpId varchar(128) NULL,
  NavigateNodeId varchar(100) NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  CanInsert tinyint(1) NOT NULL DEFAULT 1,
  CanUpdate tinyint(1) NOT NULL DEFAULT 1,
  CanDelete tinyint(1) NOT NULL DEFAULT 1,
  CanPrint tinyint(1) NOT NULL DEFAULT 1,
  CanClone tinyint(1) NOT NULL DEFAULT 0,
  WebAPICanView tinyint(1) NOT NULL DEFAULT 0,
  WebAPICanViewCollection tinyint(1) NOT NULL DEFAULT 0,
  WebAPICanInsert tinyint(1) NOT NULL DEFAULT 0,
  WebAPICanEdit tinyint(1) NOT NULL DEFAULT 0,
  WebAPICanDelete tinyint(1) NOT NULL DEFAULT 0,
  WebAPICanPrint tinyint(1) NOT NULL DEFAULT 0,
  InsertType varchar(50) NOT NULL DEFAULT 'standard',
  UpdateType varchar(50) NOT NULL DEFAULT 'standard',
  DeleteType varchar(50) NOT NULL DEFAULT 'standard',
  InsertProcessName varchar(128) NULL,
  UpdateProcessName varchar(128) NULL,
  DeleteProcessName varchar(128) NULL,
  BeforeInsert varchar(128) NULL,
  AfterInsert varchar(128) NULL,
  BeforeUpdate varchar(128) NULL,
  AfterUpdate varchar(128) NULL,
  BeforeDelete varchar(128) NULL,
  AfterDelete varchar(128) NULL,
  LoadProcessName varchar(128) NULL,
  InsertFlowText text NULL,
  UpdateFlowText text NULL,
  DeleteFlowText text NULL,
  DefaultPageSize int NOT NULL DEFAULT 20,
  UniqueIdentifier varchar(128) NULL,
  Auditable int NOT NULL DEFAULT 0,
  Active tinyint(1) NOT NULL DEFAULT 1,
  Configuration tinyint(1) NOT NULL DEFAULT 0,
  DefaultTransactionOn tinyint(1) NOT NULL DEFAULT 0,
  ParsedDescription varchar(1000) NULL,
  OverrideObjectName varchar(128) NULL,
  OverrideObjectWhere text NULL,
  Offline tinyint(1) NOT NULL DEFAULT 0,
  IgnoreDBRequired tinyint(1) NOT NULL DEFAULT 0,
  ConfirmOkText tinyint(1) NOT NULL DEFAULT 0
);

-- Additional tables of an entity: tables whose rows extend the object's own row and are read and written with it.
-- KeyMap, a "|" list of pairs such as Id=OrderId, joins the object's columns (left) to the table's (right); a
-- blank KeyMap joins on the object's key fields, by the same names.
CREATE TABLE IF NOT EXISTS ConfigObjectTables (
  ObjectName varchar(128) NOT NULL,
  TableName varchar(128) NOT NULL,
  Description varchar(256) NOT NULL DEFAULT '',
  ConnStringId varchar(100) NOT NULL DEFAULT 'DataConnectionString',
  KeyMap varchar(1000) NULL,
  InsertType varchar(50) NOT NULL DEFAULT 'standard',
  UpdateType varchar(50) NOT NULL DEFAULT 'standard',
  DeleteType varchar(50) NOT NULL DEFAULT 'standard',
  InsertProcessName varchar(128) NULL,
  UpdateProcessName varchar(128) NULL,
  DeleteProcessName varchar(128) NULL,
  PRIMARY KEY (ObjectName, TableName)
);

DELIMITER //

-- The objects (every one when ObjectName is NULL) and their additional tables, in that order. InactiveObjOn is
-- taken and not used: inactive objects come too, marked by Active.
DROP PROCEDURE IF EXISTS Objects_GetCatalogue //
CREATE PROCEDURE Objects_GetCatalogue(OUT RETURN_VALUE int, IN InactiveObjOn tinyint(1), IN ObjectName varchar(128))
BEGIN
  SELECT o.ObjectName, o.Description, o.IsCollection, o.ParentName, o.DefaultChild, o.TableName, o.ConnStringId,
         o.KeyFields, o.WhereClause, o.SortExpression, o.ShowInDefaultMenu, o.IconName, o.IconClass, o.ImagePath,
         o.HelpId, o.NavigateNodeId, o.CanView, o.CanInsert, o.CanUpdate, o.CanDelete, o.CanPrint, o.CanClone,
         o.WebAPICanView, o.WebAPICanViewCollection, o.WebAPICanInsert, o.WebAPICanEdit, o.WebAPICanDelete,
         o.WebAPICanPrint, o.InsertType, o.UpdateType, o.DeleteType, o.InsertProcessName, o.UpdateProcessName,
         o.DeleteProcessName, o.BeforeInsert, o.AfterInsert, o.BeforeUpdate, o.AfterUpdate, o.BeforeDelete,
         o.AfterDelete, o.LoadProcessName, o.InsertFlowText, o.UpdateFlowText, o.DeleteFlowText, o.DefaultPageSize,
         o.UniqueIdentifier, o.Auditable, o.Active, o.Configuration, o.DefaultTransactionOn, o.ParsedDescription,
         o.OverrideObjectName, o.OverrideObjectWhere, o.Offline, o.IgnoreDBRequired, o.ConfirmOkText
  FROM ConfigObjects o
  WHERE ObjectName IS NULL OR o.ObjectName = ObjectName
  ORDER BY o.ObjectName;
  SELECT t.ObjectName, t.TableName, t.Description, t.ConnStringId, t.KeyMap, t.InsertType, t.UpdateType, t.DeleteType,
         t.InsertProcessName, t.UpdateProcessName, t.DeleteProcessName
  FROM ConfigObjectTables t
  WHERE ObjectName IS NULL OR t.ObjectName = ObjectName
  ORDER BY t.ObjectName, t.TableName;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;

-- What the program needs to start: the catalogue must hold at least one entity, and the Web API description gives
-- every entity's collection. The catalogue's own pair, for designers, over the configuration connection.
INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, ConnStringId,
                                  Configuration)
  VALUES ('ConfigObjects', 'Objects', 1, NULL, 'ConfigObject', 'ConfigObjects', 'ApplicationServices', 1),
         ('ConfigObject', 'Object', 0, 'ConfigObjects', NULL, 'ConfigObjects', 'ApplicationServices', 1);
