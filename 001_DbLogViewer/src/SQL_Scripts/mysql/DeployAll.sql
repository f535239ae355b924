DELIMITER GO
-- DbLogViewer log extension for MySQL / MariaDB: the log table, its archive table and the
-- procedure usp_write_to_log. Statements end with a line holding only the delimiter word set
-- on the first line, so the file also runs in the mysql client. Running it again keeps the
-- existing tables and rows and redefines the procedure.
-- Severity: 0 debug, 1 information, 2 warning, 3 error.
CREATE TABLE IF NOT EXISTS tbllog (
    log_id INT NOT NULL AUTO_INCREMENT,
    log_date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
    severity INT NOT NULL DEFAULT 1,
    source VARCHAR(255) NULL,
    message MEDIUMTEXT NULL,
    PRIMARY KEY (log_id),
    KEY ix_tbllog_log_date (log_date),
    KEY ix_tbllog_source (source, log_date)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Same columns in the same order as tbllog: the search unions the two with SELECT *.
CREATE TABLE IF NOT EXISTS tbllog_archive (
    log_id INT NOT NULL,
    log_date DATETIME NOT NULL,
    severity INT NOT NULL,
    source VARCHAR(255) NULL,
    message MEDIUMTEXT NULL,
    PRIMARY KEY (log_id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
DROP PROCEDURE IF EXISTS usp_write_to_log
GO
-- Called as: CALL usp_write_to_log(source, message, severity, 1, 1, 1)
-- The last three arguments are accepted and not used.
CREATE PROCEDURE usp_write_to_log(
    IN p_source VARCHAR(255),
    IN p_message MEDIUMTEXT,
    IN p_severity INT,
    IN p_unused1 INT,
    IN p_unused2 INT,
    IN p_unused3 INT)
    INSERT INTO tbllog (severity, source, message)
    VALUES (COALESCE(p_severity, 1), p_source, p_message)
GO
