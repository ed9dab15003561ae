-- 004: the objects and processes of the scheduler, the notices, the Excel imports and the structures (their tables are
-- in 004_quartz.sql), here because ConfigObjects and ConfigProcesses are created by 012's files, which load after 004's.

-- The jobs, written through JobScheduler (which schedules them again), and their schedules, written through
-- CronProcesses (which checks the expression); the import definitions that SysImports reads.
INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, ConnStringId,
                                  KeyFields, InsertType, UpdateType, DeleteType, InsertProcessName, UpdateProcessName,
                                  DeleteProcessName)
  VALUES ('Jobs', 'Jobs', 1, NULL, 'Job', 'Jobs', 'ApplicationServices', 'JobId', 'standard', 'standard', 'standard', NULL, NULL, NULL),
         ('Job', 'Job', 0, 'Jobs', NULL, 'Jobs', 'ApplicationServices', 'JobId', 'dllprocess', 'dllprocess', 'dllprocess',
          'InsertJob', 'UpdateJob', 'DeleteJob'),
         ('CronTriggers', 'Schedules', 1, NULL, 'CronTrigger', 'CronTriggers', 'ApplicationServices', 'CronTriggerId', 'standard',
          'standard', 'standard', NULL, NULL, NULL),
         ('CronTrigger', 'Schedule', 0, 'CronTriggers', NULL, 'CronTriggers', 'ApplicationServices', 'CronTriggerId', 'dllprocess',
          'dllprocess', 'standard', 'InsertCronTrigger', 'UpdateCronTrigger', NULL),
         ('SysImports', 'Imports', 1, NULL, 'SysImport', 'SysImports', 'ApplicationServices', 'ImportId', 'standard', 'standard',
          'standard', NULL, NULL, NULL),
         ('SysImport', 'Import', 0, 'SysImports', NULL, 'SysImports', 'ApplicationServices', 'ImportId', 'standard', 'standard', 'standard',
          NULL, NULL, NULL);

INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('InsertJob', 'Add the job and schedule the jobs again', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.QuartzSheduler.JobScheduler', 'InsertJob'),
         ('UpdateJob', 'Save the job and schedule the jobs again', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.QuartzSheduler.JobScheduler', 'UpdateJob'),
         ('DeleteJob', 'Delete the job and take it off the schedule', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.QuartzSheduler.JobScheduler', 'DeleteJob'),
         ('TriggerJob', 'Run the job now', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.QuartzSheduler.JobScheduler', 'TriggerJob'),
         ('InsertCronTrigger', 'Add the schedule if its expression is valid', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.CronProcesses', 'InsertCronTrigger'),
         ('UpdateCronTrigger', 'Save the schedule if its expression is valid', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.CronProcesses', 'UpdateCronTrigger'),
         ('UpdateNoticeBadge', 'Show the online users how many notices they have not seen', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Notices', 'UpdateNoticeBadge'),
         ('GetImportSettings', 'Import the file', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SysImports', 'GetImportSettings'),
         ('DownloadTemplate', 'Download the import''s template', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.SysImports', 'DownloadTemplate'),
         ('InstallStructure', 'Install the structure with those it needs', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.StructuresObjects', 'CreateObject');
