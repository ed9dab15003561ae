-- 012: the sections of a configured object (ConfigObjects, 012_catalogue.sql) that ObjectSettings loads when they
-- are first read: the definitions of its properties and the dependencies between them, its relations to other
-- objects, its searches with their properties and dependencies, its data views with their properties, and its
-- templates with their groups; and the custom property definitions that ObjectProperty loads by name.
-- The program loads the result sets into a DataTable or DataSet that takes the key columns of the rows as the
-- table's primary key: each result set below keeps the key columns of its own table, and no key column of a
-- joined table. Long texts are mediumtext, not longtext (MySql.Data gives longtext a MaxLength of 0).

-- Property definitions. A row is laid over the property that the program makes of the table column of the same
-- name; a row without such a column adds a property (TypeId gives its data type). TypeId is the control type
-- (string, text, int, decimal, date, datetime, check, label, imagelabel, combo, combotext, ajaxcombo,
-- ajaxcombotext, ...). A combo lists the rows of ComboSentence (ComboEditSentence in edit mode, both with I{name}I
-- variables of the user), run on ConnStringId (blank: the object's), with SQLValueField as value and
-- SQLDisplayField as text; WhereSentence lists column pairs list=own joined by |. Required only adds to what the
-- column's nullability asks; IsImport properties are never required. Separator joins the values of a column that
-- holds several. CleanOnChange clears the dependant properties (ConfigObjectDependencies) when the property changes.
-- OnChangeProcessName names the form process (ConfigProcesses) that a change of the property runs.
CREATE TABLE IF NOT EXISTS ConfigObjectProperties (
  ObjectName varchar(128) NOT NULL,
  PropertyName varchar(128) NOT NULL,
  Label varchar(256) NOT NULL DEFAULT '',
  TypeId varchar(50) NOT NULL DEFAULT '',
  PositionX int NOT NULL DEFAULT 0,
  PositionY int NOT NULL DEFAULT 0,
  Width int NOT NULL DEFAULT 12,
  Height int NOT NULL DEFAULT 1,
  Hide tinyint(1) NOT NULL DEFAULT 0,
  Locked tinyint(1) NOT NULL DEFAULT 0,
  Required tinyint(1) NOT NULL DEFAULT 0,
  HasDefinition tinyint(1) NOT NULL DEFAULT 1,
  IsImport tinyint(1) NOT NULL DEFAULT 0,
  IsFunctionName tinyint(1) NOT NULL DEFAULT 0,
  CleanOnChange tinyint(1) NOT NULL DEFAULT 0,
  `Format` varchar(100) NULL,
  Decimals int NOT NULL DEFAULT 0,
  Mask varchar(256) NULL,
  RegEx varchar(1000) NULL,
  `MinValue` int NULL,
  `MaxValue` int NULL,
  MaxLength int NULL,
  DefaultValue varchar(1000) NULL,
  PlaceHolder varchar(256) NULL,
  CaptionStyle varchar(256) NULL,
  CssClass varchar(256) NULL,
  Style varchar(1000) NULL,
  IconName varchar(256) NULL,
  WebComponent varchar(256) NULL,
  OnChangeJsFunction varchar(256) NULL,
  HelpId varchar(128) NULL,
  ConnStringId varchar(100) NULL,
  ComboSentence text NULL,
  ComboEditSentence text NULL,
  ComboFilter text NULL,
  SQLValueField varchar(128) NULL,
  SQLDisplayField varchar(128) NULL,
  WhereSentence varchar(1000) NULL,
  DropDownRows int NULL,
  `Separator` varchar(10) NULL,
  SQLValidator text NULL,
  ValidatorMessage varchar(1000) NULL,
  PRIMARY KEY (ObjectName, PropertyName)
);
ALTER TABLE ConfigObjectProperties ADD COLUMN IF NOT EXISTS OnChangeProcessName varchar(128) NULL AFTER OnChangeJsFunction;

-- Dependencies between two properties of an object: a change of PropertyName acts on DependantPropertyName, whose
-- value, list, enabled, visible, required state and class come from the SQL* sentences (run on ConnStringId,
-- blank: the object's) or from the lists of values of PropertyName (values joined by |).
CREATE TABLE IF NOT EXISTS ConfigObjectDependencies (
  ObjectName varchar(128) NOT NULL,
  PropertyName varchar(128) NOT NULL,
  DependantPropertyName varchar(128) NOT NULL,
  ConnStringId varchar(100) NULL,
  SQLValue text NULL,
  SQLComboSentence text NULL,
  SQLComboFilter text NULL,
  SQLEnabled text NULL,
  EnabledValues varchar(1000) NULL,
  DisabledValues varchar(1000) NULL,
  SQLVisible text NULL,
  VisibleValues varchar(1000) NULL,
  HiddenValues varchar(1000) NULL,
  SQLRequired text NULL,
  RequiredValues varchar(1000) NULL,
  NotRequiredValues varchar(1000) NULL,
  SQLClass text NULL,
  PropertyValue varchar(1000) NULL,
  CusPropName varchar(128) NULL,
  SQLCustomProperty text NULL,
  PRIMARY KEY (ObjectName, PropertyName, DependantPropertyName)
);

-- Relations: object ParentName relates to object ObjectName (as a rule a collection) through Relation, pairs of
-- columns parent=child joined by |; SQLEnabled may switch the relation off, SQLEnabledDescrip saying why.
CREATE TABLE IF NOT EXISTS ConfigObjectRelations (
  ParentName varchar(128) NOT NULL,
  ObjectName varchar(128) NOT NULL,
  Relation varchar(1000) NOT NULL DEFAULT '',
  SQLEnabled text NULL,
  SQLEnabledDescrip varchar(1000) NULL,
  PRIMARY KEY (ParentName, ObjectName)
);

-- Searches, stored against the collection they search (ObjectName); SearchName is translated in the Searches area.
CREATE TABLE IF NOT EXISTS ConfigObjectSearches (
  SearchId varchar(100) NOT NULL PRIMARY KEY,
  ObjectName varchar(128) NOT NULL,
  SearchName varchar(256) NOT NULL DEFAULT '',
  SearchType varchar(50) NULL,
  IsDefault tinyint(1) NOT NULL DEFAULT 0,
  Generic tinyint(1) NOT NULL DEFAULT 0,
  KEY ConfigObjectSearchesObject (ObjectName)
);

-- The properties a search offers, in PropertyOrder: property PropertyName of object ObjectName, reached from the
-- searched collection through ObjectPath.
CREATE TABLE IF NOT EXISTS ConfigObjectSearchProperties (
  SearchId varchar(100) NOT NULL,
  ObjectName varchar(128) NOT NULL,
  PropertyName varchar(128) NOT NULL,
  Label varchar(256) NOT NULL DEFAULT '',
  ObjectPath varchar(1000) NULL,
  PropertyOrder int NOT NULL DEFAULT 0,
  ControlType varchar(50) NULL,
  WebComponent varchar(256) NULL,
  Size int NOT NULL DEFAULT 0,
  PRIMARY KEY (SearchId, ObjectName, PropertyName)
);

-- Dependencies between two properties of a search: the list of the dependant one is SQLComboSentence filtered by
-- SQLComboFilter, run on ConnStringId (blank: the object's).
CREATE TABLE IF NOT EXISTS ConfigObjectSearchDependencies (
  SearchId varchar(100) NOT NULL,
  ObjectName varchar(128) NOT NULL,
  PropertyName varchar(128) NOT NULL,
  DependantObjectName varchar(128) NOT NULL,
  DependantPropertyName varchar(128) NOT NULL,
  SQLComboSentence text NULL,
  SQLComboFilter text NULL,
  ConnStringId varchar(100) NULL,
  PRIMARY KEY (SearchId, ObjectName, PropertyName, DependantObjectName, DependantPropertyName)
);

-- Data views of an entity (a collection shows those of its DefaultChild): SQL is the view's select, run on
-- ConnStringId; PrimaryKeys lists its key columns joined by |.
CREATE TABLE IF NOT EXISTS ConfigObjectViews (
  ObjectName varchar(128) NOT NULL,
  ViewName varchar(128) NOT NULL,
  Description varchar(256) NOT NULL DEFAULT '',
  ConnStringId varchar(100) NOT NULL DEFAULT 'DataConnectionString',
  `SQL` mediumtext NULL,
  OrderBy varchar(1000) NULL,
  NoFilter tinyint(1) NOT NULL DEFAULT 0,
  Active tinyint(1) NOT NULL DEFAULT 1,
  ShowAsGrid tinyint(1) NOT NULL DEFAULT 0,
  IsDefault tinyint(1) NOT NULL DEFAULT 0,
  WebApiCanView tinyint(1) NOT NULL DEFAULT 0,
  PrimaryKeys varchar(1000) NULL,
  PRIMARY KEY (ObjectName, ViewName)
);

-- The columns of a data view, in PropertyOrder: ObjectPropertyName is the column's name in the view.
CREATE TABLE IF NOT EXISTS ConfigObjectViewProperties (
  ObjectName varchar(128) NOT NULL,
  ViewName varchar(128) NOT NULL,
  ObjectPropertyName varchar(256) NOT NULL,
  PropertyName varchar(128) NOT NULL DEFAULT '',
  ObjectPath varchar(1000) NULL,
  Label varchar(256) NOT NULL DEFAULT '',
  PropertyOrder int NOT NULL DEFAULT 0,
  PRIMARY KEY (ObjectName, ViewName, ObjectPropertyName)
);

-- Display templates of an object (their texts may hold translation markers); TemplateType is the template's
-- type, ViewName the data view it shows.
CREATE TABLE IF NOT EXISTS ConfigObjectTemplates (
  ObjectName varchar(128) NOT NULL,
  TemplateId varchar(100) NOT NULL,
  TemplateType varchar(50) NOT NULL DEFAULT '',
  Description varchar(256) NOT NULL DEFAULT '',
  ViewName varchar(128) NULL,
  WhereSentence text NULL,
  Header mediumtext NULL,
  Body mediumtext NULL,
  Footer mediumtext NULL,
  `Empty` mediumtext NULL,
  ModuleClass varchar(256) NULL,
  IsDefault tinyint(1) NOT NULL DEFAULT 0,
  UserDefinedGroups tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (ObjectName, TemplateId)
);

-- Groups of a template, in GroupOrder: the rows are grouped on GroupField, sorted asc or desc (OrderMode).
CREATE TABLE IF NOT EXISTS ConfigObjectTemplateGroups (
  ObjectName varchar(128) NOT NULL,
  TemplateId varchar(100) NOT NULL,
  GroupField varchar(128) NOT NULL,
  Label varchar(256) NULL,
  Header mediumtext NULL,
  Footer mediumtext NULL,
  GroupOrder int NOT NULL DEFAULT 0,
  OrderMode varchar(10) NOT NULL DEFAULT 'asc',
  UserDefault tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (ObjectName, TemplateId, GroupField)
);

-- Custom property definitions, each under its own name, which a property can take on whole.
CREATE TABLE IF NOT EXISTS ConfigCustomProperties (
  PropertyName varchar(128) NOT NULL PRIMARY KEY,
  Label varchar(256) NOT NULL DEFAULT '',
  ControlType varchar(50) NOT NULL DEFAULT '',
  WebComponent varchar(256) NULL,
  OfflineWebComponent varchar(256) NULL,
  Width int NOT NULL DEFAULT 12,
  Height int NOT NULL DEFAULT 1,
  SQLSentence text NULL,
  SQLEditSentence text NULL,
  SQLFilter text NULL,
  SQLValueField varchar(128) NULL,
  SQLDisplayField varchar(128) NULL,
  WhereSentence varchar(1000) NULL,
  ConnStringId varchar(100) NULL,
  DefaultValue varchar(1000) NULL,
  PersistDefaultValue tinyint(1) NOT NULL DEFAULT 0,
  IgnoreDBDefaultValue tinyint(1) NOT NULL DEFAULT 0,
  DetachedFromDB tinyint(1) NOT NULL DEFAULT 0,
  SearchFunction text NULL,
  SearchCollection varchar(128) NULL,
  SearchWhere text NULL,
  SearchReturnFields varchar(1000) NULL,
  SecurityObject varchar(128) NULL,
  AllowNewObjectName varchar(128) NULL,
  AllowNewFunction text NULL,
  AllowNewReturnFields varchar(1000) NULL,
  AllowNewDefaults varchar(1000) NULL,
  TargetId varchar(256) NULL,
  Style varchar(1000) NULL,
  CssClass varchar(256) NULL,
  LabelStyle varchar(1000) NULL,
  LabelCssClass varchar(256) NULL,
  RootPath varchar(1000) NULL,
  FormatString varchar(100) NULL,
  `Template` varchar(256) NULL,
  Tag varchar(256) NULL,
  HelpId varchar(128) NULL,
  IsRequired tinyint(1) NOT NULL DEFAULT 0,
  IsRequiredText varchar(256) NULL,
  `MinValue` varchar(50) NULL,
  MinValueText varchar(256) NULL,
  `MaxValue` varchar(50) NULL,
  MaxValueText varchar(256) NULL,
  `RegExp` varchar(1000) NULL,
  RegExpText varchar(1000) NULL,
  OnChangeJsFunction varchar(256) NULL,
  OnChangeProcessName varchar(128) NULL,
  PlaceHolder varchar(256) NULL,
  `Separator` varchar(10) NULL,
  IconClass varchar(256) NULL,
  BarcodeReaders varchar(256) NULL
);

DELIMITER //

-- The property definitions of an object.
DROP PROCEDURE IF EXISTS Object_LoadProperties //
CREATE PROCEDURE Object_LoadProperties(OUT RETURN_VALUE int, IN ObjectName varchar(128))
BEGIN
  SELECT p.ObjectName, p.PropertyName, p.Label, p.TypeId, p.PositionX, p.PositionY, p.Width, p.Height, p.Hide,
         p.Locked, p.Required, p.HasDefinition, p.IsImport, p.IsFunctionName, p.CleanOnChange, p.`Format`,
         p.Decimals, p.Mask, p.RegEx, p.`MinValue`, p.`MaxValue`, p.MaxLength, p.DefaultValue, p.PlaceHolder,
         p.CaptionStyle, p.CssClass, p.Style, p.IconName, p.WebComponent, p.OnChangeJsFunction, p.OnChangeProcessName,
         p.HelpId,
         p.ConnStringId, p.ComboSentence, p.ComboEditSentence, p.ComboFilter, p.SQLValueField, p.SQLDisplayField,
         p.WhereSentence, p.DropDownRows, p.`Separator`, p.SQLValidator, p.ValidatorMessage
  FROM ConfigObjectProperties p
  WHERE p.ObjectName = ObjectName
  ORDER BY p.PositionY, p.PositionX, p.PropertyName;
  SET RETURN_VALUE = 1;
END //

-- The dependencies between the properties of an object.
DROP PROCEDURE IF EXISTS Object_LoadDependencies //
CREATE PROCEDURE Object_LoadDependencies(OUT RETURN_VALUE int, IN ObjectName varchar(128))
BEGIN
  SELECT d.ObjectName, d.PropertyName, d.DependantPropertyName, d.ConnStringId, d.SQLValue, d.SQLComboSentence,
         d.SQLComboFilter, d.SQLEnabled, d.EnabledValues, d.DisabledValues, d.SQLVisible, d.VisibleValues,
         d.HiddenValues, d.SQLRequired, d.RequiredValues, d.NotRequiredValues, d.SQLClass, d.PropertyValue,
         d.CusPropName, d.SQLCustomProperty
  FROM ConfigObjectDependencies d
  WHERE d.ObjectName = ObjectName
  ORDER BY d.PropertyName, d.DependantPropertyName;
  SET RETURN_VALUE = 1;
END //

-- Relations. With ObjectName: the relations of that object to others (rows whose ParentName it is), the object's
-- RelatedObjects. With parentObjectName: the relations of others to that object (rows whose ObjectName it is),
-- the object's RelatedBy.
DROP PROCEDURE IF EXISTS Object_LoadRelations //
CREATE PROCEDURE Object_LoadRelations(OUT RETURN_VALUE int, IN parentObjectName varchar(128),
                                      IN ObjectName varchar(128))
BEGIN
  SELECT r.ParentName, r.ObjectName, r.Relation, r.SQLEnabled, r.SQLEnabledDescrip
  FROM ConfigObjectRelations r
  WHERE (ObjectName IS NULL OR r.ParentName = ObjectName)
    AND (parentObjectName IS NULL OR r.ObjectName = parentObjectName)
  ORDER BY r.ParentName, r.ObjectName;
  SET RETURN_VALUE = 1;
END //

-- The searches of a collection, then their properties, then their dependencies.
DROP PROCEDURE IF EXISTS Object_LoadSearchSettings //
CREATE PROCEDURE Object_LoadSearchSettings(OUT RETURN_VALUE int, IN SearchObjectName varchar(128))
BEGIN
  SELECT s.SearchId, s.ObjectName, s.SearchName, s.SearchType, s.IsDefault, s.Generic
  FROM ConfigObjectSearches s
  WHERE s.ObjectName = SearchObjectName
  ORDER BY s.SearchId;
  SELECT p.SearchId, p.ObjectName, p.PropertyName, p.Label, p.ObjectPath, p.PropertyOrder AS `Order`, p.ControlType,
         p.WebComponent, p.Size
  FROM ConfigObjectSearchProperties p
  JOIN ConfigObjectSearches s ON s.SearchId = p.SearchId
  WHERE s.ObjectName = SearchObjectName
  ORDER BY p.SearchId, p.PropertyOrder, p.PropertyName;
  SELECT d.SearchId, d.ObjectName, d.PropertyName, d.DependantObjectName, d.DependantPropertyName,
         d.SQLComboSentence, d.SQLComboFilter, d.ConnStringId
  FROM ConfigObjectSearchDependencies d
  JOIN ConfigObjectSearches s ON s.SearchId = d.SearchId
  WHERE s.ObjectName = SearchObjectName
  ORDER BY d.SearchId, d.ObjectName, d.PropertyName, d.DependantObjectName, d.DependantPropertyName;
  SET RETURN_VALUE = 1;
END //

-- The data views of an object, then their columns.
DROP PROCEDURE IF EXISTS Object_LoadDataViews //
CREATE PROCEDURE Object_LoadDataViews(OUT RETURN_VALUE int, IN ObjectName varchar(128))
BEGIN
  SELECT v.ObjectName, v.ViewName, v.Description, v.ConnStringId, v.`SQL`, v.OrderBy, v.NoFilter, v.Active,
         v.ShowAsGrid, v.IsDefault, v.WebApiCanView, v.PrimaryKeys
  FROM ConfigObjectViews v
  WHERE v.ObjectName = ObjectName
  ORDER BY v.ViewName;
  SELECT p.ObjectName, p.ViewName, p.ObjectPropertyName, p.PropertyName, p.ObjectPath, p.Label,
         p.PropertyOrder AS `Order`
  FROM ConfigObjectViewProperties p
  WHERE p.ObjectName = ObjectName
  ORDER BY p.ViewName, p.PropertyOrder, p.ObjectPropertyName;
  SET RETURN_VALUE = 1;
END //

-- The templates of an object, then their groups.
DROP PROCEDURE IF EXISTS Object_LoadTemplates //
CREATE PROCEDURE Object_LoadTemplates(OUT RETURN_VALUE int, IN ObjectName varchar(128))
BEGIN
  SELECT t.ObjectName, t.TemplateId AS Id, t.TemplateType AS TypeId, t.Description, t.ViewName, t.WhereSentence,
         t.Header, t.Body, t.Footer, t.`Empty`, t.ModuleClass, t.IsDefault, t.UserDefinedGroups
  FROM ConfigObjectTemplates t
  WHERE t.ObjectName = ObjectName
  ORDER BY t.TemplateId;
  SELECT g.ObjectName, g.TemplateId AS Id, g.GroupField, g.Label, g.Header, g.Footer, g.GroupOrder AS `Order`,
         g.OrderMode, g.UserDefault
  FROM ConfigObjectTemplateGroups g
  JOIN ConfigObjectTemplates t ON t.ObjectName = g.ObjectName AND t.TemplateId = g.TemplateId
  WHERE g.ObjectName = ObjectName
  ORDER BY g.TemplateId, g.GroupOrder, g.GroupField;
  SET RETURN_VALUE = 1;
END //

-- One custom property definition.
DROP PROCEDURE IF EXISTS Object_LoadCustomProperty //
CREATE PROCEDURE Object_LoadCustomProperty(OUT RETURN_VALUE int, IN CustomPropertyName varchar(128))
BEGIN
  SELECT c.PropertyName, c.Label, c.ControlType, c.WebComponent, c.OfflineWebComponent, c.Width, c.Height,
         c.SQLSentence, c.SQLEditSentence, c.SQLFilter, c.SQLValueField, c.SQLDisplayField, c.WhereSentence,
         c.ConnStringId, c.DefaultValue, c.PersistDefaultValue, c.IgnoreDBDefaultValue, c.DetachedFromDB,
         c.SearchFunction, c.SearchCollection, c.SearchWhere, c.SearchReturnFields, c.SecurityObject,
         c.AllowNewObjectName, c.AllowNewFunction, c.AllowNewReturnFields, c.AllowNewDefaults, c.TargetId, c.Style,
         c.CssClass, c.LabelStyle, c.LabelCssClass, c.RootPath, c.FormatString, c.`Template`, c.Tag, c.HelpId,
         c.IsRequired, c.IsRequiredText, c.`MinValue`, c.MinValueText, c.`MaxValue`, c.MaxValueText, c.`RegExp`,
         c.RegExpText, c.OnChangeJsFunction, c.OnChangeProcessName, c.PlaceHolder, c.`Separator`, c.IconClass,
         c.BarcodeReaders
  FROM ConfigCustomProperties c
  WHERE c.PropertyName = CustomPropertyName;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
