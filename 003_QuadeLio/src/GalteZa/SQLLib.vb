' Holds the connection settings, cached server facts and connection state for SQL Server, MySQL,
' PostgreSQL and Oracle. It picks a client library per server type: SqlClient for SQL Server, ODBC
' for MySQL and PostgreSQL, and OLE DB for Oracle. Connection strings come from Config templates
' whose {ServerName}, {DatabaseName}, {Username} and {Password} placeholders are filled from
' Settings. OpenConnection opens one connection, times it and leaves it in an _async_cache field,
' which OpenConnectionAsync reads after running it on a background thread. Status changes go
' through _setConnectionStatus, and the server-version properties call GetSQLServerVersion lazily
' while the version is still unchecked.
Imports System.Threading

Namespace GalteZa
<Serializable()> _
Partial Public Class SqlLib
    Inherits System.Exception
    Implements IDisposable, ICloneable


    ''' <summary>
    ''' Shared by every SqlLib instance. It supplies the connection string templates as named
    ''' members, and SQL text looked up by key through its default indexer in GetSQLStatementByType.
    ''' </summary>
    Private Shared Config As New SQLLibConfig

    ''' <summary>
    ''' Raised only by _setConnectionStatus, and only when the status really differs from the
    ''' current one.
    ''' </summary>
    Public Event ConnectionStatusChanged(iStatus As Connection_Status_Enum)


    ''' <summary>
    ''' These three fields hold the last connection that OpenConnection opened for each client
    ''' library. OpenConnectionAsync reads them back, because its thread cannot return a value
    ''' directly.
    ''' </summary>
    Private _async_cache_sqlconn As SqlClient.SqlConnection
    Private _async_cache_odbcConn As Odbc.OdbcConnection
    Private _async_cache_oledbConn As OleDb.OleDbConnection
    Private _LastException As Exception
    ''' <summary>
    ''' Only SQL Server connections go into this cache, through CacheAddSqlConnection, and only
    ''' while _CacheConnections is True.
    ''' </summary>
    Private _CacheConnectionList As Dictionary(Of String, SqlClient.SqlConnection)
    ''' <summary>
    ''' When True, OpenConnection hands each new SQL Server connection to CacheAddSqlConnection
    ''' before calling Open on it. ODBC and OLE DB connections are not passed to it.
    ''' </summary>
    Private _CacheConnections As Boolean

    ''' <summary>
    ''' Updated only when OpenConnection reaches one of its server-type branches without an
    ''' exception. On a failed open the previous duration stays.
    ''' </summary>
    Private _ConnectionOpenTime As TimeSpan


    Private __test_sqlconn As SqlClient.SqlConnection
    ''' <summary>
    '''   Used to indicate that the user clicked the CANCEL button and will instruct the export 
    '''   threads to cancel safely by rolling back transactions 
    ''' </summary>
    ''' <remarks></remarks>
    Private _CancelRequested As Boolean

    ''' <summary>
    ''' OnSqlRowsCopied checks this on each progress notification and sets it back to False once it
    ''' aborts the copy. One request therefore cancels a single bulk copy.
    ''' </summary>
    Public Property CancelRequested As Boolean
        Get
            Return _CancelRequested
        End Get
        Set(value As Boolean)
            _CancelRequested = value
        End Set
    End Property

    Public ReadOnly Property Cache As SqlLibCache
        Get
            Return _Cache
        End Get
    End Property

    Public Property CacheConnections() As Boolean
        Get
            Return _CacheConnections
        End Get
        Set(ByVal value As Boolean)
            _CacheConnections = value
        End Set
    End Property

    Public ReadOnly Property LastConnectionStatusString As String
        Get
            Return _LastConnectionStatusString
        End Get
    End Property

    Public ReadOnly Property CurrentConnectionStatus() As Connection_Status_Enum
        Get
            Return _CurrentConnectionStatus
        End Get
    End Property

    Public ReadOnly Property ConnectionOpenTime As TimeSpan
        Get
            Return _ConnectionOpenTime
        End Get
    End Property

    Friend Property MaxNumberOfThreads() As Integer
        Get
            Return _MaxNumberOfThreads
        End Get
        Set(ByVal value As Integer)
            _MaxNumberOfThreads = value
        End Set
    End Property

    ''' <summary>
    ''' The getter calls GetSQLServerVersion(-1) while _SQLServerVersion is still
    ''' Version_SQL_Server_NotChecked, so the first read may query the server. The version,
    ''' architecture and service pack getters below follow the same rule.
    ''' </summary>
    Public ReadOnly Property SQLServerVersionString() As String
        Get
            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then
                GetSQLServerVersion(-1)
            End If
            Return _SQLServerVersionString
        End Get
    End Property

    Public ReadOnly Property SQLServerVersion() As SQLServerVersion_Enum
        Get
            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then
                GetSQLServerVersion(-1)
            End If
            Return _SQLServerVersion
        End Get
    End Property

    Public ReadOnly Property SQLServerArchitecture() As SQLServerArchitecture_Enum
        Get
            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then
                GetSQLServerVersion(-1)
            End If
            Return _SQLServerArchitecture
        End Get
    End Property

    Public ReadOnly Property SQLServerEdition() As SQLServerEdition_Enum
        Get
            ' __FetchingSQLServerEdition is set before the lookup starts. While it is True, a read
            ' made during that lookup returns the current _SQLServerEdition instead of starting a
            ' second call.
            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked And Not __FetchingSQLServerEdition Then
                __FetchingSQLServerEdition = True
                GetSQLServerVersion(-1)
            End If
            Return _SQLServerEdition
        End Get
    End Property

    Public ReadOnly Property SQLServerServicePack() As SQLServerServicePack_Enum
        Get
            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then
                GetSQLServerVersion(-1)
            End If
            Return _SQLServerServicePack
        End Get
    End Property

    Public Property LoggerObject As DLLogger
        Get
            Return MyLogger
        End Get
        Set(ByVal value As DLLogger)
            MyLogger = value
        End Set
    End Property

    Public Property ConnectionString As String
        Get
            ' In VB, Nothing compares equal to "", so either test covers both cases. The string
            ' built here is stored, so later changes to Settings do not affect it until
            ' ConnectionString is set to Nothing or "" again.
            If _ConnectionString Is Nothing Or _ConnectionString = "" Then
                _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)
            End If
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property


    Public Function EnableDAC() As Boolean
        Dim stEnableDAC As String
        ' The statement text is taken from Config, and ExecuteCommand's Boolean result is returned
        ' to the caller unchanged.
        stEnableDAC = Config.sqlConfig_EnableDAC.ToString
        Return ExecuteCommand(stEnableDAC, False)
    End Function

    Public Property Settings() As SQLLibConnectionSettings
        Get
            Return _Settings
        End Get
        Set(ByVal value As SQLLibConnectionSettings)
            _Settings = value
        End Set
    End Property

    Private _EnableSmartAzureSyntaxFilter As Boolean
    Public Property EnableSmartAzureSyntaxFilter As Boolean
        Get
            Return _EnableSmartAzureSyntaxFilter
        End Get
        Set(ByVal value As Boolean)
            _EnableSmartAzureSyntaxFilter = value
        End Set
    End Property

    Private _uuid As String
    Public Property uuid As String
        Get
            Return _uuid
        End Get
        Set(ByVal value As String)
            _uuid = value
        End Set
    End Property

    Public ReadOnly Property LastException() As Exception
        Get
            Return _LastException
        End Get
    End Property

    Private _LastInsertStatement As String
    Public Property LastInsertStatement As String
        Get
            Return _LastInsertStatement
        End Get
        Set(ByVal value As String)
            _LastInsertStatement = value
        End Set
    End Property

    Private Sub WriteDebug(ByVal sText As String, Optional ByVal Sev As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Verbose, Optional ByVal FunctionName As String = "")

    End Sub

    ''' <summary>
    ''' Splits PATH on ";" and tests each entry joined with "\" and the file name. For example, if
    ''' PATH is "C:\a;C:\b" and the file exists only in C:\b, the result is {"C:\b\file"}. Matches
    ''' keep PATH order.
    ''' </summary>
    Private Function findFileInPathEnvironment(ByVal fileToFind As String) As String()
        Dim splittedPaths() As String
        Dim i As Integer
        Dim rStArray() As String

        ' A zero-length array rather than Nothing, so a caller can test Length = 0 when the file
        ' is found nowhere.
        ReDim rStArray(-1)
        splittedPaths = Split(Environment.GetEnvironmentVariable("PATH"), ";")
        i = 0
        For Each pathItem As String In splittedPaths
            If IO.File.Exists(pathItem & "\" & fileToFind) Then
                ' ReDim Preserve grows the array by one slot for each match and keeps the earlier
                ' entries.
                ReDim Preserve rStArray(i)
                rStArray.SetValue(pathItem & "\" & fileToFind, i)
                i = i + 1
            End If
        Next

        Return rStArray
    End Function

    Private Function buildConnectionStringForOracle() As String
        Dim stConnString As String
        stConnString = _ConnectionString
        stConnString = Config.SQLConnString_Oracle_OLEDB


        'ODBC Driver for Oracle
        'Parameters
        'Driver={Oracle ODBC Driver};Dbq=MyTNSName;Uid=Me;Pwd=secret;

        'OLE DB Provider for Oracle
        'Parameters
        'Provider=OraOLEDB.Oracle;Data Source=MyTNSName; User Id=Me;Password=secret;
        'Example - No TNS
        'Provider=OraOLEDB.Oracle;Data Source=NO_TNS_NAME;OLEDB.NET=True;
        'Provider=MSDAORA;Data Source=ORACLE8i7;Persist Security Info=True;User ID=Me;Password=secret
        'Provider=MSDAORA;Data Source=ORACLE8i7;OSAuthent=1

        With Settings
            ' Replace uses its default binary comparison, so a placeholder must match the
            ' template's case exactly. Values are inserted verbatim. The "master" mapping below
            ' writes into Settings.Database itself, so later uses of Settings see "system".
            stConnString = Replace(stConnString, "{ServerName}", .Server_Address)

            'the default database name differs per server type
            If .Database = "master" Then .Database = "system"

            stConnString = Replace(stConnString, "{DatabaseName}", .Database)
            stConnString = Replace(stConnString, "{Username}", .Username)
            stConnString = Replace(stConnString, "{Password}", .Password)
        End With
        Return stConnString
    End Function

    Private Function buildConnectionStringForMySQL() As String
        Dim stConnString As String
        stConnString = _ConnectionString

        'MySQL Provider for OLE DB
        stConnString = Config.SQLConnString_MySQL_Provider

        With Settings
            ' For MySQL the placeholders are filled the same way, and "master" is turned into
            ' "mysql" in Settings.Database.
            stConnString = Replace(stConnString, "{ServerName}", .Server_Address)

            'the default database name differs per server type
            If .Database = "master" Then .Database = "mysql"

            stConnString = Replace(stConnString, "{DatabaseName}", .Database)
            stConnString = Replace(stConnString, "{Username}", .Username)
            stConnString = Replace(stConnString, "{Password}", .Password)
            ' The port goes on the end of the filled template. For example, Server_Port 3306
            ' appends "Port=3306;", while 0 or a negative value leaves the template's own port
            ' handling in place.
            If .Server_Port > 0 Then stConnString &= "Port=" & .Server_Port & ";"
        End With
        Return stConnString
    End Function

    Private Function buildConnectionStringForNuoDB() As String
        Dim stConnString As String
        stConnString = _ConnectionString

        ' The NuoDB ODBC template maps the default "master" database to "test", and there is no
        ' port handling.
        stConnString = Config.SQLConnString_NuoDB_ODBC

        With Settings
            stConnString = Replace(stConnString, "{ServerName}", .Server_Address)

            'the default database name differs per server type
            If .Database = "master" Then .Database = "test"

            stConnString = Replace(stConnString, "{DatabaseName}", .Database)
            stConnString = Replace(stConnString, "{Username}", .Username)
            stConnString = Replace(stConnString, "{Password}", .Password)
        End With
        Return stConnString
    End Function

    Private Function buildConnectionStringForPostgreSQL(Optional ByVal useAnsiODBC As Boolean = True) As String
        Dim stConnString As String
        stConnString = _ConnectionString

        ' The default, True, selects the ANSI ODBC template, and False selects the Unicode one.
        ' The rest follows the MySQL builder, with "postgres" as the mapped default database.
        If useAnsiODBC = False Then
            stConnString = Config.SQLConnString_PostgreSQL_ODBC_UNICODE
        Else
            stConnString = Config.SQLConnString_PostgreSQL_ODBC_ANSI
        End If

        With Settings
            stConnString = Replace(stConnString, "{ServerName}", .Server_Address)

            'the default database name differs per server type
            If .Database = "master" Then .Database = "postgres"

            stConnString = Replace(stConnString, "{DatabaseName}", .Database)
            stConnString = Replace(stConnString, "{Username}", .Username)
            stConnString = Replace(stConnString, "{Password}", .Password)
            If .Server_Port > 0 Then stConnString &= "Port=" & .Server_Port & ";"
        End With
        Return stConnString
    End Function

    Private Sub _setConnectionStatus(ByVal cs As Connection_Status_Enum)
        ' The early return makes ConnectionStatusChanged fire only on transitions. Setting Offline
        ' twice raises it once.
        If (_CurrentConnectionStatus = cs) Then
            'no need to change current status
            Return
        End If

        _CurrentConnectionStatus = cs
        ' Status values not listed here leave _LastConnectionStatusString at its previous text,
        ' but the event is still raised.
        Select Case cs
            Case Connection_Status_Enum.Connection_Status_Online
                _LastConnectionStatusString = "Online"
            Case Connection_Status_Enum.Connection_Status_Offline
                _LastConnectionStatusString = "Offline"
            Case Connection_Status_Enum.Connection_Status_Unknown
                _LastConnectionStatusString = "Unknown Error"
            Case Connection_Status_Enum.Connection_Status_Timeout
                _LastConnectionStatusString = "Timeout Expired"
        End Select
        RaiseEvent ConnectionStatusChanged(cs)
    End Sub


    ''' <summary>
    ''' Builds the Config key from the prefix and a server-type suffix. For example, prefix "X" with
    ''' MySQL looks up "X_MySQL", while types with no suffix here use "X" itself. The result is
    ''' converted with CStr.
    ''' </summary>
    Private Function GetSQLStatementByType(ByRef stPrefix As String) As String
        Dim stSqlQuery As String
        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            stSqlQuery = stPrefix & "_SQLServer"
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
            stSqlQuery = stPrefix & "_MySQL"
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
            stSqlQuery = stPrefix & "_PostgreSQL"
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
            stSqlQuery = stPrefix & "_Oracle"
        Else
            stSqlQuery = stPrefix
        End If
        Return CStr(Config(stSqlQuery))
    End Function


    ''' <summary>
    ''' Handler for SqlBulkCopy progress notifications. It reports _TableName, the rows copied so
    ''' far and _BulkCopyTotalRows to listeners and to the log before checking for a cancel.
    ''' </summary>
    Private Sub OnSqlRowsCopied(ByVal sender As Object, ByVal args As SqlClient.SqlRowsCopiedEventArgs)

        RaiseEvent BulkCopyProgressChanged(_TableName, args.RowsCopied, _BulkCopyTotalRows)
        MyLogger.WriteToLog((_TableName & " - " & args.RowsCopied.ToString() & " Row/s Copied"), DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")


        If CancelRequested Then
            WriteDebug("Cancel Request Acceptect - ExportMemoryDataTableToServer", DLLogger.LogSeverity_Enum.LogSeverity_Warning, "ExportMemoryDataTableToServer")
            CancelRequested = False ' RESET THE FLAG! THIS IS VERY IMPORTANT
            ' Setting Abort makes SqlBulkCopy stop the copy after this notification instead of
            ' sending further batches.
            args.Abort = True
            RaiseEvent CancelRequestAccepted("BulkCopyProgressChanged", "Export has been cancelled after " & args.RowsCopied.ToString & " Row/s")
            sender = Nothing
            Return
        End If


    End Sub

    ''' <summary>
    ''' Opens its own connection for each call, and the finally block disposes it whether or not the
    ''' command fails.
    ''' </summary>
    Private Function ExecuteCommand_GetSingleResult_OleDb(ByVal SQLText As String) As Object
        Dim CmdNew As OleDb.OleDbCommand
        Dim cnt As OleDb.OleDbConnection
        Dim rObj As Object


        rObj = Nothing
        Try
            cnt = New OleDb.OleDbConnection(ConnectionString)
            cnt.Open()
            CmdNew = New OleDb.OleDbCommand(SQLText, cnt)
            CmdNew.CommandTimeout = Settings.QueryTimeout
            Dim dr As OleDb.OleDbDataReader = CmdNew.ExecuteReader()
            ' Every row is read, and the first column of the last row wins. A database NULL comes
            ' back as DBNull, not Nothing.
            While (dr.Read())
                rObj = dr(0)
            End While
            ' With no rows read, the result is RecordsAffected. That is the row count for an
            ' UPDATE or DELETE, and typically -1 for a SELECT that returned nothing.
            If rObj Is Nothing Then
                rObj = dr.RecordsAffected
            End If
            dr.Close()

            cnt.Close()
            Return rObj
        Catch ex As Exception
            MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
        Finally
            CmdNew = Nothing
            If cnt IsNot Nothing Then cnt.Dispose()
            cnt = Nothing
        End Try
        Return rObj
    End Function

    ''' <summary>
    ''' Same steps as the OLE DB single-result version, using ODBC classes. Last-row wins,
    ''' RecordsAffected stands in when there are no rows, and errors are logged and swallowed.
    ''' </summary>
    Private Function ExecuteCommand_GetSingleResult_odbc(ByVal SQLText As String) As Object
        Dim CmdNew As Odbc.OdbcCommand
        Dim cnt As Odbc.OdbcConnection
        Dim rObj As Object


        rObj = Nothing
        Try
            cnt = New Odbc.OdbcConnection(ConnectionString)
            cnt.Open()
            CmdNew = New Odbc.OdbcCommand(SQLText, cnt)
            CmdNew.CommandTimeout = Settings.QueryTimeout
            Dim dr As Odbc.OdbcDataReader = CmdNew.ExecuteReader()
            While (dr.Read())
                rObj = dr(0)
            End While
            If rObj Is Nothing Then
                rObj = dr.RecordsAffected
            End If

            dr.Close()

            cnt.Close()
            Return rObj
        Catch ex As Exception
            MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
        Finally
            CmdNew = Nothing
            If cnt IsNot Nothing Then cnt.Dispose()
            cnt = Nothing
        End Try
        Return rObj
    End Function


    Private Function ExecuteCommand_OleDb(ByVal SQLText As String) As Boolean
        Dim CmdNew As OleDb.OleDbCommand
        Dim cnt As OleDb.OleDbConnection

        Try
            cnt = New OleDb.OleDbConnection(ConnectionString)
            cnt.Open()
            CmdNew = New OleDb.OleDbCommand(SQLText, cnt)
            CmdNew.CommandTimeout = Settings.QueryTimeout
            ' The reader is opened so the statement runs, but nothing is read from it. Closing the
            ' connection afterwards ends the reader.
            CmdNew.ExecuteReader()
            cnt.Close()
            Return True
        Catch ex As Exception
            MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
            ExecuteCommand_OleDb = False
            ' Unlike the ODBC version, this rethrows after logging, so callers see the exception
            ' instead of a False result.
            Throw
        Finally
            CmdNew = Nothing
            If cnt IsNot Nothing Then cnt.Dispose()
            cnt = Nothing
        End Try
    End Function

    Private Function ExecuteCommand_odbc(ByVal SQLText As String) As Boolean
        Dim CmdNew As Odbc.OdbcCommand
        Dim cnt As Odbc.OdbcConnection

        Try
            cnt = New Odbc.OdbcConnection(ConnectionString)
            cnt.Open()
            CmdNew = New Odbc.OdbcCommand(SQLText, cnt)
            CmdNew.CommandTimeout = Settings.QueryTimeout
            CmdNew.ExecuteReader()
            cnt.Close()
            Return True
        Catch ex As Exception
            MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
            ' Failures are logged and reported as False, and no exception reaches the caller.
            Return False
        Finally
            CmdNew = Nothing
            If cnt IsNot Nothing Then cnt.Dispose()
            cnt = Nothing
        End Try

    End Function

    ''' <summary>
    '''   this function has been redesigned to ensure it doesn't hang for ever
    ''' </summary>
    ''' <returns>the sqlconnection object</returns>
    ''' <remarks></remarks>
    Private Function OpenConnection(Optional ByVal hardEnforceConnectionTimeout As Boolean = True) As Object
        Dim sw As Stopwatch = Stopwatch.StartNew
        ' The limit in seconds is Settings.ConnectionTimeout when hardEnforceConnectionTimeout is
        ' True and 30 otherwise. For example, ConnectionTimeout 15 gives a limit of 15000 ms.
        Dim ado_net_connection_timeout As Integer = Settings.ConnectionTimeout
        Dim rConn As Object = Nothing

        Try
            If Not hardEnforceConnectionTimeout Then
                'the connection timeout set in ado.net cannot be trusted 
                'hence we enforce a timeout facility hardcoded here
                ado_net_connection_timeout = 30
            End If

            ' This loop is not a retry. Every path through the body ends with Exit While on the
            ' first pass, and the limit is checked only after Open has returned.
            While (sw.ElapsedMilliseconds < (ado_net_connection_timeout * 1000))
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                    Dim cnt As SqlClient.SqlConnection
                    cnt = New SqlClient.SqlConnection(ConnectionString)
                    If _CacheConnections = True Then
                        ' The connection reaches the cache before Open is called on it.
                        CacheAddSqlConnection(cnt)
                    End If
                    cnt.Open()
                    _async_cache_sqlconn = cnt
                    sw.Stop()
                    _ConnectionOpenTime = sw.Elapsed
                    rConn = cnt
                    Exit While
                End If

                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    Dim myLibSqlOdbcReturnMySqlConn As Odbc.OdbcConnection
                    myLibSqlOdbcReturnMySqlConn = New Odbc.OdbcConnection(ConnectionString)
                    myLibSqlOdbcReturnMySqlConn.Open()
                    _async_cache_odbcConn = myLibSqlOdbcReturnMySqlConn
                    sw.Stop()
                    _ConnectionOpenTime = sw.Elapsed
                    rConn = myLibSqlOdbcReturnMySqlConn
                    Exit While
                End If

                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                    Dim pgcnt As Odbc.OdbcConnection
                    pgcnt = New Odbc.OdbcConnection(ConnectionString)
                    pgcnt.Open()
                    _async_cache_odbcConn = pgcnt
                    sw.Stop()
                    _ConnectionOpenTime = sw.Elapsed
                    rConn = pgcnt
                    Exit While
                End If

                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    Dim ocnt As OleDb.OleDbConnection
                    ocnt = New OleDb.OleDbConnection(ConnectionString)
                    ocnt.Open()
                    _async_cache_oledbConn = ocnt
                    sw.Stop()
                    _ConnectionOpenTime = sw.Elapsed
                    rConn = ocnt
                    Exit While
                End If

                ' Server types with no branch above get Nothing without trying to connect.
                rConn = Nothing
                Exit While
            End While

            sw.Stop()
            ' A connection that did open but took longer than the limit is closed and returned as
            ' Nothing, while the matching _async_cache field still holds it, closed. For example,
            ' with a limit of 30 seconds, an open that took 31 seconds counts as a timeout.
            If sw.ElapsedMilliseconds >= (ado_net_connection_timeout * 1000) Then
                MyLogger.WriteToLog("OpenConnection aborted due to hard timeout limitation (overriding ado.net)", DLLogger.LogSeverity_Enum.LogSeverity_Warning, "")
                If rConn IsNot Nothing Then rConn.Close()
                rConn = Nothing
            End If
        Catch ex As Exception
            ' Any exception, usually from Open, is reported and turned into a Nothing result, so
            ' callers cannot tell a failure from an unknown server type.
            ReportError(ex, "OpenConnection to " & Settings.Server_Address, DLLogger.LogSeverity_Enum.LogSeverity_Error)
            rConn = Nothing
        End Try
        Return rConn
    End Function

    Private Function OpenConnectionAsync() As Object
        Dim sw As Stopwatch = New Stopwatch

        Try
            ' The thread runs OpenConnection(True). Its result comes back only through the
            ' _async_cache_* fields.
            Dim t As New Thread(AddressOf OpenConnectionAsyncSQLServer)
            t.Name = "OpenConnectionThread"
            t.Start()

            sw.Start()
            ' Polls every 20 ms and pumps Windows Forms messages through Application.DoEvents, so
            ' a UI caller stays responsive. It stops when the thread ends or ConnectionTimeout
            ' seconds pass.
            While t.ThreadState <> Threading.ThreadState.Stopped And _
                sw.ElapsedMilliseconds < (Settings.ConnectionTimeout * 1000)
                Application.DoEvents()
                Thread.Sleep(20)
            End While
            t = Nothing

            ' After a timeout the thread may still be running, so the field read here can still
            ' hold an earlier connection or Nothing. Server types other than SQL Server read
            ' _async_cache_odbcConn.
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                Return _async_cache_sqlconn
            Else
                Return _async_cache_odbcConn
            End If
        Catch ex As Exception
            ReportError(ex, "OpenConnectionAsync", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Thread body of OpenConnectionAsync: OpenConnection leaves the opened connection in the
    ''' _async_cache_* field of the server type.
    ''' </summary>
    Private Sub OpenConnectionAsyncSQLServer()
        OpenConnection(True)
    End Sub


    Private Function DataTableToListOfString(ByVal DT As DataTable) As List(Of String)
        Dim rList As New List(Of String)
        Dim i As Integer
        If Not DT Is Nothing Then
            ' Only the first column of each row is used. CStr throws InvalidCastException on a
            ' DBNull cell, and a Nothing table gives an empty list.
            For i = 0 To DT.Rows.Count - 1
                rList.Add(CStr(DT.Rows(i)(0)))
            Next
        End If
        Return rList
    End Function

    Private Function getSQLServerVersionWMI() As String
        ' Returns Nothing on every call.
        Return Nothing
    End Function


End Class
End Namespace
