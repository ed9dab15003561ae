-- 012: processes and reports. A process (ConfigProcesses) with its parameters and the dependencies between them,
-- which ProcessConfig loads by name (Process_GetSettings); the processes an object offers in its menus
-- (ConfigObjectProcesses, under the menu items of ConfigMenuItems), which ObjectSettings loads by object
-- (Object_LoadProcesses). A report (ConfigReports) with its parameters and their dependencies, which ReportSettings
-- loads by name (Report_GetSettings); the reports an object offers (ConfigObjectReports, Object_LoadReports).
-- The process tables keep the column names the program reads them by (cpr_* process, cpar_* parameter, cde_*
-- dependency); codigo is the process name.
-- The program loads the result sets into a DataTable or DataSet that takes the key columns of the rows as the
-- table's primary key: each result set below keeps the key columns of its own table, and no key column of a
-- joined table. Long texts are mediumtext, not longtext (MySql.Data gives longtext a MaxLength of 0).

-- Processes. cpr_tp_id is the kind (eProcessType): -1 standard, 0 stored procedure (cpr_stored_name), 1 dll process
-- (cpr_file, cpr_class_name, cpr_method_name), 2 redirect (cpr_external_url), 3 JavaScript (cpr_java_script),
-- 4 web service, 5 VB and 6 C# embedded code (cpr_code), 7 object link (obj_id, cpr_object_where), 8 page link
-- (cpr_page_tp_id, cpr_page), 9 report link, 10 help link (hlp_id), 11 workflow (cpr_workflow_txt). cnn_id is the
-- connection string the process runs on, cpr_timeout its timeout in seconds (0: the default), itm_id the target
-- (frame) its result is shown in, cpr_defaults the default values of its parameters. hcp_api_can_view publishes the
-- process in the Web API (webapi/exec). cpr_load_name names the process that loads the defaults of the parameters;
-- cpr_before_exec and cpr_after_exec are run around it. cpr_return_table_names lists the names of the result tables
-- of a stored procedure, separated by commas.
CREATE TABLE IF NOT EXISTS ConfigProcesses (
  codigo varchar(128) NOT NULL PRIMARY KEY,
  cpr_descrip varchar(256) NOT NULL DEFAULT '',
  cpr_tp_id int NOT NULL DEFAULT 0,
  cpr_java_script mediumtext NULL,
  cpr_confirm_text varchar(1000) NULL,
  cpr_file varchar(1000) NULL,
  cpr_class_name varchar(256) NULL,
  cpr_method_name varchar(256) NULL,
  cpr_stored_name varchar(256) NULL,
  cpr_timeout int NOT NULL DEFAULT 0,
  cnn_id varchar(100) NULL,
  cpr_external_url varchar(2000) NULL,
  cpr_code mediumtext NULL,
  cpr_page_tp_id varchar(50) NULL,
  obj_id varchar(128) NULL,
  cpr_object_where text NULL,
  cpr_page varchar(128) NULL,
  hlp_id varchar(128) NULL,
  itm_id varchar(256) NULL,
  cpr_defaults text NULL,
  cpr_workflow_txt text NULL,
  audit int NOT NULL DEFAULT 0,
  cpr_admin_only tinyint(1) NOT NULL DEFAULT 0,
  cpr_confirm_ok tinyint(1) NOT NULL DEFAULT 0,
  cpr_close_on_ok tinyint(1) NOT NULL DEFAULT 1,
  cpr_refresh tinyint(1) NOT NULL DEFAULT 0,
  cpr_run_button_text varchar(256) NULL,
  cpr_run_button_icon_name varchar(256) NULL,
  cpr_return_table_names varchar(1000) NULL,
  hcp_api_can_view tinyint(1) NOT NULL DEFAULT 0,
  cpr_load_name varchar(128) NULL,
  cpr_gipe_params tinyint(1) NOT NULL DEFAULT 0,
  cpr_loading_msg varchar(1000) NULL,
  cpr_before_exec text NULL,
  cpr_after_exec text NULL
);

