' Gathers server, host and file information from SQL Server by running query templates held in
' Config, usually after substituting caller values with single quotes doubled, through
' OpenDataTable or ExecuteCommand_GetSingleResult. getFileStats keeps its previous result in
' dtLastFileStats, so each call can report per-file byte deltas and rates against the call before
' it. The SSMS and Profiler launch strings join an executable path found by GetFileFullPath with
' connection switches taken from Settings. OpenDataSet loads every result set of a batch into one
' DataSet. SqlLibCache keeps a database list and per-database object checksums fetched through its
' parent SqlLib until a reload is needed.
Option Strict Off
Option Explicit On
Imports Microsoft.SqlServer.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Smo.Agent
Imports System.Collections.Generic

Namespace GalteZa
Partial Public Class SqlLib
    Inherits System.Exception
    Implements IDisposable, ICloneable


    ''' <summary>
    ''' Raised with the name of the function that accepted a cancel request and the message to show
    ''' for it.
    ''' </summary>
    Public Delegate Sub CancelRequestAcceptedEventHandler(ByVal FunctionName As String, ByVal CancelMessage As String)
    ''' <summary>
    ''' Progress for a run of SQL items: Item is the current position out of OutOfItem, with percent
    ''' already worked out by the sender.
    ''' </summary>
    Public Delegate Sub SQLExecutionProgressEventHandler(Item As Integer, OutOfItem As Integer, percent As Integer)
    Public Delegate Sub BulkCopyProgressChangedEventHandler(TableName As String, RowsCopied As Long, TotalRows As Long)
    ''' <summary>
    ''' NotChecked (-1) means the edition has not been looked up yet, which is kept apart from
    ''' Unknown (0), meaning it was checked but not recognised.
    ''' </summary>
    Public Enum SQLServerEdition_Enum
        Edition_NotChecked = -1
        Edition_Unknown = 0
        Edition_Standard = 1
        Edition_Personal = 2
        Edition_Enterprise = 3
        Edition_Developer = 4
        Edition_MSDE = 5
        Edition_CE = 6
        Edition_Beta = 7
        Edition_WorkGroup = 8
        Edition_Express = 9
        Edition_Web = 10
        Edition_Community = 11
        Edition_Azure = 20
    End Enum
    ''' <summary>
    ''' Bit flags that can be tested with And: Inaccessible is Loading (&amp;H20), Recovering
    ''' (&amp;H40 Or &amp;H80), Suspect (&amp;H100) and Offline (&amp;H200) combined, and All adds
    ''' EmergencyMode (&amp;H8000) and Standby (&amp;H400) to that set.
    ''' </summary>
    Public Enum SQLDMO_DBSTATUS_TYPE
        SQLDMODBStat_All = &H8000 Or &H400 Or &H20 Or &H40 Or &H80 Or &H100 Or &H200
        SQLDMODBStat_EmergencyMode = &H8000
        SQLDMODBStat_Inaccessible = &H20 Or &H40 Or &H80 Or &H100 Or &H200
        SQLDMODBStat_Loading = &H20
        SQLDMODBStat_Normal = &H0
        SQLDMODBStat_Offline = &H200
        SQLDMODBStat_Recovering = &H40 Or &H80
        SQLDMODBStat_Standby = &H400
        SQLDMODBStat_Suspect = &H100
    End Enum

    ''' <summary>
    ''' Unknown is set to 11, away from the numbered service packs, so a real pack number can never
    ''' collide with it.
    ''' </summary>
    Public Enum SQLServerServicePack_Enum
        ServicePack_NotChecked = -1
        ServicePack_RTM = 0
        ServicePack_SP1 = 1
        ServicePack_SP2 = 2
        ServicePack_SP3 = 3
        ServicePack_SP4 = 4
        ServicePack_SP5 = 5
        ServicePack_Unknown = 11
    End Enum
    Public Enum SQLServerArchitecture_Enum
        Architecture_NotChecked = -1
        Architecture_Unknown = 0
        Architecture_32Bit = 1
        Architecture_64Bit = 2
    End Enum

    Public Enum BackwardCompatibility_Enum
        BackwardCompatibility_Disabled = 0
        BackwardCompatibility_SQLServer65 = 1
        BackwardCompatibility_SQLServer7 = 2
        BackwardCompatibility_SQLServer2000 = 3
        BackwardCompatibility_SQLServer2005 = 4
        BackwardCompatibility_SQLServer2008 = 5
        BackwardCompatibility_SQLServer2012 = 6
    End Enum

    ''' <summary>
    ''' Outcome codes for a connection attempt; Init and Unknown come before any result, and the
    ''' remaining values name the specific reason a connection failed.
    ''' </summary>
    Public Enum Connection_Status_Enum
        Connection_Status_Init = 0
        Connection_Status_Unknown = 1
        Connection_Status_Offline = 2
        Connection_Status_Online = 3
        Connection_Status_AuthenticationFailed_InvalidUsernamePassword = 4
        Connection_Status_AuthenticationFailed_TrustedLoginFailed = 5
        Connection_Status_AuthenticationFailed_MixedModeDisabled = 6
        Connection_Status_InvalidDatabase = 7
        Connection_Status_NetworkError = 8
        Connection_Status_MissingMandatoryValues = 9
        Connection_Status_Cannot_Generate_SSPI = 10
        Connection_Status_Timeout = 11
        TestFailure = 12
    End Enum
    Public Enum EnumSQLServerConnectionStringProvider
        ProviderDotNet = 0
        ProviderOleDb = 1
        ProviderNativeClient9 = 2
        ProviderNativeClient10 = 3
        ProviderNativeClient11 = 4
    End Enum
    Public Enum EnumSearchWildCardSwitch
        ExactMatch = 0
        Contains = 1
        BeginsWith = 2
        EndsWith = 3
    End Enum
    ''' <summary>
    ''' Apart from ALL_OBJECTS (0), each value is a distinct power of two, so several object kinds
    ''' can be combined with Or into one filter and tested with And.
    ''' </summary>
    Public Enum EnumDatabaseObjectInternalType
    ALL_OBJECTS=0
    AGGREGATE_FUNCTION=2
    CHECK_CONSTRAINT=4
    DEFAULT_CONSTRAINT=8
    FOREIGN_KEY_CONSTRAINT=16
    SQL_SCALAR_FUNCTION=32
    CLR_SCALAR_FUNCTION=64
    CLR_TABLE_VALUED_FUNCTION=128
    SQL_INLINE_TABLE_VALUED_FUNCTION=256
    INTERNAL_TABLE=512
    SQL_STORED_PROCEDURE=1024
    CLR_STORED_PROCEDURE=2048
    PLAN_GUIDE=4096
    PRIMARY_KEY_CONSTRAINT=8192
    RULE=1
    REPLICATION_FILTER_PROCEDURE=16384
    SYSTEM_TABLE=32768
    SYNONYM=65536
    SERVICE_QUEUE=131072
    CLR_TRIGGER=262144
    SQL_TABLE_VALUED_FUNCTION=524288
    SQL_TRIGGER=1048576
    TABLE_TYPE=2097152
    USER_TABLE=4194304
    UNIQUE_CONSTRAINT=8388608
    VIEW=16777216
    EXTENDED_STORED_PROCEDURE=33554432
    DATABASE=67108864
    SERVER_JOB=134217728
    SERVER_JOB_STEP=268435456
    SERVER_USER=536870912
    CODE_SCRIPT=1073741824
    End Enum

    ''' <summary>
    ''' Returns file I/O statistics; once an earlier snapshot exists, each row also gets the bytes
    ''' read and written since the previous call and the average bytes per second over that
    ''' interval.
    ''' </summary>
    Public Function getFileStats(Optional ByVal LogicalFileName As String = Nothing, Optional ByVal openOnAllDatabases As Boolean = False, Optional ByVal onlyShowFilesWithActivity As Boolean = False) As DataTable
        Dim dt As DataTable = Nothing

        Try
            Dim tmpSQL As String = Config.sql_getFileStats
            Dim dr As DataRow = Nothing
            ' When no name is given, the {LogicalFileName} placeholder is left in the SQL text
            ' unchanged.
            If LogicalFileName IsNot Nothing Then
                tmpSQL = tmpSQL.Replace("{LogicalFileName}", Replace(LogicalFileName, "'", "''"))
            End If


            If openOnAllDatabases = False Then
                dt = OpenDataTable(tmpSQL, "", -1, False)
            Else
                dt = OpenDataTableOnAllDatabases(tmpSQL, False, False)
            End If

            ' The key is database_name plus file_id, because the same file_id repeats across
            ' databases when the query runs on all of them.
            dt = setDatatablePrimarykey(dt, {"database_name", "file_id"})
            dt = makeDatatableWritable(dt)
            ' Deltas can only be worked out against a snapshot from an earlier call, so the first
            ' call returns the query values as they are.
            If dtLastFileStats IsNot Nothing Then

                Dim drLast As DataRow = Nothing

                If dtLastFileStats.Rows.Count > 0 Then
                    For q = 0 To dt.Rows.Count - 1
                        If q = dt.Rows.Count Then Exit For
                        dr = dt.Rows(q)
                        drLast = Nothing

                        Try
                            ' Rows are paired with the snapshot by physical file path, not by the
                            ' primary key; Select(...)(0) throws when there is no match, and the
                            ' catch below handles that.
                            drLast = dtLastFileStats.Select("physical_name='" & dr("physical_name").ToString & "'")(0)
                        Catch ex As Exception
                            ' A file missing from the snapshot, such as one that was just added,
                            ' keeps the values returned by the query and gets no computed delta.
                            MyLogger.WriteDebug("Could not locate " & dr("physical_name").ToString & " on filestats snapshot. Ignoring and creating a new copy", "", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                        End Try


                        If drLast IsNot Nothing Then
                            dr = dt.Rows(q)
                            dr.BeginEdit()

                            ' Example: 5,000,000 bytes read now against 3,000,000 in the snapshot
                            ' gives 2,000,000; with sample_ms 12,000 against 10,000 the interval
                            ' is 2,000 ms, the multiplier is 0.5 and the rate is 1,000,000 bytes
                            ' per second.
                            dr("num_of_bytes_read_since_last_call") = dt.Rows(q)("num_of_bytes_read") - drLast("num_of_bytes_read")
                            dr("num_of_bytes_write_since_last_call") = dt.Rows(q)("num_of_bytes_written") - drLast("num_of_bytes_written")
                            'speed in MB/s
                            'Since sample_ms is measured in milliseconds, here it is converted to seconds.
                            Dim timedifference As Long = CLng((dt.Rows(q)("sample_ms") - drLast("sample_ms")))
                            Dim multiplier As Double = 1

                            ' A zero or negative interval leaves the multiplier at 1, so the rate
                            ' then equals the raw delta and there is no division by zero.
                            If timedifference > 0 Then

                                multiplier = 1000 / timedifference
                            End If
                            dr("avg_bytes_read_per_second") = dt.Rows(q)("num_of_bytes_read_since_last_call") * multiplier
                            dr("avg_bytes_write_per_second") = dt.Rows(q)("num_of_bytes_write_since_last_call") * multiplier
                            ' Ends the edit and commits it, so the computed values do not show as
                            ' pending changes on the returned table.
                            dr.AcceptChanges()

                        End If
                    Next

                End If
            End If

            ' The snapshot is copied before the filtering, so files with no activity stay in it
            ' and can still be compared on the next call.
            If onlyShowFilesWithActivity Then
                dtLastFileStats = dt.Copy
                dr = Nothing
                For Each dr In dt.Rows
                    ' A file is dropped only when both its read and its write delta are zero;
                    ' AcceptChanges afterwards commits the deletions.
                    If (dr("num_of_bytes_read_since_last_call") = 0 And dr("num_of_bytes_write_since_last_call") = 0) Then
                        dr.Delete()
                    End If
                Next
                dt.AcceptChanges()
            Else
                ' Without filtering, the first result becomes the snapshot, and later results are
                ' merged into it so it holds the newest counters for each file.
                If dtLastFileStats Is Nothing Then
                    dtLastFileStats = dt
                Else
                    dtLastFileStats.Merge(dt)
                End If
            End If
        Catch ex As Exception
            ReportError(ex, "sqlLib.getFileStats", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        ' On an error the table is returned as far as it was built, or Nothing if the query itself
        ' failed.
        Return dt
    End Function


    ''' <summary>
    ''' The previous getFileStats result for this instance, kept between calls as the baseline for
    ''' the byte and rate deltas.
    ''' </summary>
    Dim dtLastFileStats As DataTable
    Public Function GetTableListForFileGroup(sFileGroup As String) As DataTable
        ' The filegroup name goes into the {filegroup} placeholder with its single quotes doubled
        ' so it stays a valid string literal.
        Return OpenDataTable(Replace(Config.sql_ListTables_PerFileGroup_SQLServer, "{filegroup}", Replace(sFileGroup, "'", "''")), "", -1, False)
    End Function



    Public Function GetCpuUsage(WaitForDelayOverrideString As String) As Double
        ' The template's fixed one-second sample delay '0:00:01.000' is swapped for the caller's
        ' delay string, e.g. "0:00:05" becomes '0:00:05'; if the template lacks that exact
        ' literal, it runs unchanged.
        Dim tmpSQL = Replace(Config.sql_cpu_SQLServer.ToString, "'0:00:01.000'", "'" & Replace(WaitForDelayOverrideString, "'", "''") & "'")
        Dim d As Double
        d = ExecuteCommand_GetSingleResult(tmpSQL)
        If d > 100 Then d = 100 ' some queries may have values greater than 100 % .
        Return d
    End Function

    Public Function GetOrphanTablesList() As DataTable
        Return OpenDataTable(Config.sql_GetOrphanTablesList.ToString, "", -1, False)
    End Function


    Public Function GetMasterBlockerInfo() As DataTable
        Return OpenDataTable(Config.sql_GetMasterBlockersInfo.ToString, "", -1, False)
    End Function


    Public Function GetActiveSQLCommands() As DataTable
        Return OpenDataTable(Config.sql_GetActiveSQLCommands_SQLServer.ToString, "", -1, False)
    End Function


    Public Function GetActiveOpenTransactions() As DataTable
        Return OpenDataTable(Config.sql_GetActiveOpenTransactions_SQLServer, "", -1, False)
    End Function


    Public Function GetJobsOutlook() As DataTable
        Return OpenDataTable(Config.sql_GetJobsOutlook_SqlServer.ToString, "", -1, False)
    End Function

    Public Function GetJobsCurrentlyRunning() As DataTable
        Return OpenDataTable(Config.sql_GetJobsCurrentlyRunning_SqlServer.ToString, "", -1, False)
    End Function

    Public Function GeLiveExecutionStatsCount(Optional ByVal sampleSeconds As Integer = 1) As DataTable
        Dim tmpSql As String

        tmpSql = Config.sql_GetLiveExecutionStatsCount.ToString
        ' Only 2 to 9 seconds are substituted, since the pattern '0:00:0' plus one digit fits only
        ' a single digit, e.g. 5 gives '0:00:05'; any other value keeps the one-second default.
        If sampleSeconds > 1 And sampleSeconds < 10 Then tmpSql = tmpSql.Replace("'0:00:01'", "'0:00:0" & sampleSeconds.ToString & "'")
        Return OpenDataTable(tmpSql, "", -1, False)
    End Function

    Public Function GetJobsLongRunning() As DataTable
        Return OpenDataTable(Config.sql_GetJobsLongRunning_SqlServer.ToString, "", -1, False)
    End Function

    Public Function GetIOActivity() As DataTable
        Return OpenDataTable(Config.sql_GetIOActivity.ToString, "", -1, False)
    End Function


    Public Function GetIPAddress() As String
        Dim tmpSql As String

        tmpSql = Config.sql_getIPAddress.ToString
        Dim strIP As String

        strIP = ""
        strIP = ExecuteCommand_GetSingleResult(tmpSql)

        ' An empty result from the first query triggers the second query as a fallback; its result
        ' is returned even if it is empty too.
        If strIP = "" Then
            tmpSql = Config.sql_getIPAddress2.ToString
            strIP = ExecuteCommand_GetSingleResult(tmpSql)
        End If
        Return strIP
    End Function

    Public Function getMachineName() As String
        Dim tmpSql As String

        tmpSql = Config.sql_getMachineName.ToString
        Dim strComputerName As String
        strComputerName = ExecuteCommand_GetSingleResult(tmpSql)

        ' Same fallback as GetIPAddress: the second query is used only when the first returns an
        ' empty string.
        If strComputerName = "" Then
            tmpSql = Config.sql_getMachineName2.ToString
            strComputerName = ExecuteCommand_GetSingleResult(tmpSql)
        End If
        Return strComputerName
    End Function


    Public Function getCurrentDatabaseSizeMB(Optional ByVal specificDriveLetter As Char = Chr(0)) As Double
        Dim tmpSQL As String = ""

        Try


            ' Chr(0) is the default marker for no drive, which selects the whole-database size
            ' query; otherwise the letter fills the {%1} placeholder.
            If specificDriveLetter = Chr(0) Then
                tmpSQL = Config.sql_getCurrentDatabaseSize.ToString
            Else
                tmpSQL = Replace(Config.sql_getCurrentDatabaseSize_SpecificDrive.ToString, "{%1}", Replace(specificDriveLetter.ToString, "'", "''"))
            End If

            Dim oDT As DataTable = OpenDataTable(tmpSQL, "", -1, False)
            ' Only size_mb of the first row is read; a missing row or column goes to the catch,
            ' which returns 0.
            Return (oDT.Rows(0)("size_mb"))
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Return 0
        End Try
    End Function

    Public Function GetAvailbleSQLServers() As DataTable
        Try

            ' Finds SQL Server instances visible on the network through the shared
            ' SqlDataSourceEnumerator; the result can be incomplete, and on an error Nothing is
            ' returned.
            Dim sqlSources As System.Data.Sql.SqlDataSourceEnumerator = System.Data.Sql.SqlDataSourceEnumerator.Instance
            Return sqlSources.GetDataSources()
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            Return Nothing
        End Try

    End Function
    Public Function getOSInfo() As String
        Dim tmpSql As String = "exec xp_msver"
        Dim strOSInfo As String = "N/A"

        Dim Temp As String = ""
        Dim windowsVersion As String = ""
        Try

            Dim dt As DataTable = OpenDataTable(tmpSql, "", -1, False)

            If dt IsNot Nothing Then

                ' xp_msver returns one row per property, so the loop picks the Platform and
                ' WindowsVersion rows by name and ignores the others.
                For Each dr In dt.Rows

                    If dr.item("Name") = "Platform" Then

                        ' "86" is tested before "64", so a platform value containing both is
                        ' reported as 32bit.
                        If InStr(dr.item("Character_Value"), "86") > 0 Then
                            Temp = "32bit"
                        ElseIf InStr(dr.item("Character_Value"), "64") > 0 Then
                            Temp = "64bit"
                        Else
                            Temp = ""
                        End If
                    End If
                    If dr.item("Name") = "WindowsVersion" Then
                        windowsVersion = WindowsVersionToString(Strings.Left(dr.item("Character_Value"), 3))
                    End If

                Next

                ' If either row is missing, its part stays empty and only the other part remains
                ' in the result; "N/A" is returned only when the query gives no table or throws.
                strOSInfo = windowsVersion & " " & Temp
            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        Return strOSInfo

    End Function
    Public Function getNumberOfCPU() As Integer
        Dim iCPUCount As Integer

        ' -1 stays as the result when the query returns no table or fails, so callers can tell a
        ' failed lookup from a real count.
        iCPUCount = -1
        Try
            Dim tmpSql As String = Config.sql_getNumberOfCPU.ToString
            Dim Dt As DataTable = OpenDataTable(tmpSql, "", -1, False)
            If Dt IsNot Nothing Then
                iCPUCount = Dt.Rows(0).Item("Internal_Value")
            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        Return iCPUCount
    End Function

    ''' <summary>
    ''' Decides which match GetFileFullPath returns when an executable is found in more than one
    ''' folder on the path.
    ''' </summary>
    Private Enum FilePathChooseMethodEnum
        ChooseFirstFile = 0
        ChooseLastFile = 1
        ChooseNewestFile = 2
    End Enum
    Public Function getSqlServiceRunningTime() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim tmpSql As String = Config.sql_getSqlServiceRunningTime.ToString
            dt = OpenDataTable(tmpSql, "", -1, False)

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        Return dt
    End Function


    ''' <summary>
    ''' Returns the full path of a file found on the PATH environment; with no match or an error it
    ''' returns the bare file name, so a launch string still names the executable.
    ''' </summary>
    Private Function GetFileFullPath(filename As String, Optional FilePathChooseMethod As FilePathChooseMethodEnum = FilePathChooseMethodEnum.ChooseNewestFile) As String
        Dim FoundFiles() As String
        Dim ReturnMsg As String = filename

        Try

            FoundFiles = findFileInPathEnvironment(filename)

            If FoundFiles.Count = 1 Then
                Return FoundFiles(0)
            End If

            If FoundFiles.Count > 1 Then

                If FilePathChooseMethod = FilePathChooseMethodEnum.ChooseFirstFile Then
                    Return FoundFiles(0)
                End If

                If FilePathChooseMethod = FilePathChooseMethodEnum.ChooseLastFile Then
                    Return FoundFiles(FoundFiles.Count - 1)
                End If

                If FilePathChooseMethod = FilePathChooseMethodEnum.ChooseNewestFile Then
                    Dim FoundIndex As Integer = 0
                    ' Newest means the highest product version: the major part is compared first
                    ' and the minor part only on a tie, e.g. versions 11.0, 12.5 and 12.2 pick
                    ' 12.5.
                    Dim FoundInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(FoundFiles(0))

                    For i = 1 To FoundFiles.Count - 1
                        Dim CheckInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(FoundFiles(i))
                        ' Only a strictly higher version replaces the current pick, so among equal
                        ' versions the earliest path in the list wins.
                        If CheckInfo.ProductMajorPart > FoundInfo.ProductMajorPart Or (CheckInfo.ProductMajorPart = FoundInfo.ProductMajorPart And CheckInfo.ProductMinorPart > FoundInfo.ProductMinorPart) Then
                            FoundInfo = CheckInfo
                            FoundIndex = i
                        End If
                    Next

                    Return FoundFiles(FoundIndex)

                End If

            End If

        Catch ex As Exception
            ReportError(ex, "sqllib.GetFileFullPath", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        Return ReturnMsg

    End Function
    ''' <summary>
    ''' Builds a command line for SSMS with switches for server, database and either Windows
    ''' authentication or user name and password; returns an empty string when no server address is
    ''' set.
    ''' </summary>
    Public Function getSSMSLaunchString() As Object


        Dim ProcessTxt As String = ""

        ' Without a server address there is nothing to connect to, so no path lookup is done at
        ' all.
        If Settings.Server_Address IsNot Nothing Then
            Try

                ProcessTxt = GetFileFullPath("ssms.exe", FilePathChooseMethodEnum.ChooseNewestFile)

                ProcessTxt &= " -nosplash "
                With Settings
                    ProcessTxt &= " -S " & .Server_Address

                    ProcessTxt &= " -D " & .Database

                    If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows Then
                        ProcessTxt &= " -E"
                    Else
                        ProcessTxt &= " -U " & .Username & " -P " & .Password
                    End If

                End With
            Catch ex As Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            End Try
        End If
        Return ProcessTxt
    End Function

    ''' <summary>
    ''' Same construction as getSSMSLaunchString but with Profiler's slash-style switches and a
    ''' fixed template name.
    ''' </summary>
    Public Function getProfilerLaunchString() As Object

        Dim ProcessTxt As String = ""

        If Settings.Server_Address IsNot Nothing Then

            Try

                ProcessTxt = GetFileFullPath("profiler.exe", FilePathChooseMethodEnum.ChooseNewestFile)

                With Settings
                    ProcessTxt &= " /S " & .Server_Address
                    ProcessTxt &= " /D " & .Database

                    'Launching profiler with an empty template will bring the ui asking for a template, wich we don't want.
                    ' to avoid that, we just simply provide a fake, non existing template.
                    ProcessTxt &= " /T NonExistingTemplate "

                    If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows Then
                        ProcessTxt &= " /E"
                    Else
                        ProcessTxt &= " /U " & .Username & " /P " & .Password
                    End If

                End With
            Catch ex As Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            End Try
        End If
        Return ProcessTxt
    End Function


    ''' <summary>
    ''' Runs the batch once and loads each result set it returns into its own table, named r0, r1
    ''' and so on, in the order the server returns them.
    ''' </summary>
    Public Function OpenDataSet(ByVal SQLText As String, Optional ByVal ReturnTableName As String = "", Optional ByVal QueryTimeOut As Integer = -1, Optional ThrowException As Boolean = False) As DataSet   'MODULE NAME: DBW
        'DESCRIPTION: Returns a dataset populated with the request by the SQL SELECT Statement. That is fine, but we prefer to use the openDataTable function....

        Dim cn As SqlClient.SqlConnection
        Dim cm As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim ds As New DataSet()

        Source = "OpenDataSet"
        ' -1 means the caller did not choose a timeout, so the configured default from Settings is
        ' used.
        If QueryTimeOut = -1 Then
            QueryTimeOut = Settings.QueryTimeout
        End If


        cn = OpenConnection(True)

        cm = New SqlClient.SqlCommand(SQLText, cn)
        cm.CommandTimeout = QueryTimeOut

        dr = cm.ExecuteReader()
        Dim counter As Integer = 0
        ' DataTable.Load moves the reader on to the next result set and closes it after the last
        ' one, which is what ends this loop.
        While Not dr.IsClosed
            Dim dt As New DataTable()
            dt.TableName = "r" & counter.ToString
            dt.Load(dr)
            ds.Tables.Add(dt)
            dt = Nothing
            counter = counter + 1
        End While

        cm.Dispose()

        Return ds

    End Function


    Public Function GetDiskFreeSpace(Optional ByVal specificDrive As String = Nothing) As DataTable
        Dim dt As DataTable = Nothing
        Dim SpecificDrives(-1) As DataRow
        Try
            ' xp_fixeddrives lists each fixed drive with its free space, giving one row per drive.
            dt = OpenDataTable("exec master..xp_fixeddrives", "", -1, False)

            If specificDrive IsNot Nothing Then

                ' The drive value must match the drive column exactly, e.g. "C".
                SpecificDrives = dt.Select("drive='" & specificDrive & "'")

                ' Only the first match is kept, copied into an empty copy of the table. If nothing
                ' matches, index 0 throws after the copy is made, and an empty table is returned.
                dt = dt.Clone()
                dt.ImportRow(SpecificDrives(0))

            End If
        Catch ex As Exception
            ReportError(ex, "sqlLib.GetDiskFreeSpace", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        Return dt
    End Function

#Region "    IDisposat & Cloneable    "
#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Managed references are only released when called through Dispose(), not when disposing
        ' is False.
        If disposing Then
            ' Config is shared by every instance, so it is kept.
            ThreadCollection = Nothing
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The Dispose pattern is followed: cleanup runs once through Dispose(True), and
    ''' SuppressFinalize stops a later finalizer run.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, so the clone shares reference fields such as the file
    ''' statistics snapshot; only Settings is replaced with its own clone so the copy can change
    ''' connection settings on its own.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As SqlLib = MemberwiseClone()
        c.Settings = Settings.Clone
        Return c
    End Function
#End Region

    ''' <summary>
    ''' Caches query results for one parent SqlLib, which supplies both the connection and the query
    ''' methods.
    ''' </summary>
    Public Class SqlLibCache
        Private _ParentSqlLib As SqlLib
        Private _DatabasesList As New StructCacheObject
        Private _DatabaseObjectChecksumList As New StructCacheObject

        Public ReadOnly Property DatabasesList(Optional ForceCleanCache As Boolean = False, Optional ByVal bIncludeSystemDb As Boolean = True) As DataTable
            Get
                ' Reload happens when nothing is cached, when forced, or when the system-database
                ' switch differs, e.g. a list cached with "True" is reloaded when False is
                ' requested.
                If (_DatabasesList.DT Is Nothing) Or ForceCleanCache = True Or (_DatabasesList.Switch <> bIncludeSystemDb.ToString) Then
                    DatabasesListSet(bIncludeSystemDb, True)
                End If

                Return _DatabasesList.DT
            End Get
        End Property
        ''' <summary>
        ''' Switch records which system-database choice the cached list was built with, so the
        ''' DatabasesList getter can notice a change.
        ''' </summary>
        Public Sub DatabasesListSet(Optional bIncludeSystemDb As Boolean = True, Optional orderByName As Boolean = True)
            _DatabasesList.DT = _ParentSqlLib.GetDatabasesList(bIncludeSystemDb, orderByName)
            _DatabasesList.dtInsert = DateAndTime.Now
            _DatabasesList.Switch = bIncludeSystemDb.ToString
        End Sub

        ''' <summary>
        ''' Returns the object checksum of one database and loads it from the server on the first
        ''' request for that database.
        ''' </summary>
        Public ReadOnly Property DatabaseObjectsChecksum(WhichDatabase As String) As Long
            Get
                Dim lChecksum As Long = 0

                ' The first request creates the table by loading the requested database, so the
                ' Select below always has a table to query.
                If _DatabaseObjectChecksumList.DT Is Nothing Then
                    DatabaseObjectsChecksumSet(WhichDatabase)
                End If

                Dim drs() As DataRow
                drs = _DatabaseObjectChecksumList.DT.Select("Database='" & WhichDatabase & "'")

                ' A database not seen before is loaded and merged in, then looked up again.
                If drs.Length = 0 Then
                    DatabaseObjectsChecksumSet(WhichDatabase)
                    drs = _DatabaseObjectChecksumList.DT.Select("Database='" & WhichDatabase & "'")
                End If

                ' If the database is still not found, the result is 0. Otherwise the value comes
                ' from the second column of the newest row, as each read is merged in as a new row.
                If drs.Length > 0 Then
                    lChecksum = drs(drs.Length - 1)(1)
                End If
                Return lChecksum

            End Get
        End Property
        ''' <summary>
        ''' Runs the checksum query for one database and adds its rows to the shared cache table
        ''' instead of replacing it.
        ''' </summary>
        Public Sub DatabaseObjectsChecksumSet(WhichDatabase As String)
            Dim tmpSql As String
            Dim dtNew As DataTable

            tmpSql = Config.sql_ObjectsChecksum_SqlServer.ToString
            tmpSql = Replace(tmpSql, "{db_name}", Replace(WhichDatabase, "'", "''"))
            dtNew = _ParentSqlLib.OpenDataTable(tmpSql, "ObjectsChecksum", -1, False)
            ' Merging into a new, empty DataTable takes its columns from the first result, so
            ' later merges line up with them.
            If _DatabaseObjectChecksumList.DT Is Nothing Then _DatabaseObjectChecksumList.DT = New DataTable
            _DatabaseObjectChecksumList.DT.Merge(dtNew)

        End Sub
        Public Sub New(WhichSqlLib As SqlLib)
            _ParentSqlLib = WhichSqlLib
        End Sub
        ''' <summary>
        ''' A Structure, so the cache fields above are set in place through the field; a copy held
        ''' in a local variable would not update the cache.
        ''' </summary>
        Public Structure StructCacheObject
            Dim DT As DataTable
            Dim dtInsert As DateTime
            Dim Checksum As Long
            Dim Switch As String
        End Structure

    End Class

End Class
End Namespace
