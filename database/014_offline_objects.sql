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
