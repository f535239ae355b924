' Runs SQL text against the configured server and builds dialect-specific SQL fragments such as
' column types, quoted names and CREATE TABLE statements. Settings.Server_Type picks the route.
' SQL Server work opens a fresh SqlConnection from ConnectionString for each call and applies
' Settings.QueryTimeout, Oracle calls go to the OleDb variants and the remaining server types go
' to the odbc variants. The script runners split a file into batches, send each batch through
' ExecuteCommand and raise SQLExecutionProgress after each one. ExecuteCommandOnAllDatabases
' rewrites Settings.Database while it runs, so other calls on the same instance see that shared
' state change.
#Region "Imports"

Imports System
Imports System.Data
Imports System.IO
Imports System.IO.Path
Imports System.Data.SqlClient
Imports System.Environment
Imports System.Reflection.Assembly
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Linq
Imports System.Threading
Imports System.Threading.Thread

#End Region


Namespace GalteZa

    Partial Public Class SqlLib
        Inherits System.Exception
        Implements IDisposable, ICloneable

        ''' <summary>
        ''' Raised by the script runners with the current step, the total step count and a rounded
        ''' percentage.
        ''' </summary>
        Public Event SQLExecutionProgress As SQLExecutionProgressEventHandler

        ''' <summary>
        ''' Starts as Unknown; nothing in these methods updates it.
        ''' </summary>
        Protected _CurrentConnectionStatus As Connection_Status_Enum = Connection_Status_Enum.Connection_Status_Unknown
        Private _LastConnectionStatusString As String = ""

        Private _Settings As New SQLLibConnectionSettings
        Private _ConnectionString As String
        Private MyLogger As New DLLogger
        Private _TableName As String = ""


        ''' <summary>
        ''' These server details start at NotChecked or Unknown values, marking them as not yet
        ''' determined.
        ''' </summary>
        Private _SQLServerVersion As SQLServerVersion_Enum = SQLServerVersion_Enum.Version_SQL_Server_NotChecked
        Private _SQLServerArchitecture As SQLServerArchitecture_Enum = SQLServerArchitecture_Enum.Architecture_Unknown
        Private _SQLServerEdition As SQLServerEdition_Enum = SQLServerEdition_Enum.Edition_Unknown
        Private _SQLServerServicePack As SQLServerServicePack_Enum = SQLServerServicePack_Enum.ServicePack_NotChecked
        Private _SQLServerVersionString As String = ""
        Private _SQLServerRawVersion As String = ""
        Private _MaxNumberOfThreads As Integer = 5
        Private _Cache As SqlLibCache
        Private __FetchingSQLServerEdition As Boolean = False

        ''' <summary>
        ''' Creates the thread list and a cache bound to this instance, and keeps the logger made by
        ''' the field initializer.
        ''' </summary>
        Public Sub New()
            ThreadCollection = New List(Of Thread)
            _Cache = New SqlLibCache(Me)
        End Sub

        ''' <summary>
        ''' Same setup, but the field-initialized logger is replaced by the caller's logger. All
        ''' later log writes go to that logger.
        ''' </summary>
        Public Sub New(ByVal LoggerObject As DLLogger)
            ThreadCollection = New List(Of Thread)
            _Cache = New SqlLibCache(Me)
            MyLogger = LoggerObject
        End Sub

#Region "Execute Single SQL command"

        ''' <summary>
        ''' Returns the first column of the last row read, or Nothing when the query returns no
        ''' rows. For example, a query yielding rows 'a' then 'b' returns 'b'. A database NULL comes
        ''' back as DBNull, not Nothing.
        ''' </summary>
        Public Function ExecuteCommand_GetSingleResult(ByVal SQLText As String) As Object

            Dim result As Object = Nothing

            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

                Dim sqlCMD As SqlCommand = Nothing
                Dim myConnection As SqlConnection = Nothing

                Try
                    myConnection = New SqlConnection(ConnectionString)
                    myConnection.Open()
                    sqlCMD = New SqlCommand(SQLText, myConnection)
                    sqlCMD.CommandTimeout = Settings.QueryTimeout
                    Dim dr As SqlDataReader = sqlCMD.ExecuteReader
                    ' Each row overwrites result, so only the last row's first column survives.
                    While dr.Read
                        result = dr.Item(0)
                    End While
                    dr.Close()
                    myConnection.Close()
                Catch ex As Exception
                    ' Errors are reported rather than thrown. The result keeps whatever was read
                    ' before the failure, or Nothing.
                    ReportError(ex, SQLText, DLLogger.LogSeverity_Enum.LogSeverity_Error)
                Finally
                    sqlCMD = Nothing
                    myConnection = Nothing
                End Try

            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then

                ' Oracle is handled by the OleDb variant.
                result = ExecuteCommand_GetSingleResult_OleDb(SQLText)

            Else

                ' Every other server type, such as MySQL or PostgreSQL, goes through ODBC.
                result = ExecuteCommand_GetSingleResult_odbc(SQLText)

            End If

            Return result

        End Function

