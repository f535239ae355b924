' Runs SQL text against the server described by Settings, choosing the path from
' Settings.Server_Type: SQL Server calls open a fresh SqlConnection from ConnectionString for each
' call, while Oracle and the remaining types hand off to the OleDb and ODBC helpers. Higher-level
' helpers (file batches, per-database runs, existence and size checks, database lists) build their
' SQL text and route it through ExecuteCommand, ExecuteCommand_GetSingleResult or the
' OpenDataTable family. Type-mapping and quoting helpers turn DataTable schemas into CREATE TABLE
' text for the current server type. Most failures are reported through ReportError or MyLogger and
' turned into a default return value; ExecuteCommand can rethrow instead. Settings is shared
' state, and ExecuteCommandOnAllDatabases changes Settings.Database while it runs.
Imports System.Data.SqlClient
Imports System.Threading
Imports Ascend.Core


Namespace GalteZa
Partial Public Class SqlLib
    Inherits System.Exception

    Protected _CurrentConnectionStatus As Connection_Status_Enum = Connection_Status_Enum.Connection_Status_Unknown
    Private _LastConnectionStatusString As String = ""
    Private _Settings As New SQLLibConnectionSettings
    ''' <summary>
    ''' Starts as a fresh logger; the constructor that takes a DLLogger replaces it, so every log
    ''' call in this file goes to that supplied logger.
    ''' </summary>
    Private MyLogger As New DLLogger
    Private _TableName As String = ""
    Private _SQLServerVersion As SQLServerVersion_Enum = SQLServerVersion_Enum.Version_SQL_Server_NotChecked
    Private _SQLServerArchitecture As SQLServerArchitecture_Enum = SQLServerArchitecture_Enum.Architecture_Unknown
    Private _SQLServerEdition As SQLServerEdition_Enum = SQLServerEdition_Enum.Edition_Unknown
    Private _SQLServerServicePack As SQLServerServicePack_Enum = SQLServerServicePack_Enum.ServicePack_NotChecked
    Private _SQLServerVersionString As String = ""
    Private _SQLServerRawVersion As String = ""
    Private _MaxNumberOfThreads As Integer = 5
    Private __FetchingSQLServerEdition As Boolean = False
    Private ThreadCollection As New List(Of Thread)
    ''' <summary>
    ''' The cache is built with a reference to this instance, so it is created together with the
    ''' SqlLib that owns it.
    ''' </summary>
    Private _Cache As New SqlLibCache(Me)
    Private dtLastFileStats As DataTable
    ''' <summary>
    ''' Raised by ExecuteCommandFromFile after each non-blank statement, with the running counter,
    ''' the total piece count and the percentage.
    ''' </summary>
    Public Event SQLExecutionProgress As SQLExecutionProgressEventHandler

    ''' <summary>
    ''' Each instance gets its own new GUID in uuid; cancellation starts cleared and the Azure
    ''' syntax filter starts enabled.
    ''' </summary>
    Public Sub New()
        CancelRequested = False
        EnableSmartAzureSyntaxFilter = True
        uuid = System.Guid.NewGuid().ToString
    End Sub

    ''' <summary>
    ''' Same setup as the parameterless constructor, except that logging goes to the caller's logger
    ''' instead of a private one.
    ''' </summary>
    Public Sub New(LoggerObject As DLLogger)
        CancelRequested = False
        EnableSmartAzureSyntaxFilter = True
        uuid = System.Guid.NewGuid().ToString
        MyLogger = LoggerObject
    End Sub

#Region "Connection Strings"


#End Region


#Region "Sql Execution with return value"

