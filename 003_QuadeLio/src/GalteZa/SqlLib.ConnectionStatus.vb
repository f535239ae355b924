' Keeps a lookup table of database object type codes, a cache of SqlClient connections keyed by
' connection string, a helper that strips NOLOCK hints, and a connection test.
' ValidateConnectionStatus builds the connection string, picks SqlClient, OleDb or ODBC by server
' type, then opens and closes a throwaway connection. It maps the outcome, or the exception
' message, to a status recorded through _setConnectionStatus. ValidateConnectionStatusAsync runs
' that same test on a worker thread, waits about the configured connection timeout plus a second,
' and marks Timeout if the worker is still busy. Both tests share the status fields with the rest
' of the class, so a late worker can overwrite the status after the async call has returned.
Imports QuadeLio.GalteZa
Imports System.Text
Imports System.Text.RegularExpressions  ' Regex()
Imports System.Data.Odbc
Imports System.Threading


Namespace GalteZa
''' <summary>
''' SqlLib, main wrapper to manage connections against Transact-SQL databases (MS SQLServer)
''' </summary>
''' <remarks>
''' This library allows to effortlessly simplify access to connected databases by abstracting operations and fixing common data-access problems.
''' </remarks>
Partial Public Class SqlLib
    Inherits Exception
    Implements System.IDisposable
    Implements System.ICloneable

#Region "Declarations"

#End Region

#Region "String type properties"

#End Region

#Region "Connection tests (duration and status)"
    ''' <summary>
    ''' Populate the data source for object types from known values (ex: AF, TR, ...)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Populate_DT_ObjectTypes()

        ' Builds the table only once; when DTObjectTypes already exists the call does nothing, so
        ' repeated calls never add duplicate rows.
        If DTObjectTypes IsNot Nothing Then

        Else
            DTObjectTypes = New DataTable("ObjectTypes")
            Dim CN_ObjectCode As New DataColumn("ObjectCode", Type.GetType("System.String"))
            Dim CN_ObjectName As New DataColumn("ObjectName", Type.GetType("System.String"))
            ' ObjectEnum is stored as Int64, so each enum value assigned below is kept as its
            ' number, while ObjectName holds the enum member name from ToString.
            Dim CN_ObjectEnum As New DataColumn("ObjectEnum", Type.GetType("System.Int64"))
            Dim CN_FriendlyName As New DataColumn("FriendlyName", Type.GetType("System.String"))
            Dim dr As DataRow

            With DTObjectTypes
                .Columns.Add(CN_ObjectCode)
                .Columns.Add(CN_ObjectName)
                .Columns.Add(CN_ObjectEnum)
                .Columns.Add(CN_FriendlyName)


                ' Each row pairs a short type code with an enum member and a display name; ten
                ' rows are added in all, and each is added right after its fields are set, since
                ' NewRow alone does not put a row in the table.
                dr = .NewRow
                dr.Item("ObjectCode") = "AF"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.AGGREGATE_FUNCTION.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.AGGREGATE_FUNCTION
                dr.Item("FriendlyName") = "Aggregate function (CLR)"
                .Rows.Add(dr)


                dr = .NewRow
                dr.Item("ObjectCode") = "C"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.CHECK_CONSTRAINT.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.CHECK_CONSTRAINT
                dr.Item("FriendlyName") = "CHECK constraint"
                .Rows.Add(dr)


                dr = .NewRow
                dr.Item("ObjectCode") = "D"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.DEFAULT_CONSTRAINT.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.DEFAULT_CONSTRAINT
                dr.Item("FriendlyName") = "DEFAULT (constraint or stand-alone)"
                .Rows.Add(dr)



                dr = .NewRow
                dr.Item("ObjectCode") = "TR"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.SQL_TRIGGER.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.SQL_TRIGGER
                dr.Item("FriendlyName") = "SQL DML Trigger"
                .Rows.Add(dr)


                dr = .NewRow
                dr.Item("ObjectCode") = "S"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.SYSTEM_TABLE.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.SYSTEM_TABLE
                dr.Item("FriendlyName") = "Table (system)"
                .Rows.Add(dr)


                dr = .NewRow
                dr.Item("ObjectCode") = "U"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.USER_TABLE.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.USER_TABLE
                dr.Item("FriendlyName") = "Table (user)"
                .Rows.Add(dr)


                dr = .NewRow
                dr.Item("ObjectCode") = "P"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.SQL_STORED_PROCEDURE.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.SQL_STORED_PROCEDURE
                dr.Item("FriendlyName") = "SQL Stored Procedure"
                .Rows.Add(dr)


                dr = .NewRow
                dr.Item("ObjectCode") = "TF"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.SQL_TABLE_VALUED_FUNCTION.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.SQL_TABLE_VALUED_FUNCTION
                dr.Item("FriendlyName") = "Function (Table-valued)"
                .Rows.Add(dr)


                'EXTENDED
                '! Database
                dr = .NewRow
                ' The extended codes start with an underscore, so they cannot clash with any of
                ' the plain codes added above.
                dr.Item("ObjectCode") = "_DB"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.DATABASE.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.DATABASE
                dr.Item("FriendlyName") = "Database"
                .Rows.Add(dr)

                '! Job
                dr = .NewRow
                dr.Item("ObjectCode") = "_JB"
                dr.Item("ObjectName") = EnumDatabaseObjectInternalType.SERVER_JOB.ToString
                dr.Item("ObjectEnum") = EnumDatabaseObjectInternalType.SERVER_JOB
                dr.Item("FriendlyName") = "Job"
                .Rows.Add(dr)

            End With
        End If
    End Sub

