-- 010: the reports' settings as a configured object (Reports.aspx reads a report's mode and Excel clean-up from it),
-- with its collection as the Web API description needs, here because ConfigReports and ConfigObjects are created by
-- 012's files, which load after 010's. ClearEmptyColumns and ClearEmptyRows: the report's Excel export goes without
-- its empty columns, rows (011's ClearEmptyColumnsRows).

ALTER TABLE ConfigReports ADD COLUMN IF NOT EXISTS ClearEmptyColumns tinyint(1) NOT NULL DEFAULT 0,
                          ADD COLUMN IF NOT EXISTS ClearEmptyRows tinyint(1) NOT NULL DEFAULT 0;

INSERT INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, ConnStringId, KeyFields,
                           Configuration)
  VALUES ('ConfigReports', 'Reports', 1, NULL, 'ConfigReport', 'ConfigReports', 'ApplicationServices', 'ReportName', 1),
         ('ConfigReport', 'Report', 0, 'ConfigReports', NULL, 'ConfigReports', 'ApplicationServices', 'ReportName', 1)
  ON DUPLICATE KEY UPDATE ParentName = VALUES(ParentName);
