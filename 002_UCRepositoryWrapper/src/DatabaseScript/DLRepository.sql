/*
    DLRepository: the server repository of UCRepositoryWrapper on MS SQL Server.

    DLRepositoryCollection.DeployRepositoryDatabase creates the DLRepository database when it is
    missing and then runs this script inside it, batch by batch: ExecuteCommandFromFile splits the
    text on CRLF + GO + CRLF, so this file keeps CRLF line ends and GO alone on its line. The
    script runs again on every upgrade, so each step leaves an existing object in place (tables)
    or drops and creates it again (view and procedures).

    The procedure and parameter names are the ones DLRepositoryCollectionSettings and
    DLRepositoryCollection send. Write procedures return no result; they signal failure by raising
    an error. A Guid, when given, identifies a server or group; otherwise its name does.
    The last batch stamps repositoryVersion with My.Settings.LatestRepositoryVersion (1.1): keep
    the two equal, or the repository is deployed again on every load.
*/
IF OBJECT_ID(N'dbo.Servers', N'U') IS NULL
    CREATE TABLE dbo.Servers (
        serverGuid              uniqueidentifier NOT NULL CONSTRAINT DF_Servers_serverGuid DEFAULT NEWID(),
        ServerLogicalName       nvarchar(256)    NOT NULL,
        ServerAddress           nvarchar(256)    NOT NULL,
        Port                    int              NULL,
        serverComments          nvarchar(max)    NULL,
        ServerTypeEnum          int              NOT NULL CONSTRAINT DF_Servers_ServerTypeEnum DEFAULT 1,
        AuthenticationTypeEnum  int              NOT NULL CONSTRAINT DF_Servers_AuthenticationTypeEnum DEFAULT 1,
        serverUsername          nvarchar(128)    NOT NULL CONSTRAINT DF_Servers_serverUsername DEFAULT N'',
        serverPassword          nvarchar(256)    NOT NULL CONSTRAINT DF_Servers_serverPassword DEFAULT N'',
        DefaultDatabase         nvarchar(128)    NULL,
        protocol                int              NOT NULL CONSTRAINT DF_Servers_protocol DEFAULT 0,
        Encrypt                 bit              NOT NULL CONSTRAINT DF_Servers_Encrypt DEFAULT 0,
        dtInsert                datetime         NOT NULL CONSTRAINT DF_Servers_dtInsert DEFAULT GETDATE(),
        dtUpdate                datetime         NULL,
        CONSTRAINT PK_Servers PRIMARY KEY (serverGuid),
        CONSTRAINT UQ_Servers_ServerLogicalName UNIQUE (ServerLogicalName)
    )
GO
IF OBJECT_ID(N'dbo.Groups', N'U') IS NULL
    CREATE TABLE dbo.Groups (
        groupGuid               uniqueidentifier NOT NULL CONSTRAINT DF_Groups_groupGuid DEFAULT NEWID(),
        GroupName               nvarchar(256)    NOT NULL,
        dtInsert                datetime         NOT NULL CONSTRAINT DF_Groups_dtInsert DEFAULT GETDATE(),
        dtUpdate                datetime         NULL,
        CONSTRAINT PK_Groups PRIMARY KEY (groupGuid),
        CONSTRAINT UQ_Groups_GroupName UNIQUE (GroupName)
    )
GO
IF OBJECT_ID(N'dbo.ServersInGroup', N'U') IS NULL
    CREATE TABLE dbo.ServersInGroup (
        groupGuid               uniqueidentifier NOT NULL,
        serverGuid              uniqueidentifier NOT NULL,
        dtInsert                datetime         NOT NULL CONSTRAINT DF_ServersInGroup_dtInsert DEFAULT GETDATE(),
        CONSTRAINT PK_ServersInGroup PRIMARY KEY (groupGuid, serverGuid),
        CONSTRAINT FK_ServersInGroup_Groups FOREIGN KEY (groupGuid) REFERENCES dbo.Groups (groupGuid) ON DELETE CASCADE,
        CONSTRAINT FK_ServersInGroup_Servers FOREIGN KEY (serverGuid) REFERENCES dbo.Servers (serverGuid) ON DELETE CASCADE
    )
GO
IF OBJECT_ID(N'dbo.repositoryVersion', N'U') IS NULL
    CREATE TABLE dbo.repositoryVersion (
        [Version]               decimal(9, 2)    NOT NULL
    )
