-- 005: the layout that the environment reads from the configuration database: skins with their style sheets and
-- less variables, default templates, pages with their modules and module events, module definitions with their
-- page filters, toolbars and pagers, help pages, and the register of the master tables (tables that designers
-- and administrators edit row by row) with the lists of values of their columns.
-- Who may see a page, a module or a master table is in 014's permission tables (SecurityPages, SecurityModules,
-- SecurityMasterTables), which the program checks itself.
-- The program loads the result sets into a DataSet that takes the key columns of the rows as the table's primary
-- key: each result set below keeps the key columns of its own table (and no key column of a joined table), so
-- that no two rows share a key. Long texts are mediumtext, not longtext: MySql.Data gives a longtext column a
-- MaxLength of 0 there, and any value in it then fails the load.

-- Skins. VT_Timestamp is the row stamp that the skin's style sheets and variables point at (Skin_VTS); the
-- program updates variables through it. Css and Script are the skin's own style and script overrides.
CREATE TABLE IF NOT EXISTS SK_Skin (
  Skin_Id varchar(100) NOT NULL PRIMARY KEY,
  VT_Timestamp bigint NOT NULL AUTO_INCREMENT,
  Descrip varchar(256) NOT NULL DEFAULT '',
  Css text NULL,
  Script text NULL,
  UNIQUE KEY SK_Skin_VTS (VT_Timestamp)
);

-- Style sheets (.less or .css files) of a skin. The base skin ('default') lists the full set in FileOrder; another
-- skin lists only the files it replaces (same CssId) or adds.
CREATE TABLE IF NOT EXISTS SK_SkinCss (
  Skin_VTS bigint NOT NULL,
  CssId varchar(100) NOT NULL,
  FileName varchar(1000) NOT NULL,
  InBundle tinyint(1) NOT NULL DEFAULT 1,
  FileOrder int NOT NULL DEFAULT 0,
  PRIMARY KEY (Skin_VTS, CssId)
);

-- Less variables of a skin.
CREATE TABLE IF NOT EXISTS SK_SkinVariable (
  Skin_VTS bigint NOT NULL,
  VariableName varchar(100) NOT NULL,
  VariableType varchar(50) NULL,
  Variable_Value varchar(4000) NULL,
  PRIMARY KEY (Skin_VTS, VariableName)
);

-- Default templates, one for each template type (a page type such as view or edit).
CREATE TABLE IF NOT EXISTS DefaultTemplates (
  TemplateType varchar(50) NOT NULL PRIMARY KEY,
  Descrip varchar(256) NOT NULL DEFAULT '',
  Body mediumtext NULL,
  Header mediumtext NULL,
  Footer mediumtext NULL
);

-- Pagers of the grid modules.
CREATE TABLE IF NOT EXISTS ModulePagers (
  PagerId varchar(100) NOT NULL PRIMARY KEY,
  Descrip varchar(256) NOT NULL DEFAULT '',
  NumButtons int NOT NULL DEFAULT 5,
  `Position` varchar(50) NULL,
  `Template` varchar(100) NULL
);

-- Presets that a module can offer (their text is translated in the Presets area).
CREATE TABLE IF NOT EXISTS ModulePresets (
  PresetName varchar(128) NOT NULL PRIMARY KEY,
  PresetText varchar(256) NULL,
  PresetIcon varchar(256) NULL
);

