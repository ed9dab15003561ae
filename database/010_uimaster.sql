-- 010: the server-side tests that TestController lists and runs (UI.Test): the test processes of the catalogue
-- (ConfigProcesses, 012_processes.sql), dll processes (cpr_tp_id 1) whose method is a test (its name holds _Test_).
-- TestId is the process that ExecuteTest runs; TestName and ClassName are its method and class.
-- The master tables (UI.MasterTable) use 005's MasterTables and 014's SecurityMasterTables as they are.

DELIMITER //

DROP PROCEDURE IF EXISTS Tests_Get //
CREATE PROCEDURE Tests_Get(OUT RETURN_VALUE int)
BEGIN
  SELECT p.codigo AS TestId, p.cpr_method_name AS TestName, p.cpr_class_name AS ClassName, p.cpr_descrip AS Descrip
  FROM ConfigProcesses p
  WHERE p.cpr_tp_id = 1 AND p.cpr_method_name LIKE '%\_Test\_%'
  ORDER BY p.codigo;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
