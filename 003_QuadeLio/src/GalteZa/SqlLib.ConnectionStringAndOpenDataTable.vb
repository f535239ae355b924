' Builds provider-specific connection strings from the shared Settings object and runs query text
' into DataTables over SqlClient, ODBC or OLE DB. BuildConnectionString either hands back the
' cached string while the connection is online and settings are unchanged, or rebuilds it from
' Config templates or SqlConnectionStringBuilder and clears Settings.IsDirty. Each query method
' first rebuilds _ConnectionString when it is Nothing or settings are dirty, then opens a
' connection, executes the text, loads the reader into a DataTable and closes the connection.
' OpenDataTable sends MySQL and PostgreSQL to the ODBC path and Oracle to the OLE DB path. Errors
' go to ReportError; the single-query methods rethrow only when ThrowException is set.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb


Namespace GalteZa
Partial Public Class SqlLib


    Inherits Exception


    ''' <summary>
    ''' Returns a connection string for the current Settings without storing it; callers assign the
    ''' result to _ConnectionString. SQL Server strings come from SqlConnectionStringBuilder by
    ''' default, or from a Config template with placeholder tokens chosen by
    ''' SQLServerConnectionStringProvider when bUseDotNetBuilder is False. Other server types use
    ''' their own template or helper. An empty string means required settings were missing.
    ''' </summary>
    Friend Function BuildConnectionString(Optional ByVal bUseDotNetBuilder As Boolean = True, Optional ByVal SQLServerConnectionStringProvider As EnumSQLServerConnectionStringProvider = EnumSQLServerConnectionStringProvider.ProviderDotNet) As String
        Dim SubName = "BuildConnectionString"
        ' Starting from the cached string means a server type that matches none of the branches
        ' below gets the cached value back, or "" when settings were dirty.
        Dim l_ConnectionString As String = _ConnectionString
        Try

            With Settings()

                ' A dirty flag discards the cache and is cleared at once, so later calls can take
                ' the cached path again.
                If .IsDirty Then
                    l_ConnectionString = ""
                    .IsDirty = False
                End If

                ' The cache is reused only while the connection status is online; any other status
                ' forces a rebuild even with unchanged settings.
                If l_ConnectionString <> "" And _CurrentConnectionStatus = Connection_Status_Enum.Connection_Status_Online Then
                    Return l_ConnectionString
                End If


                ' MS Access is exempt because its template is filled from Database and Password
                ' only and never uses a server address.
                If .Server_Address = "" And .Server_Type <> SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MSAccess Then Return ""

                If .Database = "" Then
                End If

                WriteDebug("Building Connection String", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, SubName)

                If .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

                    ' Template path: the provider picks a Config template whose {Username},
                    ' {Password}, {ServerName}, {DatabaseName}, {Protocol}, {Mars} and {Timeout}
                    ' tokens are replaced below. SQL authentication with an empty Username returns
                    ' "" rather than a string with a blank login.
                    If bUseDotNetBuilder = False Then

                        If SQLServerConnectionStringProvider = EnumSQLServerConnectionStringProvider.ProviderDotNet Then
                            'System.Data.SqlClient
                            If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL Then
                                If .Username = "" Then Return ""
                                l_ConnectionString = Config.SQLConnString_DotNet_SQLAuthentication
                                l_ConnectionString = Replace(l_ConnectionString, "{Username}", .Username)
                                l_ConnectionString = Replace(l_ConnectionString, "{Password}", .Password)

                            Else
                                l_ConnectionString = Config.SQLConnString_DotNet_TrustedAuthentication


                            End If
                        ElseIf SQLServerConnectionStringProvider = EnumSQLServerConnectionStringProvider.ProviderOleDb Then
                            'OLEDB
                            If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL Then
                                If .Username = "" Then Return ""
                                l_ConnectionString = Config.SQLConnString_OLEDB_SQLAuthentication
                                l_ConnectionString = Replace(l_ConnectionString, "{Username}", .Username)
                                l_ConnectionString = Replace(l_ConnectionString, "{Password}", .Password)

                            Else
                                l_ConnectionString = Config.SQLConnString_OLEDB_TrustedAuthentication


                            End If
                        ElseIf SQLServerConnectionStringProvider = EnumSQLServerConnectionStringProvider.ProviderNativeClient9 Then

                            If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL Then
                                If .Username = "" Then Return ""
                                l_ConnectionString = Config.SQLConnString_OLEDB_2005_SQLAuthentication
                                l_ConnectionString = Replace(l_ConnectionString, "{Username}", .Username)
                                l_ConnectionString = Replace(l_ConnectionString, "{Password}", .Password)

                            Else
                                l_ConnectionString = Config.SQLConnString_OLEDB_2005_TrustedAuthentication

                            End If

                        ElseIf SQLServerConnectionStringProvider = EnumSQLServerConnectionStringProvider.ProviderNativeClient10 Then
                            ' The Native Client 10 branch fills its own server, database,
                            ' {Encrypt}, protocol and MARS tokens before the shared steps, and it
                            ' is the only provider that handles {Encrypt}. Its MARS step replaces
                            ' "{Mars}" and also turns on Asynchronous Processing; once replaced,
                            ' the shared ";{Mars}" step finds nothing to change.
                            If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL Then
                                If .Username = "" Then Return ""
                                l_ConnectionString = Config.SQLConnString_OLEDB_2008_SQLAuthentication.ToString()
                                l_ConnectionString = Replace(l_ConnectionString, "{Username}", .Username)
                                l_ConnectionString = Replace(l_ConnectionString, "{Password}", .Password)

                            Else
                                l_ConnectionString = Config.SQLConnString_OLEDB_2008_TrustedAuthentication

                            End If

                            If Not .useDAC Then
                                l_ConnectionString = Replace(l_ConnectionString, "{ServerName}", .Server_Address)
                            Else
                                ' Dedicated admin connection: Server_Address "db01" becomes
                                ' "admin:db01".
                                l_ConnectionString = Replace(l_ConnectionString, "{ServerName}", "admin:" & .Server_Address)

                            End If

                            If .Database <> "" Then
                                l_ConnectionString = Replace(l_ConnectionString, "{DatabaseName}", .Database)
                            Else
                                ' The token is removed together with its leading semicolon so no
                                ' empty segment is left in the string.
                                l_ConnectionString = Replace(l_ConnectionString, ";{DatabaseName}", "")
                            End If

                            If .Encrypt Then
                                l_ConnectionString = l_ConnectionString.Replace("{Encrypt}", "Encrypt=True;")
                            Else
                                l_ConnectionString = l_ConnectionString.Replace("{Encrypt}", "")
                            End If

                            If .Server_Protocol = SQLLibConnectionSettings.Server_Protocol_Enum.adProtocolDefault Then
                                l_ConnectionString = Replace(l_ConnectionString, ";{Protocol}", "")
                            Else
                                l_ConnectionString = Replace(l_ConnectionString, ";{Protocol}", "")

                            End If
                            If .Use_Mars Then
                                l_ConnectionString = Replace(l_ConnectionString, "{Mars}", "MultipleActiveResultSets=True;Asynchronous Processing=True")

                            Else
                                l_ConnectionString = Replace(l_ConnectionString, ";{Mars}", "")
                            End If

                        End If

                        ' Shared token filling for every template provider; the credential
                        ' replacement repeats harmlessly when a branch above already filled them.
                        ' Under trusted authentication the whole literal credential segment is
                        ' cut, which only works if the template contains exactly that text.
                        If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL Then
                            If .Username = "" Then Return ""
                            l_ConnectionString = Replace(l_ConnectionString, "{Username}", .Username)
                            l_ConnectionString = Replace(l_ConnectionString, "{Password}", .Password)


                        Else
                            l_ConnectionString = Replace(l_ConnectionString, "User Id={Username};Password={Password};", "")
                        End If


                        If Not .useDAC Then
                            l_ConnectionString = Replace(l_ConnectionString, "{ServerName}", .Server_Address)
                        Else
                            l_ConnectionString = Replace(l_ConnectionString, "{ServerName}", "admin:" & .Server_Address)

                        End If

                        If .Database <> "" Then
                            l_ConnectionString = Replace(l_ConnectionString, "{DatabaseName}", .Database)
                        Else
                            l_ConnectionString = Replace(l_ConnectionString, ";{DatabaseName}", "")
                        End If

                        If .Server_Protocol = SQLLibConnectionSettings.Server_Protocol_Enum.adProtocolDefault Then
                            l_ConnectionString = Replace(l_ConnectionString, ";{Protocol}", "")
                        Else
                            l_ConnectionString = Replace(l_ConnectionString, ";{Protocol}", "")

                        End If
                        If .Use_Mars Then
                            l_ConnectionString = Replace(l_ConnectionString, "{Mars}", "MultipleActiveResultSets=True")

                        Else
                            l_ConnectionString = Replace(l_ConnectionString, ";{Mars}", "")
                        End If

                        ' Example: ConnectionTimeout 30 turns ";{Timeout}" into ";Connection
                        ' Timeout=30"; 0 or a negative value drops the token and leaves the
                        ' provider default.
                        If .ConnectionTimeout > 0 Then
                            l_ConnectionString = Replace(l_ConnectionString, ";{Timeout}", ";Connection Timeout=" & .ConnectionTimeout.ToString)
                        Else
                            l_ConnectionString = Replace(l_ConnectionString, ";{Timeout}", "")
                        End If

                    Else


                        ' Builder path for SQL Server; the builder takes care of quoting values,
                        ' so special characters in passwords or names need no manual escaping.
                        Dim cBuilder As New SqlConnectionStringBuilder

                        If Not .useDAC Then
                            cBuilder.DataSource = .Server_Address
                        Else
                            cBuilder.DataSource = "admin:" & .Server_Address
                        End If
                        ' The port is appended with a comma, so "db01" with port 1433 gives
                        ' "db01,1433", and with DAC "admin:db01,1433".
                        If .Server_Port > 0 Then cBuilder.DataSource &= "," & .Server_Port
                        If .Database <> "" Then
                            cBuilder.InitialCatalog = .Database
                        End If
                        If .Use_Mars Then
                            cBuilder.MultipleActiveResultSets = .Use_Mars
                        End If

                        ' Encryption also sets TrustServerCertificate to False, so the server
                        ' certificate has to validate for the connection to open.
                        If .Encrypt Then
                            cBuilder.Encrypt = True
                            cBuilder.TrustServerCertificate = False
                        End If

                        If .AsyncConnection Then
                            cBuilder.AsynchronousProcessing = True
                        End If

                        If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL Then

                            cBuilder.UserID = .Username
                            ' A Nothing password is normalised on Settings itself, not just on the
                            ' builder, so later reads of Settings.Password see "".
                            If .Password Is Nothing Then .Password = ""
                            cBuilder.Password = .Password
                        End If
                        ' ConnectTimeout is set on every call; SqlClient treats 0 as no limit, and
                        ' a negative value makes the builder throw, which ends in the Catch below.
                        cBuilder.ConnectTimeout = .ConnectionTimeout
                        ' Integrated security is on only for the Windows authentication type;
                        ' every other type leaves it False.
                        cBuilder.IntegratedSecurity = (.Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows)

                        l_ConnectionString = cBuilder.ConnectionString.ToString

                    End If

                End If

                ' These are separate If blocks, but Server_Type holds one value, so at most one
                ' applies and it overwrites anything built earlier.
                If .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer_OLAP Then

                    l_ConnectionString = Config.SQLConnString_OLAP_OLEDB

                End If

                If .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MSAccess Then

                    ' Access fills only database and password; the server address is never read
                    ' here.
                    l_ConnectionString = Config.AccessConnString_OleDb
                    l_ConnectionString = Replace(l_ConnectionString, "{DatabaseName}", .Database)
                    l_ConnectionString = Replace(l_ConnectionString, "{Password}", .Password)

                End If

                If .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    l_ConnectionString = buildConnectionStringForMySQL()
                End If

                If .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    l_ConnectionString = buildConnectionStringForOracle()
                End If

                If .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                    l_ConnectionString = buildConnectionStringForPostgreSQL(True)
                End If

                If .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_NuoDB Then
                    l_ConnectionString = buildConnectionStringForNuoDB()
                End If

                WriteDebug("New connection string built for: " & .Server_Address, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, SubName)

                Return l_ConnectionString
            End With
        Catch ex As Exception
            ' After an error, control falls through to clear IsDirty and return whatever
            ' l_ConnectionString held, which may be the cached or a partly filled string.
            ReportError(ex, "BuildConnectionString", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        ' Reached only after an exception, since every path inside the Try returns.
        Settings.IsDirty = False

        WriteDebug("New connection string built for: " & Settings.Server_Address, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, SubName)
        Return l_ConnectionString
    End Function


    ''' <summary>
    ''' Runs SQLText and returns the rows as a DataTable, or Nothing when no connection is obtained,
    ''' the server type has no branch, or an error occurs while ThrowException is False. SQL Server
    ''' is read directly through SqlClient; MySQL and PostgreSQL go through OpenDataTableODBC and
    ''' Oracle through OpenDataTableOleDb. A QueryTimeOut of -1 means Settings.QueryTimeout.
    ''' </summary>
    Public Function OpenDataTable(ByVal SQLText As String, _
                                    Optional ByVal ReturnTableName As String = "", _
                                    Optional QueryTimeOut As Integer = -1, _
                                    Optional ThrowException As Boolean = False, _
                                    Optional ByVal SqlParameters As Object = Nothing, _
                                    Optional ByVal Reserved As Boolean = False) As DataTable


        Const SubName = "OpenDataTable"

        OpenDataTable = Nothing

        Dim tmpConnection As Object = Nothing
        Dim tmpCommand As SqlCommand

        Dim dt As New DataTable
        Dim tmpReader As SqlDataReader = Nothing

        ' Query text is rewritten only when the filter is enabled and the connected edition is
        ' Azure; both conditions are needed.
        If EnableSmartAzureSyntaxFilter Then
            If SQLServerEdition = SQLServerEdition_Enum.Edition_Azure Then
                SQLText = FixAzureSyntax(SQLText)
            End If
        End If

        If QueryTimeOut = -1 Then
            QueryTimeOut = Settings.QueryTimeout
        End If

        ' Source is overwritten by each entry point with the name of the method now running.
        Source = "OpenDataTable"


        Dim l_DataTable As DataTable = Nothing

        Try

check_sql:

            ' VB's Or evaluates both sides, so Settings.IsDirty is read even when the string is
            ' Nothing; the rebuild uses the default builder path.
            If _ConnectionString Is Nothing Or Settings.IsDirty Then _ConnectionString = BuildConnectionString()

            ' The connection is held as Object, so the Close in Finally is late-bound and works
            ' for whichever provider's connection comes back.
            tmpConnection = OpenConnection(True)

            If tmpConnection Is Nothing Then
                MyLogger.WriteToLog("OpenDataTable failed due to connection error: " & Settings.Server_Address, DLLogger.LogSeverity_Enum.LogSeverity_Warning, "")


                l_DataTable = Nothing
            Else

                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                    ' Passing the Object to the SqlCommand constructor converts it at run time, so
                    ' it has to be a SqlConnection here.
                    tmpCommand = New SqlCommand(SQLText, tmpConnection)
                    tmpCommand.CommandTimeout = QueryTimeOut

                    If Settings.AsyncConnection = False Then
                        tmpReader = tmpCommand.ExecuteReader()

                    Else
                        WriteDebug("Openning Async DataTable: " & Left(SQLText, 50) & "...", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, SubName)
                        ' Asynchronous mode starts the reader and polls, pumping the message loop
                        ' with DoEvents so a UI thread stays responsive while waiting.
                        Dim R As IAsyncResult = tmpCommand.BeginExecuteReader()
                        Dim S As Stopwatch = Stopwatch.StartNew

                        ' Example: CommandTimeout 30 keeps polling every 50 ms until about 31
                        ' seconds have passed, then throws below; CommandTimeout 0 waits until the
                        ' query completes.
                        While Not R.IsCompleted And (tmpCommand.CommandTimeout = 0 Or S.Elapsed.TotalSeconds <= tmpCommand.CommandTimeout + 1)
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(50)
                        End While

                        If R.IsCompleted Then
                            WriteDebug("Openning Async DataTable - Done", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, SubName)

                            tmpReader = tmpCommand.EndExecuteReader(R)
                        Else
                            Throw New Exception("Query Timeout Expired (Internal check)")
                        End If

                    End If



                    ' Load reads the whole result set, taking columns from the reader's schema,
                    ' before the reader is closed.
                    dt.Load(tmpReader)

                    If ReturnTableName <> "" Then
                        dt.TableName = ReturnTableName
                    End If

                    l_DataTable = dt


                    tmpReader.Close()
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    ' The ODBC and OLE DB helpers open and close their own connection; the one
                    ' opened above is still closed in Finally.
                    l_DataTable = OpenDataTableODBC(SQLText, ReturnTableName, QueryTimeOut, ThrowException)

                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then

                    l_DataTable = OpenDataTableODBC(SQLText, ReturnTableName, QueryTimeOut, ThrowException)

                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    l_DataTable = OpenDataTableOleDb(SQLText, ReturnTableName, QueryTimeOut, ThrowException)

                End If
            End If

        Catch ex As Exception
            ' The log entry carries the server address and the full SQL text.
            ReportError(ex, Settings.Server_Address & ".OpenDataTable: " & SQLText, DLLogger.LogSeverity_Enum.LogSeverity_Error)
            If ThrowException Then Throw

        Finally

            If Not tmpConnection Is Nothing Then
                tmpConnection.Close()
            End If


        End Try

        Return l_DataTable


    End Function

    ''' <summary>
    ''' Same flow as OpenDataTable, except that the connection comes from OpenConnectionAsync, there
    ''' is no Oracle branch so Oracle returns Nothing, and a missing connection ends the call at
    ''' once. SubName and Source both read "OpenDataTable", so its log lines look like those of
    ''' OpenDataTable.
    ''' </summary>
    Public Function OpenDataTableAsync(ByVal SQLText As String, Optional ByVal ReturnTableName As String = "", Optional QueryTimeOut As Integer = -1, Optional ByVal ThrowException As Boolean = False) As DataTable


        Const SubName = "OpenDataTable"

        OpenDataTableAsync = Nothing

        Dim tmpConnection As Object = Nothing
        Dim tmpCommand As SqlCommand

        Dim dt As New DataTable
        Dim tmpReader As SqlDataReader = Nothing


        If QueryTimeOut = -1 Then
            QueryTimeOut = Settings.QueryTimeout
        End If

        Source = "OpenDataTable"

        If EnableSmartAzureSyntaxFilter Then
            If SQLServerEdition = SQLServerEdition_Enum.Edition_Azure Then
                SQLText = FixAzureSyntax(SQLText)
            End If
        End If
        Dim l_DataTable As DataTable = Nothing

        Try

check_sql:

            If _ConnectionString Is Nothing Or Settings.IsDirty Then _ConnectionString = BuildConnectionString()

            tmpConnection = OpenConnectionAsync()
            If tmpConnection Is Nothing Then
                MyLogger.WriteToLog("OpenDataTable failed due to connection error: " & Settings.Server_Address, DLLogger.LogSeverity_Enum.LogSeverity_Warning, "")
                l_DataTable = Nothing


                ' Exit Function still runs the Finally block, and the function value is the
                ' Nothing assigned at the top.
                Exit Function
            End If


            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                tmpCommand = New SqlCommand(SQLText, tmpConnection)
                tmpCommand.CommandTimeout = QueryTimeOut

                If Settings.AsyncConnection = False Then
                    tmpReader = tmpCommand.ExecuteReader()

                Else
                    WriteDebug("Openning Async DataTable: " & Left(SQLText, 50) & "...", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, SubName)
                    Dim R As IAsyncResult = tmpCommand.BeginExecuteReader()
                    Dim S As Stopwatch = Stopwatch.StartNew

                    ' Same polling rule as OpenDataTable: 50 ms steps until completion, or until
                    ' CommandTimeout plus one second when CommandTimeout is not 0.
                    While Not R.IsCompleted And (tmpCommand.CommandTimeout = 0 Or S.Elapsed.TotalSeconds <= tmpCommand.CommandTimeout + 1)
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(50)
                    End While

                    If R.IsCompleted Then
                        WriteDebug("Openning Async DataTable - Done", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, SubName)

                        tmpReader = tmpCommand.EndExecuteReader(R)
                    Else
                        Throw New Exception("Query Timeout Expired (Internal check)")
                    End If

                End If

                dt.Load(tmpReader)

                If ReturnTableName <> "" Then
                    dt.TableName = ReturnTableName
                End If

                l_DataTable = dt


                tmpReader.Close()
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                l_DataTable = OpenDataTableODBC(SQLText, ReturnTableName, QueryTimeOut, ThrowException)

            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                l_DataTable = OpenDataTableODBC(SQLText, ReturnTableName, QueryTimeOut, ThrowException)

            End If

        Catch ex As Exception
            ReportError(ex, Settings.Server_Address & ".OpenDataTable: " & SQLText, DLLogger.LogSeverity_Enum.LogSeverity_Error)
            If ThrowException Then Throw

        Finally

            If Not tmpConnection Is Nothing Then
                tmpConnection.Close()
            End If

        End Try

        ' Clears only the local reference; l_DataTable still points at the same table, so the
        ' returned result is unaffected.
        dt = Nothing

        Return l_DataTable


    End Function


    ''' <summary>
    ''' Runs SQLText through OLE DB and returns a DataTable, or Nothing on error when ThrowException
    ''' is False. A rebuild goes through the template path, so the server type's template decides
    ''' the provider string. The Object returned by OpenConnection must be an OleDbConnection for
    ''' the command constructor conversion to succeed.
    ''' </summary>
    Public Function OpenDataTableOleDb(ByVal SQLText As String, Optional ByVal ReturnTableName As String = "", Optional ByVal QueryTimeOut As Integer = -1, Optional ByVal ThrowException As Boolean = False) As DataTable


        Const SubName = "OpenDataTableOleDb"

        Dim tmpConnection As Object = Nothing
        Dim tmpCommand As OleDbCommand

        Dim dt As New DataTable
        Dim tmpReader As OleDbDataReader = Nothing

        If QueryTimeOut = -1 Then
            QueryTimeOut = Settings.QueryTimeout
        End If

        Source = "OpenDataTableOleDb"
        Dim l_DataTable As DataTable = Nothing

        Try

check_sql:

            If _ConnectionString Is Nothing Or Settings.IsDirty Then
                _ConnectionString = BuildConnectionString(False)
            End If

            ' There is no separate Nothing check; a connection that fails to open surfaces as an
            ' exception handled by the Catch.
            tmpConnection = OpenConnection(True)

            tmpCommand = New OleDbCommand(SQLText, tmpConnection)
            tmpCommand.CommandTimeout = QueryTimeOut

            ' CloseConnection ties the connection to the reader, so closing the reader closes it;
            ' the Close in Finally covers paths where the reader was never created or never
            ' closed.
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.CloseConnection)

            dt.Load(tmpReader)

            If ReturnTableName <> "" Then
                dt.TableName = ReturnTableName
            End If

            l_DataTable = dt


            tmpReader.Close()


        Catch ex As Exception
            ' Only the method name is reported, not the SQL text as in OpenDataTable.
            ReportError(ex, SubName, DLLogger.LogSeverity_Enum.LogSeverity_Error)
            If ThrowException Then Throw

        Finally

            If Not tmpConnection Is Nothing Then
                tmpConnection.Close()
            End If
            tmpReader = Nothing

        End Try


        Return l_DataTable

    End Function

    ''' <summary>
    ''' ODBC counterpart of OpenDataTableOleDb with the same steps, timeout rule and error handling;
    ''' OpenDataTable routes MySQL and PostgreSQL here. The opened connection must be an
    ''' OdbcConnection for the command constructor conversion to work.
    ''' </summary>
    Public Function OpenDataTableODBC(ByVal SQLText As String, Optional ByVal ReturnTableName As String = "", Optional ByVal QueryTimeOut As Integer = -1, Optional ByVal ThrowException As Boolean = False) As DataTable

        Const SubName = "OpenDataTableODBC"

        Dim tmpConnection As Object = Nothing
        Dim tmpCommand As OdbcCommand
        Dim tmpReader As OdbcDataReader = Nothing

        Dim l_DataTable As DataTable = Nothing
        Dim dt As New DataTable

        If QueryTimeOut = -1 Then
            QueryTimeOut = Settings.QueryTimeout
        End If

        Source = "OpenDataTableODBC"

        Try