-- Module definitions. PagerId names a ModulePagers row; Toolbar and GridBar name toolbars of ToolbarButtons.
CREATE TABLE IF NOT EXISTS Modules (
  ModuleName varchar(128) NOT NULL PRIMARY KEY,
  TypeId varchar(50) NOT NULL DEFAULT '',
  ClassId varchar(128) NULL,
  ObjectName varchar(128) NULL,
  ObjectFilter text NULL,
  Descrip varchar(1000) NULL,
  Title varchar(256) NULL,
  CollapsibleButton tinyint(1) NOT NULL DEFAULT 0,
  FullScreenButton tinyint(1) NOT NULL DEFAULT 0,
  RefreshButton tinyint(1) NOT NULL DEFAULT 0,
  SearchButton tinyint(1) NOT NULL DEFAULT 0,
  ContainerTemplate varchar(128) NULL,
  ContainerClass varchar(256) NULL,
  SQLSentence mediumtext NULL,
  Header mediumtext NULL,
  HTMLText mediumtext NULL,
  Footer mediumtext NULL,
  `Empty` mediumtext NULL,
  CssText mediumtext NULL,
  ScriptText mediumtext NULL,
  ChartTypeId varchar(50) NULL,
  ChartSettingName varchar(128) NULL,
  Series text NULL,
  Labels text NULL,
  ChartValues text NULL,
  Searcher tinyint(1) NOT NULL DEFAULT 0,
  Params varchar(4000) NULL,
  JsonOptions mediumtext NULL,
  `Path` varchar(1000) NULL,
  ManualInit tinyint(1) NOT NULL DEFAULT 0,
  SchedulerName varchar(128) NULL,
  ChartBackground varchar(256) NULL,
  ChartBorder varchar(256) NULL,
  TransformFilePath varchar(1000) NULL,
  IconClass varchar(256) NULL,
  PageSize int NULL,
  PagerId varchar(100) NULL,
  Toolbar varchar(100) NULL,
  GridBar varchar(100) NULL,
  TemplateId varchar(128) NULL,
  HeaderClass varchar(256) NULL,
  ModuleClass varchar(256) NULL,
  ConnStringID varchar(100) NULL,
  KanbanSettingsName varchar(128) NULL,
  TimelineSettingName varchar(128) NULL,
  `Cache` int NOT NULL DEFAULT 0,
  PresetName varchar(128) NULL,
  RemovePreset tinyint(1) NOT NULL DEFAULT 0,
  MixedChartTypes varchar(1000) NULL,
  MixedChartLabels varchar(1000) NULL,
  ChartLineBorderDash tinyint(1) NOT NULL DEFAULT 0,
  ChartLineFill tinyint(1) NOT NULL DEFAULT 0,
  HTMLInit mediumtext NULL,
  ModuleViewers tinyint(1) NULL
);

-- The object a module shows on one page: ClassId holds the name of the page, Objects the filter there.
CREATE TABLE IF NOT EXISTS ModulePageFilters (
  ModuleName varchar(128) NOT NULL,
  ClassId varchar(128) NOT NULL,
  Objects text NULL,
  PRIMARY KEY (ModuleName, ClassId)
);

-- Toolbar buttons. A button with ConnStringId set runs SQLEnabled on that connection (a connection string name;
-- I{name}I variables of the user allowed) and is left out when the query gives 0.
CREATE TABLE IF NOT EXISTS ToolbarButtons (
  Toolbar varchar(100) NOT NULL,
  ButtonId varchar(100) NOT NULL,
  ParentButtonId varchar(100) NULL,
  ButtonOrder int NOT NULL DEFAULT 0,
  `Text` varchar(256) NULL,
  ToolTip varchar(256) NULL,
  TypeId varchar(50) NULL,
  HideText tinyint(1) NOT NULL DEFAULT 0,
  `Class` varchar(256) NULL,
  SQLSentence text NULL,
  ProcessName varchar(128) NULL,
  TargetId varchar(256) NULL,
  ReportName varchar(128) NULL,
  HelpId varchar(128) NULL,
  Disabled tinyint(1) NOT NULL DEFAULT 0,
  PositionId varchar(50) NULL,
  IconClass varchar(256) NULL,
  ImagePath varchar(1000) NULL,
  ReportHasParams tinyint(1) NOT NULL DEFAULT 0,
  SQLEnabledDescrip varchar(1000) NULL,
  SQLEnabled text NULL,
  ConnStringId varchar(100) NULL,
  PRIMARY KEY (Toolbar, ButtonId)
);

