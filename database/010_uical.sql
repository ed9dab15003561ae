-- 010: the calendars that modules show (UI/Scheduler.vb, UI/SchedulerView.vb, UI/SchedulerYear.vb). A module names
-- its scheduler by Modules.SchedulerName.

-- A scheduler: how it shows (DefaultView: its first view, e.g. month, week, day; FirstDay: the first day of the week,
-- 0 Sunday; JsonOptions: further calendar options) and ComboSQL, which lists the choices of the year view's combo
-- (first column: the value, a user id of the sources' UserIdField; second: the text), run on the data connection.
CREATE TABLE IF NOT EXISTS SchedulerSettings (
  SchedulerName varchar(128) NOT NULL PRIMARY KEY,
  Descrip varchar(256) NULL,
  DefaultView varchar(50) NULL,
  FirstDay int NOT NULL DEFAULT 1,
  JsonOptions mediumtext NULL,
  ComboSQL mediumtext NULL
);

-- The sources of a scheduler, in SourceOrder: the rows of ObjectName (blank: the page's object) through its view
-- ViewName that AdditionalWhere finds are events from StartDate (time in StartTime) to EndDate (time in EndTime), else
-- for Duration (a column, or minutes); DescripTemplate is their text ({Column}: the column's value); KeyFields the
-- columns (comma separated) of their id; Color and TextColor a column or a colour; AllDayField the column telling
-- all-day events; UserIdField the column of their user, whose value is Filter (else the signed-in user's when
-- TokenDefault).
CREATE TABLE IF NOT EXISTS SchedulerSources (
  SchedulerName varchar(128) NOT NULL,
  SourceOrder int NOT NULL,
  ObjectName varchar(128) NULL,
  ViewName varchar(128) NULL,
  StartDate varchar(128) NOT NULL,
  EndDate varchar(128) NULL,
  StartTime varchar(128) NULL,
  EndTime varchar(128) NULL,
  Duration varchar(128) NULL,
  DescripTemplate varchar(1000) NULL,
  KeyFields varchar(1000) NULL,
  Color varchar(128) NULL,
  UserIdField varchar(128) NULL,
  Filter varchar(256) NULL,
  TextColor varchar(128) NULL,
  AdditionalWhere text NULL,
  TokenDefault tinyint(1) NOT NULL DEFAULT 0,
  AllDayField varchar(128) NULL,
  PRIMARY KEY (SchedulerName, SourceOrder)
);

-- The holidays a scheduler's year view marks.
CREATE TABLE IF NOT EXISTS SchedulerHolidays (
  SchedulerName varchar(128) NOT NULL,
  HolidayDate date NOT NULL,
  Descrip varchar(256) NULL,
  Color varchar(128) NULL,
  PRIMARY KEY (SchedulerName, HolidayDate)
);