check_sql:

            If _ConnectionString Is Nothing Or Settings.IsDirty Then _ConnectionString = BuildConnectionString(False)

            tmpConnection = OpenConnection(True)


            tmpCommand = New OdbcCommand(SQLText, tmpConnection)
            tmpCommand.CommandTimeout = QueryTimeOut

            ' As in the OLE DB method, closing the reader also closes the connection, and Finally
            ' closes it again for the failure paths.
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.CloseConnection)

            dt.Load(tmpReader)

            If ReturnTableName <> "" Then
                dt.TableName = ReturnTableName
            End If

            l_DataTable = dt


            tmpReader.Close()


        Catch ex As Exception
            ReportError(ex, SubName, DLLogger.LogSeverity_Enum.LogSeverity_Error)
            If ThrowException Then Throw

        Finally

            If Not tmpConnection Is Nothing Then
                tmpConnection.Close()
            End If
            tmpReader = Nothing


        End Try


        Return l_DataTable


    End Function

    ''' <summary>
    ''' Runs each SQL text on its own SQL Server connection and returns one DataTable per query at
    ''' the same index; other server types get Nothing. forceDatabaseName switches every connection
    ''' to that database after it opens. Synchronous mode runs the queries one after another;
    ''' asynchronous mode starts them all, then collects the results. Errors are reported but never
    ''' rethrown.
    ''' </summary>
    Friend Function OpenDataTableArrayAsync(ByVal SQLText As String(), Optional ByVal forceDatabaseName As String = "") As DataTable()

        Dim X As IAsyncResult()
        Dim L_dt() As DataTable
        Dim L As Integer
        Dim superConnection As SqlConnection() = Nothing
        Dim tmpCommand() As SqlCommand

        L = 0
        Dim l_DataReader As SqlDataReader = Nothing

        OpenDataTableArrayAsync = Nothing
        L_dt = Nothing

        Try

            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

check_sql:
                ' Arrays are sized from the upper bound, so three queries give indices 0 to 2 in
                ' every array.
                ReDim L_dt(UBound(SQLText))
                ReDim X(UBound(SQLText))
                ReDim superConnection(UBound(SQLText))

                ReDim tmpCommand(UBound(SQLText))

                ' And binds tighter than Or, so this reads: no string yet, or a forced database
                ' that differs from Settings.Database, or dirty settings.
                If _ConnectionString Is Nothing Or forceDatabaseName <> "" And forceDatabaseName <> Settings.Database Or Settings.IsDirty Then _ConnectionString = BuildConnectionString()

                For L = 0 To UBound(SQLText)

                    ' A separate connection per query lets several readers be open at once without
                    ' relying on MARS.
                    superConnection(L) = OpenConnectionAsync()
                    ' ChangeDatabase affects only this connection; Settings.Database stays as it
                    ' was.
                    If forceDatabaseName <> "" Then superConnection(L).ChangeDatabase(forceDatabaseName)
                    MyLogger.WriteToLog("Executing: " & SQLText(L), DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")

                    tmpCommand(L) = New SqlCommand(SQLText(L), superConnection(L))
                    ' Every query uses Settings.QueryTimeout; this method takes no timeout
                    ' override.
                    tmpCommand(L).CommandTimeout = Settings.QueryTimeout

                    If Settings.AsyncConnection = False Then
                        ' Synchronous mode loads each reader completely before the next query
                        ' starts.
                        l_DataReader = tmpCommand(L).ExecuteReader()
                        L_dt(L) = New DataTable
                        L_dt(L).Load(l_DataReader)

                    Else
                        ' Only the IAsyncResult is kept here; results are collected in the loop
                        ' below.
                        X(L) = tmpCommand(L).BeginExecuteReader

                    End If

                Next

                If Settings.AsyncConnection Then

                    Dim l_continue As Boolean = False

                    Dim S As Stopwatch = Stopwatch.StartNew

                    ' Each pass assumes it is the last and is repeated only if some entry was
                    ' skipped.
                    While l_continue = False
                        l_continue = True


                        For L = 0 To UBound(X)

                            ' An entry is skipped on this pass only while it is incomplete and
                            ' carries an AsyncState; otherwise its reader is collected, with
                            ' EndExecuteReader blocking until that reader is ready.
                            If Not X(L).IsCompleted And Not X(L).AsyncState Is Nothing Then
                                l_continue = False
                            Else
                                MyLogger.WriteToLog("Done: " & SQLText(L), DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")

                                l_DataReader = tmpCommand(L).EndExecuteReader(X(L))

                                L_dt(L) = New DataTable

                                L_dt(L).Load(l_DataReader)

                                l_DataReader = Nothing


                            End If
                            ' DoEvents and a 20 ms sleep run after every entry, keeping a UI
                            ' thread responsive during collection.
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(20)

                        Next

                    End While
                End If

                ' Connections are closed only after every table has been loaded.
                For L = 0 To UBound(SQLText)
                    superConnection(L).Close()
                    tmpCommand(L) = Nothing
                    superConnection(L) = Nothing
                Next

            End If

        Catch ex As Exception
            ' On failure the array is returned as far as it was filled, with Nothing in the slots
            ' that were never loaded, or Nothing if the arrays were not yet sized.
            ReportError(ex, Settings.Server_Address & ".OpenDataTable: " & SQLText(L), DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        Return L_dt


    End Function

End Class
End Namespace