GO
-- Read by DLRepositoryCollection.RepositoryCacheDataNumerator and raised by
-- RepositoryCacheDataRaise("Repository") after every change.
IF OBJECT_ID(N'dbo.RepositoryCacheData', N'U') IS NULL
    CREATE TABLE dbo.RepositoryCacheData (
        Repository_Object       nvarchar(128)    NOT NULL,
        Numerator               int              NOT NULL CONSTRAINT DF_RepositoryCacheData_Numerator DEFAULT 0,
        CONSTRAINT PK_RepositoryCacheData PRIMARY KEY (Repository_Object)
    )
GO
IF NOT EXISTS (SELECT 1 FROM dbo.RepositoryCacheData WHERE Repository_Object = N'Repository')
    INSERT INTO dbo.RepositoryCacheData (Repository_Object, Numerator) VALUES (N'Repository', 0)
GO
IF OBJECT_ID(N'dbo.vRepositoryServers', N'V') IS NOT NULL
    DROP VIEW dbo.vRepositoryServers
GO
-- One row per server, as serverLoadAll, serverLoadAllForGroup and serverLoad return it. Column 1
-- is ServerLogicalName (the tree names group members by column 1). ServerTypeValue is the text
-- serverDataRowToSqlLibSettings maps; AuthenticationTypeValue and protocol are the enum values.
CREATE VIEW dbo.vRepositoryServers
AS
SELECT  S.ServerAddress,
        S.ServerLogicalName,
        S.serverGuid,
        S.Port,
        S.serverComments,
        S.ServerTypeEnum,
        CASE S.ServerTypeEnum
            WHEN 1 THEN N'SQL Server'
            WHEN 2 THEN N'MySQL'
            WHEN 3 THEN N'PostgreSQL'
            ELSE N'Other'
        END AS ServerTypeValue,
        S.AuthenticationTypeEnum AS AuthenticationTypeValue,
        S.serverUsername,
        S.serverPassword,
        S.DefaultDatabase,
        S.protocol,
        S.Encrypt,
        S.dtInsert,
        S.dtUpdate
FROM    dbo.Servers S
GO
IF OBJECT_ID(N'dbo.serverLoadAll', N'P') IS NOT NULL
    DROP PROCEDURE dbo.serverLoadAll
GO
CREATE PROCEDURE dbo.serverLoadAll
AS
BEGIN
    SET NOCOUNT ON;

    SELECT * FROM dbo.vRepositoryServers ORDER BY ServerLogicalName;
END
GO
IF OBJECT_ID(N'dbo.serverLoadAllForGroup', N'P') IS NOT NULL
    DROP PROCEDURE dbo.serverLoadAllForGroup
GO
CREATE PROCEDURE dbo.serverLoadAllForGroup
    @GroupName nvarchar(256)
AS
BEGIN
    SET NOCOUNT ON;

    SELECT  V.*
    FROM    dbo.vRepositoryServers V
            INNER JOIN dbo.ServersInGroup SG ON SG.serverGuid = V.serverGuid
            INNER JOIN dbo.Groups G ON G.groupGuid = SG.groupGuid
    WHERE   G.GroupName = @GroupName
    ORDER BY V.ServerLogicalName;
END
GO
IF OBJECT_ID(N'dbo.serverLoad', N'P') IS NOT NULL
    DROP PROCEDURE dbo.serverLoad
GO
-- The edit dialog sends the logical name as both address and name, so the filters are tried in
-- turn (Guid, then logical name, then address) rather than combined.
CREATE PROCEDURE dbo.serverLoad
    @ServerGuid uniqueidentifier = NULL,
    @serverAddress nvarchar(256) = NULL,
    @serverLogicalName nvarchar(256) = NULL
AS
BEGIN
    SET NOCOUNT ON;

    IF @ServerGuid IS NOT NULL
        SELECT * FROM dbo.vRepositoryServers WHERE serverGuid = @ServerGuid;
    ELSE IF @serverLogicalName IS NOT NULL
        SELECT * FROM dbo.vRepositoryServers WHERE ServerLogicalName = @serverLogicalName;
    ELSE
        SELECT * FROM dbo.vRepositoryServers WHERE ServerAddress = @serverAddress ORDER BY ServerLogicalName;
END
GO
IF OBJECT_ID(N'dbo.serverSave', N'P') IS NOT NULL
    DROP PROCEDURE dbo.serverSave
