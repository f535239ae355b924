Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports Microsoft.SqlServer
Imports UCRepositoryWrapper.GalteZa
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Diagnostics

Namespace GalteZa
    Partial Public Class SqlLib
        Inherits System.Exception
        Implements System.IDisposable
        Implements System.ICloneable

        ''' <summary>
        ''' Raised by ExportMemoryDataTableToServer once per row in its INSERT-statement loops, with
        ''' the table name, the zero-based index of the row just handled and the total row count;
        ''' the SqlBulkCopy path in the same method does not raise it here.
        ''' </summary>
        Public Event BulkCopyProgressChanged As BulkCopyProgressChangedEventHandler
        ''' <summary>
        ''' Raised when the INSERT-statement loops of ExportMemoryDataTableToServer find
        ''' CancelRequested set; the arguments are the method name and a message giving the
        ''' zero-based row index at which the export stopped.
        ''' </summary>
        Public Event CancelRequestAccepted As CancelRequestAcceptedEventHandler
        ''' <summary>
        ''' Row count of the table being bulk copied; in this file it is assigned only in the SQL
        ''' Server SqlBulkCopy branch, just before WriteToServer starts.
        ''' </summary>
        Private _BulkCopyTotalRows As Long
        ''' <summary>
        ''' Last objects checksum seen by IsDatabaseObjectsChangeSinceLastRead, where zero marks
        ''' that no call has stored one yet. It is a single value, shared by whatever database names
        ''' are passed in.
        ''' </summary>
        Private _DatabaseObjectsChecksumLast As Long

        ''' <summary>
        ''' Estimates the table size as a count of characters rather than exact memory bytes. In
        ''' sampled mode it sums the string lengths of the first sampleSize rows, averages them and
        ''' scales by the row count. For example, three sampled rows of 10, 20 and 30 characters sum
        ''' to 60, averaging 20, and 1,000 rows then give 20,000.
        ''' </summary>
        Public Function GetDatatableSizeInBytes(ByVal dt As DataTable, Optional ByVal quickCheck As Boolean = False, Optional ByVal sampleSize As Long = 10) As Long
            ' getDatatableSizeInBytes - Function that return the datbable size in memory
            ' quickcheck - false by default. When True - Return Size base on the MAX Length of all columns multiplied by the rowcount.
            Dim dtSize As Long = 0
            ' Any exception is passed to ReportError and not rethrown, so the caller gets whatever
            ' had been summed so far; a Nothing table, for instance, yields 0.
            Try
                ' Quick mode reads only the schema: it takes each column's declared MaxLength,
                ' sums them, and multiplies by the row count without touching any row values.
                If quickCheck Then
                    Dim colLength As Long
                    For Each col In dt.Columns
                        ' DataColumn.MaxLength is -1 when no limit was set, which is the default,
                        ' so such columns take the substitute length on the next line.
                        colLength = col.maxlength ' Use Max length of column to calculate the datatable size
                        If colLength = -1 Then colLength = Len(col.maxlength.maxvalue)
                        dtSize += colLength
                    Next
                    ' For example, columns with MaxLength 50 and 20 give 70 per row, so 1,000 rows
                    ' estimate 70,000.
                    dtSize = dtSize * dt.Rows.Count ' Multiply Total column length by number of rows
                    Return dtSize
                End If
                ' Only up to sampleSize rows are read; a smaller table is read in full.
                Dim totalRowsToCheck As Long = sampleSize ' The rowcount to base the size calculations on
                ' With an empty table totalRowsToCheck becomes 0, the loop below does not run, and
                ' the guarded division is skipped, so the result is 0.
                If dt.Rows.Count < totalRowsToCheck Then totalRowsToCheck = dt.Rows.Count
                For i = 0 To totalRowsToCheck - 1
                    Dim dr As DataRow = dt.Rows(CInt(i))
                    For Each drItem In dr.ItemArray
                        ' Each value counts by the length of its ToString text, so DBNull adds 0
                        ' and a number adds one per printed character.
                        dtSize += Len(drItem.ToString) ' Current value as string
                    Next
                Next
                ' The division yields a Double that is stored back into a Long, so the average is
                ' rounded. For example, 61 characters over 3 rows gives 20.33, stored as 20.
                If totalRowsToCheck > 0 Then dtSize = dtSize / totalRowsToCheck ' Get average of first total row(s)
                dtSize = dtSize * dt.Rows.Count ' Multiply Avarage by number of rows
            Catch ex As Exception
                ReportError(ex, "GetDatatableSizeInBytes", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            End Try
            Return dtSize
        End Function
        ''' <summary>
        ''' Builds the comma-separated value list that ExportMemoryDataTableToServer wraps in
        ''' parentheses after VALUES. Strings, chars, dates and GUIDs go through wrapString. Other
        ''' values are written in invariant culture, so decimals always use a dot. Empty values
        ''' become the literal null. For example, a row (1, DBNull, "x") gives 1,null and then the
        ''' wrapped x.
        ''' </summary>
        Public Function getDataRowValues(ByVal dr As DataRow, Optional emptyNumberAsNull As Boolean = True, Optional WrapStringsWithChar As String = Nothing) As String
            'Return DataTow in a proper format, delimited with comma and single quote as identifier for string types
            Dim vals As String = ""
            For i = 0 To dr.ItemArray.Length - 1
                ' The test uses the runtime type of the value, not the column's DataType. A DBNull
                ' in a string or date column therefore falls to the final branch and becomes null
                ' when emptyNumberAsNull is True.
                If dr.Item(i).GetType Is Type.GetType("System.String") Or dr.Item(i).GetType Is Type.GetType("System.Char") Then
                    vals &= wrapString(dr.Item(i).ToString)
                ElseIf dr.Item(i).GetType Is Type.GetType("System.DateTime") Then
                    Dim tempDT As Date = dr.Item(i)
                    ' Dates use a fixed invariant pattern: month and day without leading zeros,
                    ' 24-hour time, and no fraction of a second, so milliseconds are not carried
                    ' into the statement.
                    vals &= wrapString(tempDT.ToString("yyyy/M/d HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
                ElseIf dr.Item(i).GetType Is Type.GetType("System.Guid") Then
                    vals &= wrapString(dr.Item(i).ToString)
                Else
                    ' DBNull.ToString is empty, so nulls in numeric columns become the literal
                    ' null. When emptyNumberAsNull is False, an empty value is appended as
                    ' nothing, which leaves two adjacent commas in the list.
                    If dr.Item(i).ToString <> "" Or Not emptyNumberAsNull Then
                        vals &= Convert.ToString(dr.Item(i), Globalization.CultureInfo.InvariantCulture)
                    Else
                        vals &= "null"
                    End If
                End If
                ' The separator is added only between items, so the list never ends with a comma.
                If i < dr.ItemArray.Length - 1 Then
                    vals &= ","
                End If
            Next
            Return vals
        End Function
        ''' <summary>
        ''' Sends a DataTable to the current server, optionally dropping, creating or truncating the
        ''' target first. SQL Server loads through SqlBulkCopy. MySQL and PostgreSQL, and SQL Server
        ''' in generate-only mode, use batched INSERT statements. Oracle uses INSERT ALL statements.
        ''' When onlyGenerateInsertStatement is True, no DDL or insert is executed and the
        ''' statements are collected in LastInsertStatement. The method returns the row count on
        ''' completion, or the zero-based row index if cancelled.
        ''' </summary>
        Public Function ExportMemoryDataTableToServer(ByVal DT As System.Data.DataTable, Optional ByVal TruncateTable As Boolean = False, Optional ByVal AutoCreateTable As Boolean = False, Optional ByVal dropExisting As Boolean = False, Optional ByVal NotifyAfter As Integer = 1000, Optional ByVal createIdentityColumn As Boolean = False, Optional ByVal onlyGenerateInsertStatement As Boolean = False) As Long
            Dim sql As String = ""
            Dim TableExists As Boolean = False
            Dim results As Long = 0
            WriteDebug("Started", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "ExportMemoryDataTableToServer")
            Try
                ' The generated text is appended with &= further down, so it is cleared at the
                ' start to keep text from an earlier call out of this one.
                If onlyGenerateInsertStatement = True Then LastInsertStatement = ""
                ' The table name serves as the destination and in all DDL, so an unnamed table is
                ' rejected before any server work.
                If DT.TableName = "" Then Throw New System.Exception("TableName is empty")
                ' The connection string is rebuilt when it is missing or when Settings reports a
                ' change, so that later commands and SqlBulkCopy use the current settings.
                If _ConnectionString Is Nothing Or _ConnectionString = "" Or (Settings.IsDirty = True) Then _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)
                ' Existence is checked once, and the drop, create and truncate steps below all
                ' decide from this flag.
                TableExists = ObjectExists(DT.TableName)
                _TableName = DT.TableName
                ' Drop, create and truncate run in this order. After a drop the flag is cleared,
                ' so the create step can run when AutoCreateTable is set, and the truncate step is
                ' skipped for the freshly created table.
                If dropExisting And TableExists And (onlyGenerateInsertStatement = False) Then
                    sql = "DROP TABLE  " & WrapTableOrFieldName(DT.TableName)
                    ExecuteCommand(sql, False)
                    TableExists = False
                End If
                If AutoCreateTable And (TableExists = False) And (onlyGenerateInsertStatement = False) Then
                    ' The CREATE statement is generated from DT itself, with createIdentityColumn
                    ' passed through.
                    sql = ShowCreateTableSQLSyntaxFromDataTable(DT, False, "", createIdentityColumn)
                    ExecuteCommand(sql, False)
                End If
                If TruncateTable And TableExists And (onlyGenerateInsertStatement = False) Then
                    sql = "TRUNCATE TABLE " & WrapTableOrFieldName(DT.TableName)
                    ExecuteCommand(sql, False)
                End If
                results = DT.Rows.Count
                If (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer) And (onlyGenerateInsertStatement = False) Then
                    ' SqlBulkCopy opens its own connection from the connection string. Because no
                    ' ColumnMappings are set, columns are matched by ordinal, so DT's column order
                    ' must match the target table.
                    Dim BULKCopy As New SqlBulkCopy(ConnectionString)
                    BULKCopy.DestinationTableName = DT.TableName
                    _BulkCopyTotalRows = DT.Rows.Count
                    AddHandler BULKCopy.SqlRowsCopied, AddressOf OnSqlRowsCopied
                    ' Rows are sent to the server in batches of 100. NotifyAfter sets how many
                    ' rows pass between SqlRowsCopied callbacks; zero turns them off, and a
                    ' negative value makes SqlBulkCopy throw.
                    BULKCopy.BatchSize = 100
                    BULKCopy.NotifyAfter = NotifyAfter
                    ' WriteToServer blocks until all rows are sent, and this path never checks
                    ' CancelRequested.
                    BULKCopy.WriteToServer(DT)
                    BULKCopy = Nothing
                ElseIf (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL) _
                        Or (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL) _
                        Or ((Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer) And (onlyGenerateInsertStatement = True)) Then
                    ' 1st - Build up the columns:
                    Dim cols As String = "(" & getDatatableFields(DT) & ")"
                    'http://dev.mysql.com/doc/refman/4.1/en/insert.htm - Multiple INSERTs are quicker than a simple insert. 
                    '  http://dev.mysql.com/doc/refman/5.0/en/multiple-column-indexes.html
                    'e.g. col1,col2 - INSERT INTO tbl_name (a,b,c) VALUES(1,2,3), (4,5,6), (7,8,9)
                    Dim recs As String = ""
                    Dim groupSize As Integer = 10 ' 100 for SQL server (1000 max), 1 for MYSQL on older versions
                    ' Each branch's group size sets how many rows are flushed to the server per
                    ' command: one row for MySQL and 100 for PostgreSQL and SQL Server.
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then groupSize = 1
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then groupSize = 100
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then groupSize = 100
                    sql = ""
                    ' Multi-row VALUES lists are used only for SQL Server 2008 or later. Other
                    ' servers get one complete INSERT per row, and a group of such statements is
                    ' sent as one command.
                    Dim useMultiRowValues As Boolean = False
                    If Settings IsNot Nothing AndAlso (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer And SQLServerVersion >= SQLServerVersion_Enum.Version_SQL_Server_2008) Then
                        useMultiRowValues = True
                    End If
                    For i = 0 To DT.Rows.Count - 1
                        Dim r As Long = i
                        ' Add records to DT into sql
                        recs = "(" & getDataRowValues(DT.Rows(i)) & ")"
                        If Not useMultiRowValues Then
                            sql = sql & "INSERT INTO " & WrapTableOrFieldName(DT.TableName) & vbCrLf & " " & cols & vbCrLf & " VALUES " & vbCrLf & recs & ";" & vbCrLf
                        Else
                            ' In multi-row mode the INSERT header is written only when a new group
                            ' starts, because sql is emptied after each flush.
                            If sql = "" Then
                                sql = "INSERT INTO " & WrapTableOrFieldName(DT.TableName) & vbCrLf & " " & cols & vbCrLf & " VALUES " & vbCrLf
                            End If
                            ' The last row of a group, or of the table, closes the statement with
                            ' a semicolon; every other row adds a comma. For example, 250 rows
                            ' with a group size of 100 give statements for rows 0–99, 100–199 and
                            ' 200–249.
                            If (((r + 1) Mod groupSize = 0) Or r = DT.Rows.Count - 1) Then
                                sql = sql & recs & "; " & vbCrLf
                            Else
                                sql = sql & recs & ", " & vbCrLf
                            End If
                        End If
                        ' This flush test matches the statement-closing test above, so each
                        ' executed or stored chunk holds only complete statements.
                        If (((r + 1) Mod groupSize = 0) Or r = DT.Rows.Count - 1) Then
                            If onlyGenerateInsertStatement = False Then
                                ExecuteCommand(sql, False)
                            Else
                                LastInsertStatement &= sql
                            End If
                            sql = ""
                        End If
                        ' Cancellation is checked after each row. Rows built since the last flush
                        ' are dropped. For example, with a group size of 100, a cancel seen at i =
                        ' 149 leaves rows 0–99 executed and returns 149.
                        If CancelRequested Then
                            WriteDebug("Cancel Request Acceptect - ExportMemoryDataTableToServer", DLLogger.LogSeverity_Enum.LogSeverity_Warning, "ExportMemoryDataTableToServer")
                            ' The flag is reset so that the next export does not stop on its first
                            ' row.
                            CancelRequested = False
                            RaiseEvent CancelRequestAccepted("ExportMemoryDataTableToServer", "Export has been cancelled after " & i.ToString & " Row/s")
                            Return i
                        End If
                        RaiseEvent BulkCopyProgressChanged(_TableName, i, DT.Rows.Count)
                        ' DoEvents lets the WinForms message loop run between rows, so UI events,
                        ' including any that set CancelRequested, are handled while this loop runs
                        ' on the calling thread.
                        System.Windows.Forms.Application.DoEvents()
                    Next
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL _
                        Or Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then

                    'Oracle: 
                    '   Might - http://docs.oracle.com/cd/B12037_01/server.101/b10759/statements_9014.htm#i2104003
                    'INSERT ALL 
                    '    INTO t (dname, loc)
                    '       VALUES ('a1.1', 'a1.2')
                    '    INTO t VALUES ('a2.1', 'a2.2')
                    '    INTO t VALUES ('a3.1', 'a3.2')
                    'SELECT * FROM dual;
                    Dim groupSize As Integer = 1
                    ' 1st - Build up the columns:
                    Dim cols As String = "(" & getDatatableFields(DT) & ")"
                    Dim recs As String = ""
                    ' Each Oracle statement starts with INSERT ALL, lists one INTO clause per row,
                    ' and must end with SELECT FROM dual.
                    sql = "INSERT ALL "
                    For i = 0 To DT.Rows.Count - 1
                        recs = "(" & getDataRowValues(DT.Rows(i)) & ")"
                        sql = sql & "INTO " & WrapTableOrFieldName(DT.TableName) & vbCrLf & " " & cols & vbCrLf & " VALUES " & vbCrLf & recs & vbCrLf
                        ' With a group size of 1, i Mod 1 is always 0, so every row is sent or
                        ' stored as its own INSERT ALL statement.
                        If ((i Mod groupSize = 0) Or i = DT.Rows.Count - 1) Then
                            sql &= vbCrLf & "SELECT * FROM dual"
                            If onlyGenerateInsertStatement = False Then
                                ExecuteCommand(sql, False)
                            Else
                                LastInsertStatement &= sql
                            End If
                            ' The INSERT ALL header is restored so that the next row starts a new
                            ' statement.
                            sql = "INSERT ALL "
                        End If
                        If CancelRequested Then
                            WriteDebug("Cancel Request Acceptect - ExportMemoryDataTableToServer", DLLogger.LogSeverity_Enum.LogSeverity_Warning, "ExportMemoryDataTableToServer")
                            CancelRequested = False
                            RaiseEvent CancelRequestAccepted("ExportMemoryDataTableToServer", "Export has been cancelled after " & i.ToString & " Row/s")
                            Return i
                        End If
                        RaiseEvent BulkCopyProgressChanged(_TableName, i, DT.Rows.Count)
                        System.Windows.Forms.Application.DoEvents()
                    Next
                Else
                    ' Any other server type stops the export here; the exception is reported and
                    ' rethrown by the handler below.
                    Throw New System.Exception("Server type not supported - " & Settings.Server_Type.ToString)
                End If
                WriteDebug("Completed", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "ExportMemoryDataTableToServer")
            Catch ex As System.Exception
                ReportError(ex, "ExportMemoryDataTableToServer", DLLogger.LogSeverity_Enum.LogSeverity_Error)
                ' A bare Throw rethrows the original exception with its stack, after it has been
                ' logged.
                Throw
            End Try
            Dim rowCount As Long = 0
            ' On completion the full row count of DT is returned in every mode, including
            ' generate-only.
            If Not DT Is Nothing Then rowCount = DT.Rows.Count
            Return rowCount
        End Function
        ''' <summary>
        ''' Doubles each occurrence of QuoteChar inside the text, so it''s stands for it's. Unlike
        ''' the server function of the same name, it adds no surrounding quotes, so the caller must
        ''' add them.
        ''' </summary>
        Public Function QUOTENAME(ByVal inStr As String, Optional ByVal QuoteChar As String = "'") As String
            'Search the string for any place that the quotechar appears and then escape it with a double quotes.
            'http://msdn.microsoft.com/en-us/library/ms176053.aspx
            Return inStr.Replace(QuoteChar, QuoteChar & QuoteChar)
        End Function
        ''' <summary>
        ''' Chooses a table-listing query from Config by server type and detail flag, then runs it
        ''' into a table named Tables. For MySQL's full listing, the {database} placeholder is
        ''' filled from Settings.Database. PostgreSQL uses the simple query for both flags. Other
        ''' server types leave sql empty. Errors are reported and rethrown.
        ''' </summary>
        Public Function GetTables(ByVal bGetExtendedDetails As Boolean) As DataTable
            Dim sql As String = ""
            Try
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                    If bGetExtendedDetails Then
                        sql = Config.sql_ListTables_Full_SQLServer ' DBStruct_sql_ListTables_Full_SQLServer
                    Else
                        sql = Config.sql_ListTables_Simple_SQLServer ' DBStruct_sql_ListTables_Simple_SQLServer
                    End If
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                    If bGetExtendedDetails Then
                        sql = Replace(Config.sql_ListTables_Full_MySQL, "{database}", Settings.Database)
                    Else
                        sql = Config.sql_ListTables_Simple_MySQL ' DBStruct_sql_ListTables_Simple_MySQL
                    End If
                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                    If bGetExtendedDetails Then
                        sql = Config.sql_ListTables_Simple_PostgreSQL ' DBStruct_sql_ListTables_Simple_PostgreSQL
                    Else
                        sql = Config.sql_ListTables_Simple_PostgreSQL ' DBStruct_sql_ListTables_Simple_PostgreSQL
                    End If
                End If
                Return OpenDataTable(sql, "Tables", -1, True)
            Catch ex As System.Exception
                ReportError(ex, "GetTables", DLLogger.LogSeverity_Enum.LogSeverity_Error)
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Fills the {table} placeholder in the configured properties script and runs it as a
        ''' DataSet. Errors are reported and not rethrown, so a failure returns the empty DataSet
        ''' created at the start.
        ''' </summary>
        Public Function GetTableProperties(ByVal tableName As String) As DataSet
            Dim returnSet As New DataSet
            Try
                Me.Source = "GetTableProperties"
                'sys.dm_sql_referencing_entities (https://msdn.microsoft.com/en-us/library/bb677315.aspx)
                Dim sql As String = Config.sql_GetTableProperties.ToString
                sql = sql.Replace("{table}", tableName)
                ' For servers before 2008, the part of the script that counts referencing entities
                ' is replaced with a constant 0, and the references section is replaced below.
                If Me.SQLServerVersion < SQLServerVersion_Enum.Version_SQL_Server_2008 Then
                    'for SQL 2005
                    sql = sql.Replace("SELECT COUNT(1) AS referencing_entities FROM sys.dm_sql_referencing_entities(@TheTable,'OBJECT')", "SELECT 0 AS referencing_entities")
                    Dim RefPos As Integer = sql.IndexOf("----- Ref's")
                    Dim EndRefPos As Integer = sql.IndexOf("----- EndRef")
                    ' The cut runs from the start marker up to, but not including, the end marker,
                    ' and that span is replaced by a single N/A row. If either marker is missing,
                    ' IndexOf returns -1 and Substring throws, which ends up in the catch block.
                    Dim replacement As String = sql.Substring(RefPos, EndRefPos - RefPos)
                    sql = sql.Replace(replacement, "select 'N/A' AS RefObject, 'N/A' AS RefObjectType, 'N/A' AS type_desc")
                End If
                returnSet = OpenDataSet(sql, "", -1, False)
            Catch ex As System.Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            End Try
            Return returnSet
        End Function
        ''' <summary>
        ''' Fills the {%1} placeholder of the SQL Server top-tables query with Top. For other server
        ''' types sql stays empty. The result table is named with Top, for example TOP 10Tables, by
        ''' size.
        ''' </summary>
        Public Function GetTopSizeTables(Optional Top As Integer = 10) As DataTable
            Dim sql As String = ""
            Try
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                    sql = Config.sql_ListTables_Full_TopX_SQLServer.Replace("{%1}", Top.ToString)
                End If
                Return OpenDataTable(sql, "TOP " & Top.ToString & "Tables, by size", -1, True)
            Catch ex As System.Exception
                ReportError(ex, "GetTopSizeTables", DLLogger.LogSeverity_Enum.LogSeverity_Error)
                Throw
            End Try
        End Function
        Public Function GetTopRankUsageTables(Optional Top As Integer = 10) As DataTable
            Dim sql As String = ""
            Try
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                    sql = Config.sql_ListTables_Full_TopX_SQLServer.Replace("{%1}", Top.ToString)
                    ' Reuses the size query but changes its order by replacing the exact text
                    ' total_size_in_k DESC. If the configured query lacks that text, the order is
                    ' left as it was.
                    sql = sql.Replace("total_size_in_k DESC", "table_rank_total ASC")
                End If
                Return OpenDataTable(sql, "TOP " & Top.ToString & "Tables, by rank", -1, True)
            Catch ex As System.Exception
                ReportError(ex, "GetTopRankUsageTables", DLLogger.LogSeverity_Enum.LogSeverity_Error)
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Builds one search query per database with _SearchBuildStringForDatabase and combines the
        ''' results. There are three modes: one UNION ALL query, sequential queries merged one by
        ''' one, or all queries run through OpenDataTableArrayAsync and then merged. Servers other
        ''' than SQL Server are always searched sequentially. A collation conflict in the UNION
        ''' query makes the method retry in a non-UNION mode.
        ''' </summary>
        Public Function ObjectSearch(ByVal ObjectSearchParameters As StructObjectSearchParameters, Optional ByVal bRunAsync As Boolean = True, Optional ByVal bUseUNION As Boolean = True) As DataTable
            Dim dt As New DataTable
            Dim Src As String = "ObjectSearch"
            Populate_DT_ObjectTypes()
            Dim i As Integer = 0
            Dim sql As String = ""
            Dim DataGrids() As String = Nothing
            Dim mDataTable() As DataTable = Nothing
            Dim dtDatabases As DataTable
TryAgain:
            ' An empty or missing list means search every database returned by GetDatabasesList.
            If ObjectSearchParameters.ListOfDatabases Is Nothing OrElse ObjectSearchParameters.ListOfDatabases.Count = 0 Then
                dtDatabases = GetDatabasesList(True, False)
                ObjectSearchParameters.ListOfDatabases = DataTableToListOfString(dtDatabases)
            End If
            If Settings.Server_Type <> SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                bRunAsync = False
                bUseUNION = False
            End If
            If bUseUNION = False Then
                ' Not using a UNION - build an array of datatables and process each one separately. 
                ' For a large number (25+ db's) this is quicker, across the whole search. 
                If bRunAsync = False Then
                    For i = 0 To ObjectSearchParameters.ListOfDatabases.Count - 1
                        WriteDebug("Searching in " & ObjectSearchParameters.ListOfDatabases(i).ToString, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, Src)
                        Dim searchSQL As String = _SearchBuildStringForDatabase(ObjectSearchParameters.ListOfDatabases(i).ToString, ObjectSearchParameters.SearchString, ObjectSearchParameters.SearchWildCardSwitch, ObjectSearchParameters.ObjectType)
                        Dim dt1 As New DataTable
                        dt1 = OpenDataTable(searchSQL, "", -1, False)
                        ' Merging with AddWithKey takes the schema, including any key, from the
                        ' first result. Later results add any columns still missing.
                        dt.Merge(dt1, True, MissingSchemaAction.AddWithKey)
                        ' The auto-incrementing Counter column is added only once, after the first
                        ' merge, because adding the same column name a second time would throw.
                        If i = 0 Then
                            Dim idColumn As New DataColumn("Counter", Type.GetType("System.Int32"))
                            idColumn.AutoIncrement = True
                            idColumn.AutoIncrementSeed = 1
                            idColumn.AutoIncrementStep = 1
                            dt.Columns.Add(idColumn)
                            dt.Columns(0).MaxLength = 1000
                        End If
                        dt1 = Nothing
                    Next
                Else
                    ' The two arrays are sized to the database list. Result i from
                    ' OpenDataTableArrayAsync belongs to database i, and the merge loop relies on
                    ' that.
                    ReDim DataGrids(ObjectSearchParameters.ListOfDatabases.Count - 1)
                    ReDim mDataTable(ObjectSearchParameters.ListOfDatabases.Count - 1)
                    For i = 0 To ObjectSearchParameters.ListOfDatabases.Count - 1
                        WriteDebug("Searching in " & ObjectSearchParameters.ListOfDatabases(i).ToString, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, Src)
                        DataGrids(i) = _SearchBuildStringForDatabase(ObjectSearchParameters.ListOfDatabases(i).ToString, ObjectSearchParameters.SearchString, ObjectSearchParameters.SearchWildCardSwitch, ObjectSearchParameters.ObjectType)
                    Next
                    mDataTable = OpenDataTableArrayAsync(DataGrids, "")
                    For i = 0 To ObjectSearchParameters.ListOfDatabases.Count - 1
                        dt.Merge(mDataTable(i), True, MissingSchemaAction.AddWithKey)
                        If i = 0 Then
                            Dim idColumn As New DataColumn("Counter", Type.GetType("System.Int32"))
                            idColumn.AutoIncrement = True
                            idColumn.AutoIncrementSeed = 1
                            idColumn.AutoIncrementStep = 1
                            dt.Columns.Add(idColumn)
                            dt.Columns(0).MaxLength = 1000
                        End If
                    Next
                End If
            Else
                ' UNION ALL requires every per-database query to return the same number of columns
                ' with compatible types.
                For i = 0 To ObjectSearchParameters.ListOfDatabases.Count - 1
                    If sql <> "" Then sql &= vbCrLf & " UNION ALL " & vbCrLf
                    sql &= _SearchBuildStringForDatabase(ObjectSearchParameters.ListOfDatabases(i).ToString, ObjectSearchParameters.SearchString, ObjectSearchParameters.SearchWildCardSwitch, ObjectSearchParameters.ObjectType)
                Next
                Try
                    WriteDebug(sql, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, Src)
                    dt = OpenDataTable(sql, "", -1, True)
                Catch ex1 As System.Exception
                    ' Only this collation error triggers a retry. Any other error, or any error in
                    ' a non-UNION mode, is rethrown.
                    If ex1.Message.Contains("Cannot resolve collation conflict for column") Then
                        WriteDebug("Retrying with no UNION.", DLLogger.LogSeverity_Enum.LogSeverity_Warning, Src)
                        bUseUNION = False
                        ' The jump returns with the database list already filled, so only
                        ' bUseUNION changes. bRunAsync keeps its value, so the retry may take the
                        ' async path.
                        GoTo TryAgain
                    End If
                    Throw
                End Try
            End If
            Return dt
        End Function
        ''' <summary>
        ''' Populate_DT_ObjectTypes runs before DTObjectTypes is returned, so the list is filled on
        ''' the first call.
        ''' </summary>
        Public Function GetListOfSearchableObjects() As DataTable
            Populate_DT_ObjectTypes()
            Return DTObjectTypes
        End Function
        ''' <summary>
        ''' Runs one query against every database in Cache.DatabasesList. In UNION mode, {db_name}
        ''' is replaced by each DBName and the parts are joined into a single query. Otherwise the
        ''' connection is switched to each database in turn, the unchanged query is run, and the
        ''' results are merged. Errors are reported and rethrown only when ThrowException is True.
        ''' </summary>
        Public Function OpenDataTableOnAllDatabases(ByVal InSql As String, Optional ByVal bUseUNION As Boolean = True, Optional ThrowException As Boolean = False) As DataTable
            Dim returnDT As DataTable
            Dim localSQL As String = ""
            Dim sDatabase As String = Me.Settings.Database
            returnDT = Nothing
            Try
                If bUseUNION Then
                    ' A For bound is evaluated once, but Cache.DatabasesList is called again
                    ' inside the loop for each row.
                    For i = 0 To Cache.DatabasesList(False, True).Rows.Count - 1
                        If localSQL <> "" Then localSQL &= vbCrLf & " UNION ALL " & vbCrLf
                        localSQL &= Replace(InSql, "{db_name}", Cache.DatabasesList(False, True).Rows(i).Item("DBName"))
                    Next
                    returnDT = OpenDataTable(localSQL, "", -1, False)
                Else
                    localSQL = InSql

                    Dim RetDT As DataTable = Nothing
                    For i = 0 To Cache.DatabasesList(False, True).Rows.Count - 1
                        ' Switching databases goes through the shared Settings, and the connection
                        ' string must be rebuilt before the next OpenDataTable will use the new
                        ' database.
                        Me.Settings.Database = Cache.DatabasesList(False, True).Rows(i).Item("DBName")
                        _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)
                        RetDT = OpenDataTable(localSQL, "", -1, ThrowException)
                        If RetDT IsNot Nothing Then
                            ' The first non-Nothing result becomes the returned table. Later ones
                            ' are merged into it, and any columns they add are appended.
                            If returnDT IsNot Nothing Then returnDT.Merge(RetDT) Else returnDT = RetDT
                        End If
                    Next
                End If
            Catch ex As System.Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
                If ThrowException Then Throw
            Finally
                ' Each database was visited through the settings; the caller's database is put back.
                If Me.Settings.Database <> sDatabase Then
                    Me.Settings.Database = sDatabase
                    _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)
                End If
            End Try
            Return returnDT
        End Function
        ''' <summary>
        ''' Reports whether the objects checksum of WhichDatabase differs from the one last stored.
        ''' The cache checksum is refreshed before it is read. The first call always returns True
        ''' and stores the value. After that, an equal value returns False, and a different one
        ''' returns True and replaces the stored value.
        ''' </summary>
        Public Function IsDatabaseObjectsChangeSinceLastRead(ByVal WhichDatabase As String) As Boolean
            Dim cs As Long
            Dim changed As Boolean = True
            ' Rerturn True if tables, therefore DDL, changed. If TableList has been cached, then Checksum against objects, updating if the same.
            ' Access using Cache.DatabaseObjectsChecksum
            Cache.DatabaseObjectsChecksumSet(WhichDatabase)
            cs = Cache.DatabaseObjectsChecksum(WhichDatabase)
            If _DatabaseObjectsChecksumLast = 0 Then
                ' First Call
                changed = True
                _DatabaseObjectsChecksumLast = Cache.DatabaseObjectsChecksum(WhichDatabase)
            Else
                If _DatabaseObjectsChecksumLast = cs Then
                    changed = False
                Else
                    changed = True
                    Cache.DatabaseObjectsChecksumSet(WhichDatabase)
                    _DatabaseObjectsChecksumLast = cs
                End If
            End If
            Return changed
        End Function
        ''' <summary>
        ''' Picks a memory query by SQL Server version: before 2008, 2008 up to but not including
        ''' 2012, and 2012 or later. The version is fetched first if it has not been checked. Other
        ''' server types log a message and return Nothing. There is no Try block, so errors reach
        ''' the caller.
        ''' </summary>
        Public Function GetMemoryInfo() As DataTable
            Dim sql As String = ""
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then GetSQLServerVersion(-1)
                If SQLServerVersion < SQLServerVersion_Enum.Version_SQL_Server_2008 Then
                    '2005 - sql_memoryinfo_SQLServer_2005 
                    sql = Config.sql_memoryinfo_SQLServer_2005.ToString
                ElseIf SQLServerVersion < SQLServerVersion_Enum.Version_SQL_Server_2012 Then
                    '2008 /2008R2 - sql_memoryinfo_SQLServer_2008
                    sql = Config.sql_memoryinfo_SQLServer_2008.ToString
                Else
                    ' > 2008
                    sql = Config.sql_memoryinfo_SQLServer_2012.ToString
                End If
                Return OpenDataTable(sql, "MemoryInfo", -1, False)
            Else
                WriteDebug("GetMemoryInfo not suppoted for " & Settings.Server_Type.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Treats the argument as a query when it contains select in any case; otherwise it is a
        ''' table name. For example, Orders takes the table-count template, and SELECT id FROM t
        ''' takes the query template. The text fills {object_name}, and the single result is
        ''' returned as a Long.
        ''' </summary>
        Public Function GetRowCountOf(ByVal TableOrQuery As String) As Long
            ' Fast row count for MS SQL Server
            Dim bIsQuery As Boolean
            Dim sql As String = ""
            bIsQuery = LCase(TableOrQuery).Contains("select")
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then GetSQLServerVersion(-1)
                If bIsQuery = False Then
                    ' Servers newer than 2000 get the quick table count; 2000 and older get the
                    ' regular one.
                    If SQLServerVersion > SQLServerVersion_Enum.Version_SQL_Server_2000 Then
                        sql = Config.sql_rowcount_table_quick_SQLServer.ToString
                    Else
                        sql = Config.sql_rowcount_table_regular_SQLServer.ToString
                    End If
                Else
                    sql = Config.sql_rowcount_tablequery_SQLServer.ToString
                End If
            Else
                ' Servers other than SQL Server always use the query template, even for a plain
                ' table name.
                sql = Config.sql_rowcount_tablequery_SQLServer.ToString
            End If
            sql = Replace(sql, "{object_name}", TableOrQuery)
            Return ExecuteCommand_GetSingleResult(sql)
        End Function
        Public Shared Sub Cache_SetServerObjectsChecksum()
            Dim sql As String = Config.sql_ObjectsChecksum_SqlServer.ToString
        End Sub
        ''' <summary>
        ''' Runs the SQL Server CPU query whatever the server type, and caps the result at 100; no
        ''' lower bound is applied.
        ''' </summary>
        Public Function GetCpuUsage() As Double
            Dim cpuUsage As Double

            Dim sql As String = Config.sql_cpu_SQLServer.ToString
            cpuUsage = ExecuteCommand_GetSingleResult(sql)
            If cpuUsage > 100 Then
                cpuUsage = 100
            End If
            Return cpuUsage
        End Function
        Public Function GetServerTime() As DateTime
            Dim ServerTime As DateTime

            Dim sql As String = "SELECT GETDATE()"
            ' GETDATE is the SQL Server form; every other server type is sent NOW().
            If Settings.Server_Type <> SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then sql = "SELECT NOW()"
            ServerTime = ExecuteCommand_GetSingleResult(sql)
            Return ServerTime
        End Function
        ''' <summary>
        ''' Gets the whole-hour difference between the server's local time and UTC. A server two
        ''' hours ahead gives GMT +2, one five hours behind gives GMT -5 because the sign comes from
        ''' ToString, and zero gives GMT +0.
        ''' </summary>
        Public Function GetServerGMT() As String
            Dim sql As String = "SELECT DATEDIFF(hour,GETUTCDATE(),GETDATE())"
            Dim OffSet As Integer = ExecuteCommand_GetSingleResult(sql)
            Dim ret As String = "GMT "
            If OffSet >= 0 Then ret &= "+"
            ret &= OffSet.ToString
            Return ret
        End Function
        ''' <summary>
        ''' Runs the file and filegroup statistics query either on the current database or, through
        ''' OpenDataTableOnAllDatabases in non-UNION mode, once per database with the connection
        ''' switched each time. Errors are reported, rethrown when ThrowEx is True, and otherwise
        ''' give Nothing.
        ''' </summary>
        Public Function GetDatabaseFileStats(Optional bRunOnAllDatabases As Boolean = False, Optional ThrowEx As Boolean = False) As DataTable
            Try
                Dim dt As DataTable
                Dim sql As String = (Config.sql_Database_File_FileGroup_Stats_SQLServer).ToString ' DBStruct_sql_Database_File_FileGroup_Stats_SQLServer
                If Not bRunOnAllDatabases Then
                    dt = OpenDataTable(sql, "", -1, ThrowEx)
                Else
                    dt = OpenDataTableOnAllDatabases(sql, False, ThrowEx)
                End If
                Return dt
            Catch ex As System.Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
                If ThrowEx Then Throw
            End Try
            Return Nothing
        End Function
    End Class
End Namespace
