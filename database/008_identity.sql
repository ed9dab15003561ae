-- 008: ASP.NET Identity 2 tables with the user columns the application adds, the token table, the password
-- rules, the application's users and the global configuration.
CREATE TABLE IF NOT EXISTS AspNetUsers (
  Id varchar(128) NOT NULL PRIMARY KEY,
  Email varchar(256) NULL,
  EmailConfirmed bit(1) NOT NULL DEFAULT 0,
  PasswordHash longtext NULL,
  SecurityStamp longtext NULL,
  PhoneNumber longtext NULL,
  PhoneNumberConfirmed bit(1) NOT NULL DEFAULT 0,
  TwoFactorEnabled bit(1) NOT NULL DEFAULT 0,
  LockoutEndDateUtc datetime NULL,
  LockoutEnabled bit(1) NOT NULL DEFAULT 0,
  AccessFailedCount int NOT NULL DEFAULT 0,
  UserName varchar(256) NOT NULL,
  IPGroup varchar(256) NULL,
  Reference varchar(256) NULL,
  SubReference varchar(256) NULL,
  ProfileName varchar(256) NULL,
  Avatar longtext NULL,
  Name varchar(256) NULL,
  SurName varchar(256) NULL,
  NickName varchar(256) NULL,
  RoleId varchar(128) NULL,
  CultureId varchar(20) NULL,
  MustChangePassword bit(1) NOT NULL DEFAULT 0,
  UNIQUE KEY UserNameIndex (UserName)
);

CREATE TABLE IF NOT EXISTS AspNetRoles (
  Id varchar(128) NOT NULL PRIMARY KEY,
  Name varchar(256) NOT NULL,
  UNIQUE KEY RoleNameIndex (Name)
);

CREATE TABLE IF NOT EXISTS AspNetUserRoles (
  UserId varchar(128) NOT NULL,
  RoleId varchar(128) NOT NULL,
  PRIMARY KEY (UserId, RoleId),
  FOREIGN KEY (UserId) REFERENCES AspNetUsers (Id) ON DELETE CASCADE,
  FOREIGN KEY (RoleId) REFERENCES AspNetRoles (Id) ON DELETE CASCADE
);

CREATE TABLE IF NOT EXISTS AspNetUserClaims (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  UserId varchar(128) NOT NULL,
  ClaimType longtext NULL,
  ClaimValue longtext NULL,
  FOREIGN KEY (UserId) REFERENCES AspNetUsers (Id) ON DELETE CASCADE
);

CREATE TABLE IF NOT EXISTS AspNetUserLogins (
  LoginProvider varchar(128) NOT NULL,
  ProviderKey varchar(128) NOT NULL,
  UserId varchar(128) NOT NULL,
  PRIMARY KEY (LoginProvider, ProviderKey, UserId),
  FOREIGN KEY (UserId) REFERENCES AspNetUsers (Id) ON DELETE CASCADE
);

CREATE TABLE IF NOT EXISTS AspNetUsers_Tokens (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  UserId varchar(128) NOT NULL,
  TokenType varchar(50) NOT NULL,
  AccessToken mediumtext NOT NULL,
  RefreshToken varchar(128) NULL,
  RefreshData mediumtext NULL,
  Scope varchar(256) NULL,
  ExpiryDate datetime NOT NULL,
  InsertedDate datetime NOT NULL,
  AppName varchar(256) NULL
);
-- MySql.Data gives a longtext column of utf8mb4 the size 0, and the DataSet that getAllTokens loads the tokens into
-- refuses every longer value: a database made before keeps its tokens readable with mediumtext.
ALTER TABLE AspNetUsers_Tokens MODIFY AccessToken mediumtext NOT NULL, MODIFY RefreshData mediumtext NULL;

DROP PROCEDURE IF EXISTS AspNetUsers_Tokens_SelectAll;
CREATE PROCEDURE AspNetUsers_Tokens_SelectAll()
  SELECT UserId, TokenType, AccessToken, RefreshToken, RefreshData, Scope, ExpiryDate, InsertedDate, AppName
  FROM AspNetUsers_Tokens WHERE ExpiryDate > NOW();

CREATE TABLE IF NOT EXISTS PasswordValidator_WebApi (
  RuleName varchar(50) NOT NULL PRIMARY KEY,
  RuleValue varchar(50) NULL
);

CREATE TABLE IF NOT EXISTS Users (
  UserName varchar(256) NOT NULL PRIMARY KEY,
  Password varchar(256) NULL
);

CREATE TABLE IF NOT EXISTS GlobalConfig (
  ConfigKey varchar(100) NOT NULL PRIMARY KEY,
  ConfigValue varchar(4000) NULL
);

INSERT IGNORE INTO GlobalConfig (ConfigKey, ConfigValue) VALUES ('esetcode', '');

-- The administrator (password Admin#2026, see README), also listed among the application's users.
INSERT IGNORE INTO AspNetUsers (Id, Email, EmailConfirmed, PasswordHash, SecurityStamp, LockoutEnabled, UserName, Name, CultureId)
VALUES ('00000000-0000-0000-0000-000000000001', 'admin@localhost', 1,
        'AAABAgMEBQYHCAkKCwwNDg8smG0N2AHwioZhGiSzV/PDFYTChtcKla0ISiDh2BFe2A==',
        '5f1c7a52-3d1e-4c56-9a4e-0d3b8f2a6c11', 1, 'admin', 'Administrator', 'en-US');
INSERT IGNORE INTO Users (UserName) VALUES ('admin');
