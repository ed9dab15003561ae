-- 004: the in-house processes of CronProcesses. The mail queue with its attachments and the text message (SMS)
-- queue, which SendMails and SendSms send and mark; the templates (MailPlantillas) whose entry queries
-- BuildMailAndNotices runs to fill those queues and the notices with their recipients; the document versions that
-- a template's mail attaches by name. State of a queued row: 1 waiting, 2 sent, 3 failed (SendError says why).
-- Long texts are mediumtext, not longtext (MySql.Data gives longtext a MaxLength of 0).

CREATE TABLE IF NOT EXISTS Mails (
  MailId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Sender varchar(256) NOT NULL,
  SenderName varchar(256) NULL,
  AliasMailFrom varchar(256) NULL,
  SendTo varchar(2000) NOT NULL,
  SendCc varchar(2000) NULL,
  SendCco varchar(2000) NULL,
  Subject varchar(1000) NOT NULL DEFAULT '',
  TextHtml mediumtext NULL,
  DtInbox datetime NULL,
  IdUser varchar(128) NULL,
  CodOrig varchar(100) NULL,
  NumIdOrig varchar(100) NULL,
  State int NOT NULL DEFAULT 1,
  SendError mediumtext NULL,
  SentDate datetime NULL,
  KEY MailsState (State)
);

-- A file sent with the mail IdMail: its path (AttPath) and the name it is shown by (AttName).
CREATE TABLE IF NOT EXISTS MailAttachments (
  AttId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  IdMail int NOT NULL,
  AttPath varchar(1000) NOT NULL,
  AttName varchar(256) NULL,
  KEY MailAttachmentsMail (IdMail)
);

CREATE TABLE IF NOT EXISTS Sms (
  SmsId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Mobile varchar(50) NOT NULL,
  SmsText varchar(1000) NOT NULL,
  SenderName varchar(256) NULL,
  IdUser varchar(128) NULL,
  CodOrig varchar(100) NULL,
  NumIdOrig varchar(100) NULL,
  State int NOT NULL DEFAULT 1,
  SendError mediumtext NULL,
  SentDate datetime NULL,
  KEY SmsState (State)
);

-- Notices of the notice centre. NotCheck 0: the notice goes to the users of NoticeUsers; NotPubDate is when it was
-- published; the pulse and time columns say when and how it is shown.
CREATE TABLE IF NOT EXISTS Notices (
  NotIdent int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  NotDest varchar(256) NULL,
  NotType varchar(50) NULL,
  Observaciones mediumtext NULL,
  NotMessage mediumtext NULL,
  Href varchar(2000) NULL,
  NotCheck tinyint(1) NOT NULL DEFAULT 0,
  Target varchar(256) NULL,
  NotDate datetime NULL,
  NotExpDate datetime NULL,
  NotPubDate datetime NULL,
  IdAval varchar(100) NULL,
  NotSeen tinyint(1) NOT NULL DEFAULT 0,
  FecFOrig datetime NULL,
  OrgPrior int NULL,
  IdRel varchar(100) NULL,
  CUni varchar(100) NULL,
  Reasign tinyint(1) NOT NULL DEFAULT 0,
  NoAnimation tinyint(1) NOT NULL DEFAULT 0,
  HtmlTicker mediumtext NULL,
  CodOrig varchar(100) NULL,
  NumIdOrig varchar(100) NULL,
  StartTime datetime NULL,
  EndTime datetime NULL,
  StartPulse datetime NULL,
  EndPulse datetime NULL,
  NotRepeat int NULL,
  PulseOn tinyint(1) NOT NULL DEFAULT 0
);

-- A recipient of a notice: the user IdUser (AspNetUsers.Id), found from the check code IdCheckc
-- (AspNetUsers.Reference) where one is given.
CREATE TABLE IF NOT EXISTS NoticeUsers (
  NoticeUserId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  NotIdent int NOT NULL,
  IdUser varchar(128) NULL,
  IdCheckc varchar(100) NULL,
  NotSeen tinyint(1) NOT NULL DEFAULT 0,
  KEY NoticeUsersNotice (NotIdent),
  KEY NoticeUsersUser (IdUser)
);