-- Parameters of a process, in cpar_order. cpar_tp_id is the control type: cb_check, itc_yesno and itc_tf give a
-- boolean value, itc_date and itc_fecha a date, itc_money a decimal, itc_number an integer; label and imagelabel
-- carry no value; combo, combotext, ajaxcombo and ajaxcombotext list the rows of cpar_sql_sentence (cpar_sql_combo,
-- when given, takes its place), filtered by cpar_sql_combo_flt and run on cnn_id; any other type is a string.
-- par_tp_id is the type of the value as the process receives it, cpa_tp_id the kind of parameter of the process,
-- cpa_io_tp_id its direction (in, out, inout). cpar_dropdown_rows limits the rows of a combo (blank: the user's
-- profile default).
CREATE TABLE IF NOT EXISTS ConfigProcessParams (
  codigo varchar(128) NOT NULL,
  par_id varchar(128) NOT NULL,
  cpar_order int NOT NULL DEFAULT 0,
  cpar_label varchar(256) NOT NULL DEFAULT '',
  cpar_tp_id varchar(50) NOT NULL DEFAULT 'string',
  cpar_hide tinyint(1) NOT NULL DEFAULT 0,
  cpar_required tinyint(1) NOT NULL DEFAULT 0,
  cpar_default varchar(1000) NULL,
  par_tp_id varchar(50) NULL,
  cpa_tp_id varchar(50) NULL,
  cpa_io_tp_id varchar(10) NULL,
  cpar_sql_sentence text NULL,
  cpar_sql_combo text NULL,
  cpar_sql_combo_flt text NULL,
  cnn_id varchar(100) NULL,
  cpar_object_name varchar(128) NULL,
  cpar_onchange varchar(256) NULL,
  cpar_decimals int NOT NULL DEFAULT 0,
  cpar_mask varchar(256) NULL,
  cpar_format varchar(100) NULL,
  cpar_width int NOT NULL DEFAULT 12,
  cpar_height int NOT NULL DEFAULT 1,
  cpar_regexp varchar(1000) NULL,
  hlp_id varchar(128) NULL,
  cpar_web_component varchar(256) NULL,
  cpar_offline_web_component varchar(256) NULL,
  cpar_icon_class varchar(256) NULL,
  cpar_css_class varchar(256) NULL,
  cpar_placeholder varchar(500) NULL,
  cpar_style varchar(1000) NULL,
  cpar_template varchar(256) NULL,
  cpar_max_length int NULL,
  cpar_min_value varchar(50) NULL,
  cpar_max_value varchar(50) NULL,
  cpar_separator varchar(5) NULL,
  cpar_dropdown_rows int NULL,
  PRIMARY KEY (codigo, par_id)
);

-- Dependencies between two parameters of a process: a change of par_id acts on dep_par_id, whose value, list,
-- enabled, visible, required state and class come from the cde_sql_* sentences (run on cnn_id) or from the lists of
-- values of par_id (values joined by |). Both parameters must be parameters of the process.
CREATE TABLE IF NOT EXISTS ConfigProcessDependencies (
  codigo varchar(128) NOT NULL,
  par_id varchar(128) NOT NULL,
  dep_par_id varchar(128) NOT NULL,
  cnn_id varchar(100) NULL,
  cde_sql_value text NULL,
  cde_sql_combo text NULL,
  cde_sql_combo_flt text NULL,
  cde_sql_enabled text NULL,
  cde_enabled varchar(1000) NULL,
  cde_disabled varchar(1000) NULL,
  cde_sql_visible text NULL,
  cde_visible varchar(1000) NULL,
  cde_hidden varchar(1000) NULL,
  cde_sql_class text NULL,
  cde_sql_required text NULL,
  cde_required varchar(1000) NULL,
  cde_not_required varchar(1000) NULL,
  PRIMARY KEY (codigo, par_id, dep_par_id)
);