#End Region


#Region "Advanced connection cache and interface (external)"

    ''' <summary>
    ''' Caches connections by their connection string; MyConn must not be Nothing because its
    ''' ConnectionString is read for the key.
    ''' </summary>
    Private Sub CacheAddSqlConnection(MyConn As SqlClient.SqlConnection)
        If _CacheConnectionList Is Nothing Then
            _CacheConnectionList = New Dictionary(Of String, SqlClient.SqlConnection)
        End If
        ' When a connection with the same string is already cached, the earlier one is kept and
        ' MyConn is not stored, so the cache keeps the first connection for that string.
        If _CacheConnectionList.ContainsKey(MyConn.ConnectionString) Then
            'ignore
        Else
            _CacheConnectionList.Add(MyConn.ConnectionString, MyConn)
        End If

        Return

    End Sub

    ''' <summary>
    ''' Closes any cached open connection
    ''' </summary>
    ''' <remarks>Should be used when destroying any module/handler, to ensure no connection is left open</remarks>
    Private Sub CacheClearAll()
        ' Closes each non-null cached connection but leaves the entries in the dictionary, so the
        ' cache still holds them afterwards as closed connections.
        If _CacheConnectionList IsNot Nothing Then
            For Each MyItem In _CacheConnectionList
                If MyItem.Value IsNot Nothing Then
                    MyItem.Value.Close()
                End If
                MyItem = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fixes wrong sintax at the time of definitions
    ''' </summary>
    ''' <param name="sqlText">The original text containing questionable syntax</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FixAzureSyntax(sqlText As String) As String
        FixAzureSyntax = sqlText

        Try
            Dim MyList As List(Of String) = New List(Of String)
            With MyList
                ' The order matters: the "with (nolock)" forms are removed before the bare
                ' "(nolock)" forms, otherwise the word "with" would be left behind. Example:
                ' "select * from t with (nolock)" becomes "select * from t " with a trailing
                ' space.
                .Add("with (nolock)")
                .Add("(nolock)")
                .Add("WITH (NOLOCK)")
                .Add("(NOLOCK)")
            End With

            If MyList IsNot Nothing Then
                For Each MyString In MyList
                    ' String.Replace is case-sensitive, so only the exact lower-case and
                    ' upper-case spellings in the list are removed; a spelling such as "With
                    ' (NoLock)" stays in the text.
                    FixAzureSyntax = FixAzureSyntax.Replace(MyString.ToString, "")
                Next
            End If

        Catch ex As Exception
            ' Errors are logged, not rethrown, and the function still returns the text as replaced
            ' up to that point, starting from the input assigned above.
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

    End Function

    ''' <summary>
    ''' Provides a status of connection based on the latest details available about the current connection
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidateConnectionStatus() As SqlLib.Connection_Status_Enum

        'Connection string must be present
        Dim isCheckedOk As Boolean = False
        ' Only one of the three connection variables is set for a given server type; the Open,
        ' status and Finally blocks below test them in SqlClient, OleDb, ODBC order.
        Dim tmpsqlconn As SqlClient.SqlConnection


        Dim tmpsqlconn_ODBL As OleDb.OleDbConnection
        Dim tmpsqlconn_odbc As OdbcConnection

        Dim Duration As New Stopwatch
        tmpsqlconn = Nothing
        tmpsqlconn_ODBL = Nothing
        tmpsqlconn_odbc = Nothing

        Try

            ' The status is reset to Init first, so any path that ends without setting another
            ' status, such as an unrecognised non-SQL exception, returns Init.
            _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Init)

            ' The string is built for the .NET provider whatever the server type; an empty result
            ' means mandatory settings are missing and no connection is tried.
            _ConnectionString = Me.BuildConnectionString(True, SqlLib.EnumSQLServerConnectionStringProvider.ProviderDotNet)


            If _ConnectionString <> "" Then
                'faccio le prove...

                'Connetto il Server
                'Legge i parametri minimi richiesti per l'apertura della connessione 

                If Me.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

                    tmpsqlconn = New SqlClient.SqlConnection(Me.ConnectionString)

                ElseIf Me.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer_OLAP Then

                    ' OLAP, Access and Oracle are all opened through OleDb; MySQL, PostgreSQL and
                    ' NuoDB go through ODBC.
                    tmpsqlconn_ODBL = New OleDb.OleDbConnection(Me.ConnectionString)

                ElseIf Me.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MSAccess Then
                    tmpsqlconn_ODBL = New OleDb.OleDbConnection(Me.ConnectionString)

                ElseIf Me.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    tmpsqlconn_ODBL = New OleDb.OleDbConnection(Me.ConnectionString)

                ElseIf Me.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    tmpsqlconn_odbc = New OdbcConnection(Me.ConnectionString)

                ElseIf Me.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                    tmpsqlconn_odbc = New OdbcConnection(Me.ConnectionString)

                ElseIf Me.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_NuoDB Then
                    tmpsqlconn_odbc = New OdbcConnection(Me.ConnectionString)

                Else
                    ' Server types not named in this chain fall through here and are tested with
                    ' SqlClient, the same as SQL Server.
                    tmpsqlconn = New SqlClient.SqlConnection(Me.ConnectionString)
                End If


                'Inizio a verificare lo stato della connessione.
                Duration.Reset()
                ' Timing covers the Open call and the status checks, not the construction of the
                ' connection object, and it is logged in Finally whatever the outcome.
                Duration.Start()

                Try
                    Try
                        If tmpsqlconn IsNot Nothing Then
                            ' The SqlClient connection is also kept in __test_sqlconn, so it can
                            ' be reached outside this method while the test runs; OleDb and ODBC
                            ' connections are not kept.
                            __test_sqlconn = tmpsqlconn
                            tmpsqlconn.Open()

                        ElseIf tmpsqlconn_ODBL IsNot Nothing Then
                            tmpsqlconn_ODBL.Open()


                        ElseIf tmpsqlconn_odbc IsNot Nothing Then
                            Try

                                ' For MySQL and NuoDB an OdbcException here is swallowed, the
                                ' connection stays closed, and the state check below reports
                                ' Offline with no message recorded.
                                tmpsqlconn_odbc.Open()
                            Catch ex As OdbcException
                                If Me.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                                    'Prova secondo tentativo
                                    Me.ConnectionString = buildConnectionStringForPostgreSQL(False)
                                    ' The retry has already overwritten the ConnectionString
                                    ' property, so this instance keeps the alternative PostgreSQL
                                    ' string (built with False) even if this second Open also
                                    ' fails; such a failure goes to the generic handler below.
                                    tmpsqlconn_odbc = New OdbcConnection(Me.ConnectionString)
                                    tmpsqlconn_odbc.Open()
                                End If
                            End Try


                        End If


                    Catch ex As Exception
                        ' Rethrowing unchanged hands the failure to the typed handlers below,
                        ' where the message is turned into a status.
                        Throw
                    End Try


                    If tmpsqlconn IsNot Nothing Then
                        With tmpsqlconn
                            ' A connection in the Open state counts as Online and is closed at
                            ' once, since it is only a probe.
                            If .State = System.Data.ConnectionState.Open Then
                                _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Online)
                            Else
                                _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Offline)
                            End If
                            .Close()


                        End With

                    ElseIf tmpsqlconn_ODBL IsNot Nothing Then
                        With tmpsqlconn_ODBL
                            If .State = System.Data.ConnectionState.Open Then
                                _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Online)
                            Else
                                _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Offline)
                            End If
                            .Close()

                        End With

                    ElseIf tmpsqlconn_odbc IsNot Nothing Then
                        With tmpsqlconn_odbc
                            If .State = System.Data.ConnectionState.Open Then
                                _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Online)
                            Else
                                _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Offline)
                            End If
                            .Close()

                        End With
                    End If

                Catch Ex_SQL As SqlClient.SqlException
                    ' The raw server message is kept for callers before it is classified.
                    _LastConnectionStatusString = Ex_SQL.Message.ToString

                    ' Classification relies on the English message text. The database check runs
                    ' first, so a message that names the database and also says login failed for
                    ' the user is reported as InvalidDatabase, not as a bad username or password.
                    If Ex_SQL.Message Like "*Cannot open database * requested by the login*" Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_InvalidDatabase)

                    ElseIf Ex_SQL.Message.Contains("The user is not associated with a trusted SQL Server") Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_AuthenticationFailed_TrustedLoginFailed)

                    ElseIf Ex_SQL.Message.Contains("The login is from an untrusted domain and cannot be used with Windows authentication") Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_AuthenticationFailed_TrustedLoginFailed)

                    ElseIf Ex_SQL.Message.Contains("Windows logins are not supported in this version of SQL Server") Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_AuthenticationFailed_TrustedLoginFailed)

                    ElseIf Ex_SQL.Message.Contains("Login failed for user ") Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_AuthenticationFailed_InvalidUsernamePassword)

                    ElseIf (Ex_SQL.Message.Contains("An error has occurred while establishing a connection to the server")) Or (Ex_SQL.Message.Contains("A network-related or instance-specific error occurred while establishing a connection to SQL Server")) Then
                        ' Either of the two network wordings maps to the same NetworkError status.
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_NetworkError)

                    ElseIf Ex_SQL.Message.Contains("Cannot generate SSPI context") Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Cannot_Generate_SSPI)

                    ElseIf Ex_SQL.Message.Contains("Timeout expired") Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Timeout)

                    Else
                        ' Unrecognised SQL errors are logged and returned at once; the Finally
                        ' block still runs first, but _LastException is not set on this path.
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Unknown)

                        ReportError(Ex_SQL, "ValidateConnectionStatus", DLLogger.LogSeverity_Enum.LogSeverity_Error)
                        Return _CurrentConnectionStatus


                    End If

                    ' _LastException is set only for SQL errors whose message matched one of the
                    ' known texts above.
                    _LastException = Ex_SQL
                Catch ex As Exception

                    ' Non-SQL failures, such as OleDb or ODBC errors, are matched on message text
                    ' too; anything other than the two texts checked here is logged with the
                    ' status left at Init.
                    If ex.Message.Contains("invalid username/password") Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_AuthenticationFailed_InvalidUsernamePassword)

                    ElseIf ex.Message.Contains("TNS:no listener") Then
                        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Offline)

                    Else
                        ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)

                    End If
                Finally
                    ' Runs on every path, including the early Return in the Unknown branch, so the
                    ' duration is logged and any connection left open is closed.
                    Duration.Stop()
                    MyLogger.WriteToLog("OpenConnection duration: " & Duration.Elapsed.ToString, 0, "")

                    ' Closing here covers a connection that opened but did not reach the Close in
                    ' the status block, for example when a status call throws.
                    If tmpsqlconn IsNot Nothing Then
                        If tmpsqlconn.State <> ConnectionState.Closed Then
                            'we just close
                            tmpsqlconn.Close()
                        Else

                        End If
                    End If

                    If tmpsqlconn_ODBL IsNot Nothing Then
                        If tmpsqlconn_ODBL.State <> ConnectionState.Closed Then
                            'we just close
                            tmpsqlconn_ODBL.Close()
                        Else

                        End If

                    End If

                    If tmpsqlconn_odbc IsNot Nothing Then
                        If tmpsqlconn_odbc.State <> ConnectionState.Closed Then
                            'we just close
                            tmpsqlconn_odbc.Close()
                        Else

                        End If
                    End If

                End Try


            Else
                ' An empty connection string stops the test before any provider is chosen; the
                ' message is recorded for callers.
                _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_MissingMandatoryValues)
                _LastConnectionStatusString = "Mandatory values are missing"

            End If

        Catch ex As Exception
            ' Failures before the test starts, such as building the string or creating a
            ' connection object from a malformed string, land here and leave the status at Init.
            ReportError(ex, "ValidateConnectionStatus", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        Return _CurrentConnectionStatus
    End Function

    ''' <summary>
    ''' Public function to check the connection status: it asks the connection to open, waits for the response and if it takes too long, sets the status to timeout;
    ''' </summary>
    ''' <returns>The connection status</returns>
    ''' <remarks>To make possible the check, the connection must be closed otherwise the test is not complete</remarks>
    Public Function ValidateConnectionStatusAsync() As SqlLib.Connection_Status_Enum

        ' Set before the worker starts, so callers see Init until the worker records a result.
        _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Init)

        Try
            Dim mythread As Thread
            ' The worker runs ValidateConnectionStatus and its return value is discarded; the
            ' result reaches this method only through the shared status fields.
            mythread = New Thread(AddressOf ValidateConnectionStatus)
            mythread.Start()
            ' The short sleep gives the new thread time to leave the Unstarted state, which the
            ' loop condition below does not treat as busy.
            System.Threading.Thread.Sleep(50)

            Dim Duration As Stopwatch
            Duration = New Stopwatch
            Duration.Start()
            ' NrSeconds holds milliseconds: a ConnectionTimeout of 15 gives 15000, compared
            ' against ElapsedMilliseconds.
            Dim NrSeconds As Integer = Me.Settings.ConnectionTimeout * 1000
            WriteDebug("ValidateConnectionStatusAsync thread state:" & mythread.ThreadState, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")
            ' Waits while the worker is Running or WaitSleepJoin and the timeout has not passed,
            ' polling every 50 ms; DoEvents keeps the Windows Forms message queue served on the
            ' calling thread.
            While (mythread.ThreadState = System.Threading.ThreadState.Running Or mythread.ThreadState = System.Threading.ThreadState.WaitSleepJoin) And Duration.ElapsedMilliseconds < NrSeconds
                'This is not foolproof as the connection status will be modified by the connection itself
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            End While
            ' Join gives the worker up to one more second, so the longest wait is about the
            ' timeout plus a little over one second.
            mythread.Join(1000)
            Application.DoEvents()
            ' Only a worker still Running or waiting after the extra join is reported as Timeout.
            ' It is made a background thread so that it cannot keep the process alive at exit.
            If mythread.ThreadState = System.Threading.ThreadState.Running Or mythread.ThreadState = System.Threading.ThreadState.WaitSleepJoin Then
                mythread.IsBackground = True
                mythread.Priority = ThreadPriority.Lowest
                _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Timeout)
            End If
            ' Dropping the reference does not stop a timed-out worker; it keeps running and may
            ' later replace Timeout with its own result, so the value returned reflects only this
            ' moment.
            mythread = Nothing
            'It is possible that the sub has returned successful values, but in fact it is still not connected.
        Catch ex As Exception
            ReportError(ex, "ValidateConnectionStatusAsync", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            _setConnectionStatus(SqlLib.Connection_Status_Enum.Connection_Status_Unknown)

        End Try

        Return _CurrentConnectionStatus

    End Function

#End Region

End Class
End Namespace
