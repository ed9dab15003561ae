-- 004: the scheduler and the in-house processes around it. The jobs (Jobs) that JobScheduler schedules at the
-- program's start, each on its cron trigger (CronTriggers, whose expressions CronProcesses checks), and the log of
-- their runs (JobsLog) that ProcessJob writes; the tables of Quartz's ADO job store (prefix QRTZ_, Quartz 2.3); the
-- notice counters that Notices pushes to the online users (Notices and NoticeUsers are in 004_mail.sql); the Excel
-- imports (SysImports) with their log; the structures that StructuresObjects installs with what they need and the
-- SQL of their links. All on the connection ApplicationServices.
-- Long texts are mediumtext, not longtext (MySql.Data gives longtext a MaxLength of 0).

-- A schedule: the cron expression (seconds minutes hours day-of-month month day-of-week [year]), the time from which
-- and until which it fires, and whether a fire missed while the program was busy runs at once (Immediate 1) or is
-- skipped.
CREATE TABLE IF NOT EXISTS CronTriggers (
  CronTriggerId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Description varchar(250) NOT NULL DEFAULT '',
  CronExpression varchar(120) NOT NULL,
  StartDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  EndDate datetime NULL,
  Immediate tinyint(1) NOT NULL DEFAULT 0
);

-- A job: the process ProcessName (ConfigProcesses.codigo) run as the user Username on the object TableName (blank:
-- none) met by Where, with the parameters Params (a JSON object of name: value), on the schedule CronTriggerId.
-- Name and JobGroup are its key in the scheduler. Only active jobs are scheduled.
CREATE TABLE IF NOT EXISTS Jobs (
  JobId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name varchar(150) NOT NULL,
  JobGroup varchar(150) NOT NULL DEFAULT 'DEFAULT',
  Description varchar(250) NOT NULL DEFAULT '',
  ProcessName varchar(128) NOT NULL,
  Params mediumtext NULL,
  TableName varchar(128) NULL,
  `Where` mediumtext NULL,
  Username varchar(256) NOT NULL,
  CronTriggerId int NOT NULL,
  Active tinyint(1) NOT NULL DEFAULT 1,
  UNIQUE KEY JobsKey (Name, JobGroup)
);

-- One run of a job: when it started and ended, whether it failed, and the last message.
CREATE TABLE IF NOT EXISTS JobsLog (
  Id varchar(36) NOT NULL PRIMARY KEY,
  Name varchar(150) NOT NULL,
  JobStart datetime NULL,
  JobEnd datetime NULL,
  HasError tinyint(1) NOT NULL DEFAULT 0,
  Description mediumtext NULL,
  KEY JobsLogName (Name)
);

-- Quartz's ADO job store (Quartz.NET 2.3), tables prefixed QRTZ_ as JobScheduler configures it. Times are ticks.
CREATE TABLE IF NOT EXISTS QRTZ_JOB_DETAILS (
  SCHED_NAME varchar(100) NOT NULL,
  JOB_NAME varchar(150) NOT NULL,
  JOB_GROUP varchar(150) NOT NULL,
  DESCRIPTION varchar(250) NULL,
  JOB_CLASS_NAME varchar(250) NOT NULL,
  IS_DURABLE tinyint(1) NOT NULL,
  IS_NONCONCURRENT tinyint(1) NOT NULL,
  IS_UPDATE_DATA tinyint(1) NOT NULL,
  REQUESTS_RECOVERY tinyint(1) NOT NULL,
  JOB_DATA blob NULL,
  PRIMARY KEY (SCHED_NAME, JOB_NAME, JOB_GROUP)
);

CREATE TABLE IF NOT EXISTS QRTZ_TRIGGERS (
  SCHED_NAME varchar(100) NOT NULL,
  TRIGGER_NAME varchar(150) NOT NULL,
  TRIGGER_GROUP varchar(150) NOT NULL,
  JOB_NAME varchar(150) NOT NULL,
  JOB_GROUP varchar(150) NOT NULL,
  DESCRIPTION varchar(250) NULL,
  NEXT_FIRE_TIME bigint NULL,
  PREV_FIRE_TIME bigint NULL,
  PRIORITY int NULL,
  TRIGGER_STATE varchar(16) NOT NULL,
  TRIGGER_TYPE varchar(8) NOT NULL,
  START_TIME bigint NOT NULL,
  END_TIME bigint NULL,
  CALENDAR_NAME varchar(200) NULL,
  MISFIRE_INSTR smallint NULL,
  JOB_DATA blob NULL,
  PRIMARY KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP),
  KEY QRTZ_TRIGGERS_JOB (SCHED_NAME, JOB_NAME, JOB_GROUP),
  KEY QRTZ_TRIGGERS_NEXT (SCHED_NAME, TRIGGER_STATE, NEXT_FIRE_TIME),
  FOREIGN KEY (SCHED_NAME, JOB_NAME, JOB_GROUP) REFERENCES QRTZ_JOB_DETAILS (SCHED_NAME, JOB_NAME, JOB_GROUP)
);

