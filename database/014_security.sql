-- 014: user security and navigation. The user row (AspNetUsers and AspNetRoles of 008 with the flags added here),
-- the custom context variables, the ten permission sets with SetSecurity, the mail accounts, the user interface
-- profiles (interfaces, scripts, plugins), the navigation nodes and areas, notices opened as nodes, the request
-- black lists and the IP lockout list.
-- Permission rows belong to a user (PrincipalType 'User', PrincipalId = AspNetUsers.Id), to a role ('Role',
-- AspNetRoles.Id) or to everyone ('System', PrincipalId ''). Each Security_Get* procedure returns three result
-- sets, the user's rows, the rows of the user's roles (main role and AspNetUserRoles) and the system rows, which the
-- program loads in that order, each overriding the one before; Security_GetMasterTables returns two (see there).
-- A missing permission row means allowed; a new row starts with every flag allowed. The result sets start with
-- PrincipalType and PrincipalId: the program loads them into a DataSet that takes the key columns of the rows as
-- the table's primary key, so without them two roles' rows of one object would collapse into one.

CREATE TABLE IF NOT EXISTS RoleSettings (
  RoleId varchar(128) NOT NULL PRIMARY KEY,
  WebAPIAccess tinyint(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS UserSettings (
  UserId varchar(128) NOT NULL PRIMARY KEY,
  IsAdministrator tinyint(1) NOT NULL DEFAULT 0,
  IsDesigner tinyint(1) NOT NULL DEFAULT 0,
  IsLocked tinyint(1) NOT NULL DEFAULT 0,
  Mode varchar(50) NULL,
  MailAccountId varchar(128) NULL
);

CREATE TABLE IF NOT EXISTS MailAccounts (
  MailAccountId varchar(128) NOT NULL PRIMARY KEY,
  Account varchar(256) NOT NULL,
  UserName varchar(256) NULL,
  VisibleName varchar(256) NULL,
  PopImapHost varchar(256) NULL,
  SMTPHost varchar(256) NULL,
  MailPassword varchar(1000) NULL,
  SMTPPort int NOT NULL DEFAULT 587,
  PopImapPort int NOT NULL DEFAULT 993,
  UseSSL tinyint(1) NOT NULL DEFAULT 0,
  UseTLS tinyint(1) NOT NULL DEFAULT 0,
  UseSTARTTLS tinyint(1) NOT NULL DEFAULT 0,
  MailAccountEndpointId varchar(256) NULL,
  AuthTypeId varchar(50) NULL
);

-- Custom context variables: Sentence runs on connection ConnStringId (a connection string name) after the user's
-- variables written I{name}I are filled in; its first value becomes variable VarName.
CREATE TABLE IF NOT EXISTS ContextVars (
  VarName varchar(100) NOT NULL PRIMARY KEY,
  Sentence text NOT NULL,
  ConnStringId varchar(100) NOT NULL DEFAULT 'ApplicationServices'
);

-- The ten permission sets. Smart filters are SQL conditions on the object's table (I{name}I variables allowed).
CREATE TABLE IF NOT EXISTS SecurityObjects (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  ObjectName varchar(128) NOT NULL,
  CanViewCollection tinyint(1) NOT NULL DEFAULT 1,
  CollectionViewFilter text NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  ViewFilter text NULL,
  CanUpdate tinyint(1) NOT NULL DEFAULT 1,
  UpdateFilter text NULL,
  CanDelete tinyint(1) NOT NULL DEFAULT 1,
  DeleteFilter text NULL,
  CanInsert tinyint(1) NOT NULL DEFAULT 1,
  InsertFilter text NULL,
  CanPrint tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (PrincipalType, PrincipalId, ObjectName)
);

CREATE TABLE IF NOT EXISTS SecurityProperties (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  ObjectName varchar(128) NOT NULL,
  PropertyName varchar(128) NOT NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  CanUpdate tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (PrincipalType, PrincipalId, ObjectName, PropertyName)
);

CREATE TABLE IF NOT EXISTS SecurityProcesses (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  ObjectName varchar(128) NOT NULL,
  ProcessName varchar(128) NOT NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  ViewFilter text NULL,
  PRIMARY KEY (PrincipalType, PrincipalId, ObjectName, ProcessName)
);

CREATE TABLE IF NOT EXISTS SecurityReports (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  ReportName varchar(128) NOT NULL,
  CanPrint tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (PrincipalType, PrincipalId, ReportName)
);

CREATE TABLE IF NOT EXISTS SecurityNodes (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  NodeId varchar(100) NOT NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (PrincipalType, PrincipalId, NodeId)
);

CREATE TABLE IF NOT EXISTS SecurityMasterTables (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  TableName varchar(128) NOT NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  CanInsert tinyint(1) NOT NULL DEFAULT 1,
  CanEdit tinyint(1) NOT NULL DEFAULT 1,
  CanDelete tinyint(1) NOT NULL DEFAULT 1,
  CanPrint tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (PrincipalType, PrincipalId, TableName)
);

CREATE TABLE IF NOT EXISTS SecurityModules (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  ModuleName varchar(128) NOT NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  ViewFilter text NULL,
  PRIMARY KEY (PrincipalType, PrincipalId, ModuleName)
);

CREATE TABLE IF NOT EXISTS SecurityFilterProperties (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  SearchId varchar(128) NOT NULL,
  ObjectName varchar(128) NOT NULL,
  PropertyName varchar(128) NOT NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (PrincipalType, PrincipalId, SearchId, ObjectName, PropertyName)
);

CREATE TABLE IF NOT EXISTS SecurityTemplates (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  TemplateId varchar(128) NOT NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (PrincipalType, PrincipalId, TemplateId)
);

CREATE TABLE IF NOT EXISTS SecurityPages (
  PrincipalType varchar(10) NOT NULL,
  PrincipalId varchar(128) NOT NULL DEFAULT '',
  PageName varchar(128) NOT NULL,
  CanView tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (PrincipalType, PrincipalId, PageName)
);

-- User interface profiles: a profile names its start page and its web and mobile interfaces.
CREATE TABLE IF NOT EXISTS UserInterfaces (
  InterfaceName varchar(100) NOT NULL PRIMARY KEY,
  Logo varchar(1000) NULL,
  Skin varchar(100) NULL,
  Script text NULL,
  Style text NULL,
  MainNavigateId varchar(100) NULL,
  NavigateId varchar(100) NULL,
  StartUpPage varchar(256) NULL,
  DefaultPageSize int NOT NULL DEFAULT 20,
  DefaultDropDownRows int NOT NULL DEFAULT 10
);

CREATE TABLE IF NOT EXISTS UserProfiles (
  ProfileName varchar(100) NOT NULL PRIMARY KEY,
  StartUpPage varchar(256) NULL,
  WebInterface varchar(100) NOT NULL,
  MobileInterface varchar(100) NULL
);

-- Scripts of the interfaces: InterfaceLevel -3 for the web interface, -2 for the mobile one.
CREATE TABLE IF NOT EXISTS InterfaceScripts (
  ScriptId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  InterfaceLevel int NOT NULL,
  JS varchar(1000) NOT NULL,
  ScriptOrder int NOT NULL DEFAULT 0
);

-- Plugins of every interface: Type 0 script (js), 1 style sheet (css).
CREATE TABLE IF NOT EXISTS Plugins (
  PlugInId varchar(100) NOT NULL PRIMARY KEY,
  Path varchar(1000) NOT NULL,
  Type int NOT NULL DEFAULT 0,
  Bundle tinyint(1) NOT NULL DEFAULT 0,
  Active tinyint(1) NOT NULL DEFAULT 1,
  PluginOrder int NOT NULL DEFAULT 0
);

-- Navigation (menu) nodes, a tree by ParentNodeId. NodeType is one of the eNodeType texts: action, group, text,
-- object, process, report, page, external_page, auto, master_table, wc, help, separator, object_process,
-- static_process, dynamic_process, parent. An auto node runs SQLSentence on connection SQLConStringId and shows
-- its rows as nodes; SQLEnabled, run on ConnStringId, disables the node when it gives 0.
CREATE TABLE IF NOT EXISTS NavigationNodes (
  NodeId varchar(100) NOT NULL PRIMARY KEY,
  ParentNodeId varchar(100) NULL,
  NodeOrder int NOT NULL DEFAULT 0,
  Title varchar(256) NOT NULL DEFAULT '',
  Descrip varchar(1000) NULL,
  NodeType varchar(50) NOT NULL DEFAULT 'action',
  IconClass varchar(256) NULL,
  IconPath varchar(1000) NULL,
  Params varchar(4000) NULL,
  TargetId varchar(256) NULL,
  ProcessName varchar(128) NULL,
  PageTypeId varchar(50) NULL,
  PageName varchar(128) NULL,
  ReportName varchar(128) NULL,
  ReportWhere text NULL,
  HelpId varchar(128) NULL,
  ObjectName varchar(128) NULL,
  ObjectWhere text NULL,
  Defaults text NULL,
  SQLSentence text NULL,
  SQLConStringId varchar(100) NULL,
  TableName varchar(128) NULL,
  WebComponent varchar(256) NULL,
  BadgeClass varchar(256) NULL,
  BadgeSQL text NULL,
  BadgeConStringId varchar(100) NULL,
  BadgeRefresh int NOT NULL DEFAULT 0,
  CssClass varchar(256) NULL,
  Url varchar(2000) NULL,
  Enabled tinyint(1) NOT NULL DEFAULT 1,
  SQLEnabled text NULL,
  SQLEnabledDescrip varchar(1000) NULL,
  ConnStringId varchar(100) NULL,
  AutoMergeObjects tinyint(1) NOT NULL DEFAULT 0,
  KEY NavigationNodesParent (ParentNodeId)
);

-- Areas: a tree of their own by ParentAreaId (NULL at the top).
CREATE TABLE IF NOT EXISTS NavigationAreas (
  AreaId varchar(100) NOT NULL PRIMARY KEY,
  ParentAreaId varchar(100) NULL,
  AreaOrder int NOT NULL DEFAULT 0,
  Descrip varchar(256) NOT NULL DEFAULT '',
  IconClass varchar(256) NULL,
  IconPath varchar(1000) NULL,
  Params varchar(4000) NULL,
  WebComponent varchar(256) NULL,
  KEY NavigationAreasParent (ParentAreaId)
);

-- What a notice opens, written as a navigation node.
CREATE TABLE IF NOT EXISTS NoticeLinks (
  NoticeId varchar(100) NOT NULL PRIMARY KEY,
  Title varchar(256) NOT NULL DEFAULT '',
  NodeType varchar(50) NOT NULL DEFAULT 'text',
  IconClass varchar(256) NULL,
  Params varchar(4000) NULL,
  TargetId varchar(256) NULL,
  ProcessName varchar(128) NULL,
  PageTypeId varchar(50) NULL,
  PageName varchar(128) NULL,
  ReportName varchar(128) NULL,
  ReportWhere text NULL,
  HelpId varchar(128) NULL,
  ObjectName varchar(128) NULL,
  ObjectWhere text NULL,
  SQLSentence text NULL,
  SQLConStringId varchar(100) NULL,
  TableName varchar(128) NULL,
  WebComponent varchar(256) NULL,
  CssClass varchar(256) NULL,
  Url varchar(2000) NULL
);

-- Request black lists (the program reads a whole list by its table name): a rule applies to one action
-- (MethodName) and one parameter (ParamName); a blank MethodName or ParamName means any. ExcludeList holds words
-- separated by |, ExcludeRegEx a regular expression; a value with a listed word or a match is refused.
-- BlackListGlobal: hits stop the request; BlackListBasic: hits are only logged.
CREATE TABLE IF NOT EXISTS BlackListGlobal (
  RuleId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  MethodName varchar(256) NULL,
  ParamName varchar(256) NULL,
  ExcludeList text NULL,
  ExcludeRegEx text NULL
);

CREATE TABLE IF NOT EXISTS BlackListBasic (
  RuleId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  MethodName varchar(256) NULL,
  ParamName varchar(256) NULL,
  ExcludeList text NULL,
  ExcludeRegEx text NULL
);

-- Blocked client addresses: a row is in force from LockoutStart until LockoutExpiry (NULL: for ever).
CREATE TABLE IF NOT EXISTS IPLockout (
  LockoutId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  IPAddress varchar(45) NOT NULL,
  LockoutStart datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  LockoutExpiry datetime NULL,
  Reason varchar(256) NULL,
  KEY IPLockoutAddress (IPAddress)
);

DELIMITER //

-- The user's row: identity, main role (AspNetUsers.RoleId, else the first of AspNetUserRoles), culture, flags.
DROP PROCEDURE IF EXISTS Security_GetUser //
CREATE PROCEDURE Security_GetUser(OUT RETURN_VALUE int, IN UserName varchar(256))
BEGIN
  SELECT u.Id AS UserId, u.UserName, COALESCE(r.Id, '') AS RoleId, COALESCE(r.Name, '') AS RoleName,
         COALESCE(NULLIF(u.CultureId, ''), 'en-US') AS CultureId, COALESCE(u.Email, '') AS Email,
         COALESCE(NULLIF(TRIM(CONCAT_WS(' ', u.Name, u.SurName)), ''), u.UserName) AS UserFullName,
         COALESCE(s.IsAdministrator, 0) AS IsAdministrator, COALESCE(s.IsLocked, 0) AS IsLocked,
         COALESCE(s.IsDesigner, 0) AS IsDesigner, COALESCE(u.Reference, '') AS Reference,
         COALESCE(u.SubReference, '') AS SubReference, COALESCE(u.ProfileName, '') AS ProfileName,
         COALESCE(s.Mode, '') AS Mode, COALESCE(rs.WebAPIAccess, 0) AS WebAPIAccess, s.MailAccountId
  FROM AspNetUsers u
  LEFT JOIN AspNetRoles r ON r.Id = COALESCE(u.RoleId, (SELECT MIN(ur.RoleId) FROM AspNetUserRoles ur WHERE ur.UserId = u.Id))
  LEFT JOIN UserSettings s ON s.UserId = u.Id
  LEFT JOIN RoleSettings rs ON rs.RoleId = r.Id
  WHERE u.UserName = UserName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetContextVars //
CREATE PROCEDURE Security_GetContextVars(OUT RETURN_VALUE int)
BEGIN
  SELECT v.VarName, v.Sentence, v.ConnStringId FROM ContextVars v ORDER BY v.VarName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetObjects //
CREATE PROCEDURE Security_GetObjects(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.CanViewCollection, p.CollectionViewFilter, p.CanView, p.ViewFilter, p.CanUpdate, p.UpdateFilter,
         p.CanDelete, p.DeleteFilter, p.CanInsert, p.InsertFilter, p.CanPrint
  FROM SecurityObjects p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId ORDER BY p.ObjectName;
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.CanViewCollection, p.CollectionViewFilter, p.CanView, p.ViewFilter, p.CanUpdate, p.UpdateFilter,
         p.CanDelete, p.DeleteFilter, p.CanInsert, p.InsertFilter, p.CanPrint
  FROM SecurityObjects p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.ObjectName, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.CanViewCollection, p.CollectionViewFilter, p.CanView, p.ViewFilter, p.CanUpdate, p.UpdateFilter,
         p.CanDelete, p.DeleteFilter, p.CanInsert, p.InsertFilter, p.CanPrint
  FROM SecurityObjects p WHERE p.PrincipalType = 'System' ORDER BY p.ObjectName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetProperties //
CREATE PROCEDURE Security_GetProperties(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.PropertyName, p.CanView, p.CanUpdate
  FROM SecurityProperties p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId ORDER BY p.ObjectName, p.PropertyName;
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.PropertyName, p.CanView, p.CanUpdate
  FROM SecurityProperties p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.ObjectName, p.PropertyName, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.PropertyName, p.CanView, p.CanUpdate
  FROM SecurityProperties p WHERE p.PrincipalType = 'System' ORDER BY p.ObjectName, p.PropertyName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetProcesses //
CREATE PROCEDURE Security_GetProcesses(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.ProcessName, p.CanView, p.ViewFilter
  FROM SecurityProcesses p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId ORDER BY p.ObjectName, p.ProcessName;
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.ProcessName, p.CanView, p.ViewFilter
  FROM SecurityProcesses p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.ObjectName, p.ProcessName, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.ObjectName, p.ProcessName, p.CanView, p.ViewFilter
  FROM SecurityProcesses p WHERE p.PrincipalType = 'System' ORDER BY p.ObjectName, p.ProcessName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetReports //
CREATE PROCEDURE Security_GetReports(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.ReportName, p.CanPrint
  FROM SecurityReports p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId ORDER BY p.ReportName;
  SELECT p.PrincipalType, p.PrincipalId, p.ReportName, p.CanPrint
  FROM SecurityReports p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.ReportName, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.ReportName, p.CanPrint
  FROM SecurityReports p WHERE p.PrincipalType = 'System' ORDER BY p.ReportName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetNodes //
CREATE PROCEDURE Security_GetNodes(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.NodeId, p.CanView
  FROM SecurityNodes p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId ORDER BY p.NodeId;
  SELECT p.PrincipalType, p.PrincipalId, p.NodeId, p.CanView
  FROM SecurityNodes p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.NodeId, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.NodeId, p.CanView
  FROM SecurityNodes p WHERE p.PrincipalType = 'System' ORDER BY p.NodeId;
  SET RETURN_VALUE = 1;
END //

-- Master tables: the program reads no role set here, so the first result set holds the user's rows and, for the
-- tables the user has no row of, one row merged from the user's roles (a flag is allowed when any role allows it).
DROP PROCEDURE IF EXISTS Security_GetMasterTables //
CREATE PROCEDURE Security_GetMasterTables(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.TableName, p.CanView, p.CanInsert, p.CanEdit, p.CanDelete, p.CanPrint
  FROM SecurityMasterTables p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId
  UNION ALL
  SELECT 'Role', '', p.TableName, MAX(p.CanView), MAX(p.CanInsert), MAX(p.CanEdit), MAX(p.CanDelete), MAX(p.CanPrint)
  FROM SecurityMasterTables p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
    AND NOT EXISTS (SELECT 1 FROM SecurityMasterTables o
                    WHERE o.PrincipalType = 'User' AND o.PrincipalId = UserId AND o.TableName = p.TableName)
  GROUP BY p.TableName
  ORDER BY 3;
  SELECT p.PrincipalType, p.PrincipalId, p.TableName, p.CanView, p.CanInsert, p.CanEdit, p.CanDelete, p.CanPrint
  FROM SecurityMasterTables p WHERE p.PrincipalType = 'System' ORDER BY p.TableName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetModules //
CREATE PROCEDURE Security_GetModules(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.ModuleName, p.CanView, p.ViewFilter
  FROM SecurityModules p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId ORDER BY p.ModuleName;
  SELECT p.PrincipalType, p.PrincipalId, p.ModuleName, p.CanView, p.ViewFilter
  FROM SecurityModules p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.ModuleName, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.ModuleName, p.CanView, p.ViewFilter
  FROM SecurityModules p WHERE p.PrincipalType = 'System' ORDER BY p.ModuleName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetFilterProperties //
CREATE PROCEDURE Security_GetFilterProperties(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.SearchId, p.ObjectName, p.PropertyName, p.CanView
  FROM SecurityFilterProperties p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId
  ORDER BY p.SearchId, p.ObjectName, p.PropertyName;
  SELECT p.PrincipalType, p.PrincipalId, p.SearchId, p.ObjectName, p.PropertyName, p.CanView
  FROM SecurityFilterProperties p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.SearchId, p.ObjectName, p.PropertyName, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.SearchId, p.ObjectName, p.PropertyName, p.CanView
  FROM SecurityFilterProperties p WHERE p.PrincipalType = 'System' ORDER BY p.SearchId, p.ObjectName, p.PropertyName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetTemplates //
CREATE PROCEDURE Security_GetTemplates(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.TemplateId, p.CanView
  FROM SecurityTemplates p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId ORDER BY p.TemplateId;
  SELECT p.PrincipalType, p.PrincipalId, p.TemplateId, p.CanView
  FROM SecurityTemplates p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.TemplateId, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.TemplateId, p.CanView
  FROM SecurityTemplates p WHERE p.PrincipalType = 'System' ORDER BY p.TemplateId;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Security_GetPages //
CREATE PROCEDURE Security_GetPages(OUT RETURN_VALUE int, IN UserId varchar(128), IN RoleId varchar(128))
BEGIN
  SELECT p.PrincipalType, p.PrincipalId, p.PageName, p.CanView
  FROM SecurityPages p WHERE p.PrincipalType = 'User' AND p.PrincipalId = UserId ORDER BY p.PageName;
  SELECT p.PrincipalType, p.PrincipalId, p.PageName, p.CanView
  FROM SecurityPages p WHERE p.PrincipalType = 'Role'
    AND (p.PrincipalId = RoleId OR p.PrincipalId IN (SELECT ur.RoleId FROM AspNetUserRoles ur WHERE ur.UserId = UserId))
  ORDER BY p.PageName, p.PrincipalId;
  SELECT p.PrincipalType, p.PrincipalId, p.PageName, p.CanView
  FROM SecurityPages p WHERE p.PrincipalType = 'System' ORDER BY p.PageName;
  SET RETURN_VALUE = 1;
END //

-- Sets one flag of one permission row, making the row (every flag allowed) when it is missing.
-- SecurityType: Object, Property, Process, Report, Node, MasterTable, Module, FilterProperty, Template, Page.
-- Keys: Object, Report, Node, MasterTable, Module, Template, Page: SecurityKey; Property and Process: SecurityKey =
-- object, SecurityKey2 = property or process; FilterProperty: SecurityKey = search id, SecurityKey2 = object,
-- SecurityKey3 = property. SecurityItem: the flag column (CanView, CanViewCollection, CanUpdate, CanInsert,
-- CanDelete, CanPrint, CanEdit) of that set. SecurityId: a role id, a user id, or blank for the system rows.
DROP PROCEDURE IF EXISTS Security_SetSecurity //
CREATE PROCEDURE Security_SetSecurity(OUT RETURN_VALUE int, IN SecurityType varchar(50), IN SecurityKey varchar(128),
  IN SecurityKey2 varchar(128), IN SecurityKey3 varchar(128), IN SecurityItem varchar(50),
  IN SecurityItemValue tinyint, IN SecurityId varchar(128))
BEGIN
  DECLARE vType varchar(10);
  DECLARE vId varchar(128) DEFAULT COALESCE(SecurityId, '');
  DECLARE vKey varchar(128) DEFAULT COALESCE(SecurityKey, '');
  DECLARE vKey2 varchar(128) DEFAULT COALESCE(SecurityKey2, '');
  DECLARE vKey3 varchar(128) DEFAULT COALESCE(SecurityKey3, '');
  DECLARE vItem varchar(50) DEFAULT COALESCE(SecurityItem, '');
  DECLARE vValue tinyint DEFAULT IF(COALESCE(SecurityItemValue, 0) <> 0, 1, 0);
  DECLARE vAllowed varchar(200);
  SET RETURN_VALUE = 0;

  IF vId = '' THEN SET vType = 'System';
  ELSEIF EXISTS (SELECT 1 FROM AspNetRoles r WHERE r.Id = vId) THEN SET vType = 'Role';
  ELSEIF EXISTS (SELECT 1 FROM AspNetUsers u WHERE u.Id = vId) THEN SET vType = 'User';
  ELSE SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'SetSecurity: SecurityId is neither a role nor a user.';
  END IF;

  SET vAllowed = CASE SecurityType
    WHEN 'Object' THEN 'CanViewCollection,CanView,CanUpdate,CanDelete,CanInsert,CanPrint'
    WHEN 'Property' THEN 'CanView,CanUpdate'
    WHEN 'Process' THEN 'CanView'
    WHEN 'Report' THEN 'CanPrint'
    WHEN 'Node' THEN 'CanView'
    WHEN 'MasterTable' THEN 'CanView,CanInsert,CanEdit,CanDelete,CanPrint'
    WHEN 'Module' THEN 'CanView'
    WHEN 'FilterProperty' THEN 'CanView'
    WHEN 'Template' THEN 'CanView'
    WHEN 'Page' THEN 'CanView'
  END;
  IF vAllowed IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'SetSecurity: unknown SecurityType.';
  END IF;
  IF vItem = '' OR FIND_IN_SET(vItem, vAllowed) = 0 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'SetSecurity: SecurityItem is not a flag of this SecurityType.';
  END IF;
  IF vKey = '' OR (SecurityType IN ('Property', 'Process', 'FilterProperty') AND vKey2 = '')
     OR (SecurityType = 'FilterProperty' AND vKey3 = '') THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'SetSecurity: a key is missing.';
  END IF;

  CASE SecurityType
    WHEN 'Object' THEN
      INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName) SELECT vType, vId, vKey FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityObjects o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.ObjectName = vKey);
      UPDATE SecurityObjects p SET
        p.CanViewCollection = IF(vItem = 'CanViewCollection', vValue, p.CanViewCollection),
        p.CanView = IF(vItem = 'CanView', vValue, p.CanView),
        p.CanUpdate = IF(vItem = 'CanUpdate', vValue, p.CanUpdate),
        p.CanDelete = IF(vItem = 'CanDelete', vValue, p.CanDelete),
        p.CanInsert = IF(vItem = 'CanInsert', vValue, p.CanInsert),
        p.CanPrint = IF(vItem = 'CanPrint', vValue, p.CanPrint)
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.ObjectName = vKey;
    WHEN 'Property' THEN
      INSERT INTO SecurityProperties (PrincipalType, PrincipalId, ObjectName, PropertyName) SELECT vType, vId, vKey, vKey2 FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityProperties o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.ObjectName = vKey AND o.PropertyName = vKey2);
      UPDATE SecurityProperties p SET
        p.CanView = IF(vItem = 'CanView', vValue, p.CanView),
        p.CanUpdate = IF(vItem = 'CanUpdate', vValue, p.CanUpdate)
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.ObjectName = vKey AND p.PropertyName = vKey2;
    WHEN 'Process' THEN
      INSERT INTO SecurityProcesses (PrincipalType, PrincipalId, ObjectName, ProcessName) SELECT vType, vId, vKey, vKey2 FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityProcesses o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.ObjectName = vKey AND o.ProcessName = vKey2);
      UPDATE SecurityProcesses p SET p.CanView = vValue
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.ObjectName = vKey AND p.ProcessName = vKey2;
    WHEN 'Report' THEN
      INSERT INTO SecurityReports (PrincipalType, PrincipalId, ReportName) SELECT vType, vId, vKey FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityReports o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.ReportName = vKey);
      UPDATE SecurityReports p SET p.CanPrint = vValue
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.ReportName = vKey;
    WHEN 'Node' THEN
      INSERT INTO SecurityNodes (PrincipalType, PrincipalId, NodeId) SELECT vType, vId, vKey FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityNodes o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.NodeId = vKey);
      UPDATE SecurityNodes p SET p.CanView = vValue
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.NodeId = vKey;
    WHEN 'MasterTable' THEN
      INSERT INTO SecurityMasterTables (PrincipalType, PrincipalId, TableName) SELECT vType, vId, vKey FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityMasterTables o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.TableName = vKey);
      UPDATE SecurityMasterTables p SET
        p.CanView = IF(vItem = 'CanView', vValue, p.CanView),
        p.CanInsert = IF(vItem = 'CanInsert', vValue, p.CanInsert),
        p.CanEdit = IF(vItem = 'CanEdit', vValue, p.CanEdit),
        p.CanDelete = IF(vItem = 'CanDelete', vValue, p.CanDelete),
        p.CanPrint = IF(vItem = 'CanPrint', vValue, p.CanPrint)
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.TableName = vKey;
    WHEN 'Module' THEN
      INSERT INTO SecurityModules (PrincipalType, PrincipalId, ModuleName) SELECT vType, vId, vKey FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityModules o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.ModuleName = vKey);
      UPDATE SecurityModules p SET p.CanView = vValue
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.ModuleName = vKey;
    WHEN 'FilterProperty' THEN
      INSERT INTO SecurityFilterProperties (PrincipalType, PrincipalId, SearchId, ObjectName, PropertyName) SELECT vType, vId, vKey, vKey2, vKey3 FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityFilterProperties o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.SearchId = vKey AND o.ObjectName = vKey2 AND o.PropertyName = vKey3);
      UPDATE SecurityFilterProperties p SET p.CanView = vValue
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.SearchId = vKey AND p.ObjectName = vKey2
        AND p.PropertyName = vKey3;
    WHEN 'Template' THEN
      INSERT INTO SecurityTemplates (PrincipalType, PrincipalId, TemplateId) SELECT vType, vId, vKey FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityTemplates o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.TemplateId = vKey);
      UPDATE SecurityTemplates p SET p.CanView = vValue
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.TemplateId = vKey;
    WHEN 'Page' THEN
      INSERT INTO SecurityPages (PrincipalType, PrincipalId, PageName) SELECT vType, vId, vKey FROM DUAL
        WHERE NOT EXISTS (SELECT 1 FROM SecurityPages o WHERE o.PrincipalType = vType AND o.PrincipalId = vId AND o.PageName = vKey);
      UPDATE SecurityPages p SET p.CanView = vValue
      WHERE p.PrincipalType = vType AND p.PrincipalId = vId AND p.PageName = vKey;
  END CASE;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS MailAccounts_Get //
CREATE PROCEDURE MailAccounts_Get(OUT RETURN_VALUE int, IN MailAccountId varchar(128))
BEGIN
  SELECT m.MailAccountId, m.Account, m.UserName, m.VisibleName, m.PopImapHost, m.SMTPHost, m.MailPassword, m.SMTPPort,
         m.PopImapPort, m.UseSSL, m.UseTLS, m.UseSTARTTLS, m.MailAccountEndpointId, m.AuthTypeId
  FROM MailAccounts m WHERE m.MailAccountId = MailAccountId;
  SET RETURN_VALUE = 1;
END //

-- A profile: its start page, its web interface and its mobile interface (the web one when it names none), one row
-- each. RETURN_VALUE 0 when the profile or its web interface does not exist.
DROP PROCEDURE IF EXISTS Profile_GetComplete //
CREATE PROCEDURE Profile_GetComplete(OUT RETURN_VALUE int, IN ProfileName varchar(100))
BEGIN
  DECLARE vWeb varchar(100);
  DECLARE vMobile varchar(100);
  DECLARE vStart varchar(256);
  SET RETURN_VALUE = 0;
  -- Subqueries rather than SELECT INTO, which warns when no row is found (the data layer takes warnings as errors).
  SET vWeb = (SELECT p.WebInterface FROM UserProfiles p JOIN UserInterfaces w ON w.InterfaceName = p.WebInterface
              WHERE p.ProfileName = ProfileName);
  SET vMobile = (SELECT COALESCE(p.MobileInterface, p.WebInterface) FROM UserProfiles p WHERE p.ProfileName = ProfileName);
  SET vStart = (SELECT p.StartUpPage FROM UserProfiles p WHERE p.ProfileName = ProfileName);
  IF vWeb IS NOT NULL THEN
    IF NOT EXISTS (SELECT 1 FROM UserInterfaces i WHERE i.InterfaceName = vMobile) THEN SET vMobile = vWeb; END IF;
    SELECT COALESCE(vStart, w.StartUpPage, 'Home') AS PageName FROM UserInterfaces w WHERE w.InterfaceName = vWeb;
    SELECT i.InterfaceName, i.Logo, i.Skin, i.Script, i.Style, i.MainNavigateId, i.NavigateId, i.StartUpPage,
           i.DefaultPageSize, i.DefaultDropDownRows
    FROM UserInterfaces i WHERE i.InterfaceName = vWeb;
    SELECT i.InterfaceName, i.Logo, i.Skin, i.Script, i.Style, i.MainNavigateId, i.NavigateId, i.StartUpPage,
           i.DefaultPageSize, i.DefaultDropDownRows
    FROM UserInterfaces i WHERE i.InterfaceName = vMobile;
    SET RETURN_VALUE = 1;
  END IF;
END //

-- Scripts of an interface level: -3 web, -2 mobile.
DROP PROCEDURE IF EXISTS Profile_GetInterfaceJS //
CREATE PROCEDURE Profile_GetInterfaceJS(OUT RETURN_VALUE int, IN eInterface int)
BEGIN
  SELECT s.JS FROM InterfaceScripts s WHERE s.InterfaceLevel = eInterface ORDER BY s.ScriptOrder, s.ScriptId;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Profile_GetPlugins //
CREATE PROCEDURE Profile_GetPlugins(OUT RETURN_VALUE int)
BEGIN
  SELECT p.PlugInId, p.Path, p.Type, p.Bundle FROM Plugins p WHERE p.Active <> 0 ORDER BY p.PluginOrder, p.PlugInId;
  SET RETURN_VALUE = 1;
END //

-- A node and every node below it. The program reads the process and report parameter counts and targets; this
-- schema has no process or report definitions, so they come back NULL and the node's own TargetId stays.
DROP PROCEDURE IF EXISTS NavigationNodes_GetTree //
CREATE PROCEDURE NavigationNodes_GetTree(OUT RETURN_VALUE int, IN NodeId varchar(100))
BEGIN
  WITH RECURSIVE tree (TreeNodeId, Depth) AS (
    SELECT n.NodeId, 0 FROM NavigationNodes n WHERE n.NodeId = NodeId
    UNION ALL
    SELECT c.NodeId, t.Depth + 1 FROM NavigationNodes c JOIN tree t ON c.ParentNodeId = t.TreeNodeId WHERE t.Depth < 50
  )
  SELECT n.NodeId, n.ParentNodeId, n.NodeOrder, n.Title, n.Descrip, n.NodeType, n.IconClass, n.IconPath, n.Params,
         n.TargetId, n.ProcessName, n.PageTypeId, n.PageName, n.ReportName, n.ReportWhere, n.HelpId, n.ObjectName,
         n.ObjectWhere, n.Defaults, n.SQLSentence, n.SQLConStringId, n.TableName, n.WebComponent, n.BadgeClass,
         n.BadgeSQL, n.BadgeConStringId, n.BadgeRefresh, n.CssClass, n.Url, n.Enabled, n.SQLEnabled,
         n.SQLEnabledDescrip, n.ConnStringId, n.AutoMergeObjects,
         CAST(NULL AS SIGNED) AS ProcessParamCount, CAST(NULL AS CHAR(256)) AS ProcessTargetId,
         CAST(NULL AS SIGNED) AS ReportParamCount, CAST(NULL AS CHAR(256)) AS ReportTargetId
  FROM tree t JOIN NavigationNodes n ON n.NodeId = t.TreeNodeId
  ORDER BY t.Depth, n.ParentNodeId, n.NodeOrder, n.NodeId;
  SET RETURN_VALUE = 1;
END //

-- Deletes a node with every node below it and their menu permissions.
DROP PROCEDURE IF EXISTS NavigationNodes_Delete //
CREATE PROCEDURE NavigationNodes_Delete(OUT RETURN_VALUE int, IN NodeId varchar(100))
BEGIN
  SET RETURN_VALUE = 0;
  IF NOT EXISTS (SELECT 1 FROM NavigationNodes n WHERE n.NodeId = NodeId) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The navigation node does not exist.';
  END IF;
  DELETE FROM SecurityNodes WHERE SecurityNodes.NodeId IN (
    WITH RECURSIVE tree (TreeNodeId, Depth) AS (
      SELECT n.NodeId, 0 FROM NavigationNodes n WHERE n.NodeId = NodeId
      UNION ALL
      SELECT c.NodeId, t.Depth + 1 FROM NavigationNodes c JOIN tree t ON c.ParentNodeId = t.TreeNodeId WHERE t.Depth < 50
    )
    SELECT t.TreeNodeId FROM tree t);
  DELETE FROM NavigationNodes WHERE NavigationNodes.NodeId IN (
    WITH RECURSIVE tree (TreeNodeId, Depth) AS (
      SELECT n.NodeId, 0 FROM NavigationNodes n WHERE n.NodeId = NodeId
      UNION ALL
      SELECT c.NodeId, t.Depth + 1 FROM NavigationNodes c JOIN tree t ON c.ParentNodeId = t.TreeNodeId WHERE t.Depth < 50
    )
    SELECT t.TreeNodeId FROM tree t);
  SET RETURN_VALUE = 1;
END //

-- Moves a node under ParentNodeId (blank: to the top) at position NodeOrder; the siblings from that position on
-- move one down. A node cannot go under itself or a node below it.
DROP PROCEDURE IF EXISTS NavigationNodes_Relocate //
CREATE PROCEDURE NavigationNodes_Relocate(OUT RETURN_VALUE int, IN NodeId varchar(100), IN ParentNodeId varchar(100),
  IN NodeOrder int)
BEGIN
  DECLARE vParent varchar(100) DEFAULT NULLIF(ParentNodeId, '');
  DECLARE vOrder int DEFAULT COALESCE(NodeOrder, 0);
  SET RETURN_VALUE = 0;
  IF NOT EXISTS (SELECT 1 FROM NavigationNodes n WHERE n.NodeId = NodeId) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The navigation node does not exist.';
  END IF;
  IF vParent IS NOT NULL AND NOT EXISTS (SELECT 1 FROM NavigationNodes n WHERE n.NodeId = vParent) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The new parent node does not exist.';
  END IF;
  IF vParent IS NOT NULL AND EXISTS (
      WITH RECURSIVE tree (TreeNodeId, Depth) AS (
        SELECT n.NodeId, 0 FROM NavigationNodes n WHERE n.NodeId = NodeId
        UNION ALL
        SELECT c.NodeId, t.Depth + 1 FROM NavigationNodes c JOIN tree t ON c.ParentNodeId = t.TreeNodeId WHERE t.Depth < 50
      )
      SELECT 1 FROM tree t WHERE t.TreeNodeId = vParent) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'A node cannot be moved under itself or a node below it.';
  END IF;
  UPDATE NavigationNodes n SET n.NodeOrder = n.NodeOrder + 1
  WHERE n.ParentNodeId <=> vParent AND n.NodeOrder >= vOrder AND n.NodeId <> NodeId;
  UPDATE NavigationNodes n SET n.ParentNodeId = vParent, n.NodeOrder = vOrder WHERE n.NodeId = NodeId;
  SET RETURN_VALUE = 1;
END //

-- The areas directly under ParentAreaId (NULL: the top areas).
DROP PROCEDURE IF EXISTS NavigationAreas_Get //
CREATE PROCEDURE NavigationAreas_Get(OUT RETURN_VALUE int, IN ParentAreaId varchar(100))
BEGIN
  SELECT a.AreaId, a.ParentAreaId, a.Descrip, a.IconClass, a.IconPath, a.Params, a.WebComponent
  FROM NavigationAreas a
  WHERE a.ParentAreaId <=> NULLIF(ParentAreaId, '')
  ORDER BY a.AreaOrder, a.AreaId;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS NoticeLinks_GetNode //
CREATE PROCEDURE NoticeLinks_GetNode(OUT RETURN_VALUE int, IN NoticeId varchar(100))
BEGIN
  SELECT l.NoticeId, l.Title, l.NodeType, l.IconClass, l.Params, l.TargetId, l.ProcessName, l.PageTypeId, l.PageName,
         l.ReportName, l.ReportWhere, l.HelpId, l.ObjectName, l.ObjectWhere, l.SQLSentence, l.SQLConStringId,
         l.TableName, l.WebComponent, l.CssClass, l.Url,
         CAST(NULL AS SIGNED) AS ProcessParamCount, CAST(NULL AS CHAR(256)) AS ProcessTargetId,
         CAST(NULL AS SIGNED) AS ReportParamCount, CAST(NULL AS CHAR(256)) AS ReportTargetId
  FROM NoticeLinks l WHERE l.NoticeId = NoticeId;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;

-- What the program needs to start: the administrators' role with Web API access, the administrator (admin, from
-- 008) as administrator and designer in that role with the Default profile, whose interface shows the two menus.
INSERT IGNORE INTO AspNetRoles (Id, Name) VALUES ('00000000-0000-0000-0000-000000000101', 'Administrators');
INSERT IGNORE INTO RoleSettings (RoleId, WebAPIAccess) VALUES ('00000000-0000-0000-0000-000000000101', 1);
INSERT IGNORE INTO AspNetUserRoles (UserId, RoleId)
  SELECT u.Id, '00000000-0000-0000-0000-000000000101' FROM AspNetUsers u WHERE u.UserName = 'admin';
UPDATE AspNetUsers u SET u.RoleId = '00000000-0000-0000-0000-000000000101' WHERE u.UserName = 'admin' AND u.RoleId IS NULL;
UPDATE AspNetUsers u SET u.ProfileName = 'Default' WHERE u.UserName = 'admin' AND u.ProfileName IS NULL;
INSERT IGNORE INTO UserSettings (UserId, IsAdministrator, IsDesigner, IsLocked)
  SELECT u.Id, 1, 1, 0 FROM AspNetUsers u WHERE u.UserName = 'admin';

INSERT IGNORE INTO NavigationNodes (NodeId, ParentNodeId, NodeOrder, Title, NodeType) VALUES
  ('main', NULL, 0, 'Main menu', 'group'),
  ('navigation', NULL, 1, 'Navigation', 'group');
INSERT IGNORE INTO UserInterfaces (InterfaceName, Skin, MainNavigateId, NavigateId, DefaultPageSize, DefaultDropDownRows)
  VALUES ('Default', 'default', 'main', 'navigation', 20, 10);
INSERT IGNORE INTO UserProfiles (ProfileName, StartUpPage, WebInterface, MobileInterface)
  VALUES ('Default', NULL, 'Default', NULL);
