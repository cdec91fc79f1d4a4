-- The project's databases on MariaDB (the dialect of the SQL Server stand-in): company data,
-- system data and master data, and the user the data layer logs in with. Re-runnable.
DROP DATABASE IF EXISTS BpData;
DROP DATABASE IF EXISTS BpDataSystem;
DROP DATABASE IF EXISTS BpDataMaster;
CREATE DATABASE BpData CHARACTER SET utf8mb4;
CREATE DATABASE BpDataSystem CHARACTER SET utf8mb4;
CREATE DATABASE BpDataMaster CHARACTER SET utf8mb4;

CREATE USER IF NOT EXISTS 'dorvadex'@'localhost' IDENTIFIED BY 'dorvadex';
CREATE USER IF NOT EXISTS 'dorvadex'@'127.0.0.1' IDENTIFIED BY 'dorvadex';
CREATE USER IF NOT EXISTS 'dorvadex'@'%' IDENTIFIED BY 'dorvadex';
GRANT ALL ON BpData.* TO 'dorvadex'@'localhost', 'dorvadex'@'127.0.0.1', 'dorvadex'@'%';
GRANT ALL ON BpDataSystem.* TO 'dorvadex'@'localhost', 'dorvadex'@'127.0.0.1', 'dorvadex'@'%';
GRANT ALL ON BpDataMaster.* TO 'dorvadex'@'localhost', 'dorvadex'@'127.0.0.1', 'dorvadex'@'%';
FLUSH PRIVILEGES;
