-- Test database for 003 and 005 on the local MariaDB server (.ci/run loads it).
CREATE DATABASE IF NOT EXISTS braranex_test;
CREATE USER IF NOT EXISTS 'braranex'@'localhost' IDENTIFIED BY 'braranex';
GRANT ALL ON braranex_test.* TO 'braranex'@'localhost';
CREATE TABLE IF NOT EXISTS braranex_test.LockRecord (
  ObretorTable VARCHAR(64) NOT NULL,
  chiave_record VARCHAR(128) NOT NULL,
  LockDateTime DATETIME,
  numLogico INT,
  ClientUserPc VARCHAR(64),
  ClientPid BIGINT,
  ClientApplicationUser VARCHAR(64),
  ServerInfo VARCHAR(255),
  ServerThreadId BIGINT,
  PRIMARY KEY (ObretorTable, chiave_record)
);