-- Templates: the entry queries, run on the connection DbBol, whose rows become mails (DtEntryMail), notices
-- (DtEntryNotice, recipients DtEntryNoticeUsers) and text messages (DtEntrySms), their columns named as the
-- queue's; after each part its status statement (CheckStatus*) runs in the same transaction. A blank text: no part.
CREATE TABLE IF NOT EXISTS MailPlantillas (
  PlantillaId varchar(100) NOT NULL PRIMARY KEY,
  Description varchar(256) NOT NULL DEFAULT '',
  DbBol varchar(100) NOT NULL DEFAULT '',
  DtEntryMail mediumtext NOT NULL DEFAULT '',
  CheckStatus mediumtext NOT NULL DEFAULT '',
  DtEntryNotice mediumtext NOT NULL DEFAULT '',
  DtEntryNoticeUsers mediumtext NOT NULL DEFAULT '',
  CheckStatusAviso mediumtext NOT NULL DEFAULT '',
  DtEntrySms mediumtext NOT NULL DEFAULT '',
  CheckStatusSms mediumtext NOT NULL DEFAULT '',
  Active tinyint(1) NOT NULL DEFAULT 1
);

-- A stored document by name (DocName): IdDocuVer is its file, relative to the documents folder, the name it is
-- sent by following the last '_'.
CREATE TABLE IF NOT EXISTS DocumentVersions (
  IdDocuVer varchar(400) NOT NULL PRIMARY KEY,
  DocName varchar(256) NOT NULL,
  KEY DocumentVersionsName (DocName)
);

DELIMITER //

-- The waiting mails and their attachments, in two result sets.
DROP PROCEDURE IF EXISTS Mails_GetToSend //
CREATE PROCEDURE Mails_GetToSend(OUT RETURN_VALUE int)
BEGIN
  SELECT m.MailId, m.Sender, m.AliasMailFrom, m.SendTo, m.SendCc, m.SendCco, m.Subject, m.TextHtml, m.DtInbox
  FROM Mails m WHERE m.State = 1 ORDER BY m.MailId;
  SELECT a.AttId, a.IdMail, a.AttPath, a.AttName
  FROM MailAttachments a JOIN Mails m ON m.MailId = a.IdMail WHERE m.State = 1 ORDER BY a.AttId;
  SET RETURN_VALUE = 1;
END //

-- MailIds: the sent mails' ids, joined by commas.
DROP PROCEDURE IF EXISTS Mails_SetSent //
CREATE PROCEDURE Mails_SetSent(OUT RETURN_VALUE int, IN MailIds mediumtext)
BEGIN
  UPDATE Mails m SET m.State = 2, m.SentDate = NOW(), m.SendError = NULL WHERE FIND_IN_SET(m.MailId, MailIds) > 0;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Mails_SetSentError //
CREATE PROCEDURE Mails_SetSentError(OUT RETURN_VALUE int, IN MailId int, IN SendError mediumtext)
BEGIN
  UPDATE Mails m SET m.State = 3, m.SendError = SendError WHERE m.MailId = MailId;
  SET RETURN_VALUE = 1;
END //

-- The waiting text messages; the program reads their ids as MailId.
DROP PROCEDURE IF EXISTS Sms_GetToSend //
CREATE PROCEDURE Sms_GetToSend(OUT RETURN_VALUE int)
BEGIN
  SELECT s.SmsId AS MailId, s.Mobile, s.SmsText FROM Sms s WHERE s.State = 1 ORDER BY s.SmsId;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Sms_SetSent //
CREATE PROCEDURE Sms_SetSent(OUT RETURN_VALUE int, IN MailIds mediumtext)
BEGIN
  UPDATE Sms s SET s.State = 2, s.SentDate = NOW(), s.SendError = NULL WHERE FIND_IN_SET(s.SmsId, MailIds) > 0;
  SET RETURN_VALUE = 1;
END //

DROP PROCEDURE IF EXISTS Sms_SetSentError //
CREATE PROCEDURE Sms_SetSentError(OUT RETURN_VALUE int, IN MailId int, IN SendError mediumtext)
BEGIN
  UPDATE Sms s SET s.State = 3, s.SendError = SendError WHERE s.SmsId = MailId;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
