-- 004: the Google processes (Google.vb), run by name; here because ConfigProcesses is created by 012's files.
INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('GoogleGetConsent', 'Link the Google account (contacts or calendar)', 1, 'OBRIVIA.Processes.dll',
          'OBRIVIA.Google', 'GetConsent'),
         ('GetGoogleContacts', 'Show the Google contacts', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Google',
          'GetGoogleContacts'),
         ('GetGoogleContact', 'Read one Google contact', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Google', 'GetGoogleContact'),
         ('CreateContactsToGoogleApi', 'Create contacts in Google', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Google',
          'CreateContactsToGoogleApi'),
         ('UpdateContactsToGoogleApi', 'Update contacts in Google', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Google',
          'UpdateContactsToGoogleApi'),
         ('DeleteContactsToGoogleApi', 'Delete contacts in Google', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Google',
          'DeleteContactsToGoogleApi'),
         ('GetGoogleCalendar', 'Show the Google calendar', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Google',
          'GetGoogleCalendar'),
         ('GetGoogleCalendarId', 'Find the Google calendar of the user', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Google',
          'GetCalendarId'),
         ('SendEventsToGoogleApi', 'Send events to the Google calendar', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Google',
          'SendEventsToGoogleApi');
