-- 003: the saved searches that the search box runs over the objects (OBRIVIA.Filtering.Search). A saved search is
-- a search of the object catalogue (ConfigObjectSearches, 012_objects.sql, with its properties in
-- ConfigObjectSearchProperties) taken up here with its icon and whether it is on for users who have not said
-- otherwise; SearchClause keeps the clause that the program builds from the search's properties on first use, with
-- a marker where the text searched for goes. Each user keeps the order of the searches and whether each is on.
-- The program loads the result sets into a DataSet that takes the key columns of the rows as the table's primary
-- key: each result set keeps the key columns of its own table only. Long texts are mediumtext.
CREATE TABLE IF NOT EXISTS SearchCriterias (
  SearchId varchar(100) NOT NULL PRIMARY KEY,
  IconClass varchar(256) NULL,
  EnableByDefault tinyint(1) NOT NULL DEFAULT 1,
  SearchClause mediumtext NULL
);

-- A user's order of the saved searches (blank: after the ordered ones, by name) and whether each is on (blank: the
-- search's EnableByDefault).
CREATE TABLE IF NOT EXISTS UserSearchCriterias (
  UserId varchar(128) NOT NULL,
  SearchId varchar(100) NOT NULL,
  SearchOrder int NULL,
  Active tinyint(1) NULL,
  PRIMARY KEY (UserId, SearchId)
);

DELIMITER //

-- With SearchId: that saved search. Without: the searches that are on for the user, of the collection ObjectName
-- (blank: of every object), in the user's order. Then the properties of those searches.
DROP PROCEDURE IF EXISTS SearchCriterias_Load //
CREATE PROCEDURE SearchCriterias_Load(OUT RETURN_VALUE int, IN UserId varchar(128), IN ObjectName varchar(128),
                                      IN SearchId varchar(100))
BEGIN
  SELECT s.SearchId, s.ObjectName, s.SearchName AS Descrip, c.IconClass, c.EnableByDefault, c.SearchClause
  FROM SearchCriterias c
  JOIN ConfigObjectSearches s ON s.SearchId = c.SearchId
  LEFT JOIN UserSearchCriterias u ON u.SearchId = c.SearchId AND u.UserId = UserId
  WHERE (SearchId IS NOT NULL AND c.SearchId = SearchId)
     OR (SearchId IS NULL AND (IFNULL(ObjectName, '') = '' OR s.ObjectName = ObjectName)
         AND IFNULL(u.Active, c.EnableByDefault) = 1)
  ORDER BY IFNULL(u.SearchOrder, 2147483647), s.SearchName, s.SearchId;
  SELECT p.SearchId, p.ObjectName, p.PropertyName, p.ObjectPath
  FROM ConfigObjectSearchProperties p
  JOIN SearchCriterias c ON c.SearchId = p.SearchId
  JOIN ConfigObjectSearches s ON s.SearchId = c.SearchId
  WHERE (SearchId IS NOT NULL AND c.SearchId = SearchId)
     OR (SearchId IS NULL AND (IFNULL(ObjectName, '') = '' OR s.ObjectName = ObjectName))
  ORDER BY p.SearchId, p.PropertyOrder, p.PropertyName;
  SET RETURN_VALUE = 1;
END //

-- Every saved search, in the user's order, with whether it is on for the user.
DROP PROCEDURE IF EXISTS SearchCriterias_LoadSettings //
CREATE PROCEDURE SearchCriterias_LoadSettings(OUT RETURN_VALUE int, IN UserId varchar(128))
BEGIN
  SELECT s.SearchId, s.ObjectName, s.SearchName AS Descrip, c.IconClass,
         IFNULL(u.Active, c.EnableByDefault) AS Active
  FROM SearchCriterias c
  JOIN ConfigObjectSearches s ON s.SearchId = c.SearchId
  LEFT JOIN UserSearchCriterias u ON u.SearchId = c.SearchId AND u.UserId = UserId
  ORDER BY IFNULL(u.SearchOrder, 2147483647), s.SearchName, s.SearchId;
  SET RETURN_VALUE = 1;
END //

-- The user's order of the searches: OrderedObjects is a JSON array of rows whose Key is a SearchId, in order.
DROP PROCEDURE IF EXISTS SearchCriterias_SaveOrder //
CREATE PROCEDURE SearchCriterias_SaveOrder(OUT RETURN_VALUE int, IN UserId varchar(128), IN OrderedObjects mediumtext)
BEGIN
  INSERT INTO UserSearchCriterias (UserId, SearchId, SearchOrder)
  SELECT UserId, j.SearchId, j.SearchOrder
  FROM JSON_TABLE(OrderedObjects, '$[*]' COLUMNS (SearchOrder FOR ORDINALITY, SearchId varchar(100) PATH '$.Key')) j
  ON DUPLICATE KEY UPDATE UserSearchCriterias.SearchOrder = VALUES(SearchOrder);
  SET RETURN_VALUE = 1;
END //

-- Whether a search is on for the user.
DROP PROCEDURE IF EXISTS SearchCriterias_SaveCheck //
CREATE PROCEDURE SearchCriterias_SaveCheck(OUT RETURN_VALUE int, IN UserId varchar(128), IN SearchId varchar(100),
                                           IN Active tinyint(1))
BEGIN
  INSERT INTO UserSearchCriterias (UserId, SearchId, Active) VALUES (UserId, SearchId, Active)
  ON DUPLICATE KEY UPDATE UserSearchCriterias.Active = Active;
  SET RETURN_VALUE = 1;
END //

-- Keeps the clause built for a search.
DROP PROCEDURE IF EXISTS SearchCriterias_SaveClause //
CREATE PROCEDURE SearchCriterias_SaveClause(OUT RETURN_VALUE int, IN SearchId varchar(100), IN SearchClause mediumtext)
BEGIN
  UPDATE SearchCriterias c SET c.SearchClause = SearchClause WHERE c.SearchId = SearchId;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
