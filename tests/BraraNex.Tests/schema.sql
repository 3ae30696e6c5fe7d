-- Test database and user for 003 and 005 on the local MariaDB server (.ci/run loads it, then
-- 003_BraraNex/src/LockRecord.sql into the database).
CREATE DATABASE IF NOT EXISTS braranex_test;
CREATE USER IF NOT EXISTS 'braranex'@'localhost' IDENTIFIED BY 'braranex';
GRANT ALL ON braranex_test.* TO 'braranex'@'localhost';
