-- 010: the licence of this installation (AppAccessors.LicenseManager). One row: the installation's id at the licence
-- server (ClientId), the licence key (LicenseId) with the signed licence (LicenseData), the server's signed answer to
-- a request that brought no licence yet (Request), and the activation code that the administrator entered
-- (ActivationCode). The program reads the row with its own SELECT; the counts of users, pseudo users (accounts with no
-- password of their own) and object links (accounts linked to a record) that the licence limits are read from
-- AspNetUsers and UserSettings (008, 014). The signed texts are checked by the program, never here.
CREATE TABLE IF NOT EXISTS Licenses (
  Id int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ClientId varchar(100) NULL,
  LicenseId varchar(100) NULL,
  Request mediumtext NULL,
  LicenseData mediumtext NULL,
  ActivationCode varchar(100) NULL
);

DELIMITER //

-- Stores a licence that the server sent or the administrator pasted, keeping the activation code.
DROP PROCEDURE IF EXISTS Licenses_Save //
CREATE PROCEDURE Licenses_Save(OUT RETURN_VALUE int, IN ClientId varchar(100), IN LicenseId varchar(100),
                               IN LicenseData mediumtext)
BEGIN
  IF EXISTS (SELECT 1 FROM Licenses l) THEN
    UPDATE Licenses l SET l.ClientId = COALESCE(ClientId, l.ClientId), l.LicenseId = LicenseId, l.LicenseData = LicenseData;
  ELSE
    INSERT INTO Licenses (ClientId, LicenseId, LicenseData) VALUES (ClientId, LicenseId, LicenseData);
  END IF;
  SET RETURN_VALUE = 1;
END //

-- Stores the server's answer to a request that brought no licence.
DROP PROCEDURE IF EXISTS Licenses_SaveRequest //
CREATE PROCEDURE Licenses_SaveRequest(OUT RETURN_VALUE int, IN ClientId varchar(100), IN Request mediumtext)
BEGIN
  IF EXISTS (SELECT 1 FROM Licenses l) THEN
    UPDATE Licenses l SET l.ClientId = COALESCE(ClientId, l.ClientId), l.Request = Request;
  ELSE
    INSERT INTO Licenses (ClientId, Request) VALUES (ClientId, Request);
  END IF;
  SET RETURN_VALUE = 1;
END //

-- Stores the activation code that the administrator entered for the licence LicenseId.
DROP PROCEDURE IF EXISTS Licenses_SetActivationCode //
CREATE PROCEDURE Licenses_SetActivationCode(OUT RETURN_VALUE int, IN LicenseId varchar(100),
                                            IN ActivationCode varchar(100))
BEGIN
  UPDATE Licenses l SET l.ActivationCode = ActivationCode WHERE l.LicenseId = LicenseId;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
