-- 002: translations of the user interface, one row a text, area and language; empty rows wait for the
-- machine translation.
CREATE TABLE IF NOT EXISTS Translations (
  TranslationId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Area varchar(50) NOT NULL,
  LanguageId varchar(20) NOT NULL,
  Origin varchar(500) NOT NULL,
  Translation text NULL,
  OriginId int NOT NULL DEFAULT 0,
  UNIQUE KEY TranslationKey (Area, LanguageId, Origin)
);

-- Adds for a language an empty row for each text that another language has (of one origin, or of all for 0).
DROP PROCEDURE IF EXISTS Translations_AddLanguage;
CREATE PROCEDURE Translations_AddLanguage(IN LanguageId varchar(20), IN OriginId int)
  INSERT IGNORE INTO Translations (Area, LanguageId, Origin, Translation, OriginId)
  SELECT DISTINCT t.Area, LanguageId, t.Origin, NULL, t.OriginId
  FROM Translations t
  WHERE t.LanguageId <> LanguageId AND (OriginId = 0 OR t.OriginId = OriginId);

-- Saves the translations of a batch, given as a JSON array of rows with TranslationId and Translation.
DROP PROCEDURE IF EXISTS Translations_Save;
CREATE PROCEDURE Translations_Save(IN Translations longtext)
  UPDATE Translations t
  JOIN JSON_TABLE(Translations, '$[*]' COLUMNS (TranslationId int PATH '$.TranslationId', Translation text PATH '$.Translation')) j
    ON j.TranslationId = t.TranslationId
  SET t.Translation = j.Translation;