-- Pages. PageType is one of the ePageType texts: view, edit, list, edit_table, generic, process_params,
-- report_params, search. A Generic page (or one without ObjectName) serves every object of its type.
CREATE TABLE IF NOT EXISTS Pages (
  PageName varchar(128) NOT NULL PRIMARY KEY,
  PageType varchar(50) NOT NULL DEFAULT 'view',
  ObjectName varchar(128) NULL,
  InterfaceName varchar(100) NULL,
  LayoutName varchar(128) NULL,
  Title varchar(256) NULL,
  IconCssClass varchar(256) NULL,
  IconName varchar(256) NULL,
  Descrip varchar(1000) NULL,
  UrlRewrite varchar(1000) NULL,
  ScriptActive tinyint(1) NOT NULL DEFAULT 0,
  Script mediumtext NULL,
  Style mediumtext NULL,
  Generic tinyint(1) NOT NULL DEFAULT 0,
  RefreshInterval int NOT NULL DEFAULT 0,
  BodyCssClass varchar(256) NULL,
  LayoutTemplate varchar(128) NULL,
  KEY PagesType (PageType, ObjectName)
);

-- The modules placed on a page. SQLEnabled, run on ConnStringId, decides whether the module shows; TabName groups
-- modules into a tab.
CREATE TABLE IF NOT EXISTS PageModules (
  PageName varchar(128) NOT NULL,
  ModuleName varchar(128) NOT NULL,
  LayoutPositionId varchar(100) NULL,
  RelationWhere text NULL,
  SQLEnabled text NULL,
  ConnStringId varchar(100) NULL,
  ContainerTemplate varchar(128) NULL,
  ContainerClass varchar(256) NULL,
  WebComponent varchar(256) NULL,
  Title varchar(256) NULL,
  CanCollapse tinyint(1) NOT NULL DEFAULT 0,
  CanEnlarge tinyint(1) NOT NULL DEFAULT 0,
  CanRefresh tinyint(1) NOT NULL DEFAULT 0,
  IconName varchar(256) NULL,
  IconClass varchar(256) NULL,
  IconImage varchar(1000) NULL,
  Params varchar(4000) NULL,
  ModuleOrder int NOT NULL DEFAULT 0,
  HeaderClass varchar(256) NULL,
  ModuleClass varchar(256) NULL,
  TabName varchar(128) NULL,
  TabOrder int NULL,
  JSAfterLoad text NULL,
  ShowWhenNew tinyint(1) NOT NULL DEFAULT 1,
  Active tinyint(1) NULL,
  PRIMARY KEY (PageName, ModuleName),
  KEY PageModulesTab (TabName)
);

-- Events of a module on a page. On an edit page, an event of class 'property' and type 'change' makes the module
-- depend on the property named in PropertyFilter.
CREATE TABLE IF NOT EXISTS ModuleEvents (
  PageName varchar(128) NOT NULL,
  ModuleName varchar(128) NOT NULL,
  ModuleEventId varchar(100) NOT NULL,
  EventClass varchar(50) NULL,
  EventType varchar(50) NULL,
  EventAction varchar(1000) NULL,
  ProcessName varchar(128) NULL,
  ObjectFilter varchar(256) NULL,
  PropertyFilter varchar(256) NULL,
  ProcessFilter varchar(256) NULL,
  ModuleFilter varchar(256) NULL,
  PageFilter varchar(256) NULL,
  MethodFilter varchar(256) NULL,
  PRIMARY KEY (PageName, ModuleName, ModuleEventId)
);

-- Help pages (HTMLText may hold translation markers).
CREATE TABLE IF NOT EXISTS HelpPages (
  HelpId varchar(128) NOT NULL PRIMARY KEY,
  Title varchar(256) NOT NULL DEFAULT '',
  TargetId varchar(256) NULL,
  HTMLText mediumtext NULL,
  ExternalUrl varchar(2000) NULL,
  HelpOrder int NOT NULL DEFAULT 0,
  IconClass varchar(256) NULL,
  ImagePath varchar(1000) NULL
);

-- The master tables: only a table listed here can be edited as a master table, on the connection string named
-- by ConnStringId.
CREATE TABLE IF NOT EXISTS MasterTables (
  TableName varchar(128) NOT NULL PRIMARY KEY,
  ConnStringId varchar(100) NOT NULL DEFAULT 'DataConnectionString',
  Descrip varchar(256) NULL
);

