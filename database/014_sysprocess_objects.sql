-- Seed rows of 004's admin processes in the catalogue, which 012's files create (so this file loads after them).

INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, ConnStringId, KeyFields,
                                  Configuration)
  VALUES ('SysSettings', 'System settings', 1, NULL, 'SysSetting', 'SysSettings', 'ApplicationServices', 'SettingName|Id|AppsName', 1),
         ('SysSetting', 'System setting', 0, 'SysSettings', NULL, 'SysSettings', 'ApplicationServices', 'SettingName|Id|AppsName', 1),
         ('PowerBIReports', 'Power BI reports', 1, NULL, 'PowerBIReport', 'PowerBIReports', 'ApplicationServices', 'ReportName', 1),
         ('PowerBIReport', 'Power BI report', 0, 'PowerBIReports', NULL, 'PowerBIReports', 'ApplicationServices', 'ReportName', 1),
         ('ConfigProcessParams', 'Process parameters', 1, NULL, 'ConfigProcessParam', 'ConfigProcessParams', 'ApplicationServices', 'codigo|par_id', 1),
         ('ConfigProcessParam', 'Process parameter', 0, 'ConfigProcessParams', NULL, 'ConfigProcessParams', 'ApplicationServices', 'codigo|par_id', 1);
