-- 005: the errors that the Sentinel logs (controllers, objects, processes, black-list hits).
CREATE TABLE IF NOT EXISTS ErrorLog (
  ErrorLogId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  LogDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Severity varchar(20) NOT NULL,
  ErrorLevel varchar(30) NOT NULL,
  ActionName varchar(256) NULL,
  ActionParameters longtext NULL,
  ObjectName varchar(256) NULL,
  ObjectWhere text NULL,
  ConnStringId varchar(100) NULL,
  UserName varchar(256) NULL,
  UserId varchar(128) NULL,
  DbAction int NOT NULL,
  ErrorType varchar(100) NULL,
  MoreInfo text NULL,
  Message text NULL,
  Details longtext NULL,
  Browser varchar(100) NULL,
  BrowserVersion varchar(50) NULL,
  IP varchar(50) NULL
);
