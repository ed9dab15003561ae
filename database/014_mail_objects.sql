-- 004: the objects and processes of the in-house processes of CronProcesses (their tables are in 004_mail.sql),
-- here because ConfigObjects and ConfigProcesses are created by 012's files, which load after 004's.

-- The objects that BuildMailAndNotices writes the queues and notices through, and the templates it runs on.
INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, KeyFields)
  VALUES ('Mail', 'Mail', 0, NULL, NULL, 'Mails', 'MailId'),
         ('MailAttachment', 'Mail attachment', 0, NULL, NULL, 'MailAttachments', 'AttId'),
         ('Sms', 'Text message', 0, NULL, NULL, 'Sms', 'SmsId'),
         ('Notice', 'Notice', 0, NULL, NULL, 'Notices', 'NotIdent'),
         ('NoticeUser', 'Notice recipient', 0, NULL, NULL, 'NoticeUsers', 'NoticeUserId'),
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
