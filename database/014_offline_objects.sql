-- Seed rows of 004's offline synchronization in the catalogue, which 012's files create (so this file loads after them).

-- The objects that the synchronization reads and writes: the app (its data definition process), the
-- synchronizations and their pages, and the image settings of an app's objects (a collection whose name is the
-- start of its where by app).
INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, ConnStringId, KeyFields) VALUES
  ('sysOfflineApps', 'Mobile apps', 1, NULL, 'sysOfflineApp', 'sysOfflineApps', 'ApplicationServices', 'AppName'),
  ('sysOfflineApp', 'Mobile app', 0, 'sysOfflineApps', NULL, 'sysOfflineApps', 'ApplicationServices', 'AppName'),
  ('sysOfflineSyncs', 'Synchronizations', 1, NULL, 'sysOfflineSync', 'sysOfflineSync', 'ApplicationServices', 'SyncId'),
  ('sysOfflineSync', 'Synchronization', 0, 'sysOfflineSyncs', NULL, 'sysOfflineSync', 'ApplicationServices', 'SyncId'),
  ('sysOfflineSyncTables', 'Synchronized pages', 1, NULL, 'sysOfflineSyncTable', 'sysOfflineSyncTables', 'ApplicationServices', 'SyncId|TableName|PageNumber|Operation'),
  ('sysOfflineSyncTable', 'Synchronized page', 0, 'sysOfflineSyncTables', NULL, 'sysOfflineSyncTables', 'ApplicationServices', 'SyncId|TableName|PageNumber|Operation'),
  ('AppName = ''', 'Image settings of the mobile apps', 1, NULL, 'sysOfflineImageConfig', 'sysOfflineImagesConfig', 'ApplicationServices', 'Id'),
  ('sysOfflineImageConfig', 'Image setting of a mobile app', 0, 'AppName = ''', NULL, 'sysOfflineImagesConfig', 'ApplicationServices', 'Id');
INSERT IGNORE INTO ConfigObjectRelations (ParentName, ObjectName, Relation) VALUES ('sysOfflineSync', 'sysOfflineSyncTables', 'SyncId = SyncId');
INSERT IGNORE INTO ConfigObjectViews (ObjectName, ViewName, Description, ConnStringId, `SQL`, IsDefault) VALUES
  ('sysOfflineImageConfig', 'All', 'All', 'ApplicationServices', 'SELECT Id, AppName, ObjectName, ImageClassId, MaxWidth, MaxHeight FROM sysOfflineImagesConfig', 1);

-- The processes of Offline that the mobile apps run by name (process name = method name).
INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name) VALUES
  ('sysOfflineSendTable', 'Receive a page of a table of a synchronization', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'sysOfflineSendTable'),
  ('GetAppConfig', 'Read the configuration of the mobile app', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'GetAppConfig'),
  ('SyncDataCollection', 'Apply the synchronizations', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'SyncDataCollection'),
  ('SyncData', 'Apply the synchronization', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'SyncData'),
  ('GetAPPDataSchema', 'Read the data schema of the mobile app', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'GetAPPDataSchema'),
  ('SendAllPushMessages', 'Send the pending push messages', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'SendAllPushMessages'),
  ('SendPushMessage', 'Send a push message to a device', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'SendPushMessage'),
  ('GetAPPFileResource', 'Read a file resource of the mobile app', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'GetAPPFileResource'),
  ('SetRecognitionImage', 'Save an image for recognition', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'SetRecognitionImage'),
  ('SendLocationData', 'Save the locations of a device', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'SendLocationData'),
  ('SetDefaultJSFunction', 'Enable the app form''s script and give it the default one for its file', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', 'SetDefaultJSFunction');
