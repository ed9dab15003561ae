-- 010: errors of the database scripts that the program runs at start (ScriptJob, called from Application_Start
-- unless Web.config's appSettings turn it off). A run first empties the table, then adds one row for each script
-- that failed: the script's name, the database's error message and the time of the run. The base page shows the
-- rows to designers (Web/UI/Page.vb, getDatabaseScriptJobErrors); no rows means the last run had no errors.
CREATE TABLE IF NOT EXISTS ScriptJobErrors (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ScriptName varchar(256) NOT NULL,
  ErrorMessage mediumtext NOT NULL,
  RunDate datetime NOT NULL
);
