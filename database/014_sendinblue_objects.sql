-- 004: the SendinBlue processes run by name (SendinBlue.vb): HelpDemo, and each helper of the API under its own name.
-- The service itself keeps the data, so there are no tables here.
INSERT INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('SendinBlueHelpDemo', 'Show the SendinBlue email campaigns', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue',
          'HelpDemo'),
         ('GetContacts', 'SendinBlue: read the contacts', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'GetContacts'),
         ('CreateOrUpdateContact', 'SendinBlue: create or update a contact', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'CreateOrUpdateContact'),
         ('DeleteContact', 'SendinBlue: delete a contact', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'DeleteContact'),
         ('GetTemplates', 'SendinBlue: read the templates', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'GetTemplates'),
         ('GetLists', 'SendinBlue: read the lists', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'GetLists'),
         ('CreateList', 'SendinBlue: create a list', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'CreateList'),
         ('UpdateList', 'SendinBlue: update a list', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'UpdateList'),
         ('DeleteList', 'SendinBlue: delete a list', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'DeleteList'),
         ('AddContactsToList', 'SendinBlue: add contacts to a list', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'AddContactsToList'),
         ('DeleteContactsFromList', 'SendinBlue: remove contacts from a list', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'DeleteContactsFromList'),
         ('GetContactAttributes', 'SendinBlue: read the contact attributes', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'GetContactAttributes'),
         ('CreateContactAttribute', 'SendinBlue: create a contact attribute', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'CreateContactAttribute'),
         ('GetSenders', 'SendinBlue: read the senders', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'GetSenders'),
         ('GetEmailCampaigns', 'SendinBlue: read the email campaigns', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'GetEmailCampaigns'),
         ('GetEmailCampaignsReport', 'SendinBlue: read the report of an email campaign', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'GetEmailCampaignsReport'),
         ('CreateEmailCampaign', 'SendinBlue: create an email campaign', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'CreateEmailCampaign'),
         ('UpdateEmailCampaign', 'SendinBlue: update an email campaign', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'UpdateEmailCampaign'),
         ('UpdateEmailCampaignStatus', 'SendinBlue: change the status of an email campaign', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'UpdateEmailCampaignStatus'),
         ('EmailCampaignSendNow', 'SendinBlue: send an email campaign now', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'EmailCampaignSendNow'),
         ('DeleteEmailCampaign', 'SendinBlue: delete an email campaign', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'DeleteEmailCampaign'),
         ('SendEmailCampaignReport', 'SendinBlue: send the report of an email campaign', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'SendEmailCampaignReport'),
         ('SendTransactionalEmail', 'SendinBlue: send a transactional email', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', 'SendTransactionalEmail')
  ON DUPLICATE KEY UPDATE cpr_file = VALUES(cpr_file), cpr_class_name = VALUES(cpr_class_name),
                          cpr_method_name = VALUES(cpr_method_name);