-- Lists of values of master-table columns: CommandText (I{name}I variables of the user allowed) runs on the
-- connection string named by ConnStringId and its rows are the values offered for the column.
CREATE TABLE IF NOT EXISTS MasterTableListValues (
  TableName varchar(128) NOT NULL,
  ColumnName varchar(128) NOT NULL,
  ConnStringId varchar(100) NOT NULL DEFAULT 'DataConnectionString',
  CommandText text NOT NULL,
  PRIMARY KEY (TableName, ColumnName)
);

DELIMITER //

-- Every skin, then the style sheets of every skin, then the variables of every skin.
DROP PROCEDURE IF EXISTS Skins_Get //
CREATE PROCEDURE Skins_Get(OUT RETURN_VALUE int)
BEGIN
  SELECT s.Skin_Id AS SkinId, s.Descrip, s.Css, s.Script FROM SK_Skin s ORDER BY s.Skin_Id;
  SELECT s.Skin_Id AS SkinId, c.CssId, c.FileName, c.InBundle
  FROM SK_SkinCss c JOIN SK_Skin s ON s.VT_Timestamp = c.Skin_VTS
  ORDER BY s.Skin_Id, c.FileOrder, c.CssId;
  SELECT s.Skin_Id AS SkinId, v.VariableName AS VarName, v.VariableType AS VarType, v.Variable_Value AS VarValue
  FROM SK_SkinVariable v JOIN SK_Skin s ON s.VT_Timestamp = v.Skin_VTS
  ORDER BY s.Skin_Id, v.VariableName;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS DefaultTemplates_Get //
CREATE PROCEDURE DefaultTemplates_Get(OUT RETURN_VALUE int)
BEGIN
  SELECT t.TemplateType AS `Type`, t.Descrip, t.Body, t.Header, t.Footer FROM DefaultTemplates t ORDER BY t.TemplateType;
  SET RETURN_VALUE = 1;
END //

-- Pages with their modules and the modules' events. With PageName: that page, whatever its type. Without it: the
-- pages of type PageType (the ePageType number: 0 view, 1 edit, 2 list, 3 edit_table, 4 generic, 5 process_params,
-- 6 report_params, 7 search; NULL any type) and, when ObjectName is given, only those of that object or generic
-- ones, the object's own pages first. Modules whose definition is missing are left out, and so are their events.
DROP PROCEDURE IF EXISTS Pages_Get //
CREATE PROCEDURE Pages_Get(OUT RETURN_VALUE int, IN PageName varchar(128), IN ObjectName varchar(128), IN PageType int)
BEGIN
  DECLARE vType varchar(50) DEFAULT ELT(PageType + 1, 'view', 'edit', 'list', 'edit_table', 'generic',
                                        'process_params', 'report_params', 'search');
  SELECT p.PageName, p.PageType AS `Type`, p.ObjectName, p.InterfaceName, p.LayoutName, p.Title, p.IconCssClass,
         p.IconName, p.Descrip, p.UrlRewrite, p.ScriptActive, p.Script, p.Style, p.Generic, p.RefreshInterval,
         p.BodyCssClass, p.LayoutTemplate
  FROM Pages p
  WHERE (PageName IS NOT NULL AND p.PageName = PageName)
     OR (PageName IS NULL AND (vType IS NULL OR p.PageType = vType)
         AND (ObjectName IS NULL OR p.ObjectName = ObjectName OR p.Generic <> 0 OR COALESCE(p.ObjectName, '') = ''))
  ORDER BY (p.ObjectName <=> ObjectName) DESC, p.Generic DESC, p.PageName;
  SELECT pm.PageName, pm.ModuleName, pm.LayoutPositionId, pm.RelationWhere, pm.SQLEnabled, pm.ConnStringId,
         m.ManualInit, pm.ContainerTemplate, pm.ContainerClass, pm.WebComponent, pm.Title, pm.CanCollapse,
         pm.CanEnlarge, pm.CanRefresh, pm.IconName, pm.IconClass, pm.IconImage, pm.Params, pm.ModuleOrder AS `Order`,
         pm.HeaderClass, pm.ModuleClass, pm.TabName, pm.TabOrder, pm.JSAfterLoad, pm.ShowWhenNew, m.ObjectName,
         m.PresetName, pr.PresetText, pr.PresetIcon, m.RemovePreset, m.HTMLInit, m.ModuleViewers, pm.Active
  FROM PageModules pm
  JOIN Pages p ON p.PageName = pm.PageName
  JOIN Modules m ON m.ModuleName = pm.ModuleName
  LEFT JOIN ModulePresets pr ON pr.PresetName = m.PresetName
  WHERE (PageName IS NOT NULL AND p.PageName = PageName)
     OR (PageName IS NULL AND (vType IS NULL OR p.PageType = vType)
         AND (ObjectName IS NULL OR p.ObjectName = ObjectName OR p.Generic <> 0 OR COALESCE(p.ObjectName, '') = ''))
  ORDER BY pm.PageName, pm.ModuleOrder, pm.ModuleName;
  SELECT e.PageName, e.ModuleName, e.ModuleEventId, e.EventClass, e.EventType, e.EventAction, e.ProcessName,
         e.ObjectFilter, e.PropertyFilter, e.ProcessFilter, e.ModuleFilter, e.PageFilter, e.MethodFilter
  FROM ModuleEvents e
  JOIN PageModules pm ON pm.PageName = e.PageName AND pm.ModuleName = e.ModuleName
  JOIN Modules m ON m.ModuleName = pm.ModuleName
  JOIN Pages p ON p.PageName = pm.PageName
  WHERE (PageName IS NOT NULL AND p.PageName = PageName)
     OR (PageName IS NULL AND (vType IS NULL OR p.PageType = vType)
         AND (ObjectName IS NULL OR p.ObjectName = ObjectName OR p.Generic <> 0 OR COALESCE(p.ObjectName, '') = ''))
  ORDER BY e.PageName, e.ModuleName, e.ModuleEventId;
  SET RETURN_VALUE = 1;
