-- DbLogViewer log extension for Microsoft SQL Server: the log table, its archive
-- table and the procedure usp_write_to_log. Batches are separated by lines holding only GO.
-- Running the script again keeps the existing tables and rows and redefines the procedure.
-- Severity: 0 debug, 1 information, 2 warning, 3 error.
IF OBJECT_ID(N'dbo.tbllog', N'U') IS NULL
CREATE TABLE dbo.tbllog (
    log_id int IDENTITY(1,1) NOT NULL CONSTRAINT PK_tbllog PRIMARY KEY CLUSTERED,
    log_date datetime2(3) NOT NULL CONSTRAINT DF_tbllog_log_date DEFAULT (SYSDATETIME()),
    severity int NOT NULL CONSTRAINT DF_tbllog_severity DEFAULT (1),
    source nvarchar(255) NULL,
    message nvarchar(max) NULL
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]
GO
IF NOT EXISTS (SELECT 1 FROM sys.indexes WHERE name = N'IX_tbllog_log_date' AND object_id = OBJECT_ID(N'dbo.tbllog'))
CREATE NONCLUSTERED INDEX IX_tbllog_log_date ON dbo.tbllog (log_date) ON [PRIMARY]
GO
IF NOT EXISTS (SELECT 1 FROM sys.indexes WHERE name = N'IX_tbllog_source' AND object_id = OBJECT_ID(N'dbo.tbllog'))
CREATE NONCLUSTERED INDEX IX_tbllog_source ON dbo.tbllog (source, log_date) ON [PRIMARY]
GO
-- Same columns in the same order as tbllog: the search unions the two with SELECT *.
IF OBJECT_ID(N'dbo.tbllog_archive', N'U') IS NULL
CREATE TABLE dbo.tbllog_archive (
    log_id int NOT NULL CONSTRAINT PK_tbllog_archive PRIMARY KEY CLUSTERED,
    log_date datetime2(3) NOT NULL,
    severity int NOT NULL,
    source nvarchar(255) NULL,
    message nvarchar(max) NULL
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]
GO
IF OBJECT_ID(N'dbo.usp_write_to_log', N'P') IS NULL
EXEC (N'CREATE PROCEDURE dbo.usp_write_to_log AS RETURN 0')
GO
-- Called as: EXEC usp_write_to_log @source = N'...', @message = N'...' [, @severity = n]
ALTER PROCEDURE dbo.usp_write_to_log
    @source nvarchar(255) = NULL,
    @message nvarchar(max) = NULL,
    @severity int = 1
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.tbllog (severity, source, message)
    VALUES (ISNULL(@severity, 1), @source, @message)
END
GO
