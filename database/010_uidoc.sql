-- Documents, files and images of the UI (010 DocumentManager, ImageManager; 004 OBRIVIA.UI): the document categories
-- (of one object, or of every object when ObjectName is NULL), the classes of images, and each user's tokens of the
-- cloud drive (DocumentManager.GetDriveAccount / GetDriveToken). The documents and images themselves are in
-- ObjectDocuments, ObjectImages and ObjectRecognitionImages (004_offline.sql).
CREATE TABLE IF NOT EXISTS DocumentCategories (
  CategoryId varchar(50) NOT NULL PRIMARY KEY,
  ObjectName varchar(128) NULL,
  Name varchar(256) NOT NULL,
  OrderNumber int NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS ImageClasses (
  ImageClassId varchar(50) NOT NULL PRIMARY KEY,
  Name varchar(256) NOT NULL
);

CREATE TABLE IF NOT EXISTS DriveTokens (
  UserName varchar(256) NOT NULL PRIMARY KEY,
  AccessToken varchar(2000) NOT NULL,
  RefreshToken varchar(2000) NULL,
  ExpirationDate datetime NOT NULL
);