CREATE TABLE IF NOT EXISTS QRTZ_SIMPLE_TRIGGERS (
  SCHED_NAME varchar(100) NOT NULL,
  TRIGGER_NAME varchar(150) NOT NULL,
  TRIGGER_GROUP varchar(150) NOT NULL,
  REPEAT_COUNT bigint NOT NULL,
  REPEAT_INTERVAL bigint NOT NULL,
  TIMES_TRIGGERED bigint NOT NULL,
  PRIMARY KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP),
  FOREIGN KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP) REFERENCES QRTZ_TRIGGERS (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP)
);

CREATE TABLE IF NOT EXISTS QRTZ_SIMPROP_TRIGGERS (
  SCHED_NAME varchar(100) NOT NULL,
  TRIGGER_NAME varchar(150) NOT NULL,
  TRIGGER_GROUP varchar(150) NOT NULL,
  STR_PROP_1 varchar(512) NULL,
  STR_PROP_2 varchar(512) NULL,
  STR_PROP_3 varchar(512) NULL,
  INT_PROP_1 int NULL,
  INT_PROP_2 int NULL,
  LONG_PROP_1 bigint NULL,
  LONG_PROP_2 bigint NULL,
  DEC_PROP_1 numeric(13, 4) NULL,
  DEC_PROP_2 numeric(13, 4) NULL,
  BOOL_PROP_1 tinyint(1) NULL,
  BOOL_PROP_2 tinyint(1) NULL,
  PRIMARY KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP),
  FOREIGN KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP) REFERENCES QRTZ_TRIGGERS (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP)
);

CREATE TABLE IF NOT EXISTS QRTZ_CRON_TRIGGERS (
  SCHED_NAME varchar(100) NOT NULL,
  TRIGGER_NAME varchar(150) NOT NULL,
  TRIGGER_GROUP varchar(150) NOT NULL,
  CRON_EXPRESSION varchar(120) NOT NULL,
  TIME_ZONE_ID varchar(80) NULL,
  PRIMARY KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP),
  FOREIGN KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP) REFERENCES QRTZ_TRIGGERS (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP)
);

CREATE TABLE IF NOT EXISTS QRTZ_BLOB_TRIGGERS (
  SCHED_NAME varchar(100) NOT NULL,
  TRIGGER_NAME varchar(150) NOT NULL,
  TRIGGER_GROUP varchar(150) NOT NULL,
  BLOB_DATA blob NULL,
  PRIMARY KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP),
  FOREIGN KEY (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP) REFERENCES QRTZ_TRIGGERS (SCHED_NAME, TRIGGER_NAME, TRIGGER_GROUP)
);

CREATE TABLE IF NOT EXISTS QRTZ_CALENDARS (
  SCHED_NAME varchar(100) NOT NULL,
  CALENDAR_NAME varchar(200) NOT NULL,
  CALENDAR blob NOT NULL,
  PRIMARY KEY (SCHED_NAME, CALENDAR_NAME)
);

CREATE TABLE IF NOT EXISTS QRTZ_PAUSED_TRIGGER_GRPS (
  SCHED_NAME varchar(100) NOT NULL,
  TRIGGER_GROUP varchar(150) NOT NULL,
  PRIMARY KEY (SCHED_NAME, TRIGGER_GROUP)
);

CREATE TABLE IF NOT EXISTS QRTZ_FIRED_TRIGGERS (
  SCHED_NAME varchar(100) NOT NULL,
  ENTRY_ID varchar(140) NOT NULL,
  TRIGGER_NAME varchar(150) NOT NULL,
  TRIGGER_GROUP varchar(150) NOT NULL,
  INSTANCE_NAME varchar(200) NOT NULL,
  FIRED_TIME bigint NOT NULL,
  SCHED_TIME bigint NOT NULL,
  PRIORITY int NOT NULL,
  STATE varchar(16) NOT NULL,
  JOB_NAME varchar(150) NULL,
  JOB_GROUP varchar(150) NULL,
  IS_NONCONCURRENT tinyint(1) NULL,
  REQUESTS_RECOVERY tinyint(1) NULL,
  PRIMARY KEY (SCHED_NAME, ENTRY_ID)
);

CREATE TABLE IF NOT EXISTS QRTZ_SCHEDULER_STATE (
  SCHED_NAME varchar(100) NOT NULL,
  INSTANCE_NAME varchar(200) NOT NULL,
  LAST_CHECKIN_TIME bigint NOT NULL,
  CHECKIN_INTERVAL bigint NOT NULL,
  PRIMARY KEY (SCHED_NAME, INSTANCE_NAME)
);

CREATE TABLE IF NOT EXISTS QRTZ_LOCKS (
  SCHED_NAME varchar(100) NOT NULL,
  LOCK_NAME varchar(40) NOT NULL,
  PRIMARY KEY (SCHED_NAME, LOCK_NAME)
);

