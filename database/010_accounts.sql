-- 010: accounts (Register, Confirm, ForgotPassword, ManagePassword, KeycloakAuth, CalendarToken, ContactsToken,
-- MailToken). The OAuth tokens of the users (UserMailTokens, stored by gs_User_Mail_SaveToken: the sign-in token of
-- the OpenID provider, the calendar, contacts and mail tokens), the token endpoints of the mail accounts
-- (MailAccountEndpoints, read by 004's Mails.Processes.getMailUserInfo through MailAccounts_GetTokenSettings), and
-- the en-US labels and messages of the Confirm and ForgotPassword pages.
-- Long texts are mediumtext, not longtext (MySql.Data gives longtext a MaxLength of 0).

-- A token of the user UserId (AspNetUsers.Id) of one account type: OpenId (sign-in), googlecalendar, ContactsWork,
-- ContactsPersonal, or a mail account's TokenType. MailAccountId is '' for a token that belongs to no mail account.
CREATE TABLE IF NOT EXISTS UserMailTokens (
  UserId varchar(128) NOT NULL,
  AccountTypeId varchar(100) NOT NULL,
  MailAccountId varchar(128) NOT NULL DEFAULT '',
  AccessToken mediumtext NOT NULL,
  RefreshToken mediumtext NULL,
  Scopes varchar(2000) NULL,
  ExpirationDate datetime NULL,
  SavedDate datetime NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (UserId, AccountTypeId, MailAccountId)
);

-- How a mail account (MailAccounts.MailAccountEndpointId, 014) gets its token: AccountTypeId M (Microsoft identity
-- platform: {tenant} of TokenEndpoint becomes TenantId, and Scopes are sent) or G (Google); the client registered
-- with the provider; TokenType, the account type its tokens are stored under in UserMailTokens.
CREATE TABLE IF NOT EXISTS MailAccountEndpoints (
  MailAccountEndpointId varchar(256) NOT NULL PRIMARY KEY,
  Description varchar(256) NOT NULL DEFAULT '',
  AccountTypeId varchar(10) NOT NULL,
  TokenEndpoint varchar(1000) NOT NULL,
  TenantId varchar(256) NULL,
  ClientId varchar(256) NOT NULL,
  ClientSecret varchar(1000) NULL,
  Scopes varchar(2000) NULL,
  TokenType varchar(100) NOT NULL
);

DELIMITER //

-- Stores the token, replacing the one of the same user, account type and mail account; a token that comes without a
-- refresh token (or scopes) keeps the stored one.
DROP PROCEDURE IF EXISTS gs_User_Mail_SaveToken //
CREATE PROCEDURE gs_User_Mail_SaveToken(OUT RETURN_VALUE int, IN UserId varchar(128), IN AccountTypeId varchar(100),
                                        IN AccessToken mediumtext, IN RefreshToken mediumtext, IN Scopes varchar(2000),
                                        IN ExpirationDate datetime, IN MailAccountId varchar(128))
BEGIN
  DECLARE AccountKey varchar(128) DEFAULT COALESCE(MailAccountId, '');
  IF EXISTS (SELECT 1 FROM UserMailTokens t
             WHERE t.UserId = UserId AND t.AccountTypeId = AccountTypeId AND t.MailAccountId = AccountKey) THEN
    UPDATE UserMailTokens t
    SET t.AccessToken = AccessToken, t.RefreshToken = COALESCE(RefreshToken, t.RefreshToken),
        t.Scopes = COALESCE(Scopes, t.Scopes), t.ExpirationDate = ExpirationDate, t.SavedDate = NOW()
    WHERE t.UserId = UserId AND t.AccountTypeId = AccountTypeId AND t.MailAccountId = AccountKey;
  ELSE
    INSERT INTO UserMailTokens (UserId, AccountTypeId, MailAccountId, AccessToken, RefreshToken, Scopes, ExpirationDate, SavedDate)
    VALUES (UserId, AccountTypeId, AccountKey, AccessToken, RefreshToken, Scopes, ExpirationDate, NOW());
  END IF;
  SET RETURN_VALUE = 1;
END //

-- The token settings of one mail account; no row when it has no endpoint.
DROP PROCEDURE IF EXISTS MailAccounts_GetTokenSettings //
CREATE PROCEDURE MailAccounts_GetTokenSettings(OUT RETURN_VALUE int, IN MailAccountId varchar(128))
BEGIN
  SELECT m.MailAccountId, e.AccountTypeId, e.TokenEndpoint, e.TenantId, e.ClientId, e.ClientSecret, e.Scopes, e.TokenType
  FROM MailAccounts m JOIN MailAccountEndpoints e ON e.MailAccountEndpointId = m.MailAccountEndpointId
  WHERE m.MailAccountId = MailAccountId;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;

-- Labels of the Confirm and ForgotPassword pages (area Login, beside login1's; Password and SignIn are there), and
-- the messages those pages look up by their English text (area Messages).
INSERT IGNORE INTO Translations (Area, LanguageId, Origin, Translation)
  VALUES ('Login', 'en-US', 'Email', 'E-mail'),
         ('Login', 'en-US', 'ConfirmPassword', 'Confirm the password'),
         ('Login', 'en-US', 'PasswordMismatch', 'The password and its confirmation do not match.'),
         ('Login', 'en-US', 'ConfirmAccount', 'Confirm the account'),
         ('Login', 'en-US', 'AccountConfirmed', 'Your account is confirmed and its password set. You may sign in now.'),
         ('Login', 'en-US', 'SendResetLink', 'Send the reset link'),
         ('Messages', 'en-US', 'The account could not be confirmed: the link is not valid or has expired.',
          'The account could not be confirmed: the link is not valid or has expired.'),
         ('Messages', 'en-US', 'There is no confirmed account with this e-mail address.',
          'There is no confirmed account with this e-mail address.'),
         ('Messages', 'en-US', 'The password does not meet the password rules: use a longer password that mixes uppercase and lowercase letters, digits and symbols.',
          'The password does not meet the password rules: use a longer password that mixes uppercase and lowercase letters, digits and symbols.');
