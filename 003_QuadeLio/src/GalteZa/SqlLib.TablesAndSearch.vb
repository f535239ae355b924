#If SILVERLIGHT = 0 Then
Imports System.Data.SqlClient
#End If

Imports System
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Data

Namespace GalteZa
Partial Public Class SqlLib
    Inherits Exception

    ''' <summary>
    ''' Raised from the row-by-row INSERT loops of ExportMemoryDataTableToServer, once per row, with
    ''' the table name, the zero-based index of the row just handled and the total row count.
    ''' </summary>
    Public Event BulkCopyProgressChanged As BulkCopyProgressChangedEventHandler
    ''' <summary>
    ''' Raised when an export loop sees CancelRequested; the flag is cleared before the event fires,
    ''' and the message carries the row index where the export stopped.
    ''' </summary>
    Public Event CancelRequestAccepted As CancelRequestAcceptedEventHandler

    ''' <summary>
    ''' Filled by Populate_DT_ObjectTypes, which both ObjectSearch and GetListOfSearchableObjects
    ''' call before relying on this table.
    ''' </summary>
    Friend DTObjectTypes As DataTable
    ''' <summary>
    ''' Connection string cached between calls. ExportMemoryDataTableToServer rebuilds it when it is
    ''' Nothing, empty or Settings.IsDirty. OpenDataTableOnAllDatabases rebuilds it for each
    ''' database it visits, and again after restoring the original one.
    ''' </summary>
    Private _ConnectionString As String
    ''' <summary>
    ''' Set to the source row count just before a SqlBulkCopy run starts.
    ''' </summary>
    Private _BulkCopyTotalRows As Long

    ''' <summary>
    ''' The database checksum, as it was last read.
    ''' </summary>
    Private _DatabaseObjectsChecksumLast As Long


#Region "LargeDataTable"
    ''' <summary>
    ''' Gets the size of the datatable in bytes.
    ''' </summary>
    ''' <param name="dt">The DT.</param>
    ''' <param name="quickCheck">if set to <c>true</c> [quick check].</param>
    Public Function GetDatatableSizeInBytes(ByVal dt As DataTable, Optional ByVal quickCheck As Boolean = False, Optional ByVal sampleSize As Long = 10) As Long
        ' The function's return variable doubles as the accumulator, so a caught error returns
        ' whatever total it holds at that point.
        GetDatatableSizeInBytes = 0

        Try
            ' Declared As Object so that member access such as maxlength is resolved late, at run
            ' time.
            Dim column As Object
            Dim size As Long
            Dim row As Long
            Dim column1 As Object

            ' Quick mode ignores the data and estimates from the schema: the sum of the column
            ' MaxLength values times the row count. For example, columns of 50 and 20 over 1,000
            ' rows give 70,000.
            If quickCheck Then
                For Each column In dt.Columns
                    size = column.maxlength

                    ' DataColumn.MaxLength is -1 when a column has no length limit, so a
                    ' substitute size is used for such columns.
                    If size = -1 Then
                        size = Len(column.maxlength.maxvalue)
                    End If

                    GetDatatableSizeInBytes += size
                Next
                GetDatatableSizeInBytes = GetDatatableSizeInBytes * dt.Rows.Count
                Return GetDatatableSizeInBytes
            End If

            ' Sampled mode reads only the first sampleSize rows. The count is capped at the actual
            ' row count, so a short table is read in full and an empty one skips the loop.
            Dim sampleS As Long = sampleSize
            If dt.Rows.Count < sampleS Then
                sampleS = dt.Rows.Count
            End If

            'the more rows we sum(sample), the better.
            For row = 0 To sampleS - 1
                ' Each value's size is the length of its text form, so numbers count their digits
                ' and DBNull values count as zero.
                For Each column1 In dt.Rows(row).ItemArray
                    GetDatatableSizeInBytes += Len(column1.ToString())
                Next

            Next

            ' Guards the division when the table has no rows; the result then stays 0 after the
            ' multiplication below.
            If sampleS > 0 Then
                ' Average text length per sampled row. The / operator yields a Double that is
                ' rounded back into the Long result: sampled lengths 40, 41 and 44 sum to 125, and
                ' 125 / 3 = 41.67 is stored as 42.
                GetDatatableSizeInBytes = GetDatatableSizeInBytes / sampleS
            End If
            ' Extrapolates the per-row average to every row, e.g. 42 bytes times 10,000 rows gives
            ' 420,000.
            GetDatatableSizeInBytes = GetDatatableSizeInBytes * dt.Rows.Count

        Catch ex As Exception
            ReportError(ex, "GetDatatableSizeInBytes", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
    End Function

    ''' <summary>
    ''' Gets the data row values as T-SQL values, to be used on the select (...x, y, z) select a,b,c statements
    ''' </summary>
    ''' <param name="dr">The dr.</param>
    ''' <param name="emptyNumberAsNull">if set to <c>true</c> [empty number as null].</param>
    Public Function getDataRowValues(ByVal dr As DataRow, Optional ByVal emptyNumberAsNull As Boolean = True, Optional ByVal WrapStringsWithChar As String = Nothing) As String
        ' Builds a comma-separated list in column order, ready to be placed inside the parentheses
        ' of a VALUES clause.
        Dim sReturn As String = ""
        Dim szLoop As Integer
        For szLoop = 0 To dr.ItemArray.Length - 1

            ' Each value's exact runtime type is compared; strings and chars are passed through
            ' wrapString.
            If dr(szLoop).GetType Is System.Type.GetType("System.String") Or dr(szLoop).GetType Is System.Type.GetType("System.Char") Then
                sReturn += wrapString(dr(szLoop).ToString)
            ElseIf dr(szLoop).GetType Is System.Type.GetType("System.DateTime") Then
                ' Dates are written year first with a 24-hour clock and no leading zeros on month
                ' and day, so the text does not depend on the client's regional date format.
                Dim d As DateTime = dr(szLoop)
                sReturn += wrapString(Format(d, "yyyy/M/d HH:mm:ss"))
            ElseIf dr(szLoop).GetType Is System.Type.GetType("System.Guid") Then
                ' Guids are wrapped like strings because their text form is not a valid bare
                ' literal.
                sReturn += wrapString(dr(szLoop).ToString)
            Else
                ' Numbers, booleans and DBNull all land here. DBNull's text is empty, so with
                ' emptyNumberAsNull it becomes the literal null: values (3, DBNull, 2.5) produce
                ' 3,null,2.5.
                If dr(szLoop).ToString <> "" Or emptyNumberAsNull = False Then
                    ' Invariant culture keeps the decimal separator as a dot whatever the machine
                    ' locale, so 2.5 is never emitted as 2,5.
                    sReturn += Convert.ToString(dr(szLoop), Globalization.CultureInfo.InvariantCulture)
                Else
                    sReturn += "null"
                End If
            End If
            ' A comma follows every value except the last, so an n-column row yields n-1
            ' separators.
            If szLoop < dr.ItemArray.Length - 1 Then
                sReturn += ","
            End If
        Next

        Return sReturn
    End Function

    ''' <summary>
    ''' Exports the a datatable object, located in memory, to the server
    ''' </summary>
    ''' <param name="DT">The datatable to export</param>
    ''' <param name="TruncateTable">Should the process first attempt to trucate the table, if it already exists?</param>
    ''' <param name="AutoCreateTable">Should the process autocreate the table if it does not already exists?</param>
    ''' <param name="dropExisting">Should the process drop the table first, if it already exists?</param>
    ''' <param name="NotifyAfter">Defines when the process should raise events, on how much has been transfered.</param>
    ''' <param name="createIdentityColumn">Should the autocreated table have an identity column?</param>
    Public Function ExportMemoryDataTableToServer(ByVal DT As DataTable, Optional ByVal TruncateTable As Boolean = False, Optional ByVal AutoCreateTable As Boolean = False, Optional ByVal dropExisting As Boolean = False, Optional ByVal NotifyAfter As Integer = 1000, Optional ByVal createIdentityColumn As Boolean = False, Optional ByVal onlyGenerateInsertStatement As Boolean = False) As Long
        Dim sql As String = ""
        Dim TableExists As Boolean = False
        Dim x As Long = 0
        WriteDebug("Started", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "ExportMemoryDataTableToServer")

        Dim y As Long = 0

        Try
            ' In generate-only mode the server's tables are left alone and the statements are
            ' collected in LastInsertStatement. It is cleared here so that it holds only this
            ' call's text.
            If onlyGenerateInsertStatement Then
                LastInsertStatement = ""
            End If
            ' The table name drives every statement below, so an unnamed DataTable is rejected
            ' before any work is done.
            If DT.TableName = "" Then
                Throw New Exception("TableName is empty")
            End If


            ' Settings.IsDirty forces a rebuild, so a changed server or database is picked up
            ' before the statements run.
            If _ConnectionString Is Nothing Or _ConnectionString = "" Or Settings.IsDirty Then
                _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)
            End If

            ' Existence is checked only once. The drop step clears this flag, so the create step
            ' can rebuild the table and the truncate step is skipped.
            TableExists = ObjectExists(DT.TableName)
            _TableName = DT.TableName
            ' The order is drop, then create, then truncate. With dropExisting and AutoCreateTable
            ' both set, an existing table is replaced by a fresh one built from DT's schema.
            If dropExisting And TableExists And Not onlyGenerateInsertStatement Then
                sql = "DROP TABLE  " + WrapTableOrFieldName(DT.TableName)
                ExecuteCommand(sql, False)
                TableExists = False
            End If
            If AutoCreateTable And Not TableExists And Not onlyGenerateInsertStatement Then
                sql = ShowCreateTableSQLSyntaxFromDataTable(DT, False, "", createIdentityColumn)
                ExecuteCommand(sql, False)
            End If

            ' TableExists still reflects the original check unless the table was just dropped, so
            ' a table created a moment ago is never truncated.
            If TruncateTable And TableExists And Not onlyGenerateInsertStatement Then
                sql = "TRUNCATE TABLE " + WrapTableOrFieldName(DT.TableName)
                ExecuteCommand(sql, False)
            End If
            x = DT.Rows.Count

            ' SQL Server uses SqlBulkCopy unless only statements are wanted. Generate-only mode on
            ' SQL Server falls through to the INSERT-building branch.
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer And Not onlyGenerateInsertStatement Then
                Dim bulkCopy As New SqlBulkCopy(ConnectionString)

                bulkCopy.DestinationTableName = DT.TableName
                _BulkCopyTotalRows = DT.Rows.Count

                ' In this path progress goes through OnSqlRowsCopied every NotifyAfter rows, not
                ' through the per-row events raised by the INSERT loops.
                AddHandler bulkCopy.SqlRowsCopied, AddressOf OnSqlRowsCopied

                ' Rows are committed in batches of 100, independently of how often progress is
                ' reported.
                bulkCopy.BatchSize = 100
                bulkCopy.NotifyAfter = NotifyAfter

                ' Finally closes the bulk copy even when WriteToServer throws; the exception then
                ' reaches the outer handler, which logs and rethrows it.
                Try
                    bulkCopy.WriteToServer(DT)
                Finally
                    bulkCopy.Close()
                End Try
                bulkCopy = Nothing

            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Or Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL _
                Or (Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer And onlyGenerateInsertStatement) Then

                Dim sfields As String = "(" & getDatatableFields(DT) & ")"
                Dim sValues As String = ""

                ' rowCountFactor is how many rows are gathered before the collected text is
                ' executed or appended. It is 1 for MySQL, so each row is sent alone, and 100 for
                ' PostgreSQL and SQL Server.
                Dim rowCountFactor As Integer = 10
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then rowCountFactor = 1
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then rowCountFactor = 100
                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then rowCountFactor = 100  'on sql server we want to limit per statement too.

                sql = ""
                ' Only SQL Server 2008 or later gets one INSERT with many VALUES tuples. Other
                ' servers get one INSERT statement per row, several of which may be sent in one
                ' command.
                Dim bSupportsBulkInsertStatement As Boolean = False
                If Not Settings Is Nothing Then
                    If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer And SQLServerVersion >= SQLServerVersion_Enum.Version_SQL_Server_2008 Then
                        bSupportsBulkInsertStatement = True
                    End If
                End If

                ' generate 'insert' tsql
                For y = 0 To DT.Rows.Count - 1
                    ' Each row becomes a parenthesised tuple built by getDataRowValues with its
                    ' default options, so empty non-string values become null.
                    sValues = "(" & getDataRowValues(DT.Rows(y)) & ")"
                    If Not bSupportsBulkInsertStatement Then
                        sql &= "INSERT INTO " & WrapTableOrFieldName(DT.TableName) & vbCrLf & " " & sfields & vbCrLf & " VALUES " & vbCrLf & sValues & ";" & vbCrLf
                    Else
                        ' The INSERT header is written only at the start of each batch, because
                        ' sql is emptied after every flush.
                        If sql = "" Then
                            sql &= "INSERT INTO " & WrapTableOrFieldName(DT.TableName) & vbCrLf & " " & sfields & vbCrLf & " VALUES " & vbCrLf
                        End If
                        ' The last tuple of a batch ends the statement with a semicolon and the
                        ' others end with a comma. For example, 250 rows on SQL Server 2008 give
                        ' statements of 100, 100 and 50 tuples, flushed after rows 99, 199 and
                        ' 249.
                        If (y + 1) Mod rowCountFactor = 0 Or y = DT.Rows.Count - 1 Then
                            sql += sValues & "; " & vbCrLf
                        Else
                            sql += sValues & ", " & vbCrLf
                        End If
                    End If
                    ' Flush point shared by both statement styles: after every rowCountFactor rows
                    ' and after the final row, so no text remains in sql when the loop ends
                    ' normally.
                    If (y + 1) Mod rowCountFactor = 0 Or y = DT.Rows.Count - 1 Then
                        'execute on server
                        If Not onlyGenerateInsertStatement Then
                            ExecuteCommand(sql, False)
                        Else
                            LastInsertStatement += sql
                        End If
                        sql = ""
                    End If

                    ' The flag is polled once per row, after that row's text is added. The return
                    ' value is that row's zero-based index, and text gathered since the last flush
                    ' is not executed.
                    If CancelRequested Then
                        WriteDebug("Cancel Request Acceptect - ExportMemoryDataTableToServer", DLLogger.LogSeverity_Enum.LogSeverity_Warning, "ExportMemoryDataTableToServer")
                        CancelRequested = False
                        RaiseEvent CancelRequestAccepted("ExportMemoryDataTableToServer", "Export has been cancelled after " & y.ToString & " Row/s")
                        Return y
                    Else
                        RaiseEvent BulkCopyProgressChanged(_TableName, y, DT.Rows.Count)
                        ' DoEvents lets a Windows Forms caller repaint and handle input, such as a
                        ' cancel request, between rows.
                        Application.DoEvents()
                    End If
                Next


            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Or Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                Dim sfields As String = "(" & getDatatableFields(DT) & ")"
                Dim sValues As String = ""
                Dim rowCountFactor As Integer = 1

                ' Oracle uses INSERT ALL with one INTO clause per row, closed by SELECT * FROM
                ' dual, which that statement form requires.
                sql = "INSERT ALL "
                For y = 0 To DT.Rows.Count - 1
                    sValues = "(" & getDataRowValues(DT.Rows(y)) & ")"


                    sql &= "INTO " & WrapTableOrFieldName(DT.TableName) & vbCrLf & " " & sfields & vbCrLf & " VALUES " & vbCrLf & sValues & vbCrLf

                    ' With rowCountFactor at 1, y Mod 1 is always 0, so every row is sent as its
                    ' own INSERT ALL statement.
                    If y Mod rowCountFactor = 0 Or y = DT.Rows.Count - 1 Then
                        sql += vbCrLf & "SELECT * FROM dual"
                        'execute on server
                        If Not onlyGenerateInsertStatement Then
                            ExecuteCommand(sql, False)
                        Else
                            LastInsertStatement += sql
                        End If
                        ' The buffer restarts with the INSERT ALL keyword rather than empty, ready
                        ' for the next row's INTO clause.
                        sql = "INSERT ALL "
                    End If

                    If CancelRequested Then
                        WriteDebug("Cancel Request Acceptect - ExportMemoryDataTableToServer", DLLogger.LogSeverity_Enum.LogSeverity_Warning, "ExportMemoryDataTableToServer")
                        CancelRequested = False
                        RaiseEvent CancelRequestAccepted("ExportMemoryDataTableToServer", "Export has been cancelled after " & y.ToString & " Row/s")
                        Return y
                    Else
                        RaiseEvent BulkCopyProgressChanged(_TableName, y, DT.Rows.Count)
                        Application.DoEvents()
                    End If

                Next
            Else
                ' Any server type not matched above fails here; the outer handler logs the error
                ' and rethrows it.
                Throw New Exception("Server type not supported - " & Settings.Server_Type.ToString)
            End If

            WriteDebug("Completed", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "ExportMemoryDataTableToServer")
        Catch ex As Exception
            ' Errors are logged and then rethrown, so callers still see the original exception.
            ReportError(ex, "ExportMemoryDataTableToServer", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Throw
        End Try

        ' A completed export returns the source row count, whichever path wrote the rows.
        Dim tmp As Long = 0
        If Not DT Is Nothing Then
            tmp = DT.Rows.Count
        End If
        Return tmp

    End Function

#End Region


    ''' <summary>
    ''' Doubles every quote character inside the string.
    ''' </summary>
    ''' <param name="inStr">The input string.</param>
    ''' <param name="QuoteChar">The quote char.</param>
    Public Function QUOTENAME(ByVal inStr As String, Optional ByVal QuoteChar As String = "'") As String
        ' With the default quote, it's becomes it''s, the form a single-quoted SQL literal needs.
        ' A Nothing input throws from Replace.
        Return inStr.Replace(QuoteChar, QuoteChar & QuoteChar)
    End Function

#Region "TableOptions"
    ''' <summary>
    ''' Gets the tables.
    ''' </summary>
    Public Function GetTables(ByVal bGetExtendedDetails As Boolean) As DataTable
        Dim sql As String = ""
        Try
            ' The query text comes from Config per server type. Only the extended MySQL query has
            ' a {database} placeholder, which is filled from Settings.Database.
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                If bGetExtendedDetails Then
                    sql = Config.sql_ListTables_Full_SQLServer
                Else
                    sql = Config.sql_ListTables_Simple_SQLServer
                End If
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                If bGetExtendedDetails Then
                    sql = Config.sql_ListTables_Full_MySQL
                    sql = Replace(sql, "{database}", Settings.Database)

                Else
                    sql = Config.sql_ListTables_Simple_MySQL
                End If
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                If bGetExtendedDetails Then
                    sql = Config.sql_ListTables_Simple_PostgreSQL
                Else
                    sql = Config.sql_ListTables_Simple_PostgreSQL
                End If
            End If
            ' Failures are logged by the handler below and then rethrown to the caller.
            Return OpenDataTable(sql, "Tables", -1, True)
        Catch ex As Exception
            ReportError(ex, "GetTables", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Gets the table's properties.
    ''' </summary>
    Public Function GetTableProperties(ByVal tableName As String) As DataSet
        Dim ds As New DataSet
        Try
            Me.Source = "GetTableProperties"
            Dim sql As String = Config.sql_GetTableProperties.ToString
            ' The table name is placed into the query by plain text replacement of every {table}
            ' placeholder.
            sql = sql.Replace("{table}", tableName)
            ' sys.dm_sql_referencing_entities does not exist before SQL Server 2008. On older
            ' versions the referencing count becomes a constant 0, and the references section is
            ' swapped for a single N/A row with the same three column names.
            If SQLServerVersion < SQLServerVersion_Enum.Version_SQL_Server_2008 Then
                sql = sql.Replace("SELECT COUNT(1) AS referencing_entities FROM sys.dm_sql_referencing_entities(@TheTable,'OBJECT')", "SELECT 0 AS referencing_entities")
                Dim pos1 As Integer = sql.IndexOf("----- Ref's")
                Dim pos2 As Integer = sql.IndexOf("----- EndRef")

                ' The cut runs from the start of "----- Ref's" up to, but not including, "-----
                ' EndRef". The end marker stays behind and begins with --, which T-SQL reads as a
                ' comment. If either marker is absent, IndexOf gives -1, Substring throws, and the
                ' handler leaves the DataSet empty.
                Dim part As String = sql.Substring(pos1, pos2 - pos1)
                sql = sql.Replace(part, "select 'N/A' AS RefObject, 'N/A' AS RefObjectType, 'N/A' AS type_desc")

            End If
            ds = OpenDataSet(sql, "", -1, False)

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        ' On any error the DataSet created at the start is returned empty rather than Nothing.
        Return ds

    End Function


    ''' <summary>
    ''' Gets the tables, by size.
    ''' </summary>
    Public Function GetTopSizeTables(Optional ByVal Top As Integer = 10) As DataTable
        Dim sql As String = ""
        Try
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                ' {%1} in the template receives the requested count; on other server types sql
                ' stays empty.
                sql = Config.sql_ListTables_Full_TopX_SQLServer.Replace("{%1}", Top.ToString)
            End If

            Return OpenDataTable(sql, "TOP " & Top.ToString & "Tables, by size", -1, True)
        Catch ex As Exception
            ReportError(ex, "GetTopSizeTables", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Gets the tables, by usage rank
    ''' </summary>
    ''' <param name="Top">The top.</param>
    Public Function GetTopRankUsageTables(Optional ByVal Top As Integer = 10) As DataTable
        Dim sql As String = ""
        Try
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                sql = Config.sql_ListTables_Full_TopX_SQLServer.Replace("{%1}", Top.ToString)
                ' Reuses the size-ranked template and changes its ordering by text replacement, so
                ' it depends on the template containing exactly "total_size_in_k DESC".
                sql = sql.Replace("total_size_in_k DESC", "table_rank_total ASC")
            End If

            Return OpenDataTable(sql, "TOP " & Top.ToString & "Tables, by rank", -1, True)
        Catch ex As Exception
            ReportError(ex, "GetTopRankUsageTables", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Throw
        End Try
    End Function

#End Region

#Region "ObjectDefinitionsAndSearches"

    ''' <summary>
    ''' Searches for objects across a list of databases and returns every match in one table. The
    ''' table is built from one UNION ALL query, or by merging per-database results fetched either
    ''' in turn or through OpenDataTableArrayAsync.
    ''' </summary>
    Public Function ObjectSearch(ByVal ObjectSearchParameters As StructObjectSearchParameters, Optional ByVal bRunAsync As Boolean = True, Optional ByVal bUseUNION As Boolean = True) As DataTable
        Dim memTable As New DataTable
        Dim methodSource As String = "ObjectSearch"
        Populate_DT_ObjectTypes()
        Dim i As Integer = 0
        Dim sUnionSql As String = ""

        Dim arrayOfStrings() As String = Nothing
        Dim arrayOfDatatables() As DataTable = Nothing

        'we need to get the database list:
        While True
            ' The surrounding loop runs once, or twice when a UNION query hits a collation
            ' conflict. An empty or missing database list is filled from GetDatabasesList and
            ' stays filled, so a retry does not fetch it again.
            If ObjectSearchParameters.ListOfDatabases Is Nothing OrElse ObjectSearchParameters.ListOfDatabases.Count = 0 Then
                Dim DTTables As DataTable
                DTTables = GetDatabasesList(True, False)

                ObjectSearchParameters.ListOfDatabases = DataTableToListOfString(DTTables)
            End If

            ' Only SQL Server can use the combined or parallel forms; other servers always search
            ' one database at a time.
            If Not Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                bRunAsync = False
                bUseUNION = False

            End If

            If bUseUNION = False Then
                If bRunAsync = False Then
                    'single thread:
                    For i = 0 To ObjectSearchParameters.ListOfDatabases.Count - 1
                        WriteDebug("Searching in " & ObjectSearchParameters.ListOfDatabases(i).ToString, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, methodSource)
                        sUnionSql = _SearchBuildStringForDatabase(ObjectSearchParameters.ListOfDatabases(i).ToString, ObjectSearchParameters.SearchString, ObjectSearchParameters.SearchWildCardSwitch, ObjectSearchParameters.ObjectType)
                        Dim dt As New DataTable
                        dt = OpenDataTable(sUnionSql, "", -1, False)
                        ' Merging with AddWithKey adds any columns and key information missing
                        ' from memTable, so each database's result can be appended.
                        memTable.Merge(dt, True, MissingSchemaAction.AddWithKey)
                        ' The Counter column is added only once, right after the first merge, as
                        ' an auto-increment Int32 starting at 1 with step 1.
                        If i = 0 Then
                            Dim Counter As New DataColumn("Counter", System.Type.GetType("System.Int32"))
                            Counter.AutoIncrement = True
                            Counter.AutoIncrementSeed = 1
                            Counter.AutoIncrementStep = 1
                            memTable.Columns.Add(Counter)
                            memTable.Columns(0).MaxLength = 1000
                        End If
                        dt = Nothing
                    Next
                Else 'asynch
                    'build array of Strings
                    ReDim arrayOfStrings(ObjectSearchParameters.ListOfDatabases.Count - 1)

                    ReDim arrayOfDatatables(ObjectSearchParameters.ListOfDatabases.Count - 1)

                    For i = 0 To ObjectSearchParameters.ListOfDatabases.Count - 1
                        WriteDebug("Searching in " & ObjectSearchParameters.ListOfDatabases(i).ToString, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, methodSource)
                        arrayOfStrings(i) = _SearchBuildStringForDatabase(ObjectSearchParameters.ListOfDatabases(i).ToString, ObjectSearchParameters.SearchString, ObjectSearchParameters.SearchWildCardSwitch, ObjectSearchParameters.ObjectType)
                    Next
                    ' All per-database queries go to OpenDataTableArrayAsync together, and merging
                    ' starts only after the whole array is returned.
                    arrayOfDatatables = OpenDataTableArrayAsync(arrayOfStrings, "")
                    For i = 0 To ObjectSearchParameters.ListOfDatabases.Count - 1
                        memTable.Merge(arrayOfDatatables(i), True, MissingSchemaAction.AddWithKey)
                        If i = 0 Then
                            Dim Counter As New DataColumn("Counter", System.Type.GetType("System.Int32"))
                            Counter.AutoIncrement = True
                            Counter.AutoIncrementSeed = 1
                            Counter.AutoIncrementStep = 1
                            memTable.Columns.Add(Counter)
                            memTable.Columns(0).MaxLength = 1000
                        End If
                    Next
                End If
            Else
                For i = 0 To ObjectSearchParameters.ListOfDatabases.Count - 1
                    ' UNION ALL keeps duplicate rows and joins the per-database queries into one
                    ' statement, e.g. three databases give Q1 UNION ALL Q2 UNION ALL Q3.
                    If sUnionSql <> "" Then
                        sUnionSql += vbCrLf + " UNION ALL " + vbCrLf
                    End If
                    sUnionSql += _SearchBuildStringForDatabase(ObjectSearchParameters.ListOfDatabases(i).ToString, ObjectSearchParameters.SearchString, ObjectSearchParameters.SearchWildCardSwitch, ObjectSearchParameters.ObjectType)

                Next
                Try
                    WriteDebug(sUnionSql, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, methodSource)
                    memTable = OpenDataTable(sUnionSql, "", -1, True)
                Catch ex As Exception
                    ' A collation conflict between databases makes the combined query fail. The
                    ' search is then redone without UNION, keeping the bRunAsync choice; any other
                    ' error is rethrown.
                    If ex.Message.Contains("Cannot resolve collation conflict for column") Then
                        WriteDebug("Retrying with no UNION.", DLLogger.LogSeverity_Enum.LogSeverity_Warning, methodSource)
                        bUseUNION = False
                        Continue While
                    End If
                    Throw
                End Try
            End If
            ' Leaves the retry loop once a path has completed.
            Exit While
        End While

        Return memTable
    End Function


    ''' <summary>
    ''' Gets the complete list of valid object types that can be searched for, ie Function, Procedure, etc...
    ''' </summary>
    Function GetListOfSearchableObjects() As DataTable
        ' Returns the DTObjectTypes field itself after Populate_DT_ObjectTypes has run.
        Populate_DT_ObjectTypes()
        Return DTObjectTypes
    End Function

    ''' <summary>
    ''' Opens a datatable against all databases which are accessible
    ''' </summary>
    ''' <param name="InSql">The in SQL.</param>
    ''' <param name="bUseUNION">if set to <c>true</c> [use UNION].</param>
    Public Function OpenDataTableOnAllDatabases(ByVal InSql As String, Optional ByVal bUseUNION As Boolean = True, Optional ByVal ThrowException As Boolean = False) As DataTable
        Dim sql As String = ""
        OpenDataTableOnAllDatabases = Nothing
        Try
            ' In UNION mode each cached database name replaces every {db_name} in InSql, and the
            ' copies are joined into one query. Databases A and B with SELECT '{db_name}' AS db
            ' give SELECT 'A' AS db UNION ALL SELECT 'B' AS db.
            If bUseUNION = True Then
                For i As Integer = 0 To Cache.DatabasesList(False, True).Rows.Count - 1
                    If sql <> "" Then
                        sql += vbCrLf + " UNION ALL " + vbCrLf
                    End If
                    sql += Replace(InSql, "{db_name}", Cache.DatabasesList(False, True).Rows(i).Item("DBName"))

                Next
                OpenDataTableOnAllDatabases = OpenDataTable(sql, "", -1, False)
            Else
                ' Otherwise InSql runs unchanged once per database. Settings.Database is switched
                ' and the connection string rebuilt before each run, so the query executes in that
                ' database's context.
                sql = InSql
                Dim dt As DataTable
                dt = Nothing
                Dim sDatabase As String = Settings.Database
                For i As Integer = 0 To Cache.DatabasesList(False, True).Rows.Count - 1
                    Settings.Database = CStr(Cache.DatabasesList(False, True).Rows(i)("DBName"))
                    _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)
                    dt = OpenDataTable(sql, "", -1, ThrowException)
                    ' A Nothing result is skipped. The first table becomes the result and later
                    ' ones are merged into it, so the return is Nothing only when no database
                    ' yields a table.
                    If Not dt Is Nothing Then
                        If Not OpenDataTableOnAllDatabases Is Nothing Then
                            OpenDataTableOnAllDatabases.Merge(dt)
                        Else
                            OpenDataTableOnAllDatabases = dt
                        End If
                    End If
                Next
                ' Restores the caller's database and connection string after every database has
                ' been visited.
                Settings.Database = sDatabase
                _ConnectionString = BuildConnectionString(True, EnumSQLServerConnectionStringProvider.ProviderDotNet)

            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            ' With ThrowException False, errors are only logged, and the function returns whatever
            ' result it had built.
            If ThrowException Then Throw
        End Try
    End Function


    ''' <summary>
    ''' Database structure has changed since last read?
    ''' </summary>
    Public Function IsDatabaseObjectsChangeSinceLastRead(ByVal WhichDatabase As String) As Boolean
        ' A single field holds the last checksum for every database, so calls that alternate
        ' between databases compare against whichever value was stored last.
        IsDatabaseObjectsChangeSinceLastRead = True

        ' The cache is refreshed before reading, so Current reflects the server's present state.
        Cache.DatabaseObjectsChecksumSet(WhichDatabase)
        Dim Current As Long = Cache.DatabaseObjectsChecksum(WhichDatabase)
        'get current.
        If _DatabaseObjectsChecksumLast = 0 Then
            ' Zero means no checksum has been stored yet, so the first call always reports a
            ' change. Example: stored 0 and current 500 gives True and stores 500; a later call
            ' seeing 500 gives False; one seeing 700 gives True and stores 700.
            IsDatabaseObjectsChangeSinceLastRead = True

            'first time.
            _DatabaseObjectsChecksumLast = Cache.DatabaseObjectsChecksum(WhichDatabase)
        ElseIf _DatabaseObjectsChecksumLast = Current Then
            IsDatabaseObjectsChangeSinceLastRead = False
        Else
            IsDatabaseObjectsChangeSinceLastRead = True
            Cache.DatabaseObjectsChecksumSet(WhichDatabase)
            _DatabaseObjectsChecksumLast = Current
        End If
    End Function

#End Region


    ''' <summary>
    ''' Gets the memory info, as per SQL Server
    ''' </summary>
    ''' <returns>datatable</returns>
    Public Function GetMemoryInfo() As DataTable
        Dim sql As String = ""
        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            ' The server version is fetched on demand if it has not been checked yet, because the
            ' choice of query depends on it.
            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then GetSQLServerVersion(-1)
            ' There are three version bands, each with its own query: before 2008, 2008 up to
            ' 2012, and 2012 onward.
            If SQLServerVersion < SQLServerVersion_Enum.Version_SQL_Server_2008 Then
                sql = Config.sql_memoryinfo_SQLServer_2005.ToString
            ElseIf SQLServerVersion < SQLServerVersion_Enum.Version_SQL_Server_2012 Then
                sql = Config.sql_memoryinfo_SQLServer_2008.ToString
            Else
                sql = Config.sql_memoryinfo_SQLServer_2012.ToString
            End If
            Dim dt As DataTable = OpenDataTable(sql, "MemoryInfo", -1, False)
            Return dt
        Else
            ' Other server types get Nothing, with only a verbose log entry.
            WriteDebug("GetMemoryInfo not suppoted for " & Settings.Server_Type.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Gets the row count of the specified table (or query)
    ''' </summary>
    ''' <param name="TableOrQuery">The table or query.</param>
    Public Function GetRowCountOf(ByVal TableOrQuery As String) As Long
        Dim sql As String = ""
        ' Any text containing select, in any letter case, is treated as a query. A table whose
        ' name contains that word therefore takes the query path too.
        Dim bQuery As Boolean = LCase(TableOrQuery).Contains("select")
        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then GetSQLServerVersion(-1)
            If Not bQuery Then
                ' Plain tables on versions above SQL Server 2000 use the quick count query; older
                ' versions use the regular one.
                If SQLServerVersion > SQLServerVersion_Enum.Version_SQL_Server_2000 Then
                    sql = Config.sql_rowcount_table_quick_SQLServer.ToString
                Else
                    sql = Config.sql_rowcount_table_regular_SQLServer.ToString
                End If
            Else
                sql = Config.sql_rowcount_tablequery_SQLServer.ToString
            End If
        Else
            ' Servers other than SQL Server always use the table-or-query form.
            sql = Config.sql_rowcount_tablequery_SQLServer.ToString
        End If

        ' Every {object_name} placeholder receives the text exactly as given.
        sql = Replace(sql, "{object_name}", TableOrQuery)
        Return ExecuteCommand_GetSingleResult(sql)

    End Function

    Public Shared Sub Cache_SetServerObjectsChecksum()
        Dim sql As String = Config.sql_ObjectsChecksum_SqlServer.ToString
    End Sub

    ''' <summary>
    ''' Gets the CPU usage of the server
    ''' </summary>
    Function GetCpuUsage() As Double
        Dim sql As String = Config.sql_cpu_SQLServer.ToString
        Dim dResult As Double = ExecuteCommand_GetSingleResult(sql)
        ' Readings above 100 are clamped so the value stays a percentage.
        If dResult > 100 Then dResult = 100
        Return dResult
    End Function

    Function GetServerTime() As DateTime
        ' GETDATE reads the database server's own clock, so the value is server time, not client
        ' time.
        Dim sql As String = "SELECT GETDATE()"
        Return ExecuteCommand_GetSingleResult(sql)
    End Function

    Function GetServerGMT() As String
        ' DATEDIFF in hours from UTC to the server's local time gives the offset in whole hours: 2
        ' becomes GMT +2, -5 becomes GMT -5, and 0 becomes GMT +0.
        Dim sql As String = "SELECT DATEDIFF(hour,GETUTCDATE(),GETDATE())"
        Dim res As Integer = ExecuteCommand_GetSingleResult(sql)
        Dim tmp As String = "GMT "
        ' Negative values already carry a minus sign, so only zero and positive values get an
        ' explicit plus.
        If res >= 0 Then
            tmp &= "+"
        End If
        tmp &= res.ToString

        Return tmp
    End Function

    ''' <summary>
    ''' Gets the database file stats.
    ''' </summary>
    Function GetDatabaseFileStats(Optional ByVal bRunOnAllDatabases As Boolean = False, Optional ByVal ThrowEx As Boolean = False) As DataTable
        Try
            Dim sql As String = Config.sql_Database_File_FileGroup_Stats_SQLServer.ToString

            Dim dt As DataTable
            ' Without bRunAsync-style spreading, the query runs in the current database only.
            ' Otherwise OpenDataTableOnAllDatabases runs it in each database in turn without UNION
            ' and merges the results.
            If Not bRunOnAllDatabases Then
                dt = OpenDataTable(sql, "", -1, ThrowEx)
            Else
                dt = OpenDataTableOnAllDatabases(sql, False, ThrowException:=ThrowEx)
            End If
            Return dt
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            ' Errors are logged; with ThrowEx they are rethrown, and otherwise Nothing is
            ' returned.
            If ThrowEx Then Throw
            Return Nothing
        End Try

    End Function

End Class
End Namespace
