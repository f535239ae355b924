Namespace GalteZa

    ''' <summary>
    ''' Templates fill {ServerName}, {DatabaseName}, {Username} and {Password}. The MySQL and
    ''' PostgreSQL templates name Debian's unixODBC drivers. Keys read by name through the default
    ''' indexer (sql_objectExists_*, sql_GetDataBases_*) must all exist.
    ''' </summary>
    Friend NotInheritable Class SQLLibConfig
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Each property pairs an application-scoped setting with a built-in default. The base
        ''' indexer returns the value from the application's config when one is set and this
        ''' attribute's text otherwise, and application scope makes it read-only at run time. This
        ''' template also has {Mars}, {Timeout} and {Protocol} slots beyond the four the class
        ''' comment names; none of the OLE DB templates below has them.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source={ServerName};Initial Catalog={DatabaseName};User Id={Username};Password={Password};{Mars};{Timeout};{Protocol}")> _
        Public ReadOnly Property SQLConnString_DotNet_SQLAuthentication() As String
            Get
                ' The indexer key must spell the property name exactly, because the base class
                ' registers each setting under its property's name. A key with no matching
                ' property throws SettingsPropertyNotFoundException rather than returning Nothing.
                ' CType only narrows the Object the indexer returns to String.
                Return CType(Me("SQLConnString_DotNet_SQLAuthentication"), String)
            End Get
        End Property

        ''' <summary>
        ''' Same shape as the SQL-authentication template, with Integrated Security=SSPI in place of
        ''' the User Id and Password pair. A {Username} or {Password} the caller supplies has no
        ''' slot here, so the Windows identity of the process is what signs in.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source={ServerName};Initial Catalog={DatabaseName};Integrated Security=SSPI;{Mars};{Timeout};{Protocol}")> _
        Public ReadOnly Property SQLConnString_DotNet_TrustedAuthentication() As String
            Get
                Return CType(Me("SQLConnString_DotNet_TrustedAuthentication"), String)
            End Get
        End Property

        ''' <summary>
        ''' The plain OLE DB pair uses the SQLOLEDB provider. The 2005 and 2008 pairs below differ
        ''' only in the Provider value and in writing trusted sign-in as Trusted_Connection=yes
        ''' instead of Integrated Security=SSPI.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=SQLOLEDB;Data Source={ServerName};Initial Catalog={DatabaseName};User Id={Username};Password={Password};")> _
        Public ReadOnly Property SQLConnString_OLEDB_SQLAuthentication() As String
            Get
                Return CType(Me("SQLConnString_OLEDB_SQLAuthentication"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=SQLOLEDB;Data Source={ServerName};Initial Catalog={DatabaseName};Integrated Security=SSPI;")> _
        Public ReadOnly Property SQLConnString_OLEDB_TrustedAuthentication() As String
            Get
                Return CType(Me("SQLConnString_OLEDB_TrustedAuthentication"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=SQLNCLI;Data Source={ServerName};Initial Catalog={DatabaseName};User Id={Username};Password={Password};")> _
        Public ReadOnly Property SQLConnString_OLEDB_2005_SQLAuthentication() As String
            Get
                Return CType(Me("SQLConnString_OLEDB_2005_SQLAuthentication"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=SQLNCLI;Data Source={ServerName};Initial Catalog={DatabaseName};Trusted_Connection=yes;")> _
        Public ReadOnly Property SQLConnString_OLEDB_2005_TrustedAuthentication() As String
            Get
                Return CType(Me("SQLConnString_OLEDB_2005_TrustedAuthentication"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=SQLNCLI10;Data Source={ServerName};Initial Catalog={DatabaseName};User Id={Username};Password={Password};")> _
        Public ReadOnly Property SQLConnString_OLEDB_2008_SQLAuthentication() As String
            Get
                Return CType(Me("SQLConnString_OLEDB_2008_SQLAuthentication"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=SQLNCLI10;Data Source={ServerName};Initial Catalog={DatabaseName};Trusted_Connection=yes;")> _
        Public ReadOnly Property SQLConnString_OLEDB_2008_TrustedAuthentication() As String
            Get
                Return CType(Me("SQLConnString_OLEDB_2008_TrustedAuthentication"), String)
            End Get
        End Property

        ''' <summary>
        ''' Holds nothing but the provider, with no placeholders at all, so any server or catalog
        ''' has to be appended to this text by whoever uses it.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=MSOLAP;")> _
        Public ReadOnly Property SQLConnString_OLAP_OLEDB() As String
            Get
                Return CType(Me("SQLConnString_OLAP_OLEDB"), String)
            End Get
        End Property

        ''' <summary>
        ''' Here {DatabaseName} goes into Data Source, so it carries the database file's path rather
        ''' than a catalog name. Only {Password} is used for sign-in; this template has no user
        ''' slot.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={DatabaseName};Jet OLEDB:Database Password={Password};")> _
        Public ReadOnly Property AccessConnString_OleDb() As String
            Get
                Return CType(Me("AccessConnString_OleDb"), String)
            End Get
        End Property

        ''' <summary>
        ''' The Option value is passed to the driver unchanged.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Driver={MariaDB Unicode};Server={ServerName};Database={DatabaseName};Uid={Username};Pwd={Password};Option=67108864;")> _
        Public ReadOnly Property SQLConnString_MySQL_Provider() As String
            Get
                Return CType(Me("SQLConnString_MySQL_Provider"), String)
            End Get
        End Property

        ''' <summary>
        ''' The ANSI and UNICODE keys hold identical default text and name the same driver, so
        ''' picking one over the other changes nothing unless the config overrides one of them.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Driver={PostgreSQL Unicode};Server={ServerName};Database={DatabaseName};Uid={Username};Pwd={Password};")> _
        Public ReadOnly Property SQLConnString_PostgreSQL_ODBC_ANSI() As String
            Get
                Return CType(Me("SQLConnString_PostgreSQL_ODBC_ANSI"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Driver={PostgreSQL Unicode};Server={ServerName};Database={DatabaseName};Uid={Username};Pwd={Password};")> _
        Public ReadOnly Property SQLConnString_PostgreSQL_ODBC_UNICODE() As String
            Get
                Return CType(Me("SQLConnString_PostgreSQL_ODBC_UNICODE"), String)
            End Get
        End Property

        ''' <summary>
        ''' Uses User= where the MySQL and PostgreSQL templates use Uid=, because each ODBC driver
        ''' reads its own keywords.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Driver={NuoDB};Server={ServerName};Database={DatabaseName};User={Username};Password={Password};")> _
        Public ReadOnly Property SQLConnString_NuoDB_ODBC() As String
            Get
                Return CType(Me("SQLConnString_NuoDB_ODBC"), String)
            End Get
        End Property

        ''' <summary>
        ''' {ServerName} fills Data Source and there is no {DatabaseName} slot, so the target is
        ''' chosen entirely by the server or TNS name given.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=OraOLEDB.Oracle;Data Source={ServerName};User Id={Username};Password={Password};")> _
        Public ReadOnly Property SQLConnString_Oracle_OLEDB() As String
            Get
                Return CType(Me("SQLConnString_Oracle_OLEDB"), String)
            End Get
        End Property

        ''' <summary>
        ''' sp_configure only records the new server-wide option value; the RECONFIGURE that follows
        ''' it is what puts the value into effect. The batch changes the whole instance, not just
        ''' the current database.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("EXEC sp_configure 'remote admin connections', 1; RECONFIGURE")> _
        Public ReadOnly Property sqlConfig_EnableDAC() As String
            Get
                Return CType(Me("sqlConfig_EnableDAC"), String)
            End Get
        End Property

        ''' <summary>
        ''' SERVERPROPERTY returns sql_variant, so each value is cast to nvarchar(128) to give the
        ''' reader plain string columns. The other GetVersion queries return a single unnamed column
        ''' instead of these three.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT CAST(SERVERPROPERTY('ProductVersion') AS nvarchar(128)) AS SQLVersion, CAST(SERVERPROPERTY('ProductLevel') AS nvarchar(128)) AS SQLServicePack, CAST(SERVERPROPERTY('Edition') AS nvarchar(128)) AS SQLEdition")> _
        Public ReadOnly Property sql_GetVersion_SQLServer() As String
            Get
                Return CType(Me("sql_GetVersion_SQLServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT @@VERSION")> _
        Public ReadOnly Property sql_GetVersion_MySQL() As String
            Get
                Return CType(Me("sql_GetVersion_MySQL"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT version()")> _
        Public ReadOnly Property sql_GetVersion_PostgreSQL() As String
            Get
                Return CType(Me("sql_GetVersion_PostgreSQL"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT banner FROM v$version WHERE banner LIKE 'Oracle%'")> _
        Public ReadOnly Property sql_GetVersion_Oracle() As String
            Get
                Return CType(Me("sql_GetVersion_Oracle"), String)
            End Get
        End Property

        ''' <summary>
        ''' All objectExists queries return a count, so a caller tests for a value above zero. This
        ''' one compares the name exactly against every object type in the current database, and
        ''' whether case matters is left to the database collation.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT COUNT(*) FROM sys.objects WHERE name = '{object_name}'")> _
        Public ReadOnly Property sql_objectExists_SQLServer() As String
            Get
                Return CType(Me("sql_objectExists_SQLServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' Tables and routines are merged with UNION ALL and compared in lower case, so 'Orders'
        ''' matches a table stored as orders. A table and a procedure with the same name give a
        ''' count of 2, which still reads as existing.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT COUNT(*) FROM (SELECT TABLE_NAME AS n FROM information_schema.TABLES WHERE TABLE_SCHEMA = '{database}' UNION ALL SELECT ROUTINE_NAME FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = '{database}') x WHERE LOWER(n) = LOWER('{object_name}')")> _
        Public ReadOnly Property sql_objectExists_MySQL() As String
            Get
                Return CType(Me("sql_objectExists_MySQL"), String)
            End Get
        End Property

        ''' <summary>
        ''' Limited to the session's current_schema(), so an object in another schema of the same
        ''' database counts as missing. The '{database}' value is compared with table_catalog and
        ''' routine_catalog.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT COUNT(*) FROM (SELECT table_name AS n FROM information_schema.tables WHERE table_catalog = '{database}' AND table_schema = current_schema() UNION ALL SELECT routine_name FROM information_schema.routines WHERE routine_catalog = '{database}' AND routine_schema = current_schema()) x WHERE lower(n) = lower('{object_name}')")> _
        Public ReadOnly Property sql_objectExists_PostgreSQL() As String
            Get
                Return CType(Me("sql_objectExists_PostgreSQL"), String)
            End Get
        End Property

        ''' <summary>
        ''' UPPER is applied to the given name because unquoted identifiers are stored in upper
        ''' case; a name created in quotes with lower-case letters will not match. Only objects the
        ''' signed-in user owns are counted.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT COUNT(*) FROM user_objects WHERE object_name = UPPER('{object_name}')")> _
        Public ReadOnly Property sql_objectExists_Oracle() As String
            Get
                Return CType(Me("sql_objectExists_Oracle"), String)
            End Get
        End Property

        ''' <summary>
        ''' information_schema.TABLES lists views as well as base tables, so a view of that name
        ''' counts too. There is no schema or catalog filter, so a match in any schema visible to
        ''' the session counts.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_NAME = '{object_name}'")> _
        Public ReadOnly Property sql_objectExists() As String
            Get
                Return CType(Me("sql_objectExists"), String)
            End Get
        End Property

        ''' <summary>
        ''' Every GetDataBases variant returns the same value twice, once as DBName and once as
        ''' name, which gives all of them the same two-column shape.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT name AS DBName, name FROM master.dbo.sysdatabases")> _
        Public ReadOnly Property sql_GetDataBases_SQLServer() As String
            Get
                Return CType(Me("sql_GetDataBases_SQLServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT SCHEMA_NAME AS DBName, SCHEMA_NAME AS name FROM information_schema.SCHEMATA")> _
        Public ReadOnly Property sql_GetDataBases_MySQL() As String
            Get
                Return CType(Me("sql_GetDataBases_MySQL"), String)
            End Get
        End Property

        ''' <summary>
        ''' NOT datistemplate drops template databases, which cannot normally be connected to, from
        ''' the list.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT datname AS DBName, datname AS name FROM pg_database WHERE NOT datistemplate")> _
        Public ReadOnly Property sql_GetDataBases_PostgreSQL() As String
            Get
                Return CType(Me("sql_GetDataBases_PostgreSQL"), String)
            End Get
        End Property

        ''' <summary>
        ''' Lists users as the entries, since each schema is owned by a user. all_users can include
        ''' system accounts as well.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT username AS DBName, username AS name FROM all_users")> _
        Public ReadOnly Property sql_GetDataBases_Oracle() As String
            Get
                Return CType(Me("sql_GetDataBases_Oracle"), String)
            End Get
        End Property

        ''' <summary>
        ''' Same text as the MySQL variant. It is read through information_schema, which the other
        ''' servers expose under different rules.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT SCHEMA_NAME AS DBName, SCHEMA_NAME AS name FROM information_schema.SCHEMATA")> _
        Public ReadOnly Property sql_GetDataBases() As String
            Get
                Return CType(Me("sql_GetDataBases"), String)
            End Get
        End Property

        ''' <summary>
        ''' {db_name} is inserted in brackets, so the query can search another database from the
        ''' current connection. {search_string} feeds LIKE, so the caller supplies the wildcards,
        ''' e.g. '%cust%'. {object_type_filter} follows AND and must be a whole boolean expression
        ''' such as so.type = 'U'. OR 1=0 never adds a row.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT '{db_name}' AS DatabaseName, so.name AS ObjectName, so.type AS TYPE, so.type_desc FROM [{db_name}].sys.objects so LEFT JOIN [{db_name}].sys.sql_modules sm ON sm.object_id = so.object_id WHERE (so.name like '{search_string}' OR 1=0) AND {object_type_filter}")> _
        Public ReadOnly Property sql_SearchString_Template_Basic_SQLServer() As String
            Get
                Return CType(Me("sql_SearchString_Template_Basic_SQLServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' Unlike the SQL Server template it covers only tables and views, and it puts the schema
        ''' name in DatabaseName. {object_type_filter} again has to be a boolean expression.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT TABLE_SCHEMA AS DatabaseName, TABLE_NAME AS ObjectName, TABLE_TYPE AS TYPE FROM information_schema.TABLES WHERE TABLE_SCHEMA = '{db_name}' AND TABLE_NAME like '{search_string}' AND {object_type_filter}")> _
        Public ReadOnly Property sql_SearchString_Template_Basic_MySQL() As String
            Get
                Return CType(Me("sql_SearchString_Template_Basic_MySQL"), String)
            End Get
        End Property

        ''' <summary>
        ''' sys.master_files gives size in 8 KB pages and includes log files, so each database's
        ''' total counts its log. Dividing by 1024.0 keeps fractions: 12800 pages × 8 = 102400 KB,
        ''' which gives 100.0 MB.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT d.name AS dbname, SUM(mf.size) * 8 / 1024.0 AS size_mb FROM sys.master_files mf INNER JOIN sys.databases d ON d.database_id = mf.database_id GROUP BY d.name")> _
        Public ReadOnly Property sql_GetAllDatabasesSize() As String
            Get
                Return CType(Me("sql_GetAllDatabasesSize"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("DECLARE @tname NVARCHAR(300) = ''
DECLARE @sql NVARCHAR(MAX) = 'CREATE TABLE ' + QUOTENAME(PARSENAME(@tname, 1)) + ' (' + CHAR(13) + CHAR(10)
SELECT @sql = @sql + '    ' + QUOTENAME(c.name) + ' ' + UPPER(t.name) +
    CASE WHEN t.name IN ('varchar','char','varbinary','binary') THEN '(' + CASE WHEN c.max_length = -1 THEN 'MAX' ELSE CAST(c.max_length AS VARCHAR(10)) END + ')'
         WHEN t.name IN ('nvarchar','nchar') THEN '(' + CASE WHEN c.max_length = -1 THEN 'MAX' ELSE CAST(c.max_length / 2 AS VARCHAR(10)) END + ')'
         WHEN t.name IN ('decimal','numeric') THEN '(' + CAST(c.precision AS VARCHAR(10)) + ',' + CAST(c.scale AS VARCHAR(10)) + ')'
         ELSE '' END +
    CASE WHEN c.is_identity = 1 THEN ' IDENTITY(1,1)' ELSE '' END +
    CASE WHEN c.is_nullable = 1 THEN ' NULL' ELSE ' NOT NULL' END + ',' + CHAR(13) + CHAR(10)
FROM sys.columns c INNER JOIN sys.types t ON t.user_type_id = c.user_type_id
WHERE c.object_id = OBJECT_ID(@tname) ORDER BY c.column_id
SELECT LEFT(@sql, LEN(@sql) - 3) + CHAR(13) + CHAR(10) + ')' AS CreateTableSyntax")> _
        Public ReadOnly Property sql_showCreateTableSyntax() As String
            Get
                ' The default builds one line per column in column_id order. nvarchar and nchar
                ' lengths are stored in bytes and halved, so max_length 100 gives NVARCHAR(50),
                ' and -1 gives MAX. Each line ends with a comma and CR LF. LEFT(@sql, LEN(@sql) -
                ' 3) strips the last comma, CR and LF before the closing parenthesis is appended
                ' on its own line.
                Return CType(Me("sql_showCreateTableSyntax"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT s.name AS SchemaName, t.name AS TableName, SUM(p.rows) AS row_count FROM sys.tables t INNER JOIN sys.schemas s ON s.schema_id = t.schema_id INNER JOIN sys.partitions p ON p.object_id = t.object_id AND p.index_id IN (0, 1) GROUP BY s.name, t.name ORDER BY s.name, t.name")> _
        Public ReadOnly Property sql_ListTables_Full_SQLServer() As String
            Get
                ' Only partitions with index_id 0 (heap) or 1 (clustered index) are summed, so
                ' each row is counted once even when the table has nonclustered indexes. The sum
                ' then adds up the partitions of a partitioned table.
                Return CType(Me("sql_ListTables_Full_SQLServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT s.name AS SchemaName, t.name AS TableName FROM sys.tables t INNER JOIN sys.schemas s ON s.schema_id = t.schema_id ORDER BY s.name, t.name")> _
        Public ReadOnly Property sql_ListTables_Simple_SQLServer() As String
            Get
                Return CType(Me("sql_ListTables_Simple_SQLServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT TABLE_SCHEMA AS SchemaName, TABLE_NAME AS TableName, TABLE_ROWS AS row_count FROM information_schema.TABLES WHERE TABLE_SCHEMA = '{database}' ORDER BY TABLE_NAME")> _
        Public ReadOnly Property sql_ListTables_Full_MySQL() As String
            Get
                ' Filtered on the given '{database}', while the Simple variant uses DATABASE(),
                ' the connection's current database. TABLE_ROWS can be an estimate, depending on
                ' the storage engine.
                Return CType(Me("sql_ListTables_Full_MySQL"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT TABLE_SCHEMA AS SchemaName, TABLE_NAME AS TableName FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() ORDER BY TABLE_NAME")> _
        Public ReadOnly Property sql_ListTables_Simple_MySQL() As String
            Get
                Return CType(Me("sql_ListTables_Simple_MySQL"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT table_schema AS SchemaName, table_name AS TableName FROM information_schema.tables WHERE table_schema NOT IN ('pg_catalog', 'information_schema') ORDER BY table_schema, table_name")> _
        Public ReadOnly Property sql_ListTables_Simple_PostgreSQL() As String
            Get
                ' Returns tables from every user schema and leaves out only the two system
                ' schemas. There is no database filter, because the connection already fixes the
                ' database.
                Return CType(Me("sql_ListTables_Simple_PostgreSQL"), String)
            End Get
        End Property

        ''' <summary>
        ''' The {%1} slot sits between SELECT and the first column, where a row limit such as TOP 10
        ''' fits. total_pages × 8 gives KB, e.g. 250 pages = 2000 KB. RANK gives tied sizes the same
        ''' rank and skips the next numbers.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT {%1} t.name AS TableName, SUM(a.total_pages) * 8 AS total_size_in_k, RANK() OVER (ORDER BY SUM(a.total_pages) DESC) AS table_rank_total FROM sys.tables t INNER JOIN sys.partitions p ON p.object_id = t.object_id INNER JOIN sys.allocation_units a ON a.container_id = p.partition_id GROUP BY t.name ORDER BY total_size_in_k DESC")> _
        Public ReadOnly Property sql_ListTables_Full_TopX_SQLServer() As String
            Get
                Return CType(Me("sql_ListTables_Full_TopX_SQLServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT DISTINCT t.name AS TableName FROM sys.tables t INNER JOIN sys.indexes i ON i.object_id = t.object_id INNER JOIN sys.filegroups f ON f.data_space_id = i.data_space_id WHERE f.name = '{filegroup}'")> _
        Public ReadOnly Property sql_ListTables_PerFileGroup_SQLServer() As String
            Get
                ' DISTINCT is needed because each index of a table on that filegroup yields a row.
                ' A table counts when any of its indexes, or its heap, lives on '{filegroup}'.
                Return CType(Me("sql_ListTables_PerFileGroup_SQLServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("DECLARE @TheTable NVARCHAR(300) = '{table}'
SELECT c.name AS ColumnName, t.name AS DataType, c.max_length, c.is_nullable FROM sys.columns c INNER JOIN sys.types t ON t.user_type_id = c.user_type_id WHERE c.object_id = OBJECT_ID(@TheTable) ORDER BY c.column_id
SELECT COUNT(1) AS referencing_entities FROM sys.dm_sql_referencing_entities(@TheTable,'OBJECT')
----- Ref's
SELECT referencing_schema_name + '.' + referencing_entity_name AS RefObject, o.type AS RefObjectType, o.type_desc FROM sys.dm_sql_referencing_entities(@TheTable,'OBJECT') r INNER JOIN sys.objects o ON o.object_id = r.referencing_id
----- EndRef")> _
        Public ReadOnly Property sql_GetTableProperties() As String
            Get
                ' The batch returns three result sets in order: columns, then the number of
                ' referencing objects, then the list of referencing objects. The ----- lines are
                ' SQL line comments, so the server ignores them. They bracket the third SELECT in
                ' the text.
                Return CType(Me("sql_GetTableProperties"), String)
            End Get
        End Property

        ''' <summary>
        ''' Returns fixed zeros under the same two column names as the 2008 and 2012 queries, so a
        ''' reader finds the same shape of result on each. sys.dm_os_sys_memory, which the later
        ''' queries read, is not used here.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT 0 AS OS_physical_memory_in_mb, 0 AS OS_free_physical_memory_in_mb")> _
        Public ReadOnly Property sql_memoryinfo_SQLServer_2005() As String
            Get
                Return CType(Me("sql_memoryinfo_SQLServer_2005"), String)
            End Get
        End Property

        ''' <summary>
        ''' KB values are divided by the integer 1024, so MB is rounded down, e.g. 16777216 KB gives
        ''' 16384. The 2012 key holds identical text.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT total_physical_memory_kb / 1024 AS OS_physical_memory_in_mb, available_physical_memory_kb / 1024 AS OS_free_physical_memory_in_mb FROM sys.dm_os_sys_memory")> _
        Public ReadOnly Property sql_memoryinfo_SQLServer_2008() As String
            Get
                Return CType(Me("sql_memoryinfo_SQLServer_2008"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT total_physical_memory_kb / 1024 AS OS_physical_memory_in_mb, available_physical_memory_kb / 1024 AS OS_free_physical_memory_in_mb FROM sys.dm_os_sys_memory")> _
        Public ReadOnly Property sql_memoryinfo_SQLServer_2012() As String
            Get
                Return CType(Me("sql_memoryinfo_SQLServer_2012"), String)
            End Get
        End Property

        ''' <summary>
        ''' Reads row counts from partition metadata instead of scanning, using the same index_id 0
        ''' or 1 rule as the Full table list. SUM over no rows gives NULL when OBJECT_ID finds
        ''' nothing.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT SUM(p.rows) FROM sys.partitions p WHERE p.object_id = OBJECT_ID('{object_name}') AND p.index_id IN (0, 1)")> _
        Public ReadOnly Property sql_rowcount_table_quick_SQLServer() As String
            Get
                Return CType(Me("sql_rowcount_table_quick_SQLServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' COUNT_BIG scans the table and returns bigint, so counts above the int range do not
        ''' overflow. {object_name} is placed bare, so a qualified name such as dbo.Orders can be
        ''' given.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT COUNT_BIG(*) FROM {object_name}")> _
        Public ReadOnly Property sql_rowcount_table_regular_SQLServer() As String
            Get
                Return CType(Me("sql_rowcount_table_regular_SQLServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' Here {object_name} is a whole SELECT wrapped as the derived table q, which counts the
        ''' rows that query would return. The inner query cannot end with ORDER BY unless it also
        ''' has TOP.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT COUNT_BIG(*) FROM ({object_name}) q")> _
        Public ReadOnly Property sql_rowcount_tablequery_SQLServer() As String
            Get
                Return CType(Me("sql_rowcount_tablequery_SQLServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' CHECKSUM_AGG changes when any object is added, dropped or altered, since modify_date
        ''' goes into each row's checksum. Two equal values do not prove the object sets match,
        ''' because checksums can collide.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT '{db_name}' AS [Database], CHECKSUM_AGG(CHECKSUM(o.object_id, o.modify_date)) AS ObjectsChecksum FROM [{db_name}].sys.objects o")> _
        Public ReadOnly Property sql_ObjectsChecksum_SqlServer() As String
            Get
                Return CType(Me("sql_ObjectsChecksum_SqlServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("DECLARE @t1 BIGINT = @@CPU_BUSY, @i1 BIGINT = @@IDLE; WAITFOR DELAY '0:00:01.000'; SELECT CAST(100.0 * (@@CPU_BUSY - @t1) / NULLIF((@@CPU_BUSY - @t1) + (@@IDLE - @i1), 0) AS FLOAT)")> _
        Public ReadOnly Property sql_cpu_SQLServer() As String
            Get
                Return CType(Me("sql_cpu_SQLServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' Covers only the current database. The LEFT JOIN keeps the log file, whose filegroup name
        ''' is NULL. Sizes are pages × 8 / 1024 in integer arithmetic, so 1000 pages shows as 7 MB.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT DB_NAME() AS database_name, f.name AS file_name, fg.name AS filegroup_name, f.size * 8 / 1024 AS size_mb, FILEPROPERTY(f.name, 'SpaceUsed') * 8 / 1024 AS used_mb FROM sys.database_files f LEFT JOIN sys.filegroups fg ON fg.data_space_id = f.data_space_id")> _
        Public ReadOnly Property sql_Database_File_FileGroup_Stats_SQLServer() As String
            Get
                Return CType(Me("sql_Database_File_FileGroup_Stats_SQLServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' When {LogicalFileName} is left unfilled, the literal begins with { and matches LIKE
        ''' '{%', so every file of the current database returns. A filled-in name does not start
        ''' with { and selects that file only. The four since-last-call and per-second columns come
        ''' back as typed zeros; the query computes no rates.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT DB_NAME(vfs.database_id) AS database_name, vfs.file_id, mf.physical_name, vfs.num_of_bytes_read, vfs.num_of_bytes_written, vfs.sample_ms, CAST(0 AS BIGINT) AS num_of_bytes_read_since_last_call, CAST(0 AS BIGINT) AS num_of_bytes_write_since_last_call, CAST(0 AS FLOAT) AS avg_bytes_read_per_second, CAST(0 AS FLOAT) AS avg_bytes_write_per_second FROM sys.dm_io_virtual_file_stats(DB_ID(), NULL) vfs INNER JOIN sys.master_files mf ON mf.database_id = vfs.database_id AND mf.file_id = vfs.file_id WHERE '{LogicalFileName}' LIKE '{%' OR mf.name = '{LogicalFileName}'")> _
        Public ReadOnly Property sql_getFileStats() As String
            Get
                Return CType(Me("sql_getFileStats"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT t.name AS TableName FROM sys.tables t WHERE NOT EXISTS (SELECT 1 FROM sys.foreign_keys fk WHERE fk.parent_object_id = t.object_id OR fk.referenced_object_id = t.object_id)")> _
        Public ReadOnly Property sql_GetOrphanTablesList() As String
            Get
                ' A table is listed only when no foreign key points from it or to it.
                Return CType(Me("sql_GetOrphanTablesList"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT r.session_id, r.blocking_session_id, r.wait_type, r.wait_time, DB_NAME(r.database_id) AS database_name FROM sys.dm_exec_requests r WHERE r.blocking_session_id <> 0")> _
        Public ReadOnly Property sql_GetMasterBlockersInfo() As String
            Get
                ' Each row is a request that is waiting, with blocking_session_id naming the
                ' session that holds it up. The blocking session appears only if it is itself
                ' blocked.
                Return CType(Me("sql_GetMasterBlockersInfo"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT r.session_id, r.status, r.command, DB_NAME(r.database_id) AS database_name, r.start_time, t.text AS sql_text FROM sys.dm_exec_requests r CROSS APPLY sys.dm_exec_sql_text(r.sql_handle) t WHERE r.session_id <> @@SPID")> _
        Public ReadOnly Property sql_GetActiveSQLCommands_SQLServer() As String
            Get
                ' Excludes the session running this query through @@SPID. CROSS APPLY drops
                ' requests for which sys.dm_exec_sql_text returns no row.
                Return CType(Me("sql_GetActiveSQLCommands_SQLServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT st.session_id, at.transaction_id, at.name, at.transaction_begin_time FROM sys.dm_tran_active_transactions at INNER JOIN sys.dm_tran_session_transactions st ON st.transaction_id = at.transaction_id")> _
        Public ReadOnly Property sql_GetActiveOpenTransactions_SQLServer() As String
            Get
                Return CType(Me("sql_GetActiveOpenTransactions_SQLServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' step_id = 0 selects the job-outcome row of sysjobhistory, not its step rows. The LEFT
        ''' JOIN keeps jobs that never ran, with NULL run fields, and a job that ran many times
        ''' appears once per recorded run.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT j.name AS job_name, j.enabled, h.run_date, h.run_time, h.run_status FROM msdb.dbo.sysjobs j LEFT JOIN msdb.dbo.sysjobhistory h ON h.job_id = j.job_id AND h.step_id = 0 ORDER BY j.name")> _
        Public ReadOnly Property sql_GetJobsOutlook_SqlServer() As String
            Get
                Return CType(Me("sql_GetJobsOutlook_SqlServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' A job counts as running when its activity row has a start time but no stop time.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT j.name AS job_name, a.start_execution_date FROM msdb.dbo.sysjobactivity a INNER JOIN msdb.dbo.sysjobs j ON j.job_id = a.job_id WHERE a.start_execution_date IS NOT NULL AND a.stop_execution_date IS NULL")> _
        Public ReadOnly Property sql_GetJobsCurrentlyRunning_SqlServer() As String
            Get
                Return CType(Me("sql_GetJobsCurrentlyRunning_SqlServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' DATEDIFF counts minute boundaries crossed, so a job started at 10:00:59 shows 61 at
        ''' 11:01:00 and passes the &gt; 60 test although about 60 minutes have passed.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT j.name AS job_name, a.start_execution_date, DATEDIFF(MINUTE, a.start_execution_date, GETDATE()) AS running_minutes FROM msdb.dbo.sysjobactivity a INNER JOIN msdb.dbo.sysjobs j ON j.job_id = a.job_id WHERE a.start_execution_date IS NOT NULL AND a.stop_execution_date IS NULL AND DATEDIFF(MINUTE, a.start_execution_date, GETDATE()) > 60")> _
        Public ReadOnly Property sql_GetJobsLongRunning_SqlServer() As String
            Get
                Return CType(Me("sql_GetJobsLongRunning_SqlServer"), String)
            End Get
        End Property

        ''' <summary>
        ''' The Batch Requests/sec counter is cumulative despite its name, so the query reads it,
        ''' waits one second and subtracts: 1000500 − 1000000 = 500 batches in that second.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("DECLARE @c1 BIGINT = (SELECT cntr_value FROM sys.dm_os_performance_counters WHERE counter_name = 'Batch Requests/sec'); WAITFOR DELAY '0:00:01'; SELECT (SELECT cntr_value FROM sys.dm_os_performance_counters WHERE counter_name = 'Batch Requests/sec') - @c1 AS batch_requests")> _
        Public ReadOnly Property sql_GetLiveExecutionStatsCount() As String
            Get
                Return CType(Me("sql_GetLiveExecutionStatsCount"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT DB_NAME(database_id) AS database_name, SUM(num_of_bytes_read) AS bytes_read, SUM(num_of_bytes_written) AS bytes_written FROM sys.dm_io_virtual_file_stats(NULL, NULL) GROUP BY database_id")> _
        Public ReadOnly Property sql_GetIOActivity() As String
            Get
                ' NULL, NULL takes every file of every database. The byte counts are totals since
                ' the instance started, not a rate.
                Return CType(Me("sql_GetIOActivity"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT CAST(CONNECTIONPROPERTY('local_net_address') AS NVARCHAR(50))")> _
        Public ReadOnly Property sql_getIPAddress() As String
            Get
                ' CONNECTIONPROPERTY describes the current session, so the result is NULL when the
                ' session does not come over TCP. sql_getIPAddress2 below reads any connection
                ' that has an address instead.
                Return CType(Me("sql_getIPAddress"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT TOP 1 CAST(local_net_address AS NVARCHAR(50)) FROM sys.dm_exec_connections WHERE local_net_address IS NOT NULL")> _
        Public ReadOnly Property sql_getIPAddress2() As String
            Get
                ' TOP 1 without ORDER BY returns any one matching connection, which on a server
                ' with several addresses may differ from call to call.
                Return CType(Me("sql_getIPAddress2"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT CAST(SERVERPROPERTY('ComputerNamePhysicalNetBIOS') AS NVARCHAR(128))")> _
        Public ReadOnly Property sql_getMachineName() As String
            Get
                ' ComputerNamePhysicalNetBIOS names the node actually running the instance.
                ' MachineName in sql_getMachineName2 gives the virtual name on a failover cluster.
                Return CType(Me("sql_getMachineName"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT CAST(SERVERPROPERTY('MachineName') AS NVARCHAR(128))")> _
        Public ReadOnly Property sql_getMachineName2() As String
            Get
                Return CType(Me("sql_getMachineName2"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT SUM(size) * 8 / 1024.0 AS size_mb FROM sys.database_files")> _
        Public ReadOnly Property sql_getCurrentDatabaseSize() As String
            Get
                ' sys.database_files size is in 8 KB pages and covers only the current database,
                ' logs included. 1280 pages give 1280 × 8 / 1024.0 = 10.0 MB.
                Return CType(Me("sql_getCurrentDatabaseSize"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT SUM(size) * 8 / 1024.0 AS size_mb FROM sys.database_files WHERE physical_name LIKE '{%1}:%'")> _
        Public ReadOnly Property sql_getCurrentDatabaseSize_SpecificDrive() As String
            Get
                ' {%1} takes a drive letter, so 'D' forms the pattern 'D:%' and sums only the
                ' files whose physical path starts with D:.
                Return CType(Me("sql_getCurrentDatabaseSize_SpecificDrive"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT cpu_count AS Internal_Value FROM sys.dm_os_sys_info")> _
        Public ReadOnly Property sql_getNumberOfCPU() As String
            Get
                ' cpu_count is the number of logical CPUs the instance sees.
                Return CType(Me("sql_getNumberOfCPU"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT DATEDIFF(DAY, sqlserver_start_time, GETDATE()) AS running_days FROM sys.dm_os_sys_info")> _
        Public ReadOnly Property sql_getSqlServiceRunningTime() As String
            Get
                ' DATEDIFF counts midnights crossed, so a service started at 23:00 shows 1 day at
                ' 01:00 the next morning.
                Return CType(Me("sql_getSqlServiceRunningTime"), String)
            End Get
        End Property

    End Class

End Namespace
