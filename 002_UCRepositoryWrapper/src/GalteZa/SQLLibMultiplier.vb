' Fans one operation out over every SqlLib in SQLLibCollection, one worker thread per server, and
' merges the results into a single DataTable, which can carry a ServerName column on each row.
' Thread callbacks take no arguments, so each fan-out method first fills _RequestQueue with the
' indices 0 to Count-1 and sizes DTArray. Each thread then dequeues one index, works on that
' server and writes its result into the DTArray slot of that index. The caller blocks in DLT until
' all threads end, then merges the slots. The queue, DTArray and the OpenDataTable option fields
' belong to the instance and are shared by all its fan-out methods. It also copies a user table
' between two servers with SqlBulkCopy: it reads the source through a data reader, prepares the
' destination by an overwrite policy and reports progress through BulkCopyProgressChanged.
Imports System.Data.SqlClient
Imports System.Threading

Namespace GalteZa
Public Class SQLLibMultiplier
    ''' <summary>
    ''' Every wait on worker threads in this class goes through DLT, by way of the two private
    ''' wrappers below; CancelAllThreads and ValidateConnectionStatus also use it directly.
    ''' </summary>
    Public WithEvents DLT As New DLThreading

    ''' <summary>
    ''' Blocks until each thread in Threads has ended. Every fan-out method calls this right after
    ''' starting its threads and before it reads any result.
    ''' </summary>
    Private Function _WaitForAllThreads(ByVal Threads() As Thread, Optional ByVal TerminateDoneThreads As Boolean = False) As Long
        Return DLT.WaitForAllThreads(Threads, TerminateDoneThreads)
    End Function

    ''' <summary>
    ''' Passes its three arguments straight to DLT.GetNextAvailableThread and returns its answer.
    ''' </summary>
    Private Function _GetNextAvailableThread(ByVal Threads() As Thread, Optional ByVal ReturnNegativeIfNoneFree As Boolean = True, Optional ByVal preferNewOverReuse As Boolean = True) As Integer
        Return DLT.GetNextAvailableThread(Threads, ReturnNegativeIfNoneFree, preferNewOverReuse)
    End Function

    ''' <summary>
    ''' Holds the exception last passed to ReportError. In this class only ValidateConnectionStatus
    ''' calls ReportError, so failures elsewhere leave it unchanged.
    ''' </summary>
    Private _LastException As Exception
    Public ReadOnly Property LastException As Exception
        Get
            Return _LastException
        End Get
    End Property

    ''' <summary>
    ''' Writes a timestamped line tagged [source:SqlLib] at the given severity, then records ex as
    ''' LastException. MyLogger must be set, or the write throws before LastException is stored.
    ''' </summary>
    Private Sub ReportError(ByVal ex As Exception, Optional ByVal MoreInfo As String = "", Optional ByVal Severity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Error)
        MyLogger.WriteToLog(Now & " - " & ex.Message & " [source:SqlLib] " & MoreInfo, Severity, "")
        _LastException = ex
    End Sub

#Region "Copy Objects and Object Types"
    ''' <summary>
    ''' Chooses how CopyObjectBetweenServers moves rows. NotSet lets it choose: BulkCopy when both
    ''' ends are SQL Server, TwoDataTables for any other pair of server types.
    ''' </summary>
    Public Enum EnumCopyMethod
        NotSet = 0
        BulkCopy = 1
        DirectConnectionSelectInto = 2
        TwoDataTables = 4
    End Enum
    ''' <summary>
    ''' One copy request. Both indices point into SQLLibCollection. SourceObjectNameOrQuery is
    ''' turned into the source SELECT and also passed to GetRowCountOf for the total row count.
    ''' </summary>
    Public Structure StructCopyObjectParameters
        Dim ObjectType As SqlLib.EnumDatabaseObjectInternalType
        Dim SourceServerCollectionIndex As Integer
        Dim DestinationServerCollectionIndex As Integer
        Dim SourceObjectNameOrQuery As String
        Dim DestinationObjectName As String
        Dim CopyOverwritePolicy As EnumCopyOverwritePolicy
        Dim CopyMethod As EnumCopyMethod
    End Structure

    ''' <summary>
    ''' Result of a copy. CopyOk turns True only when WriteToServer returns normally. RowsCopied is
    ''' filled in by CopyObjectBetweenServers from the source row count, not from the bulk copy's
    ''' own tally.
    ''' </summary>
    Public Structure StructCopyStats
        Dim CopyOk As Boolean
        Dim Duration As TimeSpan
        Dim BytesCopied As Long
        Dim RowsCopied As Long
    End Structure
    ''' <summary>
    ''' Decides what the copy methods do with an existing destination. Skip returns without copying,
    ''' RaiseError throws, DropReCreate drops the table so it is created again from the source
    ''' schema, and Truncate empties it. Any other value leaves the table as it is, so the rows are
    ''' added to it. When the destination is missing, every policy creates it.
    ''' </summary>
    Public Enum EnumCopyOverwritePolicy
        Truncate = 0
        DropReCreate = 1
        Append = 2
        RenameOriginalTable = 3
        RenameNewTable = 4
        Skip = 5
        RaiseError = 6
        MergeInsertUpdate = 7
        MergeInsertUpdateDelete = 8
    End Enum
    ''' <summary>
    ''' Name of the table being copied. SqlBulkCopy hands OnSqlRowsCopied only a row count, so the
    ''' table name is kept here for the progress event.
    ''' </summary>
    Private _TableName As String = ""

    ''' <summary>
    ''' Source row count from GetRowCountOf. It sets the batch size, is sent as TotalRows in
    ''' progress events and becomes StructCopyStats.RowsCopied.
    ''' </summary>
    Private _BulkCopyTotalRows As Long = 0
    ''' <summary>
    '''  Fired whenever a bulk copy operation has made some progress
    ''' </summary>
    ''' <param name="TableName">Table The copy operation refers to</param>
    ''' <param name="RowsCopied">How many have been copied so far</param>
    ''' <param name="TotalRows">How many rows the entire source contains</param>
    ''' <remarks></remarks>
    Public Event BulkCopyProgressChanged(ByVal TableName As String, ByVal RowsCopied As Long, ByVal TotalRows As Long)

    ''' <summary>
    ''' Handler for SqlBulkCopy.SqlRowsCopied, attached in both copy methods. It runs during
    ''' WriteToServer every NotifyAfter rows, raising BulkCopyProgressChanged before the verbose log
    ''' line. args.RowsCopied is the running count for the current copy.
    ''' </summary>
    Private Sub OnSqlRowsCopied(ByVal sender As Object, ByVal args As SqlRowsCopiedEventArgs)
        RaiseEvent BulkCopyProgressChanged(_TableName, args.RowsCopied, _BulkCopyTotalRows)
        MyLogger.WriteToLog(_TableName & " - " & args.RowsCopied.ToString & " Row/s Copied", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")
    End Sub

    Public Enum EnumSearchWildCardSwitch
        ExactMatch = 0
        Contains = 1
        BeginsWith = 2
        EndsWith = 3
    End Enum
#End Region
    ''' <summary>
    ''' Swaps the logger used by WriteDebug, ReportError and OnSqlRowsCopied. Setting it to Nothing
    ''' makes those calls throw.
    ''' </summary>
    Public Property LoggerObject As DLLogger
        Get
            Return MyLogger
        End Get
        Set(ByVal value As DLLogger)
            MyLogger = value
        End Set
    End Property
    Private MyLogger As DLLogger
    ''' <summary>
    ''' Shared by every instance. CanSourceSeeDestination reads its test query template from here.
    ''' </summary>
    Private Shared Config As New SQLLibMultiplierConfig
    ''' <summary>
    ''' The servers worked on. Each SqlLib's position is the index used by the queue, DTArray, the
    ''' copy parameters and the version lookup.
    ''' </summary>
    Public Property SQLLibCollection As New List(Of SqlLib)
    ''' <summary>
    ''' Server indices waiting for a worker. _InitNewQueue fills it, and _DequeueRequest removes one
    ''' index per started thread.
    ''' </summary>
    Private _RequestQueue As New Queue(Of Integer)
    ''' <summary>
    ''' Query, table name, timeout and throw flag handed from OpenDataTable to OpenDataTableThread,
    ''' because a thread start callback cannot take them as arguments.
    ''' </summary>
    Private _SqlText As String
    Private _ReturnTableName As String
    Private _QueryTimeOut As Integer
    Private _ThrowException As Boolean
    ''' <summary>
    ''' Exception from an OpenDataTable worker. It is reset before the threads start and checked on
    ''' the calling thread after they all end.
    ''' </summary>
    Private _ThreadException As Exception

    ''' <summary>
    ''' One result slot per server, filled by index. Each worker writes only the slot of the index
    ''' it dequeued, so no two threads write the same slot. The merging code sets slots back to
    ''' Nothing after use.
    ''' </summary>
    Private DTArray As DataTable() = Nothing

    ''' <summary>
    ''' Shared result table for ValidateConnectionStatus. Its workers add their rows here under
    ''' SyncLock on this same table object.
    ''' </summary>
    Private dtConnectionStatus As DataTable = Nothing
#Region "Thread Callback Methods"
    ''' <summary>
    ''' Worker for OpenDataTable. It takes the next server index, runs the query held in the fields
    ''' on that server and stores the table in that slot. The slot is set to an empty table first,
    ''' so a server whose query throws contributes no rows to the merge.
    ''' </summary>
    Private Sub OpenDataTableThread()
        Dim i As Integer = _DequeueRequest()
        DTArray(i) = New DataTable
        Try
            DTArray(i) = _SQLLibCollection(i).OpenDataTable(_SqlText, _ReturnTableName, _QueryTimeOut, _ThrowException)
        Catch ex As Exception
            ' Thrown again on the calling thread once every thread is done.
            _ThreadException = ex
        End Try
        ' Console trace, written whether or not the query failed.
        Console.WriteLine("ThreadInfo: DTArray(" & i.ToString & ") ready")
    End Sub

    ''' <summary>
    ''' Worker for GetMemoryInfo. It turns off AsyncConnection on that server's settings before the
    ''' call, and the setting stays on the SqlLib afterwards.
    ''' </summary>
    Private Sub _GetMemoryInfoThread()
        Dim i As Integer = _DequeueRequest()
        _SQLLibCollection(i).Settings.AsyncConnection = False
        DTArray(i) = New DataTable
        DTArray(i) = _SQLLibCollection(i).GetMemoryInfo()
    End Sub
#End Region
#Region "Open Multiple"
    ''' <summary>
    ''' Worker for OpenMultipleConnections. It checks the connection of the server whose index it
    ''' dequeues; nothing from the check is stored here.
    ''' </summary>
    Private Sub _openConnectionThreadQueue()
        Dim i As Integer = _DequeueRequest()
        _SQLLibCollection(i).ValidateConnectionStatus()
    End Sub


    ''' <summary>
    ''' Checks every server connection in parallel, one thread per SqlLib, and returns once all
    ''' threads have ended. It collects no results; ValidateConnectionStatus returns a status table
    ''' instead. With an empty collection the thread array is empty and the method returns almost at
    ''' once.
    ''' </summary>
    Public Sub OpenMultipleConnections()

        With _SQLLibCollection
            Dim HWThread(.Count - 1) As Thread

            ' The queue must be full before any thread starts. Each thread dequeues straight away,
            ' and Dequeue on an empty Queue throws.
            _InitNewQueue()
            For i = 0 To .Count - 1
                HWThread(i) = New Thread(AddressOf _openConnectionThreadQueue)
                HWThread(i).Start()
                WriteDebug("[OpenMultipleConnectionsThread]: Starting Thread #" & i)
            Next i
            Thread.Sleep(50)
            _WaitForAllThreads(HWThread)
            For i = 0 To HWThread.Count - 1
                HWThread(i) = Nothing
            Next

        End With


    End Sub

#End Region

#Region "Multicore Multithread brains"

    ''' <summary>
    ''' Refills the queue with 0 to Count-1 in order. Callers then start exactly Count threads, so
    ''' each index is taken by exactly one thread. Threads may dequeue in a different order than
    ''' they were started. A thread finds its slot from the index it takes, not from its start
    ''' position.
    ''' </summary>
    Private Sub _InitNewQueue()
        With _RequestQueue
            .Clear()
            For i = 0 To _SQLLibCollection.Count - 1
                .Enqueue(i)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Resizes DTArray to one empty slot per server, dropping any earlier results.
    ''' </summary>
    Private Sub _InitDTArray()
        ReDim DTArray(_SQLLibCollection.Count - 1)
    End Sub
    ''' <summary>
    ''' Worker threads take their index here one at a time, as Queue is not safe for threads.
    ''' </summary>
    Private Function _DequeueRequest() As Integer
        ' Locks on the queue object itself. The fan-out methods fill it before starting any
        ' thread, so only the workers contend for this lock.
        SyncLock _RequestQueue
            Return _RequestQueue.Dequeue()
        End SyncLock
    End Function

    ''' <summary>
    ''' Sizes DTArray to one slot per server, like the overload above. getSQLServerVersionASync
    ''' calls it with the columns of its still-empty result table.
    ''' </summary>
    Private Sub _InitDTArray(ByVal dataCols As DataColumnCollection)
        ReDim DTArray(_SQLLibCollection.Count - 1)
        For Each dt1 In DTArray
            If dt1 Is Nothing Then dt1 = New DataTable
            For Each c As Object In dataCols
                dt1.Columns.Add(c)
            Next
        Next
    End Sub
#End Region
#Region "Logging And Error Handling"

    ''' <summary>
    ''' Every multiplier log line goes through here with the [Multiplier] &gt; prefix. The level is
    ''' verbose unless a severity is given.
    ''' </summary>
    Private Sub WriteDebug(ByVal sText As String, Optional ByVal Sev As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
        MyLogger.WriteToLog("[Multiplier] > " & sText, Sev, "")
    End Sub
#End Region
#Region "Wrappers, Formats and Code Validations"
    ''' <summary>
    ''' Lets callers pass a table name where a query is expected. The test is a case-insensitive
    ''' substring search. Orders becomes SELECT * FROM Orders. SELECT id FROM Orders passes through
    ''' unchanged, as does any name containing the letters select, such as dbo.Selections.
    ''' </summary>
    Private Function _MakeSureValidSelect(ByVal tsql As String) As String
        Dim hasSelect As Boolean = LCase(tsql).Contains("select")
        If hasSelect = False Then
            Return "SELECT * FROM " & tsql
        End If
        Return tsql
    End Function

    ''' <summary>
    ''' Quotes a table name for the dialect of the server at serverIndex: backticks for MySQL,
    ''' square brackets for every other server type. A name that already holds the quote character
    ''' comes back unchanged, so a second call leaves it as it is. On SQL Server, Orders becomes
    ''' [Orders] and [Orders] stays [Orders]. A dotted name is wrapped whole, so dbo.Orders becomes
    ''' [dbo.Orders].
    ''' </summary>
    Private Function _wrapTableName(ByVal tname As String, ByVal serverIndex As Integer) As String
        Dim wrapped As String = tname
        If _SQLLibCollection(serverIndex).Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
            If tname.Contains("`") = False Then wrapped = "`" & tname & "`"
        Else
            If tname.Contains("[") = False And tname.Contains("]") = False Then wrapped = "[" & tname & "]"
        End If
        Return wrapped
    End Function
#End Region

    ''' <summary>
    ''' Copies one user table with SqlBulkCopy, reading the source through an open SqlDataReader.
    ''' Its steps match _copyObjectTableBulkCopy, except that progress fires every tenth of a batch.
    ''' Any other object type returns default stats without touching either server.
    ''' </summary>
    Private Function _copyObjectTableTwoDataTables(ByVal CopyObjectParameters As StructCopyObjectParameters) As SQLLibMultiplier.StructCopyStats
        Dim ddl As String = ""
        Dim sw As New Stopwatch
        Dim Stats As SQLLibMultiplier.StructCopyStats

        If CopyObjectParameters.ObjectType = SqlLib.EnumDatabaseObjectInternalType.USER_TABLE Then
            ' Wrapped before the existence test, so ObjectExists, DROP, TRUNCATE, CREATE and the
            ' bulk copy all use the same quoted name.
            CopyObjectParameters.DestinationObjectName = _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex)
            Dim DestinationObjectExists As Boolean = Me.SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ObjectExists(CopyObjectParameters.DestinationObjectName)
            Dim myCmdSource As SqlCommand
            Dim mydr As SqlDataReader
            Dim sourceConnString As String
            Dim mySqlCon As New SqlConnection
            Dim destinationTableName As String
            Dim bcp As SqlBulkCopy

            ' The reader is opened before the policy checks because the CREATE TABLE text is built
            ' from it. Every exit below closes the reader and the source connection: the skip
            ' path, the Catch and the Finally.
            mySqlCon = _SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).OpenSqlConnection(True)
            myCmdSource = New SqlCommand(_MakeSureValidSelect(CopyObjectParameters.SourceObjectNameOrQuery), mySqlCon)
            mydr = myCmdSource.ExecuteReader()
            sourceConnString = _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ConnectionString
            ' The bulk copy opens its own connection from the destination server's connection
            ' string, separate from the source connection.
            bcp = New SqlBulkCopy(sourceConnString, SqlBulkCopyOptions.Default)
            destinationTableName = CopyObjectParameters.DestinationObjectName

            ' Error if there is no Skip on existing tables
            If DestinationObjectExists = True And (CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.Skip Or CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.RaiseError) Then
                WriteDebug("Desination already exists: " & CopyObjectParameters.DestinationObjectName, DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                bcp = Nothing
                mydr.Close()
                mySqlCon.Close()
                myCmdSource = Nothing
                mySqlCon = Nothing
                If CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.RaiseError Then
                    Throw New Exception("Table Already Exists")
                End If
                Return Stats
            End If

            ' A failed DROP, TRUNCATE or CREATE is thrown on to the caller once the reader and
            ' the source connection are closed.
            Try
                ' Table already exists
                If CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.DropReCreate And DestinationObjectExists = True Then
                    WriteDebug("Dropping table " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex), DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                    ddl = "DROP TABLE " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex)
                    _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ExecuteCommand(ddl, False)
                    ' Clearing the flag sends the dropped table down the create branch below.
                    DestinationObjectExists = False
                End If

                If CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.Truncate And DestinationObjectExists = True Then
                    WriteDebug("Truncating table " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex), DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                    ddl = "TRUNCATE TABLE " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex)
                    _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ExecuteCommand(ddl, False)
                End If

                ' Create Table
                Dim strCreateTable As String
                If DestinationObjectExists = False Then
                    ' The DDL comes from the source server's SqlLib, built from the open reader
                    ' and named after the already wrapped destination name.
                    strCreateTable = _SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).ShowCreateTableFromDataReader(mydr, CopyObjectParameters.DestinationObjectName)
                    WriteDebug("Creating table " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex), DLLogger.LogSeverity_Enum.LogSeverity_Information)
                    _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ExecuteCommand(strCreateTable, False)
                End If
            Catch
                mydr.Close()
                mySqlCon.Close()
                Throw
            End Try

            bcp.DestinationTableName = destinationTableName
            _TableName = CopyObjectParameters.DestinationObjectName

            AddHandler bcp.SqlRowsCopied, AddressOf OnSqlRowsCopied
            ' Counts rows with a separate call on the source. The total drives the batch size and
            ' the progress totals.
            Me._BulkCopyTotalRows = Me._SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).GetRowCountOf(CopyObjectParameters.SourceObjectNameOrQuery)

            Dim BatchRows As Integer = 0
            ' The batch size is the row count capped at 65536, or 65536 when the source is empty.
            ' For 200000 rows the batch is 65536; for 5000 rows it is 5000.
            If _BulkCopyTotalRows > 65536 Then
                BatchRows = 65536
            Else
                BatchRows = _BulkCopyTotalRows
            End If
            If _BulkCopyTotalRows = 0 Then
                bcp.BatchSize = 65536
            Else
                bcp.BatchSize = BatchRows
            End If

            ' Progress fires every tenth of a batch, and the Double is rounded to Integer.
            ' 65536/10 = 6553.6 gives 6554, and 5000/10 gives 500. A batch of 5 rows or fewer
            ' rounds to 0, which means SqlRowsCopied is never raised.
            bcp.NotifyAfter = bcp.BatchSize / 10
            Me.WriteDebug("Copying from " & _SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).Settings.Server_Address & "." & _SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).Settings.Database & "." & CopyObjectParameters.SourceObjectNameOrQuery & " to: " & _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).Settings.Server_Address & "." & _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).Settings.Database & "." & CopyObjectParameters.DestinationObjectName, DLLogger.LogSeverity_Enum.LogSeverity_Information)
            sw.Start()
            Try

                ' Streams the reader into the destination in batches. A failure is logged and
                ' default stats are returned. Finally closes the bulk copy, the reader and the
                ' source connection on every path.
                bcp.WriteToServer(mydr)
                Stats.CopyOk = True
            Catch ex As Exception
                WriteDebug(ex.Message, DLLogger.LogSeverity_Enum.LogSeverity_Error)
                Return Stats
            Finally
                bcp.Close()
                mydr.Close()
                mySqlCon.Close()
                mydr = Nothing
                myCmdSource = Nothing
                mySqlCon = Nothing
            End Try
        End If
        Return Stats

    End Function
    ''' <summary>
    ''' Same steps as _copyObjectTableTwoDataTables. The only difference is that NotifyAfter is a
    ''' hundredth of the batch size rather than a tenth.
    ''' </summary>
    Private Function _copyObjectTableBulkCopy(ByVal CopyObjectParameters As StructCopyObjectParameters) As SQLLibMultiplier.StructCopyStats
        Dim ddl As String = ""
        Dim sw As New Stopwatch
        Dim Stats As SQLLibMultiplier.StructCopyStats

        If CopyObjectParameters.ObjectType = SqlLib.EnumDatabaseObjectInternalType.USER_TABLE Then
            ' Wrapping happens once here; later _wrapTableName calls on this name see the quotes
            ' and leave it unchanged.
            CopyObjectParameters.DestinationObjectName = _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex)
            Dim DestinationObjectExists As Boolean = Me.SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ObjectExists(CopyObjectParameters.DestinationObjectName)
            Dim myCmdSource As SqlCommand
            Dim mydr As SqlDataReader
            Dim sourceConnString As String
            Dim mySqlCon As New SqlConnection
            Dim destinationTableName As String
            Dim bcp As SqlBulkCopy

            mySqlCon = _SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).OpenSqlConnection(True)
            myCmdSource = New SqlCommand(_MakeSureValidSelect(CopyObjectParameters.SourceObjectNameOrQuery), mySqlCon)
            mydr = myCmdSource.ExecuteReader()
            sourceConnString = _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ConnectionString
            bcp = New SqlBulkCopy(sourceConnString, SqlBulkCopyOptions.Default)
            destinationTableName = CopyObjectParameters.DestinationObjectName

            ' Error if there is no Skip on existing tables
            If DestinationObjectExists = True And (CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.Skip Or CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.RaiseError) Then
                WriteDebug("Desination already exists: " & CopyObjectParameters.DestinationObjectName, DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                bcp = Nothing
                mydr.Close()
                mySqlCon.Close()
                myCmdSource = Nothing
                mySqlCon = Nothing
                If CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.RaiseError Then
                    Throw New Exception("Table Already Exists")
                End If
                Return Stats
            End If

            ' A failed DROP, TRUNCATE or CREATE is thrown on to the caller once the reader and
            ' the source connection are closed.
            Try
                ' Table already exists
                If CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.DropReCreate And DestinationObjectExists = True Then
                    WriteDebug("Dropping table " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex), DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                    ddl = "DROP TABLE " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex)
                    _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ExecuteCommand(ddl, False)
                    DestinationObjectExists = False
                End If

                If CopyObjectParameters.CopyOverwritePolicy = EnumCopyOverwritePolicy.Truncate And DestinationObjectExists = True Then
                    WriteDebug("Truncating table " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex), DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                    ddl = "TRUNCATE TABLE " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex)
                    _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ExecuteCommand(ddl, False)
                End If

                ' Create Table
                Dim strCreateTable As String
                If DestinationObjectExists = False Then
                    strCreateTable = _SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).ShowCreateTableFromDataReader(mydr, CopyObjectParameters.DestinationObjectName)
                    WriteDebug("Creating table " & _wrapTableName(CopyObjectParameters.DestinationObjectName, CopyObjectParameters.DestinationServerCollectionIndex), DLLogger.LogSeverity_Enum.LogSeverity_Information)
                    _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).ExecuteCommand(strCreateTable, False)
                End If
            Catch
                mydr.Close()
                mySqlCon.Close()
                Throw
            End Try

            bcp.DestinationTableName = destinationTableName
            _TableName = CopyObjectParameters.DestinationObjectName

            AddHandler bcp.SqlRowsCopied, AddressOf OnSqlRowsCopied
            Me._BulkCopyTotalRows = Me._SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).GetRowCountOf(CopyObjectParameters.SourceObjectNameOrQuery)

            Dim BatchRows As Integer = 0
            If _BulkCopyTotalRows > 65536 Then
                BatchRows = 65536
            Else
                BatchRows = _BulkCopyTotalRows
            End If
            If _BulkCopyTotalRows = 0 Then
                bcp.BatchSize = 65536
            Else
                bcp.BatchSize = BatchRows
            End If

            ' A hundredth of the batch, rounded to Integer: 65536/100 = 655.36 gives 655. A batch
            ' of 50 rows or fewer gives 0, so no progress events are raised.
            bcp.NotifyAfter = bcp.BatchSize / 100
            Me.WriteDebug("Copying from " & _SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).Settings.Server_Address & "." & _SQLLibCollection.Item(CopyObjectParameters.SourceServerCollectionIndex).Settings.Database & "." & CopyObjectParameters.SourceObjectNameOrQuery & " to: " & _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).Settings.Server_Address & "." & _SQLLibCollection.Item(CopyObjectParameters.DestinationServerCollectionIndex).Settings.Database & "." & CopyObjectParameters.DestinationObjectName, DLLogger.LogSeverity_Enum.LogSeverity_Information)
            sw.Start()
            ' A failed WriteToServer is logged and returns default stats instead of throwing.
            ' Finally closes the bulk copy, the reader and the source connection either way.
            Try

                bcp.WriteToServer(mydr)
                Stats.CopyOk = True
            Catch ex As Exception
                WriteDebug(ex.Message, DLLogger.LogSeverity_Enum.LogSeverity_Error)
                Return Stats
            Finally
                bcp.Close()
                mydr.Close()
                mySqlCon.Close()
                mydr = Nothing
                myCmdSource = Nothing
                mySqlCon = Nothing
            End Try
        End If
        Return Stats

    End Function
    ''' <summary>
    ''' Entry point for copies. It settles the copy method, refuses to copy a table onto itself,
    ''' sends user tables to the matching copy method, then fills RowsCopied and Duration.
    ''' Exceptions from the copy methods, such as RaiseError's or a failed CREATE, are not caught
    ''' here and reach the caller.
    ''' </summary>
    Public Function CopyObjectBetweenServers(ByVal CopyObjectParameters As StructCopyObjectParameters) As SQLLibMultiplier.StructCopyStats
        Dim ddl As String = ""
        Dim Stats As SQLLibMultiplier.StructCopyStats
        Dim sw As New Stopwatch

        Stats.CopyOk = False

        If CopyObjectParameters.CopyMethod = EnumCopyMethod.NotSet Then
            If Me._SQLLibCollection(CopyObjectParameters.SourceServerCollectionIndex).Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer And Me._SQLLibCollection(CopyObjectParameters.DestinationServerCollectionIndex).Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                ' The choice is written into the local copy of the structure; the caller's value
                ' keeps NotSet.
                CopyObjectParameters.CopyMethod = EnumCopyMethod.BulkCopy
            Else
                CopyObjectParameters.CopyMethod = EnumCopyMethod.TwoDataTables
            End If
        End If

        ' Same index, same database and same name mean source and destination are one table. The
        ' names are compared as passed, before any quoting.
        If CopyObjectParameters.DestinationServerCollectionIndex = CopyObjectParameters.SourceServerCollectionIndex And CopyObjectParameters.ObjectType = SqlLib.EnumDatabaseObjectInternalType.USER_TABLE And CopyObjectParameters.SourceObjectNameOrQuery = CopyObjectParameters.DestinationObjectName And Me._SQLLibCollection(CopyObjectParameters.SourceServerCollectionIndex).Settings.Database = Me._SQLLibCollection(CopyObjectParameters.DestinationServerCollectionIndex).Settings.Database Then
            WriteDebug("Source and Destination match. Operation is cancelled.", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
            Return Stats
        End If

        If CopyObjectParameters.ObjectType = SqlLib.EnumDatabaseObjectInternalType.USER_TABLE And CopyObjectParameters.CopyMethod = EnumCopyMethod.BulkCopy Then
            Stats = Me._copyObjectTableBulkCopy(CopyObjectParameters)
        End If

        If CopyObjectParameters.ObjectType = SqlLib.EnumDatabaseObjectInternalType.USER_TABLE And CopyObjectParameters.CopyMethod = EnumCopyMethod.TwoDataTables Then
            Stats = Me._copyObjectTableTwoDataTables(CopyObjectParameters)
        End If

        ' Taken from _BulkCopyTotalRows, the count GetRowCountOf returned, not a count reported by
        ' the bulk copy.
        Stats.RowsCopied = _BulkCopyTotalRows
        sw.Stop()
        Stats.Duration = sw.Elapsed
        sw = Nothing
        Return Stats
    End Function

    ''' <summary>
    ''' Check if SourceServerCollectionIndex can reference a table or object on DestinationServerCollectionIndex
    ''' </summary>
    ''' <param name="SourceServerCollectionIndex"></param>
    ''' <param name="DestinationServerCollectionIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanSourceSeeDestination(ByVal SourceServerCollectionIndex As Integer, ByVal DestinationServerCollectionIndex As Integer) As Boolean
        ' Tests whether the source server can connect to the destination from inside a query. The
        ' config template is filled with the destination's connection string and a provider name
        ' matched to the source version. Any failure to run it is returned as False.
        Dim sql As String = Config.sql_openrowset_test.ToString
        Dim destinationConnString As String
        Dim provider As SqlLib.EnumSQLServerConnectionStringProvider
        Dim serverVersion As SqlLib.SQLServerVersion_Enum = Me._SQLLibCollection.Item(SourceServerCollectionIndex).SQLServerVersion
        Dim provider2 As String = ""

        ' Cases are tried top to bottom, so a version at or above 2008 stops at the first case.
        ' Only versions from 2005 up to 2008 reach the second, and anything older gets SQLOLEDB.
        ' The enum value and the string must stay paired: one builds the connection string, the
        ' other fills the template.
        Select Case serverVersion
            Case Is >= SqlLib.SQLServerVersion_Enum.Version_SQL_Server_2008
                provider = SqlLib.EnumSQLServerConnectionStringProvider.ProviderNativeClient10
                provider2 = "SQLNCLI10"
            Case Is >= SqlLib.SQLServerVersion_Enum.Version_SQL_Server_2005
                provider = SqlLib.EnumSQLServerConnectionStringProvider.ProviderNativeClient9
                provider2 = "SQLNCLI"
            Case Else
                provider = SqlLib.EnumSQLServerConnectionStringProvider.ProviderOleDb
                provider2 = "SQLOLEDB"
        End Select

        ' The connection string is built for the chosen provider, so it matches the provider name
        ' that goes into {Provider}.
        destinationConnString = Me._SQLLibCollection.Item(DestinationServerCollectionIndex).BuildConnectionString(False, provider)
        sql = Replace(sql, "{ConnectionString}", destinationConnString)
        sql = Replace(sql, "{Provider}", provider2)
        ' Joins a semicolon that begins a new line onto the line before it.
        sql = Replace(sql, vbCrLf & ";", ";")

        Try
            ' Turned off on the source before the test and left off afterwards.
            Me._SQLLibCollection.Item(SourceServerCollectionIndex).Settings.AsyncConnection = False
            ' Five-second timeout with ThrowException True, so any failure lands in the Catch. The
            ' rows are never used; only whether the query ran counts.
            Dim dt As DataTable = Me._SQLLibCollection.Item(SourceServerCollectionIndex).OpenDataTable(sql.ToString, "", 5, True)
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Search in ObjectName, Table, View etc.
    ''' </summary>
    ''' <param name="ObjectSearchParameters"></param>
    ''' <param name="bRunAsync"></param>
    ''' <param name="bUseUNION">UNION will take some time to reduce. Slightly Faster if you use UNION ALL instead</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObjectSearch(ByVal ObjectSearchParameters As SqlLib.StructObjectSearchParameters, Optional ByVal bRunAsync As Boolean = True, Optional ByVal bUseUNION As Boolean = True) As DataTable
        ' Runs the search on each server in turn, on the calling thread, tags every row with that
        ' server's address and merges all results. bRunAsync is passed down to each SqlLib; no
        ' threads are started here.
        Dim dtReturn As New DataTable
        Dim dcol As DataColumn
        _InitDTArray()
        For i = 0 To _SQLLibCollection.Count - 1

            DTArray(i) = _SQLLibCollection(i).ObjectSearch(ObjectSearchParameters, bRunAsync, bUseUNION)

            ' DefaultValue only fills rows added later, so the loop below writes the address into
            ' the rows already present.
            dcol = DTArray(i).Columns.Add("ServerName", Type.GetType("System.String"))
            dcol.AllowDBNull = True
            dcol.DefaultValue = _SQLLibCollection(i).Settings.Server_Address

            For c = 0 To DTArray(i).Rows.Count - 1
                DTArray(i).Rows(c).Item("ServerName") = SQLLibCollection(i).Settings.Server_Address
            Next
            If DTArray(i) IsNot Nothing Then
                ' Merge with AddWithKey adds any columns and primary keys that dtReturn lacks, so
                ' servers returning different columns still merge. preserveChanges True keeps
                ' dtReturn's values when rows match by key.
                dtReturn.Merge(DTArray(i), True, MissingSchemaAction.AddWithKey)
            End If
        Next
        Return dtReturn
    End Function

    ''' <summary>
    '''  Get a datatable from a specific set of servers
    ''' </summary>
    ''' <param name="SQLText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenDataTable(ByVal SQLText As String, Optional ByVal ReturnTableName As String = "", Optional ByVal QueryTimeOut As Integer = -1, Optional ByVal ThrowException As Boolean = False, Optional ByVal Async As Boolean = True, Optional ByVal IncludeServerNameInResults As Boolean = False) As DataTable
        ' Runs one query on every server and merges the tables. With Async False the servers are
        ' queried in turn on the calling thread; otherwise one thread per server runs
        ' OpenDataTableThread. Three servers each returning 2 rows of the same columns give a
        ' 6-row table, unless a primary key makes rows from different servers match and merge.
        Dim dtReturn As New DataTable
        Dim dcol As DataColumn
        With _SQLLibCollection
            _InitDTArray()
            Me.WriteDebug("OpenDataTable: Collection of " & .Count.ToString & " Server/s")
            If Async = False Then
                For i = 0 To .Count - 1
                    DTArray(i) = .Item(i).OpenDataTable(SQLText, ReturnTableName, QueryTimeOut, ThrowException)
                Next
            Else
                ' Thread callbacks take no argument, so the query and its options are passed
                ' through these fields. They must be set before the threads start.
                _SqlText = SQLText
                _ReturnTableName = ReturnTableName
                _QueryTimeOut = QueryTimeOut
                _ThrowException = ThrowException
                ' Cleared first, so an exception left over from an earlier call is not thrown
                ' again.
                _ThreadException = Nothing
                Dim HWThread(.Count - 1) As Thread
                Dim bDoneAllRequests As Boolean = True
                _InitNewQueue()
                For i = 0 To .Count - 1
                    Me.WriteDebug("[OpenDataTable]: Starting Thread #" & i & " For " & .Item(i).Settings.Server_Address & "." & .Item(i).Settings.Database)
                    HWThread(i) = New Thread(AddressOf OpenDataTableThread)
                    HWThread(i).Name = "OpenDataTable." & i
                    HWThread(i).Start()
                Next i
                Thread.Sleep(50)
                ' DTArray is read only after this returns, because the workers keep writing to it
                ' until they end.
                _WaitForAllThreads(HWThread)
                For i = 0 To HWThread.Count - 1
                    HWThread(i) = Nothing
                Next
                ' Only one worker exception is kept. When several servers fail, the one stored
                ' last is thrown, and the tables the other servers returned are not merged.
                If _ThreadException IsNot Nothing Then Throw _ThreadException
            End If
            For i = 0 To .Count - 1
                If DTArray(i) IsNot Nothing Then

                    ' ServerName is added to each table before merging, so every merged row still
                    ' shows which server returned it.
                    If IncludeServerNameInResults = True Then
                        dcol = DTArray(i).Columns.Add("ServerName", Type.GetType("System.String"))
                        dcol.AllowDBNull = True
                        dcol.DefaultValue = _SQLLibCollection.Item(i).Settings.Server_Address

                        For c = 0 To DTArray(i).Rows.Count - 1
                            DTArray(i).Rows(c).Item("ServerName") = SQLLibCollection(i).Settings.Server_Address
                        Next
                    End If

                    dtReturn.Merge(DTArray(i), True, MissingSchemaAction.AddWithKey)
                    ' The slot is cleared as soon as it is merged, so the per-server table can be
                    ' released.
                    DTArray(i) = Nothing
                End If

            Next
        End With

        Return dtReturn

    End Function


    ''' <summary>
    ''' Merges every non-null table in dtArr into a new table and sets each merged slot to Nothing.
    ''' The array passed in, DTArray at its one call site, ends up emptied.
    ''' </summary>
    Private Function mergeDataTableArrayToDataTable(ByVal dtArr As DataTable()) As DataTable
        mergeDataTableArrayToDataTable = New DataTable

        For i = 0 To dtArr.Count - 1
            If dtArr(i) IsNot Nothing Then
                mergeDataTableArrayToDataTable.Merge(dtArr(i), True, MissingSchemaAction.AddWithKey)
                dtArr(i) = Nothing
            End If
        Next

    End Function

    ''' <summary>
    ''' Get SQL Server Version notifications, Very useful when running queries which contain syntax which may be unsupported by some versions
    ''' This is the SYNCHRONOUS version of this method
    ''' </summary>
    ''' <param name="specificCollectionId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getSQLServerVersionSync(Optional ByVal specificCollectionId As Integer = -1) As DataTable
        ' Builds a ServerName, VersionEnum and VersionString table with one row per server, or
        ' only for the server at specificCollectionId. -1 means all servers; an index outside the
        ' collection gives an empty table. Each queried SqlLib has its QueryTimeout set to 5, and
        ' the setting stays.
        Dim datatRet As New DataTable
        With datatRet
            Dim raColServername As DataColumn

            Dim raColServerversion As New DataColumn
            raColServerversion.ColumnName = "VersionEnum"
            raColServerversion.DataType = System.Type.GetType("System.String")
            raColServerversion.AllowDBNull = True


            Dim raColServerversionString As New DataColumn
            raColServerversionString.ColumnName = "VersionString"
            raColServerversionString.DataType = System.Type.GetType("System.String")
            raColServerversionString.AllowDBNull = True

            raColServername = New DataColumn
            raColServername.ColumnName = "ServerName"
            raColServername.DataType = System.Type.GetType("System.String")
            raColServername.AllowDBNull = True

            .Columns.Add(raColServername)
            .Columns.Add(raColServerversion)
            .Columns.Add(raColServerversionString)

            For i = 0 To _SQLLibCollection.Count - 1
                If specificCollectionId = -1 Or i = specificCollectionId Then
                    Dim dr As DataRow = datatRet.NewRow()
                    dr.Item("ServerName") = _SQLLibCollection(i).Settings.Server_Address
                    Me.SQLLibCollection(i).Settings.QueryTimeout = 5
                    dr.Item("VersionEnum") = _SQLLibCollection(i).SQLServerVersion
                    dr.Item("VersionString") = _SQLLibCollection(i).SQLServerVersionString
                    datatRet.Rows.Add(dr)
                End If
            Next

        End With
        Return datatRet
    End Function

    ''' <summary>
    ''' Get SQL Server Version notifications, Very useful when running queries which contain syntax which may be unsupported by some versions
    ''' This is the ASYNCHRONOUS version of this method
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getSQLServerVersionASync() As DataTable
        ' The parallel version. One thread per server runs getSQLServerVersionThread, which builds
        ' a one-row table for its own index. The slots are merged once all threads end, in index
        ' order, so rows follow the order of SQLLibCollection.
        getSQLServerVersionASync = New DataTable
        Dim bDoneAllRequests As Boolean

        Dim dtccol As DataColumnCollection = getSQLServerVersionASync.Columns
        _InitDTArray(dtccol)

        Dim HWThread(_SQLLibCollection.Count - 1) As Thread
        bDoneAllRequests = True
        _InitNewQueue()
        With _SQLLibCollection
            For i = 0 To .Count - 1
                WriteDebug("[getSQLServerVersionASync]: Starting Thread #" & i & " For " & .Item(i).Settings.Server_Address & "." & .Item(i).Settings.Database)
                HWThread(i) = New Thread(AddressOf getSQLServerVersionThread)
                HWThread(i).Name = "getSQLServerVersionThread." & i
                HWThread(i).Start()
            Next i
        End With

        _WaitForAllThreads(HWThread)

        For i = 0 To HWThread.Count - 1
            HWThread(i) = Nothing
        Next
        getSQLServerVersionASync = mergeDataTableArrayToDataTable(DTArray)
    End Function
    ''' <summary>
    ''' Asks DLT to stop its active threads. Of the fan-out methods here, only
    ''' ValidateConnectionStatus stores its threads in DLT.ActiveThreads.
    ''' </summary>
    Public Function CancelAllThreads() As Boolean
        Return DLT.KillAllActiveThreads()
    End Function

    ''' <summary>
    ''' Synchronous by default, querying the servers one after another. DoAsync True queries them in
    ''' parallel and returns the same three columns.
    ''' </summary>
    Public Function getSQLServerVersion(Optional ByVal DoAsync As Boolean = False) As DataTable
        If DoAsync = False Then Return getSQLServerVersionSync()
        Return getSQLServerVersionASync()
    End Function

    ''' <summary>
    ''' Worker for getSQLServerVersionASync. It calls the synchronous builder with its own index, so
    ''' it reads only its own server.
    ''' </summary>
    Private Sub getSQLServerVersionThread()
        Dim i As Integer = _DequeueRequest()
        DTArray(i) = getSQLServerVersionSync(i)
        Console.WriteLine("ThreadInfo: DTArray(" & i.ToString & ") ready")
    End Sub

    Public Function ValidateConnectionStatus() As DataTable

        ' A new table is set before any thread starts, because the workers lock on this object and
        ' add their rows to it.
        dtConnectionStatus = Nothing

        Try
            dtConnectionStatus = New DataTable
            With dtConnectionStatus.Columns
                .Add("ServerName", Type.GetType("System.String"))
                .Add("StatusEnum", Type.GetType("System.Int32"))
                .Add("Status", Type.GetType("System.String"))
            End With
            _InitNewQueue()

            Dim HWThread(_SQLLibCollection.Count - 1) As Thread
            For i = 0 To _SQLLibCollection.Count - 1
                WriteDebug("[ValidateConnectionStatus]: Starting Thread #" & i & " For " & _SQLLibCollection(i).Settings.Server_Address & "." & _SQLLibCollection(i).Settings.Database)
                HWThread(i) = New Thread(AddressOf ValidateConnectionStatusThread)
                HWThread(i).Name = "ValidateConnectionStatusThread." & i
                HWThread(i).Start()
            Next i
            ' Only this fan-out stores its threads in DLT.ActiveThreads; the other fan-out methods
            ' keep theirs in a local array only.
            DLT.ActiveThreads = HWThread
            _WaitForAllThreads(HWThread)
            For i = 0 To HWThread.Count - 1
                HWThread(i) = Nothing
            Next

        Catch ex As Exception
            ' A failure while starting or waiting is logged and stored in LastException. The table
            ' is still returned, and it may hold fewer rows than there are servers.
            ReportError(ex, "Multiplier.ValidateConnectionStatus", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        ' Rows appear in the order the threads finished, not in server index order.
        Return dtConnectionStatus
    End Function


    ''' <summary>
    ''' Worker for ValidateConnectionStatus: builds one status row for its server and adds it to the
    ''' shared table. The slow connection test runs outside both locks, so servers are tested in
    ''' parallel and only NewRow and Rows.Add are serialised.
    ''' </summary>
    Private Sub ValidateConnectionStatusThread()
        Dim drStatus As DataRow
        Dim i As Integer = _DequeueRequest()
        ' DataTable is not safe for threads: rows are made and added one thread at a time.
        SyncLock dtConnectionStatus
            drStatus = dtConnectionStatus.NewRow
        End SyncLock

        With _SQLLibCollection.Item(i)
            ' A five-second connection timeout bounds each test; the setting stays on the SqlLib.
            .Settings.ConnectionTimeout = 5
            drStatus.Item("ServerName") = .Settings.Server_Address
            drStatus.Item("StatusEnum") = .ValidateConnectionStatusAsync
            drStatus.Item("Status") = .LastConnectionStatusString
        End With
        SyncLock dtConnectionStatus
            dtConnectionStatus.Rows.Add(drStatus)
        End SyncLock
        Console.WriteLine("ThreadInfo: DTArray(" & i.ToString & ") ready")
    End Sub

    ''' <summary>
    ''' Reads memory information from every server in parallel and returns one merged table, each
    ''' row tagged with its ServerName. A slot left as Nothing adds no rows.
    ''' </summary>
    Public Function GetMemoryInfo() As DataTable
        Dim bDoneAllRequests As Boolean
        _InitNewQueue()
        _InitDTArray()
        GetMemoryInfo = New DataTable
        Dim dcol As DataColumn
        bDoneAllRequests = True
        ' The queue is rebuilt just before the threads start; either way it holds 0 to Count-1.
        _InitNewQueue()
        Dim HWThread(_SQLLibCollection.Count - 1) As Thread
        With _SQLLibCollection
            For i = 0 To .Count - 1
                HWThread(i) = New Thread(AddressOf _GetMemoryInfoThread)
                HWThread(i).Start()
                ' Each start is followed by a 50 ms pause, so starting n threads takes at least n
                ' times 50 ms before the wait begins.
                Thread.Sleep(50)
                WriteDebug("[GetMemoryInfo]: Starting Thread #" & i)
            Next i
        End With
        Thread.Sleep(50)
        _WaitForAllThreads(HWThread)
        For i = 0 To HWThread.Count - 1
            HWThread(i) = Nothing
        Next


        With _SQLLibCollection
            For i = 0 To .Count - 1
                If DTArray(i) IsNot Nothing Then
                    dcol = DTArray(i).Columns.Add("ServerName", Type.GetType("System.String"))
                    dcol.AllowDBNull = True
                    dcol.DefaultValue = _SQLLibCollection.Item(i).Settings.Server_Address

                    ' DefaultValue fills only new rows, so the rows already returned get the
                    ' address here.
                    For c = 0 To DTArray(i).Rows.Count - 1
                        DTArray(i).Rows(c).Item("ServerName") = SQLLibCollection(i).Settings.Server_Address
                    Next
                    GetMemoryInfo.Merge(DTArray(i), True, MissingSchemaAction.AddWithKey)
                    DTArray(i) = Nothing
                End If
            Next
        End With
        Return GetMemoryInfo


    End Function
#Region "New, Override, and Dispose"
    ''' <summary>
    ''' You SHOULD add an SqlLib object in the NEW sub with the settings for the initial SqlLib
    ''' DEPRECATED: CREATE OBJECT WITHOUT SQLLIB THEN SET COLLECTION STRAIGHT AWAY
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Gives the instance its own logger; pass one to the other constructor or set LoggerObject
        ' to share a logger.
        MyLogger = New DLLogger
    End Sub
    Public Sub New(ByVal LoggerObject As DLLogger)
        ' The logger created here is replaced on the next line by the caller's. Passing Nothing
        ' leaves the instance without a logger, and every log call then throws.
        MyLogger = New DLLogger
        MyLogger = LoggerObject
    End Sub

#End Region

End Class
End Namespace
