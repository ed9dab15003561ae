-- 004's Office 365 processes (Office.vb), run by name.
INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('OfficeAddRedirectURIs', 'Add the Office redirect URI to the application', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'AddRedirectURIs'),
         ('OfficeConsent', 'Ask the user for consent to the Office contacts or calendar', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'GetConsent'),
         ('CountOfficeContacts', 'Count the Office contacts', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'CountOfficeContacts'),
         ('GetOfficeContacts', 'Read the Office contacts', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'GetOfficeContacts'),
         ('SendOfficeContacts', 'Send up to 20 contacts to Office', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'SendOfficeContacts'),
         ('DeleteOfficeContacts', 'Delete up to 20 contacts from Office', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'DeleteOfficeContacts'),
         ('GetOfficeCalendar', 'Read the Office calendar events', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'GetOfficeCalendar'),
         ('SendOfficeEvents', 'Send up to 20 events to the Office calendar', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'SendOfficeEvents'),
         ('DeleteOfficeEvents', 'Delete up to 20 events from the Office calendar', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Office', 'DeleteOfficeEvents');
