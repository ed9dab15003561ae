-- 004: the objects and processes of the in-house processes of CronProcesses (their tables are in 004_mail.sql),
-- here because ConfigObjects and ConfigProcesses are created by 012's files, which load after 004's.

-- The objects that BuildMailAndNotices writes the queues and notices through, and the templates it runs on.
INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, KeyFields)
  VALUES ('Mails', 'Mails', 1, NULL, 'Mail', 'Mails', 'MailId'),
         ('Mail', 'Mail', 0, 'Mails', NULL, 'Mails', 'MailId'),
         ('MailAttachments', 'Mail attachments', 1, NULL, 'MailAttachment', 'MailAttachments', 'AttId'),
         ('MailAttachment', 'Mail attachment', 0, 'MailAttachments', NULL, 'MailAttachments', 'AttId'),
         ('SmsQueue', 'Text messages', 1, NULL, 'Sms', 'Sms', 'SmsId'),
         ('Sms', 'Text message', 0, 'SmsQueue', NULL, 'Sms', 'SmsId'),
         ('Notices', 'Notices', 1, NULL, 'Notice', 'Notices', 'NotIdent'),
         ('Notice', 'Notice', 0, 'Notices', NULL, 'Notices', 'NotIdent'),
         ('NoticeUsers', 'Notice recipients', 1, NULL, 'NoticeUser', 'NoticeUsers', 'NoticeUserId'),
         ('NoticeUser', 'Notice recipient', 0, 'NoticeUsers', NULL, 'NoticeUsers', 'NoticeUserId'),
         ('MailPlantillas', 'Mail templates', 1, NULL, 'MailPlantilla', 'MailPlantillas', 'PlantillaId'),
         ('MailPlantilla', 'Mail template', 0, 'MailPlantillas', NULL, 'MailPlantillas', 'PlantillaId');

-- The in-house processes, run by name (by the scheduler among others).
INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('SendMails', 'Send the queued mails', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.CronProcesses', 'SendMails'),
         ('SendSms', 'Send the queued text messages', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.CronProcesses', 'SendSms'),
         ('BuildMailAndNotices', 'Build mails, notices and text messages from the templates', 1, 'OBRIVIA.Processes.dll',
          'OBRIVIA.CronProcesses', 'BuildMailAndNotices'),
         ('Envia_Vcard', 'Send the contact as a vCard', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.VCard', 'Envia_Vcard'),
         ('Envia_Vcalendar', 'Send the task as a meeting request', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Vcalendar',
          'Envia_Vcalendar');
