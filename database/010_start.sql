-- 010: the origins that the Web API accepts from other sites (CORS), read once by the OWIN start (Startup.vb) when
-- the Web API is on and the setting of allowed origins is not '*'. Each row is one origin as the browser sends it
-- (scheme, host and port, e.g. http://127.0.0.1:8080); a row '*' allows every origin. The origins of the setting
-- (separated by ';') are added to these rows. Changes take effect at the next start.
CREATE TABLE IF NOT EXISTS CorsOrigins (
  Origin varchar(256) NOT NULL PRIMARY KEY
);

DELIMITER //

DROP PROCEDURE IF EXISTS CorsOrigins_Get //
CREATE PROCEDURE CorsOrigins_Get(OUT RETURN_VALUE int)
BEGIN
  SELECT o.Origin FROM CorsOrigins o ORDER BY o.Origin;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
