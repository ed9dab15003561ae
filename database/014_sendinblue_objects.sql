-- 004: the SendinBlue process run by name (SendinBlue.vb). The rest of that class are helpers that other processes
-- call; the service itself keeps the data, so there are no tables here.
INSERT INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('SendinBlueHelpDemo', 'Show the SendinBlue email campaigns', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue',
          'HelpDemo')
  ON DUPLICATE KEY UPDATE cpr_file = VALUES(cpr_file), cpr_class_name = VALUES(cpr_class_name),
                          cpr_method_name = VALUES(cpr_method_name);
