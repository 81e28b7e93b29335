-- Tables of the users screen and its connection log (MariaDB, utf8mb4).
CREATE TABLE IF NOT EXISTS Erp_Users (
    ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    Username VARCHAR(50) NOT NULL,
    UserPass VARCHAR(32) NOT NULL,
    FullName VARCHAR(200),
    Description VARCHAR(500)
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE IF NOT EXISTS Erp_UserLogs (
    ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    Username VARCHAR(50) NOT NULL,
    LogTime DATETIME NOT NULL,
    Description VARCHAR(500)
) DEFAULT CHARSET = utf8mb4;
