-- DbLogViewer log extension for PostgreSQL: the log table, its archive table and the
-- function usp_write_to_log. Batches are separated by lines holding only GO.
-- Running the script again keeps the existing tables and rows and redefines the function.
-- Severity: 0 debug, 1 information, 2 warning, 3 error.
CREATE TABLE IF NOT EXISTS tbllog (
    log_id serial PRIMARY KEY,
    log_date timestamp NOT NULL DEFAULT now(),
    severity integer NOT NULL DEFAULT 1,
    source varchar(255) NULL,
    message text NULL
)
GO
CREATE INDEX IF NOT EXISTS ix_tbllog_log_date ON tbllog (log_date)
GO
CREATE INDEX IF NOT EXISTS ix_tbllog_source ON tbllog (source, log_date)
GO
-- Same columns in the same order as tbllog: the search unions the two with SELECT *.
CREATE TABLE IF NOT EXISTS tbllog_archive (
    log_id integer PRIMARY KEY,
    log_date timestamp NOT NULL,
    severity integer NOT NULL,
    source varchar(255) NULL,
    message text NULL
)
GO
-- Called as: SELECT usp_write_to_log(source := '...', message := '...' [, severity := n])
CREATE OR REPLACE FUNCTION usp_write_to_log(
    source varchar DEFAULT NULL,
    message text DEFAULT NULL,
    severity integer DEFAULT 1)
RETURNS void LANGUAGE sql AS $$
    INSERT INTO tbllog (severity, source, message) VALUES (COALESCE($3, 1), $1, $2)
$$
GO