GO
-- Inserts when @enforceInsert is 1 or no server has the given Guid (or, without a Guid, the
-- logical name); otherwise updates that server. A comment that is not sent is kept.
CREATE PROCEDURE dbo.serverSave
    @ServerLogicalName nvarchar(256) = NULL,
    @ServerAddress nvarchar(256) = NULL,
    @ServerTypeEnum int = 1,
    @AuthenticationTypeEnum int = 1,
    @ServerUsername nvarchar(128) = NULL,
    @ServerPassword nvarchar(256) = NULL,
    @enforceInsert bit = 0,
    @ServerGuid uniqueidentifier = NULL,
    @ServerComments nvarchar(max) = NULL,
    @OverrideProtocolEnum int = 0,
    @OverrideDefaultDatabase nvarchar(128) = NULL,
    @Encrypt bit = 0
AS
BEGIN
    SET NOCOUNT ON;

    DECLARE @existingGuid uniqueidentifier;

    IF ISNULL(@enforceInsert, 0) = 0
    BEGIN
        IF @ServerGuid IS NOT NULL
            SELECT @existingGuid = serverGuid FROM dbo.Servers WHERE serverGuid = @ServerGuid;
        ELSE
            SELECT @existingGuid = serverGuid FROM dbo.Servers WHERE ServerLogicalName = @ServerLogicalName;
    END

    IF @existingGuid IS NULL
        INSERT INTO dbo.Servers (serverGuid, ServerLogicalName, ServerAddress, serverComments, ServerTypeEnum,
                                 AuthenticationTypeEnum, serverUsername, serverPassword, DefaultDatabase, protocol, Encrypt)
        VALUES (ISNULL(@ServerGuid, NEWID()), @ServerLogicalName, @ServerAddress, @ServerComments, ISNULL(@ServerTypeEnum, 1),
                ISNULL(@AuthenticationTypeEnum, 1), ISNULL(@ServerUsername, N''), ISNULL(@ServerPassword, N''),
                @OverrideDefaultDatabase, ISNULL(@OverrideProtocolEnum, 0), ISNULL(@Encrypt, 0));
    ELSE
        UPDATE  dbo.Servers
        SET     ServerLogicalName = @ServerLogicalName,
                ServerAddress = @ServerAddress,
                serverComments = ISNULL(@ServerComments, serverComments),
                ServerTypeEnum = ISNULL(@ServerTypeEnum, 1),
                AuthenticationTypeEnum = ISNULL(@AuthenticationTypeEnum, 1),
                serverUsername = ISNULL(@ServerUsername, N''),
                serverPassword = ISNULL(@ServerPassword, N''),
                DefaultDatabase = @OverrideDefaultDatabase,
                protocol = ISNULL(@OverrideProtocolEnum, 0),
                Encrypt = ISNULL(@Encrypt, 0),
                dtUpdate = GETDATE()
        WHERE   serverGuid = @existingGuid;
END
GO
IF OBJECT_ID(N'dbo.serverDelete', N'P') IS NOT NULL
    DROP PROCEDURE dbo.serverDelete
GO
-- Its group memberships go with it (ON DELETE CASCADE).
CREATE PROCEDURE dbo.serverDelete
    @ServerLogicalName nvarchar(256)
AS
BEGIN
    SET NOCOUNT ON;

    DELETE FROM dbo.Servers WHERE ServerLogicalName = @ServerLogicalName;
END
GO
IF OBJECT_ID(N'dbo.groupsLoadAll', N'P') IS NOT NULL
    DROP PROCEDURE dbo.groupsLoadAll
GO
CREATE PROCEDURE dbo.groupsLoadAll
AS
BEGIN
    SET NOCOUNT ON;

    SELECT groupGuid, GroupName, dtInsert, dtUpdate FROM dbo.Groups ORDER BY GroupName;
END
GO
IF OBJECT_ID(N'dbo.groupLoad', N'P') IS NOT NULL
    DROP PROCEDURE dbo.groupLoad
GO
-- With @ReturnServersInGroup = 1 a second result lists the group's servers.
CREATE PROCEDURE dbo.groupLoad
    @groupGuid uniqueidentifier = NULL,
    @groupName nvarchar(256) = NULL,
    @ReturnServersInGroup bit = 0