END //

-- The modules of a tab (PageModules.TabName), with the columns of Pages_Get's modules.
DROP PROCEDURE IF EXISTS Pages_GetTabModules //
CREATE PROCEDURE Pages_GetTabModules(OUT RETURN_VALUE int, IN TabName varchar(128))
BEGIN
  SELECT pm.PageName, pm.ModuleName, pm.LayoutPositionId, pm.RelationWhere, pm.SQLEnabled, pm.ConnStringId,
         m.ManualInit, pm.ContainerTemplate, pm.ContainerClass, pm.WebComponent, pm.Title, pm.CanCollapse,
         pm.CanEnlarge, pm.CanRefresh, pm.IconName, pm.IconClass, pm.IconImage, pm.Params, pm.ModuleOrder AS `Order`,
         pm.HeaderClass, pm.ModuleClass, pm.TabName, pm.TabOrder, pm.JSAfterLoad, pm.ShowWhenNew, m.ObjectName,
         m.PresetName, pr.PresetText, pr.PresetIcon, m.RemovePreset, m.HTMLInit, m.ModuleViewers, pm.Active
  FROM PageModules pm
  JOIN Modules m ON m.ModuleName = pm.ModuleName
  LEFT JOIN ModulePresets pr ON pr.PresetName = m.PresetName
  WHERE pm.TabName = TabName
  ORDER BY pm.TabOrder, pm.ModuleOrder, pm.PageName, pm.ModuleName;
  SET RETURN_VALUE = 1;
END //

-- Module definitions (one with ModuleName, every one without), then their page filters.
DROP PROCEDURE IF EXISTS Modules_Get //
CREATE PROCEDURE Modules_Get(OUT RETURN_VALUE int, IN ModuleName varchar(128))
BEGIN
  SELECT m.ModuleName, m.TypeId, m.ClassId, m.ObjectName, m.ObjectFilter, m.Descrip, m.Title, m.CollapsibleButton,
         m.FullScreenButton, m.RefreshButton, m.SearchButton, m.ContainerTemplate, m.ContainerClass, m.SQLSentence,
         m.Header, m.HTMLText, m.Footer, m.`Empty`, m.CssText, m.ScriptText, m.ChartTypeId, m.ChartSettingName,
         m.Series, m.Labels, m.ChartValues, m.Searcher, m.Params, m.JsonOptions, m.`Path`, m.ManualInit,
         m.SchedulerName, m.ChartBackground, m.ChartBorder, m.TransformFilePath, m.IconClass, m.PageSize, m.PagerId,
         m.Toolbar, m.GridBar, m.TemplateId, m.HeaderClass, m.ModuleClass, m.ConnStringID, m.KanbanSettingsName,
         m.TimelineSettingName, m.`Cache`, m.PresetName, m.RemovePreset, m.MixedChartTypes, m.MixedChartLabels,
         m.ChartLineBorderDash, m.ChartLineFill, m.HTMLInit, m.ModuleViewers
  FROM Modules m
  WHERE ModuleName IS NULL OR m.ModuleName = ModuleName
  ORDER BY m.ModuleName;
  SELECT f.ModuleName, f.ClassId, f.Objects
  FROM ModulePageFilters f JOIN Modules m ON m.ModuleName = f.ModuleName
  WHERE ModuleName IS NULL OR f.ModuleName = ModuleName
  ORDER BY f.ModuleName, f.ClassId;
  SET RETURN_VALUE = 1;
