-- 010: sign-in (login1.aspx, LoginService.asmx). The log of sign-in attempts (LoginLog, written by LoginLog_Save
-- after every attempt), the addresses that the users of an IP group may sign in from (IPGroups, checked by
-- IPGroups_CheckUser after a successful sign-in), the unlocking of a user (Security_UnlockUser), the users as a
-- configured object sees them (UsersView), and the labels of the login page.

-- One row per sign-in attempt. ResultCode: 1 success, 0 failure, -1 locked out, 2 needs verification.
CREATE TABLE IF NOT EXISTS LoginLog (
  LoginLogId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  UserName varchar(256) NULL,
  IPAddress varchar(45) NULL,
  Browser varchar(100) NULL,
  Language varchar(50) NULL,
  Success tinyint(1) NOT NULL DEFAULT 0,
  ResultCode int NOT NULL DEFAULT 0,
  LoginDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY LoginLogUser (UserName)
);

-- The addresses of an IP group (AspNetUsers.IPGroup). IPAddress is one address (127.0.0.1) or a LIKE pattern
-- (192.168.1.%). A user with no IP group may sign in from anywhere.
CREATE TABLE IF NOT EXISTS IPGroups (
  IPGroup varchar(256) NOT NULL,
  IPAddress varchar(45) NOT NULL,
  PRIMARY KEY (IPGroup, IPAddress)
);

-- The users as the configured object User (and its collection Users) reads and writes them: the identity row,
-- keyed by UserId.
CREATE OR REPLACE VIEW UsersView AS
  SELECT u.Id AS UserId, u.UserName, u.Email, u.EmailConfirmed, u.PhoneNumber, u.Name, u.SurName, u.NickName,
         u.Avatar, u.ProfileName, u.RoleId, u.Reference, u.SubReference, u.CultureId, u.IPGroup, u.MustChangePassword
  FROM AspNetUsers u;

DELIMITER //

-- Logs one attempt. IPLocked comes back 1 when the address has a lockout in force (014's IPLockout), so that the
-- program drops its cached list of lockouts and the new lockout takes effect.
DROP PROCEDURE IF EXISTS LoginLog_Save //
CREATE PROCEDURE LoginLog_Save(OUT RETURN_VALUE int, IN UserName varchar(256), IN IPAddress varchar(45),
                               IN Browser varchar(256), IN Language varchar(256), IN Success tinyint(1),
                               IN ResultCode int, OUT IPLocked tinyint(1))
BEGIN
  INSERT INTO LoginLog (UserName, IPAddress, Browser, Language, Success, ResultCode, LoginDate)
  VALUES (UserName, IPAddress, LEFT(Browser, 100), LEFT(Language, 50), COALESCE(Success, 0), COALESCE(ResultCode, 0), NOW());
  SET IPLocked = EXISTS (SELECT 1 FROM IPLockout l
                         WHERE l.IPAddress = IPAddress AND l.LockoutStart <= NOW()
                           AND (l.LockoutExpiry IS NULL OR l.LockoutExpiry >= NOW()));
  SET RETURN_VALUE = 1;
END //

-- One row when the user may sign in from the address: the user has no IP group, or the address is one of the
-- group's. No row: refused.
DROP PROCEDURE IF EXISTS IPGroups_CheckUser //
CREATE PROCEDURE IPGroups_CheckUser(OUT RETURN_VALUE int, IN UserName varchar(256), IN IPAddress varchar(45))
BEGIN
  SELECT u.Id AS UserId, u.IPGroup
  FROM AspNetUsers u
  WHERE u.UserName = UserName
    AND (COALESCE(u.IPGroup, '') = ''
         OR EXISTS (SELECT 1 FROM IPGroups g WHERE g.IPGroup = u.IPGroup AND IPAddress LIKE g.IPAddress));
  SET RETURN_VALUE = 1;
END //

-- Unlocks a user: the application's lock (014's UserSettings) and the identity's lockout after failed attempts.
DROP PROCEDURE IF EXISTS Security_UnlockUser //
CREATE PROCEDURE Security_UnlockUser(OUT RETURN_VALUE int, IN UserId varchar(128))
BEGIN
  UPDATE UserSettings s SET s.IsLocked = 0 WHERE s.UserId = UserId;
  UPDATE AspNetUsers u SET u.LockoutEndDateUtc = NULL, u.AccessFailedCount = 0 WHERE u.Id = UserId;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;

-- The labels of the login page in the default culture (setting DefaultCulture), by the key of each field
-- (area Login of 002's translations); other languages are added as rows of the same keys.
INSERT IGNORE INTO Translations (Area, LanguageId, Origin, Translation)
  VALUES ('Login', 'en-US', 'UserName', 'User name'),
         ('Login', 'en-US', 'Password', 'Password'),
         ('Login', 'en-US', 'SignIn', 'Sign in'),
         ('Login', 'en-US', 'RememberMe', 'Remember me'),
         ('Login', 'en-US', 'ForgotPassword', 'Forgot your password?');