#End Region

#Region "Execute Command with parameters"

        ''' <summary>
        ''' The caller builds the command and its parameters, with CommandText holding a stored
        ''' procedure name. This method attaches its own connection and loads the reader into a new
        ''' DataTable. For non-SQL Server types, or on a logged error, the table comes back empty or
        ''' partly loaded rather than Nothing.
        ''' </summary>
        Public Function ExecuteCommandWithParametersReturnDataTable(ByVal mycmd As SqlCommand, Optional ByVal returnTableName As String = "") As DataTable

            Dim dr As SqlDataReader = Nothing
            Dim res As New DataTable

            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

                Dim myConnection As SqlConnection = Nothing

                Try
                    myConnection = New SqlConnection(ConnectionString)
                    myConnection.Open()
                    mycmd.CommandTimeout = Settings.QueryTimeout
                    ' This overrides any CommandType the caller set, so CommandText must name a
                    ' procedure.
                    mycmd.CommandType = CommandType.StoredProcedure
                    mycmd.Connection = myConnection
                    dr = mycmd.ExecuteReader
                    res.Load(dr)
                    myConnection.Close()
                Catch ex As Exception
                    MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
                Finally
                    myConnection = Nothing
                End Try

            End If

            ' The name is applied even when nothing was loaded.
            If returnTableName <> "" Then
                res.TableName = returnTableName
            End If

            Return res

        End Function

        ''' <summary>
        ''' Reports only whether the procedure ran without an exception; the scalar it returns is
        ''' not passed back. For non-SQL Server types nothing runs and True is returned.
        ''' </summary>
        Public Function ExecuteCommandWithParametersReturnScalar(ByVal mycmd As SqlCommand) As Boolean

            Dim result As Boolean = True
            Dim result_value As Object = Nothing

            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

                Dim myConnection As SqlConnection = Nothing

                Try
                    myConnection = New SqlConnection(ConnectionString)
                    myConnection.Open()
                    mycmd.CommandTimeout = Settings.QueryTimeout
                    mycmd.CommandType = CommandType.StoredProcedure
                    mycmd.Connection = myConnection
                    result_value = mycmd.ExecuteScalar
                    myConnection.Close()
                Catch ex As Exception
                    MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
                    result = False
                Finally
                    myConnection = Nothing
                End Try
            End If

            If result_value IsNot Nothing Then
                result_value = Nothing
            End If

            Return result

        End Function

#End Region

