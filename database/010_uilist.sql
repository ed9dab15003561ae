-- 010: the boards and timelines that modules show (UI/Kanban.vb, UI/Timeline.vb). A module names one row of each by
-- Modules.KanbanSettingsName and Modules.TimelineSettingName.

-- A kanban board: the rows of the module's collection in columns, one a value of ColumnField. ColumnsSQL, when given,
-- lists the columns in order (first column: the value, second: the title); blank: every value the rows hold.
-- OrderField orders the cards of a column; PageSize is how many cards a column shows first (0: all).
CREATE TABLE IF NOT EXISTS KanbanSettings (
  SettingName varchar(128) NOT NULL PRIMARY KEY,
  ColumnField varchar(128) NOT NULL,
  ColumnsSQL mediumtext NULL,
  OrderField varchar(128) NULL,
  PageSize int NOT NULL DEFAULT 0
);

-- A timeline: the rows of the module's collection as events, newest first by DateField, each shown with its
-- TitleField and TextField and the icon IconClass; Descrip says what the timeline shows.
CREATE TABLE IF NOT EXISTS TimelineSettings (
  SettingName varchar(128) NOT NULL PRIMARY KEY,
  DateField varchar(128) NOT NULL,
  TitleField varchar(128) NULL,
  TextField varchar(128) NULL,
  IconClass varchar(256) NULL,
  Descrip varchar(256) NULL
);