AS
BEGIN
    SET NOCOUNT ON;

    DECLARE @foundGuid uniqueidentifier;

    IF @groupGuid IS NOT NULL
        SELECT @foundGuid = groupGuid FROM dbo.Groups WHERE groupGuid = @groupGuid;
    ELSE
        SELECT @foundGuid = groupGuid FROM dbo.Groups WHERE GroupName = @groupName;

    SELECT groupGuid, GroupName, dtInsert, dtUpdate FROM dbo.Groups WHERE groupGuid = @foundGuid;

    IF @ReturnServersInGroup = 1
        SELECT  V.*
        FROM    dbo.vRepositoryServers V
                INNER JOIN dbo.ServersInGroup SG ON SG.serverGuid = V.serverGuid
        WHERE   SG.groupGuid = @foundGuid
        ORDER BY V.ServerLogicalName;
END
GO
IF OBJECT_ID(N'dbo.groupSave', N'P') IS NOT NULL
    DROP PROCEDURE dbo.groupSave
GO
-- Renames the group with the given Guid, or adds a new group. A name already in use raises an
-- error.
CREATE PROCEDURE dbo.groupSave
    @groupName nvarchar(256),
    @GroupGuid uniqueidentifier = NULL
AS
BEGIN
    SET NOCOUNT ON;

    IF @GroupGuid IS NOT NULL AND EXISTS (SELECT 1 FROM dbo.Groups WHERE groupGuid = @GroupGuid)
        UPDATE dbo.Groups SET GroupName = @groupName, dtUpdate = GETDATE() WHERE groupGuid = @GroupGuid;
    ELSE
        INSERT INTO dbo.Groups (groupGuid, GroupName) VALUES (ISNULL(@GroupGuid, NEWID()), @groupName);
END
GO
IF OBJECT_ID(N'dbo.groupDelete', N'P') IS NOT NULL
    DROP PROCEDURE dbo.groupDelete
GO
-- Its memberships go with it (ON DELETE CASCADE); the servers stay.
CREATE PROCEDURE dbo.groupDelete
    @groupName nvarchar(256) = NULL,
    @GroupGuid uniqueidentifier = NULL
AS
BEGIN
    SET NOCOUNT ON;

    IF @GroupGuid IS NOT NULL
        DELETE FROM dbo.Groups WHERE groupGuid = @GroupGuid;
    ELSE
        DELETE FROM dbo.Groups WHERE GroupName = @groupName;
END
GO
IF OBJECT_ID(N'dbo.serverGroupAssign', N'P') IS NOT NULL
    DROP PROCEDURE dbo.serverGroupAssign
GO
-- @ServerName is the server's logical name. An unknown server or group leaves a NULL key, which
-- the insert rejects with an error.
CREATE PROCEDURE dbo.serverGroupAssign
    @ServerName nvarchar(256),
    @groupName nvarchar(256)
AS
BEGIN
    SET NOCOUNT ON;

    DECLARE @serverGuid uniqueidentifier, @groupGuid uniqueidentifier;

    SELECT @serverGuid = serverGuid FROM dbo.Servers WHERE ServerLogicalName = @ServerName;
    SELECT @groupGuid = groupGuid FROM dbo.Groups WHERE GroupName = @groupName;

    IF NOT EXISTS (SELECT 1 FROM dbo.ServersInGroup WHERE groupGuid = @groupGuid AND serverGuid = @serverGuid)
        INSERT INTO dbo.ServersInGroup (groupGuid, serverGuid) VALUES (@groupGuid, @serverGuid);
END
GO
IF OBJECT_ID(N'dbo.serverGroupUnassign', N'P') IS NOT NULL
    DROP PROCEDURE dbo.serverGroupUnassign
GO
CREATE PROCEDURE dbo.serverGroupUnassign
    @ServerName nvarchar(256),
    @groupName nvarchar(256)
AS
BEGIN
    SET NOCOUNT ON;

    DELETE  SG
    FROM    dbo.ServersInGroup SG
            INNER JOIN dbo.Servers S ON S.serverGuid = SG.serverGuid
            INNER JOIN dbo.Groups G ON G.groupGuid = SG.groupGuid
    WHERE   S.ServerLogicalName = @ServerName
            AND G.GroupName = @groupName;
END
GO
-- The version the program expects (My.Settings.LatestRepositoryVersion); one row.
UPDATE dbo.repositoryVersion SET [Version] = 1.1;
IF @@ROWCOUNT = 0
    INSERT INTO dbo.repositoryVersion ([Version]) VALUES (1.1);
GO
