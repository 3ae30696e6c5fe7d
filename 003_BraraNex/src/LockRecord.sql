-- Table of SqlUtl_c's record locks (LockRecord, UnLockRecord, UnLockRecordsByPid), to be loaded
-- into the MySQL database the caller's connection string names: mysql <database> < LockRecord.sql
CREATE TABLE IF NOT EXISTS LockRecord (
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
