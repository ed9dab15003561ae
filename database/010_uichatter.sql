-- 010: the chatter of the rows of the configured objects. A message is written on the row ObjectId of ObjectName by
-- a user, as text (Content) and as the marked-up text the page shows (ContentMarked); a reply names the message it
-- answers (ParentMessageId). Mentions lists the mentioned users' ids (AspNetUsers.Id, joined by commas), who get a
-- notice (Notices and NoticeUsers of 004_mail.sql) opening ChatterLink. Seq keeps the order they were written in.
-- The files of a message are documents of the row (ObjectDocuments of 004_offline.sql), listed in ChatterAttachments.

CREATE TABLE IF NOT EXISTS ChatterMessages (
  Seq int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  MessageId char(36) NOT NULL,
  ObjectName varchar(128) NOT NULL,
  ObjectId varchar(128) NOT NULL,
  ParentMessageId char(36) NULL,
  Content mediumtext NULL,
  ContentMarked mediumtext NULL,
  Mentions varchar(4000) NULL,
  ChatterLink varchar(2000) NULL,
  UserId varchar(128) NOT NULL,
  UserName varchar(256) NOT NULL,
  CreatedDate datetime NOT NULL,
  UpdatedDate datetime NULL,
  UNIQUE KEY ChatterMessagesId (MessageId),
  KEY ChatterMessagesRow (ObjectName, ObjectId)
);

CREATE TABLE IF NOT EXISTS ChatterAttachments (
  MessageId char(36) NOT NULL,
  DocGuid varchar(36) NOT NULL,
  PRIMARY KEY (MessageId, DocGuid)
);