#Region "Execute command from File"

        ''' <summary>
        ''' Splits only on the exact text CRLF + "GO" + CRLF, using case-sensitive matching. A
        ''' lowercase "go", LF-only line ends or a GO on the file's last line without a following
        ''' newline leave the text unsplit there. When ignoreErrors is False, a failing batch makes
        ''' ExecuteCommand rethrow, so the exception leaves this method and later batches do not
        ''' run.
        ''' </summary>
        Public Function ExecuteCommandFromFile(ByVal fileName As String, ByVal supportGoSeparator As Boolean, Optional ByVal ignoreErrors As Boolean = False) As Boolean

            Dim SQLText As String = File.ReadAllText(fileName)


            Dim comSep As String = vbCrLf
            Dim GoSep As String = comSep & "GO" & comSep

            If supportGoSeparator Then


                Dim Collection As Boolean = True
                Dim res() As String = Split(SQLText, GoSep)

                Dim vStep As Integer = 1
                ' The total counts blank pieces too, so the percentage may stop short of 100. For
                ' example, three pieces with one blank report 33 and 67.
                Dim totSteps As Integer = res.GetLength(0)
                Dim qry As String

                For Each qry In res
                    If Trim(Replace(qry, vbLf, "")) <> "" Then
                        ' With ignoreErrors set, And (not AndAlso) still runs every batch after a
                        ' failure, and the combined result stays False.
                        Collection = Collection And ExecuteCommand(qry, ignoreErrors)

                        RaiseEvent SQLExecutionProgress(vStep, totSteps, CInt(vStep * 100 / totSteps))
                        vStep += 1
                    End If
                Next

                Return Collection

            End If

            ' Without GO support, the whole file is one command, run with ignoreErrors False.
            Return ExecuteCommand(SQLText)

        End Function

        ''' <summary>
        ''' Runs a script file batch by batch: lines equal to an entry of skipLines are dropped, and
        ''' the text is split on batchDelimiter, with CRLF and LF line ends alike. Without
        ''' ignoreErrors the first failing batch stops the run and False is returned.
        ''' </summary>
        Public Function ExecuteCommandFromFile(ByVal fileName As String, ByVal batchDelimiter As String, ByVal ignoreErrors As Boolean, ByVal skipLines() As String) As Boolean
            ' Removing every CR makes CRLF and LF files split and compare the same way.
            Dim SQLText As String = File.ReadAllText(fileName).Replace(vbCr, "")
            If skipLines IsNot Nothing Then
                ' Each line is trimmed before the lookup, but skipLines entries are compared as
                ' given and case-sensitively. An entry with surrounding spaces therefore never
                ' matches.
                SQLText = String.Join(vbLf, SQLText.Split(vbLf).Where(Function(l) Not skipLines.Contains(l.Trim)))
            End If

            ' The delimiter is CR-stripped too, so a delimiter given as CRLF + "GO" + CRLF still
            ' matches the stripped text.
            Dim res() As String = Split(SQLText, batchDelimiter.Replace(vbCr, ""))
            Dim bResult As Boolean = True
            Dim vStep As Integer = 1
            For Each qry As String In res
                If Trim(Replace(qry, vbLf, "")) <> "" Then
                    bResult = bResult And ExecuteCommand(qry, ignoreErrors)
                    ' vStep advances for blank pieces as well (see below), so the step reflects
                    ' the position in res. For example, with four pieces where the second is
                    ' blank, the reports are 1/4, 3/4 and 4/4.
                    RaiseEvent SQLExecutionProgress(vStep, res.Length, CInt(vStep * 100 / res.Length))
                    ' Reached when ExecuteCommand returns False without throwing, for example
                    ' after its DataException path.
                    If Not bResult And Not ignoreErrors Then Return False
                End If
                vStep += 1
            Next
            Return bResult
        End Function

#End Region

