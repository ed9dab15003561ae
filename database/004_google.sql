-- 004: Google (Google.vb). The users' Google tokens are kept in 010's UserMailTokens under the account types
-- googlecontacts and googlecalendar (010_accounts.sql); here the procedure that stores a renewed token and the
-- calendar each user's events go to (read before asking Google's calendar list again).

CREATE TABLE IF NOT EXISTS UserGoogleCalendars (
  UserId varchar(128) NOT NULL PRIMARY KEY,
  CalendarId varchar(255) NOT NULL
);

DELIMITER //

-- Stores a renewed Google token of the user, as 010's pages store the first one (gs_User_Mail_SaveToken).
DROP PROCEDURE IF EXISTS usp_write_googletoken //
CREATE PROCEDURE usp_write_googletoken(OUT RETURN_VALUE int, IN UserId varchar(128), IN AccountTypeId varchar(100),
                                       IN AccessToken mediumtext, IN RefreshToken mediumtext, IN Scopes varchar(2000),
                                       IN ExpirationDate datetime, IN MailAccountId varchar(128))
BEGIN
  CALL gs_User_Mail_SaveToken(RETURN_VALUE, UserId, AccountTypeId, AccessToken, RefreshToken, Scopes, ExpirationDate,
                              MailAccountId);
END //

DELIMITER ;
