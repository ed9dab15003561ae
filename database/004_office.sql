-- 004: Office 365 (Office.vb). The users' Office tokens are the ContactsWork and ContactsPersonal rows of
-- UserMailTokens, read by Office.ReadToken and stored by gs_User_Mail_SaveToken (010_accounts.sql). Office.GetConsent
-- logs each consent request here (OfficeLog, by gs_Office_WriteLog): the setting it concerns, its value (the redirect
-- URI), the process, a message and the source.
CREATE TABLE IF NOT EXISTS OfficeLog (
  LogId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  LogType varchar(256) NOT NULL,
  LogValue varchar(2000) NULL,
  Process varchar(256) NULL,
  Message varchar(2000) NULL,
  Source varchar(256) NULL,
  LogDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP
);

DELIMITER //

DROP PROCEDURE IF EXISTS gs_Office_WriteLog //
CREATE PROCEDURE gs_Office_WriteLog(OUT RETURN_VALUE int, IN LogType varchar(256), IN LogValue varchar(2000),
                                    IN Process varchar(256), IN Message varchar(2000), IN Source varchar(256))
BEGIN
  INSERT INTO OfficeLog (LogType, LogValue, Process, Message, Source, LogDate)
  VALUES (LogType, LogValue, Process, Message, Source, NOW());
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