#Region "Execute Command"

        ''' <summary>
        ''' Runs the text on a new connection and returns True once ExecuteReader succeeds. With
        ''' ignoreErrors set, a failing statement is reported as a warning and False is returned.
        ''' Otherwise the exception is rethrown. Oracle and other non-SQL Server types use the OleDb
        ''' and odbc variants, which do not receive ignoreErrors.
        ''' </summary>
        Public Function ExecuteCommand(ByVal SQLText As String, Optional ByVal ignoreErrors As Boolean = False) As Boolean

            Dim result As Boolean = False


            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

                Dim sqlCMD As SqlCommand = Nothing
                Dim myConnection As SqlConnection = Nothing

                Try
                    myConnection = New SqlConnection(ConnectionString)
                    myConnection.Open()
                    sqlCMD = New SqlCommand(SQLText, myConnection)
                    sqlCMD.CommandTimeout = Settings.QueryTimeout

                    ' The full statement text goes to the log at Verbose level.
                    WriteDebug("Executing: " & SQLText, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "ExecuteCommand")

                    Try
                        sqlCMD.ExecuteReader()
                        result = True
                    Catch ex As Exception
                        result = False
                        If Not ignoreErrors Then
                            ' The outer Catch only handles DataException, so a rethrown
                            ' SqlException reaches the caller once the connection is closed.
                            myConnection.Close()
                            Throw
                        Else
                            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                        End If

                    End Try

                    myConnection.Close()

                    ' Setting the function name and then exiting still runs the Finally block
                    ' below.
                    ExecuteCommand = result

                    Exit Function


                Catch ex As System.Data.DataException
                    ' SqlException derives from DbException, not DataException, so a failure in
                    ' Open propagates to the caller whatever ignoreErrors says.
                    MyLogger.WriteToLog(ex.Message.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Error, "")
                    result = False
                Finally
                    sqlCMD = Nothing
                    myConnection = Nothing
                End Try

            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                result = ExecuteCommand_OleDb(SQLText)
            Else
                result = ExecuteCommand_odbc(SQLText)
            End If

            Return result

        End Function

#End Region

#Region "Execute on all databases"

        ''' <summary>
        ''' Each database's copy of the text has "{db_name}" replaced with that database's name. The
        ''' outcome is stored under that name. ExecuteCommand runs with ignoreErrors False, so a
        ''' failing database throws out of the loop and the partial dictionary is lost. A repeated
        ''' database name would make Dictionary.Add throw.
        ''' </summary>
        Public Function ExecuteCommandOnAllDatabases(ByVal SQLText As String) As Dictionary(Of String, Boolean)

            Dim result As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)
            Dim tSQL As String = ""
            Dim vExecutionResult As Boolean = False
            Dim sDatabase As String = Me.Settings.Database

            For x As Int32 = 0 To Cache.DatabasesList(False, True).Rows.Count - 1
                ' The database is switched in the shared Settings before each run and restored
                ' after the loop. After an exception it names the last database tried.
                Me.Settings.Database = Cache.DatabasesList(False, True).Rows(x).Item("DBName")
                tSQL = Replace(SQLText, "{db_name}", Me.Settings.Database)
                vExecutionResult = Me.ExecuteCommand(tSQL)
                result.Add(Me.Settings.Database, vExecutionResult)
            Next
            Me.Settings.Database = sDatabase

            Return result

        End Function

#End Region

