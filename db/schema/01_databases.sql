-- Databases and the program's login on the MariaDB that stands in for SQL Server.
-- XX_ForeCash is the program's own database (INI [DATABASE] DataBase); Briririo_Net and
-- DorbeVan_Net are the ERP databases of two group companies (AA_Aziende.DatabaseName), reached
-- from XX_ForeCash by database-qualified names. Other company databases are added the same way.
CREATE DATABASE IF NOT EXISTS XX_ForeCash CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE DATABASE IF NOT EXISTS Briririo_Net CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE DATABASE IF NOT EXISTS DorbeVan_Net CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
-- The other companies of "Report spese straordinarie" (Mod_Stampa.vb:395-404).
CREATE DATABASE IF NOT EXISTS Dallarix_Net CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE DATABASE IF NOT EXISTS NorneDex_Net CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE DATABASE IF NOT EXISTS ZensaRo_Net CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;

-- The INI's User/PassWord. The server listens on 127.0.0.1 and on its socket (localhost).
CREATE USER IF NOT EXISTS 'syvonor'@'127.0.0.1' IDENTIFIED BY 'syvonor';
CREATE USER IF NOT EXISTS 'syvonor'@'localhost' IDENTIFIED BY 'syvonor';
GRANT ALL PRIVILEGES ON `XX\_ForeCash`.* TO 'syvonor'@'127.0.0.1';
GRANT ALL PRIVILEGES ON `XX\_ForeCash`.* TO 'syvonor'@'localhost';
-- Every company ERP database is named <Name>_Net.
GRANT ALL PRIVILEGES ON `%\_Net`.* TO 'syvonor'@'127.0.0.1';
GRANT ALL PRIVILEGES ON `%\_Net`.* TO 'syvonor'@'localhost';
FLUSH PRIVILEGES;