-- Menu items of the objects' process menus, a tree by ParentMenuId (NULL at the top).
CREATE TABLE IF NOT EXISTS ConfigMenuItems (
  MenuId varchar(128) NOT NULL PRIMARY KEY,
  ParentMenuId varchar(128) NULL,
  MenuText varchar(256) NOT NULL DEFAULT '',
  IconClass varchar(256) NULL,
  IconPath varchar(1000) NULL,
  IconMenuClass varchar(256) NULL,
  TextMenuClass varchar(256) NULL,
  MenuDisabled tinyint(1) NOT NULL DEFAULT 0
);

-- The processes an object offers, in ProcessOrder, each under its menu item MenuId (NULL: at the top, titled by the
-- process description). SQLEnabled (run on the object's connection) or the lists of values of EnabledProperty
-- (values joined by |) enable it, SQLEnabledDescrip saying why not. BagOnly runs it on the selection bag only,
-- ClearSelectionBag empties the bag after it; Defaults gives defaults of its parameters (blank: the process's own).
CREATE TABLE IF NOT EXISTS ConfigObjectProcesses (
  ObjectName varchar(128) NOT NULL,
  ProcessName varchar(128) NOT NULL,
  MenuId varchar(128) NULL,
  ProcessOrder int NOT NULL DEFAULT 0,
  SQLEnabled text NULL,
  SQLEnabledDescrip varchar(1000) NULL,
  EnabledProperty varchar(128) NULL,
  EnabledValues varchar(1000) NULL,
  DisabledValues varchar(1000) NULL,
  BagOnly tinyint(1) NOT NULL DEFAULT 0,
  ClearSelectionBag tinyint(1) NOT NULL DEFAULT 0,
  Defaults text NULL,
  PRIMARY KEY (ObjectName, ProcessName)
);

-- Reports. ReportPath is the report file, ReportMode its output (PDF, Word, Excel, ...: the modes of 007's
-- CrystalReportModes, any other text PDF), AdditionalWhere a condition added to the object's. NoFilter prints
-- without the object's filter; FilterReportReplacingSentence puts the filter in place of the report's own selection.
-- ParamsTargetId is the target (frame) of the parameters' form, LoadProcessName the process that loads their
-- defaults.
CREATE TABLE IF NOT EXISTS ConfigReports (
  ReportName varchar(128) NOT NULL PRIMARY KEY,
  ReportDescrip varchar(256) NOT NULL DEFAULT '',
  ReportTypeId varchar(50) NULL,
  ReportPath varchar(1000) NOT NULL DEFAULT '',
  AdditionalWhere text NULL,
  NoFilter tinyint(1) NOT NULL DEFAULT 0,
  ReportOrder int NOT NULL DEFAULT 0,
  IconClass varchar(256) NULL,
  ReportMode varchar(20) NOT NULL DEFAULT 'PDF',
  ParamsTargetId varchar(256) NULL,
  LoadProcessName varchar(128) NULL,
  FilterReportReplacingSentence tinyint(1) NOT NULL DEFAULT 0,
  UseTLS1_2 tinyint(1) NOT NULL DEFAULT 0
);

-- Parameters of a report, in ParamOrder. PropertyTypeId types the value (boolean, bit, datetime, date, decimal, int;
-- any other: string), ControlType is the control, as for object properties. A combo lists the rows of
-- SqlComboSentence with SqlValueField as value and DisplayField as text, run on ConnStringId; SqlFilter filters them.
CREATE TABLE IF NOT EXISTS ConfigReportParams (
  ReportName varchar(128) NOT NULL,
  PropertyName varchar(128) NOT NULL,
  ParamOrder int NOT NULL DEFAULT 0,
  PropertyLabel varchar(256) NOT NULL DEFAULT '',
  PropertyTypeId varchar(50) NOT NULL DEFAULT 'string',
  ControlType varchar(50) NOT NULL DEFAULT 'string',
  `ReadOnly` tinyint(1) NOT NULL DEFAULT 0,
  Visible tinyint(1) NOT NULL DEFAULT 1,
  IsRequired tinyint(1) NOT NULL DEFAULT 0,
  DefaultValue varchar(1000) NULL,
  SqlComboSentence text NULL,
  SqlValueField varchar(128) NULL,
  DisplayField varchar(128) NULL,
  SqlFilter text NULL,
  ConnStringId varchar(100) NULL,
  AutoSelect tinyint(1) NOT NULL DEFAULT 0,
  SearchFunction text NULL,
  OnChangeFunction varchar(256) NULL,
  `Mask` varchar(256) NULL,
  DecimalPositions int NOT NULL DEFAULT 0,
  `Format` varchar(100) NULL,
  LabelStyle varchar(1000) NULL,
  Placeholder varchar(500) NULL,
  ControlClass varchar(256) NULL,
  HelpId varchar(128) NULL,
  WebComponent varchar(256) NULL,
  IconClass varchar(256) NULL,
  `Style` varchar(1000) NULL,
  ValidatorMessage varchar(1000) NULL,
  `RegExp` varchar(1000) NULL,
  RegExpText varchar(1000) NULL,
  SQLValidator text NULL,
  TargetId varchar(256) NULL,
  ExtensionId varchar(128) NULL,
  ObjNameLink varchar(128) NULL,
  ObjWhereLink text NULL,
  ToolbarName varchar(128) NULL,
  MaxLength int NULL,
  ControlWidth int NULL,
  `MinValue` varchar(50) NULL,
  `MaxValue` varchar(50) NULL,
  DropDownRows int NULL,
  PRIMARY KEY (ReportName, PropertyName)
);

-- Dependencies between two parameters of a report: a change of PropertyName acts on DependantProperty, as for the
-- dependencies of object properties (DependantValue: the value of PropertyName the rule is for). Both must be
-- parameters of the report.
CREATE TABLE IF NOT EXISTS ConfigReportDependencies (
  ReportName varchar(128) NOT NULL,
  PropertyName varchar(128) NOT NULL,
  DependantProperty varchar(128) NOT NULL,
  ConnStringId varchar(100) NULL,
  DependantValue varchar(1000) NULL,
  DependantSqlValue text NULL,
  DependantSqlCombo text NULL,
  DependentComboFilter text NULL,
  DependantSqlEnabled text NULL,
  DependantEnabledValues varchar(1000) NULL,
  DependantDisabledValues varchar(1000) NULL,
  DependentSqlVisible text NULL,
  DependentVisibleValues varchar(1000) NULL,
  DependentHiddenValues varchar(1000) NULL,
  DependentSqlClass text NULL,
  DependentSqlRequired text NULL,
  DependantRequiredValues varchar(1000) NULL,
  DependantNotRequiredValues varchar(1000) NULL,
  DependentCusPropName varchar(128) NULL,
  DependentCusPropValue text NULL,
  PRIMARY KEY (ReportName, PropertyName, DependantProperty)
);

-- The reports an object offers, in ReportOrder (NULL: the report's own). SQLEnabled or the lists of values of
-- EnabledProperty enable a report, as for processes; MaxRows limits the rows it prints (0: no limit).
CREATE TABLE IF NOT EXISTS ConfigObjectReports (
  ObjectName varchar(128) NOT NULL,
  ReportName varchar(128) NOT NULL,
  ReportOrder int NULL,
  SQLEnabled text NULL,
  SQLEnabledDescrip varchar(1000) NULL,
  EnabledProperty varchar(128) NULL,
  EnabledValues varchar(1000) NULL,
  DisabledValues varchar(1000) NULL,
  MaxRows int NOT NULL DEFAULT 0,
  PRIMARY KEY (ObjectName, ReportName)
);

-- The parameters of the reports and their dependencies as Report_GetSettings returns them.
CREATE OR REPLACE VIEW ReportsParametersView AS
  SELECT p.ReportName, p.PropertyName, p.ParamOrder, p.PropertyLabel, p.PropertyTypeId, p.ControlType, p.`ReadOnly`,
         p.Visible, p.IsRequired, p.DefaultValue, p.SqlComboSentence, p.SqlValueField, p.DisplayField, p.SqlFilter,
         p.ConnStringId, p.AutoSelect, p.SearchFunction, p.OnChangeFunction, p.`Mask`, p.DecimalPositions, p.`Format`,
         p.LabelStyle, p.Placeholder, p.ControlClass, p.HelpId, p.WebComponent, p.IconClass, p.`Style`,
         p.ValidatorMessage, p.`RegExp`, p.RegExpText, p.SQLValidator, p.TargetId, p.ExtensionId, p.ObjNameLink,
         p.ObjWhereLink, p.ToolbarName, p.MaxLength, p.ControlWidth, p.`MinValue`, p.`MaxValue`, p.DropDownRows
  FROM ConfigReportParams p;

CREATE OR REPLACE VIEW ReportDependantsPropertiesView AS
  SELECT d.ReportName, d.PropertyName, d.DependantProperty, d.ConnStringId, d.DependantValue, d.DependantSqlValue,
         d.DependantSqlCombo, d.DependentComboFilter, d.DependantSqlEnabled, d.DependantEnabledValues,
         d.DependantDisabledValues, d.DependentSqlVisible, d.DependentVisibleValues, d.DependentHiddenValues,
         d.DependentSqlClass, d.DependentSqlRequired, d.DependantRequiredValues, d.DependantNotRequiredValues,
         d.DependentCusPropName, d.DependentCusPropValue
  FROM ConfigReportDependencies d;

DELIMITER //

-- One process by name: the result tables cpr (the process), cpr_params (its parameters), cpr_depends_prop (the
-- dependencies between them), cpr_menu_item (the objects that offer it) and mit (their menu items and the parents
-- of those).
DROP PROCEDURE IF EXISTS Process_GetSettings //
CREATE PROCEDURE Process_GetSettings(OUT RETURN_VALUE int, IN codigo varchar(128))
BEGIN
  SELECT p.codigo, p.cpr_descrip, p.cpr_tp_id, p.cpr_java_script, p.cpr_confirm_text, p.cpr_file, p.cpr_class_name,
         p.cpr_method_name, p.cpr_stored_name, p.cpr_timeout, p.cnn_id, p.cpr_external_url, p.cpr_code,
         p.cpr_page_tp_id, p.obj_id, p.cpr_object_where, p.cpr_page, p.hlp_id, p.itm_id, p.cpr_defaults,
         p.cpr_workflow_txt, p.audit, p.cpr_admin_only, p.cpr_confirm_ok, p.cpr_close_on_ok, p.cpr_refresh,
         p.cpr_run_button_text, p.cpr_run_button_icon_name, p.cpr_return_table_names, p.hcp_api_can_view,
         p.cpr_load_name, p.cpr_gipe_params, p.cpr_loading_msg, p.cpr_before_exec, p.cpr_after_exec
  FROM ConfigProcesses p
  WHERE p.codigo = codigo;
  SELECT a.codigo, a.par_id, a.cpar_order, a.cpar_label, a.cpar_tp_id, a.cpar_hide, a.cpar_required, a.cpar_default,
         a.par_tp_id, a.cpa_tp_id, a.cpa_io_tp_id, a.cpar_sql_sentence, a.cpar_sql_combo, a.cpar_sql_combo_flt,
         a.cnn_id, a.cpar_object_name, a.cpar_onchange, a.cpar_decimals, a.cpar_mask, a.cpar_format, a.cpar_width,
         a.cpar_height, a.cpar_regexp, a.hlp_id, a.cpar_web_component, a.cpar_offline_web_component,
         a.cpar_icon_class, a.cpar_css_class, a.cpar_placeholder, a.cpar_style, a.cpar_template, a.cpar_max_length,
         a.cpar_min_value, a.cpar_max_value, a.cpar_separator, a.cpar_dropdown_rows
  FROM ConfigProcessParams a
  WHERE a.codigo = codigo
  ORDER BY a.cpar_order, a.par_id;
  SELECT d.codigo, d.par_id, d.dep_par_id, d.cnn_id, d.cde_sql_value, d.cde_sql_combo, d.cde_sql_combo_flt,
         d.cde_sql_enabled, d.cde_enabled, d.cde_disabled, d.cde_sql_visible, d.cde_visible, d.cde_hidden,
         d.cde_sql_class, d.cde_sql_required, d.cde_required, d.cde_not_required
  FROM ConfigProcessDependencies d
  WHERE d.codigo = codigo
  ORDER BY d.par_id, d.dep_par_id;
  SELECT o.ObjectName, o.ProcessName, o.MenuId, o.ProcessOrder
  FROM ConfigObjectProcesses o
  WHERE o.ProcessName = codigo
  ORDER BY o.ObjectName;
  SELECT m.MenuId, m.ParentMenuId, m.MenuText, m.IconClass, m.IconPath, m.IconMenuClass, m.TextMenuClass,
         m.MenuDisabled
  FROM ConfigMenuItems m
  WHERE m.MenuId IN (SELECT o.MenuId FROM ConfigObjectProcesses o WHERE o.ProcessName = codigo)
     OR m.MenuId IN (SELECT i.ParentMenuId FROM ConfigMenuItems i
                     JOIN ConfigObjectProcesses o ON o.MenuId = i.MenuId WHERE o.ProcessName = codigo)
  ORDER BY m.MenuId;
  SET RETURN_VALUE = 1;
END //

-- The processes of an object (result table processes): the object's row joined with the process and with its menu
-- item and that item's parent. ParamCount counts the parameters that are not hidden.
DROP PROCEDURE IF EXISTS Object_LoadProcesses //
CREATE PROCEDURE Object_LoadProcesses(OUT RETURN_VALUE int, IN ObjectName varchar(128))
BEGIN
  SELECT o.ObjectName, o.ProcessName, COALESCE(o.MenuId, '') AS MenuId, o.ProcessOrder AS `Order`,
         COALESCE(o.SQLEnabled, '') AS SQLEnabled, COALESCE(o.SQLEnabledDescrip, '') AS SQLEnabledDescrip,
         COALESCE(o.EnabledProperty, '') AS EnabledProperty, COALESCE(o.EnabledValues, '') AS EnabledValues,
         COALESCE(o.DisabledValues, '') AS DisabledValues, p.cpr_admin_only AS AdminOnly, p.cpr_tp_id AS TypeId,
         COALESCE(p.cpr_confirm_text, '') AS ConfirmText,
         (SELECT COUNT(*) FROM ConfigProcessParams a WHERE a.codigo = p.codigo AND a.cpar_hide = 0) AS ParamCount,
         COALESCE(p.itm_id, '') AS TargetId, COALESCE(m.IconClass, '') AS IconClass,
         COALESCE(m.IconPath, '') AS IconPath, COALESCE(NULLIF(m.MenuText, ''), p.cpr_descrip) AS MenuText,
         COALESCE(m.MenuDisabled, 0) AS MenuDisabled, m.ParentMenuId, pm.IconClass AS ParentIconClass,
         pm.IconPath AS ParentIconPath, pm.MenuText AS ParentMenuText, o.BagOnly,
         COALESCE(NULLIF(o.Defaults, ''), p.cpr_defaults, '') AS Defaults, o.ClearSelectionBag,
         COALESCE(m.IconMenuClass, '') AS IconMenuClass, COALESCE(m.TextMenuClass, '') AS TextMenuClass
  FROM ConfigObjectProcesses o
  JOIN ConfigProcesses p ON p.codigo = o.ProcessName
  LEFT JOIN ConfigMenuItems m ON m.MenuId = o.MenuId
  LEFT JOIN ConfigMenuItems pm ON pm.MenuId = m.ParentMenuId
  WHERE o.ObjectName = ObjectName
  ORDER BY o.ProcessOrder, o.ProcessName;
  SET RETURN_VALUE = 1;
END //

-- The reports of an object (one result table): the object's row joined with the report. ParamCount counts the
-- visible parameters.
DROP PROCEDURE IF EXISTS Object_LoadReports //
CREATE PROCEDURE Object_LoadReports(OUT RETURN_VALUE int, IN ObjectName varchar(128))
BEGIN
  SELECT o.ObjectName, o.ReportName, r.ReportDescrip, COALESCE(r.ReportTypeId, '') AS TypeId,
         COALESCE(o.SQLEnabled, '') AS ReportSqlEnabled, COALESCE(o.SQLEnabledDescrip, '') AS ReportSqlEnabledDescrip,
         o.MaxRows, COALESCE(o.EnabledProperty, '') AS EnabledProperty, COALESCE(o.EnabledValues, '') AS EnabledValues,
         COALESCE(o.DisabledValues, '') AS DisabledValues,
         (SELECT COUNT(*) FROM ConfigReportParams a WHERE a.ReportName = r.ReportName AND a.Visible = 1) AS ParamCount,
         COALESCE(o.ReportOrder, r.ReportOrder) AS `Order`, COALESCE(r.IconClass, '') AS IconName,
         r.ReportMode AS `Mode`, COALESCE(r.ParamsTargetId, '') AS ParamsTargetId
  FROM ConfigObjectReports o
  JOIN ConfigReports r ON r.ReportName = o.ReportName
  WHERE o.ObjectName = ObjectName
  ORDER BY COALESCE(o.ReportOrder, r.ReportOrder), o.ReportName;
  SET RETURN_VALUE = 1;
END //

-- One report by name: the result tables ConfigReports (the report; ParamsCount counts its visible parameters),
-- ReportsParametersView (its parameters) and ReportDependantsPropertiesView (the dependencies between them).
DROP PROCEDURE IF EXISTS Report_GetSettings //
CREATE PROCEDURE Report_GetSettings(OUT RETURN_VALUE int, IN ReportName varchar(128))
BEGIN
  SELECT r.ReportName, r.ReportDescrip, COALESCE(r.ReportTypeId, '') AS ReportTypeId, r.ReportPath,
         COALESCE(r.AdditionalWhere, '') AS AdditionalWhere, r.NoFilter,
         (SELECT COUNT(*) FROM ConfigReportParams a WHERE a.ReportName = r.ReportName AND a.Visible = 1) AS ParamsCount,
         r.ReportOrder AS `Order`, COALESCE(r.IconClass, '') AS IconClass, r.ReportMode,
         COALESCE(r.ParamsTargetId, '') AS ParamsTargetId, COALESCE(r.LoadProcessName, '') AS LoadProcessName,
         r.FilterReportReplacingSentence, r.UseTLS1_2
  FROM ConfigReports r
  WHERE r.ReportName = ReportName;
  SELECT v.ReportName, v.PropertyName, v.PropertyLabel, v.PropertyTypeId, v.ControlType, v.`ReadOnly`, v.Visible,
         v.IsRequired, v.DefaultValue, v.SqlComboSentence, v.SqlValueField, v.DisplayField, v.SqlFilter,
         v.ConnStringId, v.AutoSelect, v.SearchFunction, v.OnChangeFunction, v.`Mask`, v.DecimalPositions,
         v.`Format`, v.LabelStyle, v.Placeholder, v.ControlClass, v.HelpId, v.WebComponent, v.IconClass, v.`Style`,
         v.ValidatorMessage, v.`RegExp`, v.RegExpText, v.SQLValidator, v.TargetId, v.ExtensionId, v.ObjNameLink,
         v.ObjWhereLink, v.ToolbarName, v.MaxLength, v.ControlWidth, v.`MinValue`, v.`MaxValue`, v.DropDownRows
  FROM ReportsParametersView v
  WHERE v.ReportName = ReportName
  ORDER BY v.ParamOrder, v.PropertyName;
  SELECT v.ReportName, v.PropertyName, v.DependantProperty, v.ConnStringId, v.DependantValue, v.DependantSqlValue,
         v.DependantSqlCombo, v.DependentComboFilter, v.DependantSqlEnabled, v.DependantEnabledValues,
         v.DependantDisabledValues, v.DependentSqlVisible, v.DependentVisibleValues, v.DependentHiddenValues,
         v.DependentSqlClass, v.DependentSqlRequired, v.DependantRequiredValues, v.DependantNotRequiredValues,
         v.DependentCusPropName, v.DependentCusPropValue
  FROM ReportDependantsPropertiesView v
  WHERE v.ReportName = ReportName
  ORDER BY v.PropertyName, v.DependantProperty;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