#Region "Object Exists"

        ''' <summary>
        ''' Fills "{object_name}" and "{database}" into a server-specific statement, or into the
        ''' sysobjects fallback, and runs it through ExecuteCommand_GetSingleResult. Nothing or "0"
        ''' means the object does not exist, and so does any error. For example, the fallback query
        ''' returns a row for an existing object, which gives True. No rows give Nothing, which
        ''' gives False.
        ''' </summary>
        Public Function ObjectExists(ByVal sObjectName As String) As Boolean

            Dim tSQL As String = ""
            Dim objRes As Object = Nothing


            tSQL = GetSQLStatementByType("sql_objectExists")
            If tSQL = "" Then
                tSQL = "SELECT * FROM sysobjects WHERE name='{object_name}'"
            End If

            Try

                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    ' Oracle keeps unquoted identifiers in upper case, so the name is upper-cased
                    ' to match the data dictionary.
                    sObjectName = sObjectName.ToUpper
                End If

                ' Single quotes are doubled so a name like O'Brien stays inside the string
                ' literal.
                tSQL = Replace(tSQL, "{object_name}", Replace(sObjectName, "'", "''"))
                tSQL = Replace(tSQL, "{database}", Settings.Database)
                objRes = ExecuteCommand_GetSingleResult(tSQL)

                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    If Not objRes Is Nothing Then
                        If objRes = "0" Then
                            objRes = Nothing
                        End If
                    End If
                End If



            Catch ex As Exception
                ReportError(ex, "ObjectExists", DLLogger.LogSeverity_Enum.LogSeverity_Error)
                Return False
            End Try

            If objRes Is Nothing Then
                Return False
            End If

            ' A count-style statement returning 0 gives False, and one returning 3 gives True.
            If objRes.ToString = "0" Then
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Reads the "reserved" column of sp_spaceused, for example "1032 KB", and returns 1032.
        ''' Any error, including a missing table or an empty result, is reported and gives 0.
        ''' </summary>
        Public Function TableSizeKB(TableName As String) As Long

            Dim qry As String = "sp_spaceused '" & Replace(TableName, "'", "''") & "'"

            Dim res As Long = 0

            Try
                Using mydt As DataTable = OpenDataTable(qry, "", -1, False)
                    res = CType(Replace(mydt.Rows(0).Item("reserved").ToString, " KB", ""), Int64)
                End Using
            Catch ex As Exception
                ReportError(ex, "TableSizeKB", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            End Try

            Return res

        End Function

#End Region

#Region "Database list"

        ''' <summary>
        ''' Runs the configured size query and can drop the master, model, msdb and tempdb rows by
        ''' the dbname column. If the query throws, the result is Nothing.
        ''' </summary>
        Public Function getAllDatabasesSize(Optional ByVal excludeSystemDatabases As Boolean = True) As DataTable

            Dim qry As String = ""
            Dim result As DataTable = Nothing
            Dim myRows() As DataRow
            Dim myRow As DataRow

            Try
                qry = Config.sql_GetAllDatabasesSize.ToString
                result = OpenDataTable(qry, "", -1, False)

                If excludeSystemDatabases Then
                    ' Select returns an array snapshot, so removing rows inside the loop does not
                    ' disturb the iteration.
                    myRows = result.Select("dbname IN ('master','model','msdb','tempdb')")
                    For Each myRow In myRows
                        result.Rows.Remove(myRow)
                    Next
                End If

            Catch ex As Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            End Try

            Return result

        End Function

        ''' <summary>
        ''' Builds the listing query and runs it through the reader that matches the server type.
        ''' The system-database filter is added only for SQL Server. It is appended as raw text, so
        ''' the base statement must accept a trailing WHERE. Errors are reported and give Nothing.
        ''' </summary>
        Public Function GetDatabasesList(Optional ByVal bIncludeSystemDB As Boolean = True, Optional ByVal sortByTableName As Boolean = False) As DataTable

            Dim db_query As String = GetSQLStatementByType("sql_GetDataBases")
            Dim res As DataTable = Nothing

            If bIncludeSystemDB = False Then
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                    db_query = db_query + " where sid <> 0x01"
                End If
            End If

            If sortByTableName = True Then
                ' The ORDER BY is appended after any WHERE added above.
                db_query = db_query & " ORDER BY name"
            End If

            Try
                ' MySQL and PostgreSQL use ODBC, Oracle uses OleDb, and SQL Server and any other
                ' type use SqlClient.
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                    res = OpenDataTable(db_query, "", -1, False)
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    res = OpenDataTableODBC(db_query, "", -1, False)
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                    res = OpenDataTableODBC(db_query, "", -1, False)
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    res = OpenDataTableOleDb(db_query, "", -1, False)
                Else
                    res = OpenDataTable(db_query, "", -1, False)
                End If

            Catch ex As Exception
                ReportError(ex, "GetDatabasesList", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            End Try

            Return res

        End Function

#End Region

#Region "Datatable type to SQL"

        ''' <summary>
        ''' Accepts both "System.Int32" and "Int32", because the prefix is removed first. For
        ''' example, String with length 50 on SQL Server gives "NVARCHAR (50)", and length 5000
        ''' gives "NVARCHAR (max)". On Oracle the same input gives "NVARCHAR2 (max)". Type names not
        ''' listed return "".
        ''' </summary>
        Public Function ConvertDataTableTypeToSQL(ByVal stDTType As String, ByVal MaxLength As Integer) As String

            Dim stSQLType As String = ""
            Dim stSQLLen As String = ""

            stDTType = Replace(stDTType, "System.", "")

            Select Case stDTType
                Case "Int64"
                    stSQLType = "BIGINT"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "NUMBER(19)"
                    End If
                Case "Int32"
                    stSQLType = "INT"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "NUMBER(10)"
                    End If
                Case "Int16"
                    stSQLType = "SMALLINT"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "NUMBER(6)"
                    End If
                Case "Boolean"
                    stSQLType = "BIT"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "CHAR(1)"
                    End If
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                        stSQLType = "BOOLEAN"
                    End If

                Case "DateTime"
                    ' Oracle, PostgreSQL and any other type get TIMESTAMP.
                    If (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer) Or (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL) Then
                        stSQLType = "DATETIME"
                    Else
                        stSQLType = "TIMESTAMP"
                    End If
                Case "Double"
                    ' Double maps to FLOAT on every server type.
                    stSQLType = "FLOAT"
                Case "Decimal"
                    stSQLType = "DECIMAL"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "NUMBER(6)"
                    End If
                Case "Money"
                    stSQLType = "MONEY"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "NUMBER(6)"
                    End If
                Case "Bytes", "Binary"
                    stSQLType = "BINARY"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "BLOB"
                    End If
                Case "Chars", "String"
                    'If len is not set then max len...
                    stSQLLen = MaxLength.ToString
                    ' A length of -1 or any length over 4000 becomes the text "max". For example,
                    ' 4000 stays "4000" but 4001 becomes "max".
                    If stSQLLen = "-1" Or MaxLength > 4000 Then
                        stSQLLen = "max"
                    End If
                    If (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer) Or (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL) Then
                        stSQLType = "NVARCHAR (" & stSQLLen & ")"
                    Else
                        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                            stSQLType = "NVARCHAR2 (" & stSQLLen & ")"
                        Else
                            stSQLType = "VARCHAR (" & stSQLLen & ")"
                        End If

                    End If
                Case "Byte"
                    stSQLType = "TINYINT"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "NUMBER(3)"
                    End If
                Case "Guid"
                    stSQLType = "UNIQUEIDENTIFIER"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "RAW(40)"
                    ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                        stSQLType = "NVARCHAR(40)"
                    ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                        stSQLType = "VARCHAR(40)"
                    End If
                Case "Xml"
                    stSQLType = "XML"
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                        stSQLType = "XMLType"
                    End If
                ' Types such as Single or TimeSpan land here and give an empty type name.
                Case Else

            End Select

            Return stSQLType

        End Function

        Partial Public Structure StructSQLDataType
            ''' <summary>
            ''' Gives "" when no type is set, and adds " (n)" unless DataLength is -1. For example,
            ''' NUMBER with length 10 gives "NUMBER (10)".
            ''' </summary>
            ReadOnly Property FullDataType As String
                Get
                    If DataType = "" Then Return ""
                    If DataLength <> -1 Then
                        Return DataType & " " & "(" & DataLength & ")"
                    End If
                    Return DataType
                End Get
            End Property

        End Structure


        Public Function ConvertDataTableTypeToSQLTypeAndSize(ByVal stDTType As String, ByVal MaxLength As Integer) As StructSQLDataType

            Dim myResult As New StructSQLDataType

            Dim s As String = ConvertDataTableTypeToSQL(stDTType, MaxLength)

            ' "NUMBER(10)" gives DataType NUMBER and DataLength 10. A type without parentheses,
            ' or with (max), gets DataLength -1.
            Dim start As Integer = s.IndexOf("(")
            If start > 0 Then
                ' Trim removes the space that ConvertDataTableTypeToSQL puts before the
                ' parenthesis, so "NVARCHAR (50)" gives "NVARCHAR".
                myResult.DataType = Trim(Left(s, start))
                Dim [end] As Integer = s.IndexOf(")")
                If [end] > 0 And [end] > start AndAlso IsNumeric(s.Substring(start + 1, [end] - start - 1)) Then
                    myResult.DataLength = CInt(s.Substring(start + 1, [end] - start - 1))
                Else
                    myResult.DataLength = -1
                End If
            Else
                ' An empty input lands here as well (IndexOf returns -1), giving type "" and
                ' length -1.
                myResult.DataType = s
                myResult.DataLength = -1
            End If

            Return myResult


        End Function

        ''' <summary>
        ''' Picks a quote pair by server type: MySQL uses double quotes, and PostgreSQL, Oracle and
        ''' SQL Server use single quotes. Brackets remain only for the other types. The text is
        ''' passed with the chosen quote to QUOTENAME, and that result is wrapped in the pair.
        ''' </summary>
        Friend Function wrapString(ByVal st As String) As String

            Dim prefix As String = "["
            Dim suffix As String = "]"

            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                prefix = """"
                suffix = """"
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                prefix = "'"
                suffix = "'"
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                prefix = "'"
                suffix = "'"
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                prefix = "'"
                suffix = "'"
            End If

            st = prefix & QUOTENAME(st, prefix) & suffix

            Return st

        End Function

        ''' <summary>
        ''' Quotes an identifier for the current dialect: backticks for MySQL, double quotes for
        ''' PostgreSQL, nothing for Oracle and brackets otherwise. A name that already contains
        ''' either delimiter is returned unchanged. For Oracle the delimiter is "", and Contains("")
        ''' is always True, so the name is returned as given.
        ''' </summary>
        Friend Function WrapTableOrFieldName(ByVal tname As String) As String

            Dim result As String = tname

            Dim prefix As String = "["
            Dim suffix As String = "]"

            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                prefix = "`"
                suffix = "`"
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                prefix = """"
                suffix = """"
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                prefix = ""
                suffix = ""
            End If

            If (Not tname.Contains(prefix)) And (Not tname.Contains(suffix)) Then
                If Not result.Contains(".") Then
                    result = prefix & tname & suffix
                Else
                    ' Only the part after the last dot is wrapped. For example, "dbo.Orders"
                    ' becomes "dbo.[Orders]", and "db.dbo.T" becomes "db.dbo.[T]".
                    Dim dot As Integer = result.LastIndexOf(".")
                    result = Left(tname, dot + 1)
                    result = result & prefix
                    result = result & Right(tname, Len(tname) - dot - 1)
                    result = result & suffix
                End If
            End If

            Return result

        End Function

#End Region

#Region "Create Table"

        ''' <summary>
        ''' Works from either an ordinary DataTable, where each column describes a field, or a
        ''' schema table from GetSchemaTable, where each row describes a field. It returns one
        ''' CREATE TABLE statement. On error the text built so far is returned after the error is
        ''' reported.
        ''' </summary>
        Public Function ShowCreateTableSQLSyntaxFromDataTable(ByVal DTInput As DataTable, Optional ByVal bIsGetSchemaTable As Boolean = False, Optional ByVal OverrideTableName As String = "", Optional ByVal CreateIdentityColumn As Boolean = False) As String

            Dim myResult As String = ""

            Try

                Dim dt As DataTable

                If bIsGetSchemaTable = False Then
                    ' Clone copies the structure without rows, so adding the id column does not
                    ' change the caller's table.
                    dt = DTInput.Clone
                Else
                    dt = DTInput
                End If

                If OverrideTableName = "" Then
                    myResult = "CREATE TABLE " & WrapTableOrFieldName(dt.TableName) & " "
                Else
                    myResult = "CREATE TABLE " & WrapTableOrFieldName(OverrideTableName) & " "
                End If

                Dim i As Integer = 0
                Dim mytype As String = ""

                myResult = myResult & "( "

                Dim ftell As Int32 = 0

                If CreateIdentityColumn Then
                    ' Columns.Add appends, so the id column is emitted last.
                    Dim IDCol As New DataColumn("id", System.Type.GetType("System.Int32"))
                    IDCol.AutoIncrement = True
                    IDCol.AutoIncrementSeed = 1
                    IDCol.AutoIncrementStep = 1
                    IDCol.Unique = True
                    dt.Columns.Add(IDCol)
                End If

                ' ftell is the last index, taken from the column count or the row count depending
                ' on the mode.
                If bIsGetSchemaTable = False Then
                    ftell = dt.Columns.Count - 1
                Else
                    ftell = dt.Rows.Count - 1
                End If

                For i = 0 To ftell

                    If bIsGetSchemaTable = False Then
                        myResult = myResult & WrapTableOrFieldName(dt.Columns(i).ColumnName.ToString) & " " & convertDataColumnToSQL(dt.Columns(i))
                        If Not dt.Columns(i).AllowDBNull Then
                            myResult = myResult & " NOT NULL "
                        End If
                    Else
                        With dt.Rows(i)
                            mytype = .Item("DataTypeName").ToString
                            ' Schema mode always uses brackets, whatever the server type. Only
                            ' nvarchar and varchar get a size; other types are written by name
                            ' alone.
                            myResult = myResult & "[" & .Item("ColumnName").ToString & "] " & mytype
                            If (mytype = "nvarchar") Or (mytype = "varchar") Then
                                ' 2147483647 is Int32.MaxValue, which is rewritten as MAX. For
                                ' example, ColumnSize 50 gives "(50)".
                                myResult = myResult & " (" & Replace(.Item("ColumnSize").ToString, "2147483647", "MAX") & ")"
                            End If
                        End With
                    End If


                    ' The separator goes only between entries. For example, three columns give two
                    ' ", " + CRLF joins and no trailing comma.
                    If i < ftell Then
                        myResult = myResult & ", " & vbCrLf
                    End If
                Next

                myResult = myResult + ")"
                dt = Nothing

            Catch ex As Exception

                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)

            End Try

            Return myResult

        End Function

        ''' <summary>
        ''' Builds the CREATE TABLE text from the reader's schema table in schema mode, under the
        ''' given table name.
        ''' </summary>
        Public Function ShowCreateTableFromDataReader(ByVal dr As SqlDataReader, ByVal TableName As String) As String

            Return ShowCreateTableSQLSyntaxFromDataTable(dr.GetSchemaTable(), True, TableName)

        End Function

        Public Function showCreateTableSyntax(ByVal tableName As String, Optional ByVal scriptIdentity As Boolean = True, Optional ByVal AllowAllNulls As Boolean = False, Optional ByVal scriptPK As Boolean = True) As String

            Dim result As String = ""

            Try

                Dim qry As String = Config.sql_showCreateTableSyntax
                Dim dtx As DataTable

                WriteDebug("Creating CREATE SQL for " & tableName, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")
                qry = qry.Replace("@tname NVARCHAR(300) = ''", "@tname NVARCHAR(300) = '" & Replace(tableName, "'", "''") & "'")
                dtx = OpenDataTable(qry, "", -1, False)
                Return dtx.Rows(0).Item(0)

            Catch ex As Exception

                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)

            End Try

            Return result

        End Function

#End Region


        ''' <summary>
        ''' Rebuilds the cached connection string when none exists yet or when Settings reports
        ''' changes. The connection is opened only on request. The caller owns it and must close or
        ''' dispose it.
        ''' </summary>
        Public Function OpenSqlConnection(Optional ByVal bReturnOpened As Boolean = False) As SqlConnection

            If _ConnectionString Is Nothing Or Settings.IsDirty Then
                _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)
            End If

            Dim res As New SqlConnection(ConnectionString)

            If bReturnOpened Then res.Open()

            Return res

        End Function

        ''' <summary>
        ''' Joins the dialect-quoted column names with commas. For example, columns Id and Name on a
        ''' bracket dialect give "[Id],[Name]". A table with no columns gives "".
        ''' </summary>
        Public Function getDatatableFields(ByVal dt As DataTable) As String

            Dim myResult As String = ""

            For Each itm As Object In dt.Columns
                myResult = myResult + WrapTableOrFieldName(itm.ColumnName) + ","
            Next

            ' Removes the comma left after the last name.
            If myResult.EndsWith(",") Then
                myResult = Left(myResult, Len(myResult) - 1)
            End If

            Return myResult

        End Function

    End Class
End Namespace
