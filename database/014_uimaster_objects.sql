-- Seed rows of the test process of 004 (SysProcess.Gipe_Test_Add3 in OBRIVIA.Processes.dll) in the catalogue, which
-- 012's files create (so this file loads after them); UI.Test lists and runs it.

INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('Gipe_Test_Add3', 'Adds 3 to a number (test)', 1, 'OBRIVIA.Processes.dll', 'SysProcess', 'Gipe_Test_Add3');

INSERT IGNORE INTO ConfigProcessParams (codigo, par_id, cpar_order, cpar_label, cpar_tp_id)
  VALUES ('Gipe_Test_Add3', 'FirstNumber', 1, 'First number', 'itc_money');
