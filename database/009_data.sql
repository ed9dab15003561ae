-- 009: linked connections. A reference {~Name~} in the SQL of connection ConnectionName is written as the
-- database of connection Name, prefixed with LinkedServerName where a row lists the pair.
CREATE TABLE IF NOT EXISTS LinkedServers (
  ConnectionName varchar(100) NOT NULL,
  RelatedConnection varchar(100) NOT NULL,
  LinkedServerName varchar(100) NOT NULL,
  PRIMARY KEY (ConnectionName, RelatedConnection)
);