-- An Excel import: its workbook goes, as JSON, to the process ProcessId (ConfigProcesses.codigo) in its parameter
-- ExcelData. FileName is the template offered for download; the uploaded file is deleted after a success
-- (SuccessDeleteFile) or a failure (ErrorDeleteFile), with its folder when it was the folder's last file.
CREATE TABLE IF NOT EXISTS SysImports (
  ImportId varchar(100) NOT NULL PRIMARY KEY,
  Description varchar(256) NOT NULL DEFAULT '',
  ImportType varchar(50) NOT NULL DEFAULT 'Excel',
  ProcessId varchar(128) NOT NULL,
  FileName varchar(1000) NULL,
  SuccessDeleteFile tinyint(1) NOT NULL DEFAULT 0,
  ErrorDeleteFile tinyint(1) NOT NULL DEFAULT 0
);

-- One run of an import by the user UserId (AspNetUsers.Id) on the file FileName.
CREATE TABLE IF NOT EXISTS SysImportsLog (
  LogId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ImportId varchar(100) NOT NULL,
  UserId varchar(128) NULL,
  Success tinyint(1) NOT NULL,
  ErrorMessage mediumtext NULL,
  FileName varchar(1000) NULL,
  StartTime datetime NULL,
  EndTime datetime NULL,
  KEY SysImportsLogImport (ImportId)
);

-- A structure: a set of objects installed together, by running the SQL of its links (LinkSql, in LinkOrder) each on
-- the connection ConnStringId, after the structures it needs (StructureDependencies). Installed says it was.
CREATE TABLE IF NOT EXISTS Structures (
  StructureId varchar(100) NOT NULL PRIMARY KEY,
  Description varchar(256) NOT NULL DEFAULT '',
  Installed tinyint(1) NOT NULL DEFAULT 0,
  InstallDate datetime NULL
);

CREATE TABLE IF NOT EXISTS StructureDependencies (
  StructureId varchar(100) NOT NULL,
  RequiredStructureId varchar(100) NOT NULL,
  PRIMARY KEY (StructureId, RequiredStructureId)
);

CREATE TABLE IF NOT EXISTS StructureLinks (
  LinkId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  StructureId varchar(100) NOT NULL,
  LinkOrder int NOT NULL DEFAULT 0,
  ConnStringId varchar(100) NOT NULL,
  LinkSql mediumtext NOT NULL,
  KEY StructureLinksStructure (StructureId)
);

DELIMITER //

-- The active jobs with their schedules, one row each, but those whose schedule has ended.
DROP PROCEDURE IF EXISTS prGetTriggers //
CREATE PROCEDURE prGetTriggers(OUT RETURN_VALUE int)
BEGIN
  SELECT j.Name, j.JobGroup, j.ProcessName, j.Params, j.TableName, j.`Where`, j.Username, t.CronExpression,
         t.StartDate, t.EndDate, t.Immediate
  FROM Jobs j JOIN CronTriggers t ON t.CronTriggerId = j.CronTriggerId
  WHERE j.Active = 1 AND (t.EndDate IS NULL OR t.EndDate > NOW())
  ORDER BY j.JobGroup, j.Name;
  SET RETURN_VALUE = 1;
END //

-- A run's start (JobStart given: a new row Id) or its end (the row Id gets End, HasError and the message).
DROP PROCEDURE IF EXISTS prJobStartLog //
CREATE PROCEDURE prJobStartLog(OUT RETURN_VALUE int, IN Id varchar(36), IN Name varchar(150), IN JobStart datetime,
                               IN `End` datetime, IN HasError tinyint(1), IN Description mediumtext)
BEGIN
  IF JobStart IS NOT NULL THEN
    INSERT INTO JobsLog (Id, Name, JobStart, HasError, Description) VALUES (Id, Name, JobStart, HasError, Description);
  ELSE
    UPDATE JobsLog l SET l.JobEnd = `End`, l.HasError = HasError, l.Description = Description WHERE l.Id = Id;
  END IF;
  SET RETURN_VALUE = 1;
END //

-- How many notices each user has not seen yet (those not expired), by user name.
DROP PROCEDURE IF EXISTS prGetUserNoticeCounters //
CREATE PROCEDURE prGetUserNoticeCounters()
BEGIN
  SELECT u.UserName, COUNT(*) AS `Count`
  FROM NoticeUsers nu JOIN Notices n ON n.NotIdent = nu.NotIdent JOIN AspNetUsers u ON u.Id = nu.IdUser
  WHERE nu.NotSeen = 0 AND (n.NotExpDate IS NULL OR n.NotExpDate > NOW())
  GROUP BY u.UserName;
END //

DROP PROCEDURE IF EXISTS SysImports_Log //
CREATE PROCEDURE SysImports_Log(OUT RETURN_VALUE int, IN ImportId varchar(100), IN UserId varchar(128),
                                IN Success tinyint(1), IN ErrorMessage mediumtext, IN FileName varchar(1000),
                                IN StartTime datetime, IN EndTime datetime)
BEGIN
  INSERT INTO SysImportsLog (ImportId, UserId, Success, ErrorMessage, FileName, StartTime, EndTime)
    VALUES (ImportId, UserId, Success, ErrorMessage, FileName, StartTime, EndTime);
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
