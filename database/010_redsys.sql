-- 010: the payment notifications of the card gateway (RedSys.aspx.vb). A payment that the program sends to the
-- gateway is logged in RedSysLog as Pending under its order (MerchantOrder), with the crypted "object(#)where" of the
-- entity paid (Data) and the user it runs as (TokenObject); the notification runs the process ProcessFlow that
-- RedSysSettings names for that object, with the gateway's response code, and leaves the code, the status (Response,
-- then OK or Error) and the error in the log. TragBuildPMT: the process runs only for a paid response (0 to 99).
-- The page calls the procedures with CALL and its own parameters (no RETURN_VALUE); what it can't do it writes to
-- z_Steward_Log with GETDATE(), SQL Server's function, supplied here as a stored function since MariaDB lacks it.

CREATE TABLE IF NOT EXISTS RedSysLog (
  TokenId varchar(100) NOT NULL PRIMARY KEY,
  MerchantOrder varchar(100) NOT NULL,
  StatusId varchar(50) NOT NULL DEFAULT 'Pending',
  Data text NULL,
  TokenObject varchar(256) NULL,
  ReturnCode text NULL,
  ErrorMessage text NULL
);

CREATE TABLE IF NOT EXISTS RedSysSettings (
  EntityId varchar(50) NOT NULL PRIMARY KEY,
  ProcessFlow varchar(128) NULL,
  TragBuildPMT tinyint(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS z_Steward_Log (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  SolutionId varchar(50) NULL,
  EntityId varchar(50) NULL,
  Message text NULL,
  `Date` datetime NULL
);

DROP FUNCTION IF EXISTS GETDATE;
CREATE FUNCTION GETDATE() RETURNS datetime NOT DETERMINISTIC RETURN NOW();

DELIMITER //

-- The log rows of an order in a status.
DROP PROCEDURE IF EXISTS gs_RedSys_GetLogInfo //
CREATE PROCEDURE gs_RedSys_GetLogInfo(MerchantOrder varchar(100), StatusId varchar(50))
BEGIN
  SELECT l.TokenId, l.Data, l.TokenObject FROM RedSysLog l WHERE l.MerchantOrder = MerchantOrder AND l.StatusId = StatusId;
END //

-- The notification settings of an object.
DROP PROCEDURE IF EXISTS gs_RedSys_GetSettings //
CREATE PROCEDURE gs_RedSys_GetSettings(EntityId varchar(50))
BEGIN
  SELECT s.ProcessFlow, s.TragBuildPMT FROM RedSysSettings s WHERE s.EntityId = EntityId;
END //

-- The response code, status and error of a log row; the page passes the row's TokenId as MerchantOrder.
DROP PROCEDURE IF EXISTS gs_RedSys_UpdLogFinalReq //
CREATE PROCEDURE gs_RedSys_UpdLogFinalReq(ReturnCode text, MerchantOrder varchar(100), StatusId varchar(50), ErrorMessage text)
BEGIN
  UPDATE RedSysLog l SET l.ReturnCode = ReturnCode, l.StatusId = StatusId, l.ErrorMessage = ErrorMessage WHERE l.TokenId = MerchantOrder;
END //

DELIMITER ;
