-- 004: the MailChimp integration (ElvavelMailChimp): the account's key, the lists, templates, campaigns and their
-- reports (recipients, opens, clicks) copied from MailChimp, the potential contacts that are uploaded to a list and
-- the settings that generate them from a configured object; their objects and the processes that run the jobs.
-- Ids are MailChimp's (MailChimpId). Times that MailChimp writes as text (send, open, click) are kept as it sends them.

CREATE TABLE IF NOT EXISTS MailChimpSettings (
  SettingKey varchar(100) NOT NULL PRIMARY KEY,
  Value varchar(1000) NULL
);
-- The account's API key (the one setting), written by UpdateMailChimpSettings.
INSERT IGNORE INTO MailChimpSettings (SettingKey, Value) VALUES ('ApiKey', NULL);

CREATE TABLE IF NOT EXISTS MailChimpLists (
  MailChimpId varchar(50) NOT NULL PRIMARY KEY,
  WebId int NULL,
  Name varchar(256) NULL,
  Company varchar(256) NULL,
  Address1 varchar(256) NULL,
  Address2 varchar(256) NULL,
  City varchar(100) NULL,
  State varchar(100) NULL,
  Zip varchar(20) NULL,
  Country varchar(100) NULL,
  Phone varchar(50) NULL,
  PermissionReminder varchar(1000) NULL,
  DefaultFromName varchar(256) NULL,
  DefaultFromEmail varchar(256) NULL,
  DefaultSubject varchar(256) NULL,
  DefaultLanguage varchar(20) NULL,
  EmailTypeOption tinyint(1) NOT NULL DEFAULT 0,
  Visibility varchar(20) NULL,
  DateCreated datetime NULL,
  MemberCount int NULL,
  CampaignCount int NULL,
  DisableWorkflows tinyint(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS MailChimpTemplates (
  MailChimpId varchar(50) NOT NULL PRIMARY KEY,
  Type varchar(50) NULL,
  Name varchar(256) NULL,
  DragAndDrop tinyint(1) NULL,
  Responsive tinyint(1) NULL,
  Category varchar(100) NULL,
  DateCreated datetime NULL,
  CreatedBy varchar(256) NULL,
  Active tinyint(1) NULL,
  FolderId varchar(50) NULL,
  Thumbnail varchar(1000) NULL,
  ShareUrl varchar(1000) NULL,
  Html mediumtext NULL,
  DisableWorkflows tinyint(1) NOT NULL DEFAULT 0
);

-- Type: MailChimp's campaign type by number (0 regular, 1 plain text, 2 A/B split, 3 RSS, 4 variate).
CREATE TABLE IF NOT EXISTS MailChimpCampaigns (
  MailChimpId varchar(50) NOT NULL PRIMARY KEY,
  WebId int NULL,
  Type int NULL,
  CreateTime datetime NULL,
  Status varchar(50) NULL,
  EmailsSent int NULL,
  SendTime varchar(40) NULL,
  ContentType varchar(50) NULL,
  SubjectLine varchar(256) NULL,
  PreviewText varchar(256) NULL,
  Title varchar(256) NULL,
  FromName varchar(256) NULL,
  ReplyTo varchar(256) NULL,
  FolderId varchar(50) NULL,
  TemplateId int NULL,
  ListId varchar(50) NULL,
  HasSegment tinyint(1) NOT NULL DEFAULT 0,
  PlainText mediumtext NULL,
  Html mediumtext NULL,
  DisableWorkflows tinyint(1) NOT NULL DEFAULT 0
);

-- The campaigns sent to a segment of selected records (SendCampaignWithSegment).
CREATE TABLE IF NOT EXISTS MailChimpSegmentCampaigns (
  MailChimpId varchar(50) NOT NULL PRIMARY KEY
);

CREATE TABLE IF NOT EXISTS MailChimpReports (
  MailChimpId varchar(50) NOT NULL PRIMARY KEY,
  EmailsSent int NOT NULL DEFAULT 0,
  AbuseReports int NOT NULL DEFAULT 0,
  Unsubscribed int NOT NULL DEFAULT 0,
  OpensTotal int NOT NULL DEFAULT 0,
  UniqueOpens int NOT NULL DEFAULT 0,
  OpenRate double NOT NULL DEFAULT 0,
  LastOpen varchar(40) NULL,
  ClicksTotal int NOT NULL DEFAULT 0,
  UniqueClicks int NOT NULL DEFAULT 0,
  ClickRate double NOT NULL DEFAULT 0,
  LastClick varchar(40) NULL,
  RecipientLikes int NOT NULL DEFAULT 0,
  UniqueLikes int NOT NULL DEFAULT 0,
  FacebookLikes int NOT NULL DEFAULT 0,
  DisableWorkflows tinyint(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS MailChimpSentTo (
  CampaignId varchar(50) NOT NULL,
  Email varchar(256) NOT NULL,
  Status varchar(50) NULL,
  OpenCount int NOT NULL DEFAULT 0,
  LastOpen varchar(40) NULL,
  PRIMARY KEY (CampaignId, Email)
);

CREATE TABLE IF NOT EXISTS MailChimpOpens (
  CampaignId varchar(50) NOT NULL,
  Email varchar(256) NOT NULL,
  OpensCount int NOT NULL DEFAULT 0,
  FirstOpen varchar(40) NULL,
  LastOpen varchar(40) NULL,
  PRIMARY KEY (CampaignId, Email)
);

CREATE TABLE IF NOT EXISTS MailChimpClicks (
  CampaignId varchar(50) NOT NULL,
  UrlId varchar(50) NOT NULL,
  Email varchar(256) NOT NULL,
  Url varchar(2000) NULL,
  Clicks int NOT NULL DEFAULT 0,
  PRIMARY KEY (CampaignId, UrlId, Email)
);

-- The potential contacts, one an address: the object record they come from (ObjectName, ObjectId), the list they
-- are on (ListId), whether they were uploaded (IsUploaded) or changed since (IsChanged).
CREATE TABLE IF NOT EXISTS MailChimpContacts (
  Email varchar(256) NOT NULL PRIMARY KEY,
  ObjectName varchar(128) NULL,
  ObjectId varchar(256) NULL,
  FirstName varchar(256) NULL,
  LastName varchar(256) NULL,
  Address1 varchar(256) NULL,
  Address2 varchar(256) NULL,
  City varchar(100) NULL,
  State varchar(100) NULL,
  Zip varchar(20) NULL,
  Country varchar(100) NULL,
  Status varchar(50) NULL,
  Language varchar(20) NULL,
  Vip tinyint(1) NULL,
  IsChanged tinyint(1) NOT NULL DEFAULT 0,
  IsUploaded tinyint(1) NOT NULL DEFAULT 0,
  ListId varchar(50) NULL
);

-- Addresses being changed in the program, released once MailChimp has taken them.
CREATE TABLE IF NOT EXISTS MailChimpTempContacts (
  Email varchar(256) NOT NULL PRIMARY KEY
);

-- How an object's records give potential contacts: the object (and optionally a view of it), the names of its columns
-- that hold the id, address and names, and the status, language and VIP flag the contacts get.
CREATE TABLE IF NOT EXISTS MailChimpObjectContacts (
  RegId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ObjectName varchar(128) NOT NULL,
  ViewName varchar(128) NULL,
  ObjectId varchar(128) NULL,
  Email varchar(128) NULL,
  FirstName varchar(128) NULL,
  LastName varchar(128) NULL,
  Address1 varchar(128) NULL,
  Address2 varchar(128) NULL,
  City varchar(128) NULL,
  State varchar(128) NULL,
  Zip varchar(128) NULL,
  Country varchar(128) NULL,
  Status varchar(50) NULL,
  Language varchar(20) NULL,
  Vip tinyint(1) NULL
);

-- The related lists that an object's explorer shows of its potential contacts.
CREATE TABLE IF NOT EXISTS MailChimpExplorer (
  RegId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ObjectName varchar(128) NOT NULL,
  JoinSql text NULL,
  SqlSentence text NULL,
  Disabled tinyint(1) NOT NULL DEFAULT 0
);

DELIMITER //

-- A potential contact, added or changed by its address.
DROP PROCEDURE IF EXISTS MailChimpContacts_Save //
CREATE PROCEDURE MailChimpContacts_Save(OUT RETURN_VALUE int, IN Email varchar(256), IN ObjectName varchar(128),
  IN ObjectId varchar(256), IN FirstName varchar(256), IN LastName varchar(256), IN Address1 varchar(256),
  IN Address2 varchar(256), IN City varchar(100), IN State varchar(100), IN Zip varchar(20), IN Country varchar(100),
  IN Status varchar(50), IN Language varchar(20), IN Vip varchar(10), IN IsChanged varchar(10))
BEGIN
  INSERT INTO MailChimpContacts (Email, ObjectName, ObjectId, FirstName, LastName, Address1, Address2, City, State, Zip,
                                 Country, Status, Language, Vip, IsChanged)
  VALUES (Email, ObjectName, ObjectId, FirstName, LastName, Address1, Address2, City, State, Zip, Country, Status,
          Language, Vip IN ('1', 'True', 'true'), COALESCE(IsChanged IN ('1', 'True', 'true'), 0))
  ON DUPLICATE KEY UPDATE MailChimpContacts.ObjectName = VALUES(ObjectName), MailChimpContacts.ObjectId = VALUES(ObjectId),
    MailChimpContacts.FirstName = VALUES(FirstName), MailChimpContacts.LastName = VALUES(LastName),
    MailChimpContacts.Address1 = VALUES(Address1), MailChimpContacts.Address2 = VALUES(Address2),
    MailChimpContacts.City = VALUES(City), MailChimpContacts.State = VALUES(State), MailChimpContacts.Zip = VALUES(Zip),
    MailChimpContacts.Country = VALUES(Country), MailChimpContacts.Status = VALUES(Status),
    MailChimpContacts.Language = VALUES(Language), MailChimpContacts.Vip = VALUES(Vip),
    MailChimpContacts.IsChanged = VALUES(IsChanged);
  SET RETURN_VALUE = 1;
END //

-- The recipients of a campaign (MailChimp's sent-to report, as JSON rows).
DROP PROCEDURE IF EXISTS MailChimpSentTo_Save //
CREATE PROCEDURE MailChimpSentTo_Save(OUT RETURN_VALUE int, IN Recipients longtext)
BEGIN
  INSERT INTO MailChimpSentTo (CampaignId, Email, Status, OpenCount, LastOpen)
  SELECT j.CampaignId, j.EmailAddress, j.Status, COALESCE(CAST(NULLIF(j.OpenCount, '') AS SIGNED), 0), NULLIF(j.LastOpen, '')
  FROM JSON_TABLE(Recipients, '$[*]' COLUMNS (CampaignId varchar(50) PATH '$.CampaignId', EmailAddress varchar(256) PATH '$.EmailAddress',
                                              Status varchar(50) PATH '$.Status', OpenCount varchar(20) PATH '$.OpenCount',
                                              LastOpen varchar(40) PATH '$.LastOpen')) j
  WHERE j.EmailAddress IS NOT NULL
  ON DUPLICATE KEY UPDATE MailChimpSentTo.Status = VALUES(Status), MailChimpSentTo.OpenCount = VALUES(OpenCount),
    MailChimpSentTo.LastOpen = VALUES(LastOpen);
  SET RETURN_VALUE = 1;
END //

-- The members of a MailChimp list (JSON rows) as uploaded potential contacts, added or changed by address.
DROP PROCEDURE IF EXISTS MailChimpMembers_Save //
CREATE PROCEDURE MailChimpMembers_Save(OUT RETURN_VALUE int, IN Members longtext)
BEGIN
  INSERT INTO MailChimpContacts (Email, FirstName, LastName, Address1, Address2, City, State, Zip, Country, Status,
                                 Language, Vip, IsUploaded)
  SELECT j.Email, NULLIF(j.FirstName, ''), NULLIF(j.LastName, ''), j.Address1, j.Address2, j.City, j.State, j.Zip,
         j.Country, j.Status, NULLIF(j.Language, ''), j.Vip IN ('1', 'True', 'true'), 1
  FROM JSON_TABLE(Members, '$[*]' COLUMNS (Email varchar(256) PATH '$.Email', FirstName varchar(256) PATH '$.FirstName',
                                           LastName varchar(256) PATH '$.LastName', Address1 varchar(256) PATH '$.Address1',
                                           Address2 varchar(256) PATH '$.Address2', City varchar(100) PATH '$.City',
                                           State varchar(100) PATH '$.State', Zip varchar(20) PATH '$.Zip',
                                           Country varchar(100) PATH '$.Country', Status varchar(50) PATH '$.Status',
                                           Language varchar(20) PATH '$.Language', Vip varchar(10) PATH '$.Vip')) j
  WHERE j.Email IS NOT NULL
  ON DUPLICATE KEY UPDATE MailChimpContacts.FirstName = VALUES(FirstName), MailChimpContacts.LastName = VALUES(LastName),
    MailChimpContacts.Address1 = VALUES(Address1), MailChimpContacts.Address2 = VALUES(Address2),
    MailChimpContacts.City = VALUES(City), MailChimpContacts.State = VALUES(State), MailChimpContacts.Zip = VALUES(Zip),
    MailChimpContacts.Country = VALUES(Country), MailChimpContacts.Status = VALUES(Status),
    MailChimpContacts.Language = VALUES(Language), MailChimpContacts.Vip = VALUES(Vip), MailChimpContacts.IsUploaded = 1;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;

INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, KeyFields)
  VALUES ('MailChimpSettings', 'MailChimp settings', 1, NULL, 'MailChimpSetting', 'MailChimpSettings', 'SettingKey'),
         ('MailChimpSetting', 'MailChimp setting', 0, 'MailChimpSettings', NULL, 'MailChimpSettings', 'SettingKey'),
         ('MailChimpLists', 'MailChimp lists', 1, NULL, 'MailChimpList', 'MailChimpLists', 'MailChimpId'),
         ('MailChimpList', 'MailChimp list', 0, 'MailChimpLists', NULL, 'MailChimpLists', 'MailChimpId'),
         ('MailChimpTemplates', 'MailChimp templates', 1, NULL, 'MailChimpTemplate', 'MailChimpTemplates', 'MailChimpId'),
         ('MailChimpTemplate', 'MailChimp template', 0, 'MailChimpTemplates', NULL, 'MailChimpTemplates', 'MailChimpId'),
         ('MailChimpCampaigns', 'MailChimp campaigns', 1, NULL, 'MailChimpCampaign', 'MailChimpCampaigns', 'MailChimpId'),
         ('MailChimpCampaign', 'MailChimp campaign', 0, 'MailChimpCampaigns', NULL, 'MailChimpCampaigns', 'MailChimpId'),
         ('MailChimpReports', 'MailChimp campaign reports', 1, NULL, 'MailChimpReport', 'MailChimpReports', 'MailChimpId'),
         ('MailChimpReport', 'MailChimp campaign report', 0, 'MailChimpReports', NULL, 'MailChimpReports', 'MailChimpId'),
         ('MailChimpOpens', 'MailChimp campaign opens', 1, NULL, 'MailChimpOpen', 'MailChimpOpens', 'CampaignId|Email'),
         ('MailChimpOpen', 'MailChimp campaign open', 0, 'MailChimpOpens', NULL, 'MailChimpOpens', 'CampaignId|Email'),
         ('MailChimpClicks', 'MailChimp campaign clicks', 1, NULL, 'MailChimpClick', 'MailChimpClicks', 'CampaignId|UrlId|Email'),
         ('MailChimpClick', 'MailChimp campaign click', 0, 'MailChimpClicks', NULL, 'MailChimpClicks', 'CampaignId|UrlId|Email'),
         ('MailChimpContacts', 'MailChimp contacts', 1, NULL, 'MailChimpContact', 'MailChimpContacts', 'Email'),
         ('MailChimpContact', 'MailChimp contact', 0, 'MailChimpContacts', NULL, 'MailChimpContacts', 'Email'),
         ('MailChimpObjectContacts', 'Contacts from objects', 1, NULL, 'MailChimpObjectContact', 'MailChimpObjectContacts', 'RegId'),
         ('MailChimpObjectContact', 'Contacts from an object', 0, 'MailChimpObjectContacts', NULL, 'MailChimpObjectContacts', 'RegId'),
         ('MailChimpExplorers', 'MailChimp explorer lists', 1, NULL, 'MailChimpExplorer', 'MailChimpExplorer', 'RegId'),
         ('MailChimpExplorer', 'MailChimp explorer list', 0, 'MailChimpExplorers', NULL, 'MailChimpExplorer', 'RegId');

-- The jobs, run by name.
INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('MailChimpUpdateSettings', 'Save the MailChimp key and import its lists, templates and campaigns', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'UpdateMailChimpSettings'),
         ('MailChimpIntegration', 'Import the MailChimp lists, templates and campaigns', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'MailChimpIntegration'),
         ('MailChimpRefreshCampaigns', 'Refresh the MailChimp campaigns', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'RefreshCampaigns'),
         ('MailChimpRefreshCampaign', 'Refresh the MailChimp campaign with its reports', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'RefreshCampaign'),
         ('MailChimpEditCampaign', 'Save the campaign on MailChimp', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'EditCampaign'),
         ('MailChimpDeleteCampaign', 'Delete the campaign on MailChimp', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'DeleteCampaign'),
         ('MailChimpLaunchActionCampaign', 'Send, cancel, replicate, schedule, unschedule or test the campaign', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'LaunchActionCampaign'),
         ('MailChimpSendCampaignWithSegment', 'Send a campaign to the selected records', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'SendCampaignWithSegment'),
         ('MailChimpViewInfo', 'Show the MailChimp data of the record', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'ViewMailChimpInfo'),
         ('MailChimpRefreshTemplates', 'Refresh the MailChimp templates', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'RefreshTemplates'),
         ('MailChimpEditTemplate', 'Save the template on MailChimp', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'EditTemplate'),
         ('MailChimpDeleteTemplate', 'Delete the template on MailChimp', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'DeleteTemplate'),
         ('MailChimpRefreshLists', 'Refresh the MailChimp lists', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'RefreshLists'),
         ('MailChimpEditList', 'Save the list on MailChimp', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'EditList'),
         ('MailChimpDeleteList', 'Delete the list on MailChimp', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'DeleteList'),
         ('MailChimpAddContactToList', 'Upload the contact to a MailChimp list', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'AddContactToList'),
         ('MailChimpDeleteContactFromList', 'Remove the contact from a MailChimp list', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'DeleteContactFromList'),
         ('MailChimpUploadContacts', 'Upload the contacts to a MailChimp list', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'UploadPotentialContacts'),
         ('MailChimpGetContacts', 'Copy the members of the MailChimp lists as contacts', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'GetContactsFromMailChimp'),
         ('MailChimpInsertObjectContact', 'Generate contacts from an object', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'InsertObjectContact'),
         ('MailChimpGenerateContacts', 'Generate the contacts of the settings again', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'GeneratePotentialContacts_Param'),
         ('MailChimpChangeAccount', 'Remove the synced MailChimp data to connect another account', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'ChangeMailChimpAccount'),
         ('MailChimpObjectContactsDependencies', 'Fit the contact settings form''s fields to the chosen object or view', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.ElvavelMailChimp', 'ProcessDependeciesMailChimpObjectsContacts');