END //

-- The buttons of a toolbar.
DROP PROCEDURE IF EXISTS Toolbars_GetButtons //
CREATE PROCEDURE Toolbars_GetButtons(OUT RETURN_VALUE int, IN Toolbar varchar(100))
BEGIN
  SELECT b.ButtonId, b.ParentButtonId, b.ButtonOrder AS `Order`, b.`Text`, b.ToolTip, b.TypeId, b.HideText, b.`Class`,
         b.SQLSentence, b.ProcessName, b.TargetId, b.ReportName, b.HelpId, b.Disabled, b.PositionId, b.IconClass,
         b.ImagePath, b.ReportHasParams, b.SQLEnabledDescrip, b.SQLEnabled, b.ConnStringId
  FROM ToolbarButtons b
  WHERE b.Toolbar = Toolbar
  ORDER BY b.ButtonOrder, b.ButtonId;
  SET RETURN_VALUE = 1;
END //

-- One pager with PagerId, every pager without.
DROP PROCEDURE IF EXISTS load_modulepager //
CREATE PROCEDURE load_modulepager(OUT RETURN_VALUE int, IN PagerId varchar(100))
BEGIN
  SELECT g.PagerId, g.Descrip, g.NumButtons, g.`Position`, g.`Template`
  FROM ModulePagers g
  WHERE PagerId IS NULL OR g.PagerId = PagerId
  ORDER BY g.PagerId;
  SET RETURN_VALUE = 1;
END //

-- One help page with HelpId, every help page without.
DROP PROCEDURE IF EXISTS HelpPages_Get //
CREATE PROCEDURE HelpPages_Get(OUT RETURN_VALUE int, IN HelpId varchar(128))
BEGIN
  SELECT h.HelpId, h.Title, h.TargetId, h.HTMLText, h.ExternalUrl, h.HelpOrder AS `Order`, h.IconClass, h.ImagePath
  FROM HelpPages h
  WHERE HelpId IS NULL OR h.HelpId = HelpId
  ORDER BY h.HelpOrder, h.HelpId;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;

-- What the program needs to start: the base skin, which 014's Default interface names and every other skin
-- builds on.
INSERT IGNORE INTO SK_Skin (Skin_Id, Descrip) VALUES ('default', 'Default skin');
-- Its style sheet (in the served folder, compiled in the page's style bundle) and the variables that it reads.
INSERT IGNORE INTO SK_SkinCss (Skin_VTS, CssId, FileName, InBundle, FileOrder)
  SELECT VT_Timestamp, 'default', '~/Skins/default/default.less', 1, 1 FROM SK_Skin WHERE Skin_Id = 'default';
INSERT IGNORE INTO SK_SkinVariable (Skin_VTS, VariableName, VariableType, Variable_Value)
  SELECT s.VT_Timestamp, v.VariableName, v.VariableType, v.Variable_Value
  FROM SK_Skin s, (SELECT 'primary' AS VariableName, 'color' AS VariableType, '#2a6496' AS Variable_Value
                   UNION ALL SELECT 'text', 'color', '#333333' UNION ALL SELECT 'background', 'color', '#ffffff'
                   UNION ALL SELECT 'font-size', 'size', '14px' UNION ALL SELECT 'padding', 'size', '0.5em') v
  WHERE s.Skin_Id = 'default';