#Region "ExecuteCommand with a single string result"
    ''' <summary>
    ''' Returns the first column of the last row read, or Nothing when the query returns no rows or
    ''' fails; on SQL Server, errors are reported through ReportError and not rethrown.
    ''' </summary>
    Public Function ExecuteCommand_GetSingleResult(SQLText As String) As Object
        Dim mysqlReader As SqlDataReader = Nothing
        ExecuteCommand_GetSingleResult = Nothing

        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            Dim myCmd As SqlCommand
            Dim _mySQLConnection As SqlConnection

            Try
                _mySQLConnection = New SqlClient.SqlConnection(ConnectionString)
                _mySQLConnection.Open()
                myCmd = New SqlCommand(SQLText, _mySQLConnection)
                myCmd.CommandTimeout = Me.Settings.QueryTimeout
                mysqlReader = myCmd.ExecuteReader

                ' Every row is read and each one overwrites the result, so a query that returns
                ' several rows yields the value from its last row.
                While mysqlReader.Read()
                    'Should be just one
                    ExecuteCommand_GetSingleResult = mysqlReader.Item(0)
                End While
                mysqlReader.Close()
                _mySQLConnection.Close()
            Catch ex As Exception
                ReportError(ex, SQLText, DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Finally
                myCmd = Nothing
                _mySQLConnection = Nothing
            End Try
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
            ' Oracle goes through OleDb; every other non-SQL Server type, including MySQL and
            ' PostgreSQL, falls through to the ODBC branch below.
            ExecuteCommand_GetSingleResult = ExecuteCommand_GetSingleResult_OleDb(SQLText)
        Else
            'use generic ADO library
            ExecuteCommand_GetSingleResult = ExecuteCommand_GetSingleResult_odbc(SQLText)
        End If
    End Function
#End Region

#End Region

#Region "Functions to execute sql statements or batch from a file"

    ''' <summary>
    ''' Execute sql statements located in an external file. The file might contain sql statements
    ''' in all, or just few lines at a time. Sql statements might be proceeded by a 'GO' token, or 
    ''' separated from one an another just by new lines that do no transate into an 'end of sql statement'
    ''' </summary>
    Public Function ExecuteCommandFromFile(fileName As String, supportGoSeparator As Boolean, Optional ignoreErrors As Boolean = False) As Boolean
        Dim allSql As String
        Dim newLine As String
        Dim SQLSeparator As String

        ' The whole file is read into memory at once; a missing or unreadable file throws out of
        ' this function, because the read is outside any Try.
        allSql = System.IO.File.ReadAllText(fileName)

        newLine = vbCrLf
        ' Only an exact CRLF, GO, CRLF sequence splits the batch; Split compares case-sensitively
        ' here, so a lowercase go, a GO at the very start or end of the file, or LF-only line
        ' endings leave the text unsplit.
        SQLSeparator = newLine + "GO" + newLine
        If supportGoSeparator Then
            Dim sqlFinalResult As Boolean = True
            Dim SQLArray() As String = Split(allSql, SQLSeparator)
            Dim SQLCounter As Integer = 1
            Dim SQLCount As Integer
            Dim sqlStatement As String
            Dim stL As String

            ' The total counts every piece, blank ones included, so when blank pieces are skipped
            ' the reported percentage ends below 100.
            SQLCount = SQLArray.GetLength(0)
            For Each sqlStatement In SQLArray
                'don't execute empty sql
                stL = Replace(sqlStatement, vbLf, "")
                If Trim(stL) <> "" Then
                    ' And does not short-circuit, so every remaining statement still runs after a
                    ' failure; the overall result stays False once any statement returns False.
                    sqlFinalResult = sqlFinalResult And ExecuteCommand(sqlStatement, ignoreErrors)
                    ' Example: the third of four pieces reports 3, 4 and 3 * 100 / 4 = 75.
                    RaiseEvent SQLExecutionProgress(SQLCounter, SQLCount, SQLCounter * 100 / SQLCount)
                    SQLCounter += 1
                End If
            Next
            Return sqlFinalResult
        Else
            ' Without GO splitting, the whole file is sent as one batch, and ignoreErrors is not
            ' passed on, so a failing batch rethrows.
            Return ExecuteCommand(allSql)
        End If
    End Function


    ''' <summary>
    ''' Main function used by all classes dependent from Sqllib to execute SQL commands. The SQL command is executed against the database specified in settings. The function alows to silently ignore errors on SQL commands
    ''' </summary>
    ''' <param name="SQLText">A string containing the T-SQL commands to execute</param>
    ''' <param name="ignoreErrors">True or false. Default: false. If specified, the function ignores errors and continue processing the SQL batch. Errors a logged as warning</param>
    ''' <returns>True if commands were successful, false if they failed.</returns>
    'Note: the try-catch blocks are designed to gracefully catch statements that expect a dataresult to be returned
    ' (like an insert statement that returns SCOPE_IDENT(), or a select). ExecuteReader in that case raises an exception
    Public Function ExecuteCommand(SQLText As String, Optional ignoreErrors As Boolean = False) As Boolean
        ' False is the value returned when the outer handler catches a DataException before the
        ' result is assigned.
        ExecuteCommand = False


        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            Dim mycmd As SqlCommand
            Dim _mySQLConnection As SqlConnection

            Try
                _mySQLConnection = New SqlClient.SqlConnection(ConnectionString)
                _mySQLConnection.Open()
                mycmd = New SqlCommand(SQLText, _mySQLConnection)
                mycmd.CommandTimeout = Me.Settings.QueryTimeout
                ' The full SQL text is logged at verbose level before it runs.
                WriteDebug("Executing: " + SQLText, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "ExecuteCommand")
                Dim ExecResult As Boolean
                Try
                    ' ExecuteReader is used even for statements that return no rows; the reader is
                    ' not read, and closing the connection ends it.
                    mycmd.ExecuteReader()
                    ExecResult = True
                Catch ex As Exception
                    ExecResult = False
                    If (Not ignoreErrors) Then
                        ' The outer handler below only catches DataException. A SqlException
                        ' rethrown here therefore reaches the caller instead of making the
                        ' function return False. The connection is closed first.
                        _mySQLConnection.Close()
                        Throw
                    Else
                        ' With ignoreErrors set, the error is logged as a warning and the function
                        ' goes on to close the connection and return False.
                        ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                    End If
                End Try
                _mySQLConnection.Close()
                'set the function return value
                ExecuteCommand = ExecResult
            Catch ex As DataException
                MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
                ExecuteCommand = False
            Finally
                mycmd = Nothing
                _mySQLConnection = Nothing
            End Try

        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
            ' The Oracle and ODBC paths receive only the SQL text, so ignoreErrors has no effect
            ' for those server types.
            ExecuteCommand = ExecuteCommand_OleDb(SQLText)
        Else
            'use generic ADO library
            ExecuteCommand = ExecuteCommand_odbc(SQLText)
        End If
    End Function
#End Region


#Region "Execute command with Parameters in different scenarios"
    ''' <summary>
    ''' Execute a sql command on multiple databases on the same server
    ''' </summary>
    ''' <param name="SQLText">The SQL Command. USE '{db_name}' to refer to the current database to be 
    ''' evaluate, in the way shown in the example below:
    ''' SELECT * FROM {db_name}.sys.schemas
    ''' </param>
    Public Function ExecuteCommandOnAllDatabases(SQLText As String) As Dictionary(Of String, Boolean)
        Dim result As Boolean
        Dim dict As New Dictionary(Of String, Boolean)
        Dim sCurDBStatement As String = ""

        result = False
        Dim sDatabase As String = Settings.Database
        ' The database list is fetched from Cache on each iteration and again for each row read.
        For idb As Integer = 0 To Cache.DatabasesList(False, True).Rows.Count - 1
            ' Settings.Database is switched for each database and set back after the loop.
            ' Duplicate names would make dict.Add throw. If there are no databases, the
            ' dictionary is empty.
            Settings.Database = CStr(Cache.DatabasesList(False, True).Rows(idb).Item("DBName"))
            ' Example: with the database Sales, "SELECT * FROM {db_name}.sys.schemas" becomes
            ' "SELECT * FROM Sales.sys.schemas"; every occurrence of the placeholder is replaced.
            sCurDBStatement = Replace(SQLText, "{db_name}", Settings.Database)
            ' ExecuteCommand is called without ignoreErrors, so a failing statement throws out of
            ' the loop before Settings.Database is restored below.
            result = Me.ExecuteCommand(sCurDBStatement)
            dict.Add(Settings.Database, result)
        Next
        Settings.Database = sDatabase
        Return dict
    End Function

    ''' <summary>
    ''' Execute a command in the more verbous way offered by ADO.Net
    ''' used to execute sql commands taking parameter
    ''' </summary>
    ''' <param name="mycmd">SqlCommand object, containing sql text and parameters</param>
    Public Function ExecuteCommandWithParametersReturnDataTable(mycmd As SqlCommand, Optional returnTableName As String = "") As DataTable
        Dim _mySQLConnection As SqlConnection
        Dim myReader As SqlDataReader = Nothing

        ' A new empty DataTable is the result on every path, so callers get an empty table, never
        ' Nothing, when the server type is not SQL Server or the command fails.
        ExecuteCommandWithParametersReturnDataTable = New DataTable


        'SQL Server backend
        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            Try
                _mySQLConnection = New SqlClient.SqlConnection(ConnectionString)
                _mySQLConnection.Open()
                mycmd.CommandTimeout = Me.Settings.QueryTimeout
                ' The command is always run as a stored procedure, so the command text must be a
                ' procedure name and not an ad hoc query.
                mycmd.CommandType = CommandType.StoredProcedure
                ' The caller's command object is changed in place: its timeout, command type and
                ' connection are overwritten.
                mycmd.Connection = _mySQLConnection
                myReader = mycmd.ExecuteReader
                ' If reading fails partway, the error is only logged, so the returned table can
                ' hold the rows loaded before the failure.
                ExecuteCommandWithParametersReturnDataTable.Load(myReader)
                _mySQLConnection.Close()
            Catch ex As Exception
                MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
            Finally
                _mySQLConnection = Nothing
            End Try
        End If
        ' The table name is applied even when the command failed or the server is not SQL Server.
        If returnTableName <> "" Then ExecuteCommandWithParametersReturnDataTable.TableName = returnTableName
    End Function

    ''' <summary>
    ''' Execute a command in the more verbous way offered by ADO.Net
    ''' used to execute sql commands taking parameter
    ''' </summary>
    ''' <param name="mycmd">SqlCommand object, containing sql text and parameters</param>
    Public Function ExecuteCommandWithParametersReturnScalar(mycmd As SqlCommand) As Boolean
        Dim _mySQLConnection As SqlConnection
        ' Starts True, so for server types other than SQL Server nothing runs and the function
        ' still returns True.
        Dim result As Boolean = True
        Dim myReader As SqlDataReader = Nothing
        Dim returnScalar As Object = Nothing

        'SQL Server backend
        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            Try
                _mySQLConnection = New SqlClient.SqlConnection(ConnectionString)
                _mySQLConnection.Open()
                mycmd.CommandTimeout = Me.Settings.QueryTimeout
                mycmd.CommandType = CommandType.StoredProcedure
                mycmd.Connection = _mySQLConnection
                ' The scalar value is kept only locally; the function returns whether execution
                ' succeeded, not the value.
                returnScalar = mycmd.ExecuteScalar
                _mySQLConnection.Close()
            Catch ex As Exception
                MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
                result = False
            Finally
                _mySQLConnection = Nothing
            End Try
        End If
        ' The late-bound Close runs only when the scalar is itself a data reader, so an open
        ' reader value is not left behind.
        If TypeOf returnScalar Is IDataReader Then returnScalar.Close()
        Return result
    End Function

#End Region


#Region "Execute SQL commands or Bulk instructions from a file"
#End Region

#Region "Functions to verify existance of objects on SQLServer"
#Region "Functions to verify existance of objects on SQLServer"
    Public Function ObjectExists(sObjectName As String) As Boolean
        Dim stSQL As String = ""
        Dim result As Object = Nothing

        ' A server-specific query from GetSQLStatementByType is preferred; the sysobjects query is
        ' the fallback when none is returned.
        stSQL = Me.GetSQLStatementByType("sql_objectExists")
        If stSQL = "" Then stSQL = "SELECT * FROM sysobjects WHERE name='{object_name}'"

        Try
            'oracle only!!!
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sObjectName = sObjectName.ToUpper
            ' Single quotes in the name are doubled before substitution, so a name such as O'Hara
            ' stays inside the string literal.
            stSQL = Replace(stSQL, "{object_name}", Replace(sObjectName, "'", "''"))
            stSQL = Replace(stSQL, "{database}", Settings.Database)
            result = Me.ExecuteCommand_GetSingleResult(stSQL)
            ' For Oracle, a result of "0" becomes Nothing, which the checks below turn into False.
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                If Not result Is Nothing Then
                    If result = "0" Then result = Nothing
                End If

            End If
        Catch ex As Exception
            ReportError(ex, "ObjectExists", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Return False
        End Try
        If result Is Nothing Then
            Return False
        End If

        ' Any non-empty result other than "0" counts as existing, for example a name or an id from
        ' the default query.
        If result.ToString = "0" Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

#End Region

#Region "Functions to determine size of objects"
    Public Function TableSizeKB(TableName As String) As Long
        Dim SQLText As String


        ' The table name is passed as a quoted string argument to sp_spaceused, with single quotes
        ' doubled.
        SQLText = "sp_spaceused '" + Replace(TableName, "'", "''") + "'"
        TableSizeKB = 0
        Try
            Using DT = OpenDataTable(SQLText, "", -1, False)
                ' The reserved column is read as text such as "256 KB"; removing " KB" leaves
                ' "256", which is converted to the Long return value. On any failure the result
                ' stays 0.
                TableSizeKB = Replace(DT.Rows(0).Item("reserved").ToString, " KB", "")
            End Using

        Catch ex As Exception
            ReportError(ex, "TableSizeKB", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
    End Function

    ''' <summary>
    ''' Get current databases list and their size
    ''' </summary>
    ''' <param name="excludeSystemDatabases">Set to Tru or False to include or exclude system databases. If true (default), tempdb, model, and master are not reported on the resultset</param>
    Public Function getAllDatabasesSize(Optional excludeSystemDatabases As Boolean = True) As DataTable
        Dim result As DataTable = Nothing
        Try
            result = OpenDataTable(Config.sql_GetAllDatabasesSize.ToString, "", -1, False)
            If excludeSystemDatabases Then
                ' Select collects the matching rows into an array first, so removing them does not
                ' disturb the loop; master, model, msdb and tempdb are all removed.
                Dim dr() As DataRow = result.Select("dbname IN ('master','model','msdb','tempdb')")
                For Each row As DataRow In dr
                    result.Rows.Remove(row)
                Next
            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        ' Nothing is returned when the query throws before result is assigned.
        Return result
    End Function

    ''' <summary>
    ''' Returns the list of databases present in the referred SQLServer
    ''' </summary>
    ''' <param name="bIncludeSystemDB">Boolean, specify wheter to include or not the system databases (true) or only user databases (false). Default: true (include sistem databases)</param>
    ''' <returns>DataTable</returns>
    Public Function GetDatabasesList(Optional bIncludeSystemDB As Boolean = True, Optional sortByTableName As Boolean = False) As DataTable
        Dim sSQL As String = Me.GetSQLStatementByType("sql_GetDataBases")
        Dim ResultTable As DataTable = Nothing
        If Not bIncludeSystemDB And Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            ' The filter is added only for SQL Server and before ORDER BY, so both clauses can be
            ' appended in a valid order.
            sSQL += " where sid <> 0x01"
        End If
        If sortByTableName = True Then sSQL += (" ORDER BY name")
        Try
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                ResultTable = OpenDataTable(sSQL, "", -1, False)
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                ResultTable = OpenDataTableODBC(sSQL, "", -1, False)
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                ResultTable = OpenDataTableODBC(sSQL, "", -1, False)
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                ResultTable = OpenDataTableOleDb(sSQL, "", -1, False)
            Else
                ResultTable = OpenDataTable(sSQL, "", -1, False)
            End If

        Catch ex As Exception
            ReportError(ex, "GetDatabasesList", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        ' Nothing is returned when the query fails, because the error is reported and ResultTable
        ' was never assigned.
        Return ResultTable
    End Function

#End Region

#Region "Create Table from DataTable / DataReader"
    ''' <summary>
    ''' Converts a .Net data type name into the matching SQL data type for the current server type
    ''' </summary>
    Public Function ConvertDataTableTypeToSQL(stDTType As String, MaxLength As Integer) As String
        Dim sqlType As String = ""
        Dim sLength As String
        sLength = ""

        ' Removing the namespace lets both "System.Int32" and "Int32" match the same case.
        stDTType = Replace(stDTType, "System.", "")
        ' A type name that matches no case returns an empty string.
        Select Case stDTType
            Case "Int64"
                sqlType = "BIGINT"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "NUMBER(19)"
            Case "Int32"
                sqlType = "INT"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "NUMBER(10)"
            Case "Int16"
                sqlType = "SMALLINT"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "NUMBER(6)"
            Case "Boolean"
                sqlType = "BIT"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "CHAR(1)"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then sqlType = "BOOLEAN"
            Case "DateTime"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Or Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    sqlType = "DATETIME"
                Else
                    sqlType = "TIMESTAMP"
                End If
            Case "Double"
                sqlType = "FLOAT"
            Case "Decimal"
                sqlType = "DECIMAL"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "NUMBER(6)"
            Case "Money"
                sqlType = "MONEY"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "NUMBER(6)"
            Case "Bytes", "Binary"
                sqlType = "BINARY"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "BLOB"
            Case "Chars", "String"
                ' Example: MaxLength 200 on SQL Server gives "NVARCHAR (200)"; -1 or anything
                ' above 4000 gives "NVARCHAR (max)".
                sLength = MaxLength.ToString
                If sLength = "-1" Or MaxLength > 4000 Then sLength = "max"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Or Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    sqlType = "NVARCHAR (" + sLength + ")"
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    sqlType = "NVARCHAR2 (" + sLength + ")"
                Else
                    sqlType = "VARCHAR (" + sLength + ")"
                End If
            Case "Byte"
                sqlType = "TINYINT"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "NUMBER(3)"
            Case "Guid"
                ' SQL Server and any server type not tested below keep UNIQUEIDENTIFIER; the other
                ' three store the value as 40-character text or raw bytes.
                sqlType = "UNIQUEIDENTIFIER"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    sqlType = "RAW(40)"
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    sqlType = "NVARCHAR(40)"
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                    sqlType = "VARCHAR(40)"
                End If
            Case "Xml"
                sqlType = "XML"
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then sqlType = "XMLType"
        End Select
        Return sqlType
    End Function

    ''' <summary>
    ''' Converts a .Net data type name into the matching SQL data type, split into type name and length
    ''' </summary>
    Public Function ConvertDataTableTypeToSQLTypeAndSize(stDTType As String, MaxLength As Integer) As StructSQLDataType
        Dim iOpen As Integer
        Dim sqlType As String
        Dim result As New StructSQLDataType

        sqlType = ConvertDataTableTypeToSQL(stDTType, MaxLength)
        ' For example, "NVARCHAR (200)" gives "NVARCHAR" and 200, "NUMBER(10)" gives "NUMBER" and
        ' 10, and "BIGINT" or "NVARCHAR (max)" gives -1.
        iOpen = sqlType.IndexOf("(")
        ' A "(" at position 0 or not at all is handled as a type with no length.
        If iOpen > 0 Then
            result.DataType = Trim(Left(sqlType, iOpen))
            Dim iClose As Integer = sqlType.IndexOf(")")
            ' A ")" that is missing or comes before "(" gives the length -1.
            If iClose > 0 And iClose > iOpen Then
                If Not Integer.TryParse(sqlType.Substring(iOpen + 1, iClose - iOpen - 1), result.DataLength) Then result.DataLength = -1
            Else
                result.DataLength = -1
            End If
        Else
            result.DataType = sqlType
            result.DataLength = -1
        End If
        Return result
    End Function

    ''' <summary>
    ''' Server types not tested here keep the bracket delimiters; MySQL uses double quotes and the
    ''' other three use single quotes, with the same character passed to QUOTENAME for the inner
    ''' text.
    ''' </summary>
    Friend Function wrapString(st As String) As String
        Dim sOpen As String = "["
        Dim sClose As String = "]"

        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
            sOpen = """"
            sClose = """"
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
            sOpen = "'"
            sClose = "'"
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
            sOpen = "'"
            sClose = "'"
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            sOpen = "'"
            sClose = "'"
        End If
        st = sOpen + QUOTENAME(st, sOpen) + sClose
        Return st
    End Function

    ''' <summary>
    ''' Adds identifier delimiters for the current server type unless the name already contains
    ''' either delimiter.
    ''' </summary>
    Friend Function WrapTableOrFieldName(tname As String) As String
        Dim sOpen, sClose As String
        Dim result As String = tname

        sOpen = "["
        sClose = "]"
        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
            sOpen = "`"
            sClose = "`"
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
            sOpen = """"
            sClose = """"
        ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
            ' String.Contains("") is always True, so for Oracle the test below fails and the name
            ' is returned unchanged.
            sOpen = ""
            sClose = ""
        End If
        If Not tname.Contains(sOpen) And Not tname.Contains(sClose) Then
            If Not result.Contains(".") Then
                result = sOpen + tname + sClose
            Else
                ' Only the part after the last dot is wrapped: "dbo.Orders" on SQL Server becomes
                ' "dbo.[Orders]".
                Dim iDot As Integer = result.LastIndexOf(".")
                result = Left(tname, iDot + 1)
                result += sOpen
                result += Right(tname, Len(tname) - iDot - 1)
                result += sClose
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds the CREATE TABLE statement for a DataTable, or for a schema table returned by GetSchemaTable
    ''' </summary>
    Public Function ShowCreateTableSQLSyntaxFromDataTable(DTInput As DataTable, Optional bIsGetSchemaTable As Boolean = False, Optional OverrideTableName As String = "", Optional CreateIdentityColumn As Boolean = False) As String
        Dim stSQL As String = ""
        Dim DT As DataTable
        Dim iCol, iLast As Integer
        Dim sDataType As String
        Dim idColumn As DataColumn

        Try
            If Not bIsGetSchemaTable Then
                ' Clone copies the schema without rows, so adding the identity column below does
                ' not change the caller's table; a schema table is used as passed in.
                DT = DTInput.Clone
            Else
                DT = DTInput
            End If
            If OverrideTableName = "" Then
                stSQL = "CREATE TABLE " + WrapTableOrFieldName(DT.TableName) + " "
            Else
                stSQL = "CREATE TABLE " + WrapTableOrFieldName(OverrideTableName) + " "
            End If
            iCol = 0
            sDataType = ""
            stSQL += "( "
            iLast = 0
            If CreateIdentityColumn Then
                idColumn = New DataColumn("id", System.Type.GetType("System.Int32"))
                idColumn.AutoIncrement = True
                idColumn.AutoIncrementSeed = 1
                idColumn.AutoIncrementStep = 1
                idColumn.Unique = True
                DT.Columns.Add(idColumn)
            End If
            If Not bIsGetSchemaTable Then
                iLast = DT.Columns.Count - 1
            Else
                ' In a schema table each row describes one column, so the loop runs over rows
                ' instead of columns.
                iLast = DT.Rows.Count - 1
            End If
            For iCol = 0 To iLast
                If Not bIsGetSchemaTable Then
                    stSQL = stSQL + WrapTableOrFieldName(DT.Columns(iCol).ColumnName.ToString) + " " + convertDataColumnToSQL(DT.Columns(iCol))
                    If Not DT.Columns(iCol).AllowDBNull Then
                        stSQL += " NOT NULL "
                    End If
                Else
                    With DT.Rows(iCol)
                        sDataType = .Item("DataTypeName").ToString
                        ' Schema-table columns always get square brackets and the server's own
                        ' type name, whatever Settings.Server_Type is.
                        stSQL = stSQL + "[" + .Item("ColumnName").ToString + "] " + sDataType
                        If sDataType = "nvarchar" Or sDataType = "varchar" Then
                            ' A length of 2147483647 becomes MAX, so "nvarchar" with that size
                            ' becomes "nvarchar (MAX)".
                            stSQL = stSQL + " (" + Replace(.Item("ColumnSize").ToString, "2147483647", "MAX") + ")"
                        End If
                    End With
                End If
                ' Entries are separated by a comma and a line break, with none after the last; a
                ' table with no columns gives "CREATE TABLE [name] ( )".
                If iCol < iLast Then
                    stSQL += ", " + vbCrLf
                End If
            Next
            stSQL += ")"
            DT = Nothing
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        ' On an error the partly built statement built so far is returned, so callers cannot tell
        ' failure from an empty string alone.
        Return stSQL
    End Function

    ''' <summary>
    ''' Reads the column layout from the reader's schema table and builds the statement without an
    ''' identity column.
    ''' </summary>
    Public Function ShowCreateTableFromDataReader(dr As SqlDataReader, TableName As String) As String
        Dim DT As DataTable = dr.GetSchemaTable
        Dim stSQL As String = ShowCreateTableSQLSyntaxFromDataTable(DT, True, TableName, False)
        Return stSQL
    End Function

    Public Function showCreateTableSyntax(tableName As String, Optional scriptIdentity As Boolean = True, Optional AllowAllNulls As Boolean = False, Optional scriptPK As Boolean = True) As String
        Dim result As String = ""
        Try
            Dim DT As DataTable
            Dim stSQL As String = Config.sql_showCreateTableSyntax
            WriteDebug("Creating CREATE SQL for " + tableName, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")
            ' The table name is written into the script by replacing an exact default-parameter
            ' text; if that text is not in the script, it runs with its own default.
            stSQL = stSQL.Replace("@tname NVARCHAR(300) = ''", "@tname NVARCHAR(300) = '" + Replace(tableName, "'", "''") + "'")
            DT = OpenDataTable(stSQL, "", -1, False)
            ' Only the first cell of the first row is returned; an empty result throws, and the
            ' error is reported with an empty string returned.
            result = CStr(DT.Rows(0)(0))
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        Return result
    End Function
#End Region

#Region "Open Connection to SQL Server"

    ''' <param name="bReturnOpened">Boolean (default False). If True, the connection returned is opened</param>
    Public Function OpenSqlConnection(Optional bReturnOpened As Boolean = False) As SqlConnection
        ' The connection string is rebuilt whenever it has not been built yet or the settings have
        ' changed, so later calls pick up changed settings.
        If _ConnectionString Is Nothing Or Settings.IsDirty Then
            _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)
        End If
        Dim mysqlConnection As New SqlClient.SqlConnection(Me.ConnectionString)
        If bReturnOpened Then
            mysqlConnection.Open()
        End If

        ' The caller owns the returned connection and must close it, whether or not it was opened
        ' here.
        Return mysqlConnection
    End Function


#End Region


#Region "SQL Insert / Update string helpers"
    Function getDatatableFields(dt As DataTable) As String
        Dim strResult As String = ""
        Dim col As Object

        ' col is declared as Object, so ColumnName is read through late binding.
        For Each col In dt.Columns
            strResult &= WrapTableOrFieldName(col.ColumnName) & ","
        Next
        ' Example: columns Id and Name on SQL Server give "[Id],[Name]"; a table with no columns
        ' gives an empty string.
        If strResult.EndsWith(",") Then strResult = Microsoft.VisualBasic.Left(strResult, Len(strResult) - 1)
        Return strResult
    End Function

#End Region


End Class
End Namespace
