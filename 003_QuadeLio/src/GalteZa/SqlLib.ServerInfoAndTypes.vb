Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading
Imports Ascend.Windows.Forms

Namespace GalteZa
Partial Public Class SqlLib
    Inherits Exception
    Implements IDisposable, ICloneable

#Region "Properties"

#End Region

#Region "iDishwasher"

    ''' <summary>
    ''' Returns the file I/O figures from the server and adds per-second read and write rates. The
    ''' rates are worked out against dtLastFileStats, the snapshot from the previous call, with
    ''' files matched by physical_name. Each call updates the snapshot, so the rates cover the time
    ''' between two consecutive calls.
    ''' </summary>
    Public Function getFileStats(Optional LogicalFileName As String = Nothing, Optional openOnAllDatabases As Boolean = False, Optional onlyShowFilesWithActivity As Boolean = False) As DataTable
        Dim dt As DataTable = Nothing
        Dim dr As DataRow = Nothing
        Try


            Dim sCommand As String = Config.sql_getFileStats
            ' The {LogicalFileName} placeholder is replaced only when a name is given. Otherwise
            ' the template is sent unchanged.
            If LogicalFileName IsNot Nothing Then
                sCommand = sCommand.Replace("{LogicalFileName}", LogicalFileName)
            End If

            If openOnAllDatabases = False Then
                dt = OpenDataTable(sCommand, "", -1, False)
            Else
                dt = OpenDataTableOnAllDatabases(sCommand, False, False)
            End If

            ' Rows are keyed by database and file so that the later Merge into the snapshot
            ' updates matching rows instead of adding new ones.
            dt = setDatatablePrimarykey(dt, {"database_name", "file_id"})
            dt = makeDatatableWritable(dt)

            If dtLastFileStats IsNot Nothing Then
                Dim drLast As DataRow = Nothing
                If dtLastFileStats.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        If i = dt.Rows.Count Then Exit For

                        dr = dt.Rows(i)

                        drLast = Nothing
                        Try
                            ' If no snapshot row has this physical_name, indexing (0) throws. The
                            ' row is then logged as a warning and keeps its values from the query.
                            drLast = dtLastFileStats.Select("physical_name='" & dr("physical_name").ToString & "'")(0)
                        Catch ex As Exception
                            MyLogger.WriteDebug("Could not locate " + dr("physical_name").ToString + " on filestats snapshot. Ignoring and creating a new copy", "", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
                        End Try
                        If drLast IsNot Nothing Then

                            dr = dt.Rows(i)  'at this point you are updating the dt (recent sample) in a copy of the cur
                            dr.BeginEdit()

                            dr("num_of_bytes_read_since_last_call") = dt.Rows(i).Item("num_of_bytes_read") - drLast("num_of_bytes_read")
                            dr("num_of_bytes_write_since_last_call") = dt.Rows(i).Item("num_of_bytes_written") - drLast("num_of_bytes_written")

                            ' Worked example: a file read 1,000,000 bytes at sample_ms 10,000 and
                            ' 1,500,000 at 12,000. That gives a delta of 500,000 and a difference
                            ' of 2,000 ms, so ms_factor is 0.5 and the rate is 250,000 bytes per
                            ' second. If the difference is zero or negative, the factor stays 1
                            ' and the rate equals the raw delta.
                            Dim mseconds_diff As Long = dt.Rows(i).Item("sample_ms") - drLast.Item("sample_ms")
                            Dim ms_factor As Double = 1
                            If mseconds_diff > 0 Then ms_factor = 1000 / mseconds_diff

                            dr("avg_bytes_read_per_second") = dt.Rows(i).Item("num_of_bytes_read_since_last_call") * ms_factor
                            dr("avg_bytes_write_per_second") = dt.Rows(i).Item("num_of_bytes_write_since_last_call") * ms_factor

                            dr.AcceptChanges()
                        End If
                    Next
                End If
            End If

            'if there is activity: create a new dt with just the activiy
            If onlyShowFilesWithActivity = True Then
                ' The snapshot is copied before the idle rows are deleted, so the next call still
                ' has a baseline for every file, including files that were idle this time.
                dtLastFileStats = dt.Copy
                dr = Nothing
                For Each dr In dt.Rows
                    If dr("num_of_bytes_read_since_last_call") = 0 And dr("num_of_bytes_write_since_last_call") = 0 Then
                        dr.Delete()
                    End If
                Next
                dt.AcceptChanges()
            Else
                If dtLastFileStats Is Nothing Then
                    ' On the first call the snapshot is the same DataTable instance that is
                    ' returned to the caller. Later calls merge new rows into it by primary key.
                    dtLastFileStats = dt
                Else
                    dtLastFileStats.Merge(dt)
                End If

            End If
        Catch ex As Exception
            ReportError(ex, "sqlLib.getFileStats", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try

        Return dt
    End Function

    Public Function GetTableListForFileGroup(ByVal sFileGroup As String) As DataTable
        ' The file group name replaces {filegroup} in the template.
        Dim sCommand As String = Replace(Config.sql_ListTables_PerFileGroup_SQLServer, "{filegroup}", sFileGroup)
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    ''' <summary>
    ''' Replace '0:00:01.000' and the time value for the appropriate WAF string. Something like '0:00:15.00'
    ''' </summary>
    ''' <param name="WaitForDelayOverrideString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCpuUsage(ByVal WaitForDelayOverrideString As String) As Double
        GetCpuUsage = 0
        ' The literal one-second delay '0:00:01.000' in the template is replaced by the caller's
        ' value, for example '0:00:15.000'. The result is capped at 100.
        Dim sCommand As String = Replace(Config.sql_cpu_SQLServer.ToString, "'0:00:01.000'", "'" & WaitForDelayOverrideString & "'")
        GetCpuUsage = ExecuteCommand_GetSingleResult(sCommand)
        If GetCpuUsage > 100 Then GetCpuUsage = 100
    End Function

    Public Function GetOrphanTablesList() As DataTable
        Dim sCommand As String = Config.sql_GetOrphanTablesList.ToString
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    Public Function GetMasterBlockerInfo() As DataTable
        Dim sCommand As String = Config.sql_GetMasterBlockersInfo.ToString
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    Public Function GetActiveSQLCommands() As DataTable
        Dim sCommand As String = Config.sql_GetActiveSQLCommands_SQLServer.ToString
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    Public Function GetActiveOpenTransactions() As DataTable
        Dim sCommand As String = Config.sql_GetActiveOpenTransactions_SQLServer
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    Public Function GetJobsOutlook() As DataTable
        Dim sCommand As String = Config.sql_GetJobsOutlook_SqlServer.ToString
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    Public Function GetJobsCurrentlyRunning() As DataTable
        Dim sCommand As String = Config.sql_GetJobsCurrentlyRunning_SqlServer.ToString
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    ''' <summary>
    ''' 1 sec is expected.
    ''' </summary>
    ''' <param name="sampleSeconds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GeLiveExecutionStatsCount(Optional ByVal sampleSeconds As Integer = 1) As DataTable
        Dim sCommand As String = Config.sql_GetLiveExecutionStatsCount.ToString
        ' Only 2 to 9 seconds are put in, because the "0:00:0N" format holds a single digit. For
        ' example, 5 gives '0:00:05'. The value 1 or any value of 10 or more keeps the one-second
        ' default.
        If sampleSeconds > 1 And sampleSeconds < 10 Then sCommand = sCommand.Replace("'0:00:01'", "'0:00:0" & sampleSeconds.ToString & "'")
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    Public Function GetJobsLongRunning() As DataTable
        Dim sCommand As String = Config.sql_GetJobsLongRunning_SqlServer.ToString
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    Public Function GetIOActivity() As DataTable
        Dim sCommand As String = Config.sql_GetIOActivity.ToString
        Return OpenDataTable(sCommand, "", -1, False)
    End Function

    Public Function GetIPAddress() As String
        Dim sCommand As String = Config.sql_getIPAddress.ToString
        GetIPAddress = ""
        GetIPAddress = ExecuteCommand_GetSingleResult(sCommand)

        ' If the first query returns an empty result, a second query is tried, and its result is
        ' returned as it comes.
        If GetIPAddress = "" Then
            sCommand = Config.sql_getIPAddress2.ToString
            GetIPAddress = ExecuteCommand_GetSingleResult(sCommand)
        End If
        Return GetIPAddress
    End Function

    Public Function getMachineName() As String
        Dim sCommand As String = Config.sql_getMachineName.ToString
        getMachineName = ""
        getMachineName = ExecuteCommand_GetSingleResult(sCommand)

        If getMachineName = "" Then
            sCommand = Config.sql_getMachineName2.ToString
            getMachineName = ExecuteCommand_GetSingleResult(sCommand)
        End If
        Return getMachineName

    End Function

    ''' <summary>
    ''' The default parameter is Nothing, which is Chr(0) for a Char, and that selects the query
    ''' over all drives. A drive letter replaces {%1} in the per-drive template instead.
    ''' </summary>
    Public Function getCurrentDatabaseSizeMB(Optional specificDriveLetter As Char = Nothing) As Double
        Dim sCommand As String = ""
        Try
            If specificDriveLetter = Nothing Then
                sCommand = Config.sql_getCurrentDatabaseSize.ToString
            Else
                sCommand = Replace(Config.sql_getCurrentDatabaseSize_SpecificDrive.ToString, "{%1}", specificDriveLetter)
            End If
            Dim dt As DataTable = Me.OpenDataTable(sCommand, "", -1, False)
            ' The size comes from the size_mb column of the first row. Any error, including an
            ' empty result, is reported and the method returns 0.
            getCurrentDatabaseSizeMB = dt.Rows(0).Item("size_mb")
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            getCurrentDatabaseSizeMB = 0
        End Try

    End Function

    ''' <summary>
    ''' Uses SqlDataSourceEnumerator to list the SQL Server instances visible on the network.
    ''' Returns Nothing if the lookup fails.
    ''' </summary>
    Public Function GetAvailbleSQLServers() As DataTable
        Dim dt As DataTable
        Try
            Dim instance As System.Data.Sql.SqlDataSourceEnumerator = System.Data.Sql.SqlDataSourceEnumerator.Instance
            dt = instance.GetDataSources()
            GetAvailbleSQLServers = dt
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
            GetAvailbleSQLServers = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Builds text such as "Windows 7/Server 2008 R2 64bit" from the Platform and WindowsVersion
    ''' rows of xp_msver. It returns "N/A" when no table comes back, and just the parts it found
    ''' when some rows are missing.
    ''' </summary>
    Public Function getOSInfo() As String
        Dim sCommand As String = "exec xp_msver"
        Dim OSname As String = "N/A"
        Dim OSversion As String = ""
        Dim OSbits As String = ""

        '   platform -> NT
        'Byte indicates that this function executed without the xp_msver function errors. All columns reflect the integral value returned by the function.
        '(xp_msver fails when asked to pass an int value, when in fact, it always returns a char_value and a null int_value.)


        '0  ProductName                                  Microsoft SQL Server
        '1  ProductVersion                                09.00.3054.00
        '2  Language                                    English (United States)

        '3  Platform                   
        '4  Comments
        '5  CompanyName
        '6  FileDescription

        '7  FileVersion
        '8  InternalName                                 sqlservr
        '9  LegalCopyright                               Â© Microsoft Corp. All rights reserved.
        '10 LegalTrademarks                              Microsoft® is a registered trademark of Microsoft Corporation. Windows® is a registered trademark of Microsoft Corporation.
        '11 OriginalFilename                             SSNETLIB.DLL

        '12 PrivateBuild
        '13 SpecialBuild
        '14 WindowsVersion

        'Primary OperatingSystem                        Microsoft Windows Server 2008 R2

        Try
            Dim dt As DataTable
            dt = OpenDataTable(sCommand, "", -1, False)
            If dt IsNot Nothing Then
                For Each dr As Object In dt.Rows
                    If dr.item("Name") = "Platform" Then
                        ' "86" is tested before "64", so a platform value containing both counts
                        ' as 32bit.
                        If InStr(dr.item("Character_Value"), "86") > 0 Then
                            OSbits = "32bit"
                        ElseIf InStr(dr.item("Character_Value"), "64") > 0 Then
                            OSbits = "64bit"
                        Else
                            OSbits = "" 'unknown
                        End If
                    End If
                    If dr.item("Name") = "WindowsVersion" Then
                        ' The first three characters, for example "6.1", are converted to a Double
                        ' for WindowsVersionToString.
                        OSversion = Me.WindowsVersionToString(Left(dr.item("Character_Value"), 3))
                    End If
                Next


                OSname = OSversion & " " & OSbits
            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        Return OSname
    End Function

    Public Function getNumberOfCPU() As Integer
        ' -1 is returned when no table comes back or the query fails. Otherwise the value is the
        ' Internal_Value of the first row.
        Dim iRetVal As Integer = -1
        Try



            Dim sCommand As String = Config.sql_getNumberOfCPU.ToString

            Dim dt As DataTable
            dt = OpenDataTable(sCommand, "", -1, False)
            If dt IsNot Nothing Then iRetVal = dt.Rows(0).Item("Internal_Value")

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        Return (iRetVal)
    End Function


    Public Function getSqlServiceRunningTime() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim sCommand As String = Config.sql_getSqlServiceRunningTime.ToString

            dt = OpenDataTable(sCommand, "", -1, False)
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        Return dt

    End Function

    Private Enum FilePathChooseMethodEnum
        ChooseFirstFile
        ChooseLastFile
        ChooseNewestFile
    End Enum

    ''' <summary>
    ''' Find the ssms.exe file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFileFullPath(filename As String, FilePathChooseMethod As FilePathChooseMethodEnum) As String
        ' With no match on the PATH, the bare file name is returned, so the shell can still try to
        ' find it when the command is launched.
        Dim sRetval As String = filename

        Try
            'default method is to look at the path environment variable
            Dim foundFiles As String() = findFileInPathEnvironment(filename)
            If foundFiles.Count = 1 Then
                sRetval = foundFiles(0)
                Return sRetval
            End If

            If foundFiles.Count > 1 Then
                Select Case FilePathChooseMethod
                    Case FilePathChooseMethodEnum.ChooseFirstFile
                        sRetval = foundFiles(0)
                    Case FilePathChooseMethodEnum.ChooseLastFile
                        sRetval = foundFiles(foundFiles.Count - 1)
                    Case FilePathChooseMethodEnum.ChooseNewestFile
                        ' ChooseNewestFile compares product major and then minor versions. For
                        ' example, 10.50 and 11.0 give 11.0. When versions are equal, the earlier
                        ' entry on the PATH is kept.
                        Dim iLatestIndex As Integer = 0
                        Dim FI As FileVersionInfo = FileVersionInfo.GetVersionInfo(foundFiles(0))
                        For i As Integer = 1 To foundFiles.Count - 1
                            Dim CurFI As FileVersionInfo = FileVersionInfo.GetVersionInfo(foundFiles(i))
                            If CurFI.ProductMajorPart > FI.ProductMajorPart Or (CurFI.ProductMajorPart = FI.ProductMajorPart And CurFI.ProductMinorPart > FI.ProductMinorPart) Then
                                FI = CurFI
                                iLatestIndex = i
                            End If
                        Next
                        sRetval = foundFiles(iLatestIndex)
                End Select

            End If

        Catch ex As Exception
            ReportError(ex, "sqllib.GetFileFullPath", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        Return sRetval
    End Function

    ''' <summary>
    ''' Returns "" when no server address is set. Otherwise it builds a command line such as
    ''' "&lt;path&gt; -nosplash  -S srv -D db -E". SQL authentication appends -U and -P with the
    ''' stored username and password.
    ''' </summary>
    Public Function getSSMSLaunchString()
        Dim sRetVal As String = ""
        If Me.Settings.Server_Address Is Nothing Then Return sRetVal
        Try
            sRetVal = GetFileFullPath("ssms.exe", FilePathChooseMethodEnum.ChooseNewestFile)
            sRetVal &= " -nosplash "
            With Me.Settings
                sRetVal &= " -S " & .Server_Address
                sRetVal &= " -D " & .Database
                If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows Then
                    sRetVal &= " -E"
                Else
                    sRetVal &= " -U " & .Username & " -P " & .Password
                End If
            End With
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        Return sRetVal
    End Function

    ''' <summary>
    ''' Builds a command line for profiler.exe with slash switches and a fixed template name. It
    ''' returns "" when no server address is set, and follows the same authentication choice as the
    ''' SSMS string.
    ''' </summary>
    Public Function getProfilerLaunchString()
        Dim sRetVal As String = ""
        If Me.Settings.Server_Address Is Nothing Then Return sRetVal
        Try
            sRetVal = GetFileFullPath("profiler.exe", FilePathChooseMethodEnum.ChooseNewestFile)
            With Me.Settings
                sRetVal &= " /S " & .Server_Address
                sRetVal &= " /D " & .Database
                sRetVal &= " /T NonExistingTemplate "
                If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows Then
                    sRetVal &= " /E"
                Else
                    sRetVal &= " /U " & .Username & " /P " & .Password
                End If
            End With
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error)
        End Try
        Return sRetVal
    End Function

    ''' <summary>
    ''' This function is typically used when the SQLCommand produces multiple resultsets (Ex: dbcc sqlperf)
    ''' </summary>
    ''' <param name="SQLText"></param>
    ''' <param name="ReturnTableName"></param>
    ''' <param name="QueryTimeOut"></param>
    ''' <param name="ThrowException"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenDataSet(ByVal SQLText As String,
                            Optional ByVal ReturnTableName As String = "",
                            Optional ByVal QueryTimeOut As Integer = -1,
                            Optional ByVal ThrowException As Boolean = False) As DataSet

        Dim dtSet As New DataSet
        ' Source here is the Source property that SqlLib inherits from Exception. It records the
        ' name of this operation.
        Source = "OpenDataSet"

        If QueryTimeOut = -1 Then
            QueryTimeOut = Me.Settings.QueryTimeout
        End If

        Dim cn As SqlConnection = Me.OpenConnection(True) 'Connect to the correct database,

        Dim cmd As SqlCommand = New SqlCommand(SQLText, cn)
        cmd.CommandTimeout = QueryTimeOut
        ' The command may return several result sets. DataTable.Load reads the current one and
        ' moves the reader to the next, and the reader closes after the last one, which ends the
        ' loop. Tables are named r0, r1 and so on.
        Dim DtRdr As SqlDataReader = cmd.ExecuteReader()    'NextResult
        Dim i As Integer = 0
        While Not DtRdr.IsClosed
            Dim dt As New DataTable
            dt.TableName = "r" & i
            dt.Load(DtRdr)
            dtSet.Tables.Add(dt)
            dt = Nothing 'free memory
            i = i + 1
        End While


        cmd.Dispose()

        Return dtSet

    End Function

    Public Function GetDiskFreeSpace(Optional ByVal specificDrive As String = Nothing) As DataTable
        Dim dt As DataTable = Nothing
        Try
            ' When a drive is given, only the first row whose drive column matches is kept, in a
            ' new table with the same columns. If no row matches, the indexing throws after the
            ' clone, so an empty table with the same columns is returned.
            dt = Me.OpenDataTable("exec master..xp_fixeddrives", "", -1, False)
            If specificDrive IsNot Nothing Then
                Dim aFoundRows As DataRow() = dt.Select("drive='" & specificDrive & "'")
                dt = dt.Clone()
                dt.ImportRow(aFoundRows(0))

            End If
        Catch ex As Exception
            ReportError(ex, "sqlLib.GetDiskFreeSpace", DLLogger.LogSeverity_Enum.LogSeverity_Error)

        End Try
        Return dt
    End Function

#End Region

#Region "GarbageCollection"
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the reference to the thread list is released. Calling Dispose() does not abort any
        ' running thread.
        If disposing Then
            ' code to dispose the managed resources of the class
            ' Config is shared by every instance, so it is kept.
            ThreadCollection = Nothing
        End If
        ' code to dispose the un-managed resources of the class

    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region 'GC

    ''' <summary>
    '''  Implementing ICloneable
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone makes a shallow copy, so reference fields are shared with the original.
        ' Settings is cloned on its own, so changing the clone's connection settings leaves the
        ' original's unchanged.
        Clone = MemberwiseClone()
        CType(Clone, SqlLib).Settings = CType(Me.Settings.Clone, SQLLibConnectionSettings)
    End Function

    ''' <summary>
    ''' Caches query results for one parent SqlLib, using the parent to run the queries.
    ''' </summary>
    Public Class SqlLibCache
        Private _ParentSqlLib As SqlLib
        Private _DatabasesList As StructCacheObject = Nothing
        Private _DatabaseObjectChecksumList As StructCacheObject = Nothing

        Public Function DatabasesList(Optional ByVal ForceCleanCache As Boolean = False, Optional ByVal bIncludeSystemDb As Boolean = True) As DataTable
            ' The list is loaded again when it is empty, when a refresh is forced, or when the
            ' cached system-database flag (stored as "True" or "False") differs from the one
            ' requested. A reload always orders by name.
            If _DatabasesList.DT Is Nothing Or ForceCleanCache Or Not (_DatabasesList.Switch = bIncludeSystemDb.ToString) Then
                DatabasesListSet(bIncludeSystemDb, True)
            End If
            Return _DatabasesList.DT
        End Function

        Public Sub DatabasesListSet(Optional ByVal bIncludeSystemDb As Boolean = True, Optional ByVal orderByName As Boolean = True)
            _DatabasesList.DT = _ParentSqlLib.GetDatabasesList(bIncludeSystemDb, orderByName)
            _DatabasesList.dtInsert = Now
            _DatabasesList.Switch = bIncludeSystemDb.ToString
        End Sub

        ''' <summary>
        ''' Returns the checksum for one database from the second column of its cached rows, loading
        ''' the database's rows if none are cached. Returns 0 if none can be found after one load.
        ''' </summary>
        Public Function DatabaseObjectsChecksum(ByVal WhichDatabase As String) As Long
            Dim lRetVal As Long = 0
            If _DatabaseObjectChecksumList.DT Is Nothing Then
                DatabaseObjectsChecksumSet(WhichDatabase)
            End If
            Dim aFoundRows As DataRow() = _DatabaseObjectChecksumList.DT.Select("Database='" & WhichDatabase & "'")
            If aFoundRows.Length = 0 Then
                DatabaseObjectsChecksumSet(WhichDatabase)
                aFoundRows = _DatabaseObjectChecksumList.DT.Select("Database='" & WhichDatabase & "'")
            End If
            If aFoundRows.Length > 0 Then
                ' Merge adds rows, so a database may have several rows. The last one is taken as
                ' the most recent.
                lRetVal = aFoundRows(aFoundRows.Length - 1).Item(1)
            End If
            Return lRetVal
        End Function

        Public Sub DatabaseObjectsChecksumSet(ByVal WhichDatabase As String)
            Dim dt As DataTable
            Dim sCommand As String = SqlLib.Config.sql_ObjectsChecksum_SqlServer.ToString
            sCommand = Replace(sCommand, "{db_name}", WhichDatabase)
            dt = _ParentSqlLib.OpenDataTable(sCommand, "ObjectsChecksum", -1, False)
            ' Rows for each database are added to one shared table. The first Merge into the new
            ' empty table also brings in the columns.
            If _DatabaseObjectChecksumList.DT Is Nothing Then
                _DatabaseObjectChecksumList.DT = New DataTable
            End If
            _DatabaseObjectChecksumList.DT.Merge(dt)
        End Sub

        Public Sub New(ByVal WhichSqlLib As SqlLib)
            _ParentSqlLib = WhichSqlLib
        End Sub

        ''' <summary>
        ''' The cache entry holds the table, the time it was loaded, a checksum and the option text
        ''' it was loaded with. The entries are fields of this class, so assigning their members
        ''' updates the stored entry directly.
        ''' </summary>
        Public Structure StructCacheObject
            Public DT As DataTable
            Public dtInsert As DateTime
            Public Checksum As Long
            Public Switch As String
        End Structure
    End Class

    ''' <summary>
    ''' The levels are ordered from 0 (disabled) up to 6, following SQL Server versions from 6.5 to
    ''' 2012.
    ''' </summary>
    Public Enum BackwardCompatibility_Enum As Integer
        BackwardCompatibility_Disabled = 0
        BackwardCompatibility_SQLServer65 = 1
        BackwardCompatibility_SQLServer7 = 2
        BackwardCompatibility_SQLServer2000 = 3
        BackwardCompatibility_SQLServer2005 = 4
        BackwardCompatibility_SQLServer2008 = 5
        BackwardCompatibility_SQLServer2012 = 6
    End Enum

    Public Delegate Sub BulkCopyProgressChangedEventHandler(ByVal TableName As String, ByVal RowsCopied As Long, ByVal TotalRows As Long)

    Public Delegate Sub CancelRequestAcceptedEventHandler(ByVal FunctionName As String, ByVal CancelMessage As String)


    Public Enum Connection_Status_Enum As Integer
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
    End Enum

    ''' <summary>
    ''' Each value except ALL_OBJECTS is a single bit, so types can be combined with Or and tested
    ''' with And. ALL_OBJECTS (0) matches no bit, so a search with it applies no type filter.
    ''' CODE_SCRIPT also switches the search to object definitions.
    ''' </summary>
    Public Enum EnumDatabaseObjectInternalType As Integer
        ALL_OBJECTS = 0
        AGGREGATE_FUNCTION = 2
        CHECK_CONSTRAINT = 4
        DEFAULT_CONSTRAINT = 8
        FOREIGN_KEY_CONSTRAINT = 16
        SQL_SCALAR_FUNCTION = 32
        CLR_SCALAR_FUNCTION = 64
        CLR_TABLE_VALUED_FUNCTION = 128
        SQL_INLINE_TABLE_VALUED_FUNCTION = 256
        INTERNAL_TABLE = 512
        SQL_STORED_PROCEDURE = 1024
        CLR_STORED_PROCEDURE = 2048
        PLAN_GUIDE = 4096
        PRIMARY_KEY_CONSTRAINT = 8192
        RULE = 1
        REPLICATION_FILTER_PROCEDURE = 16384
        SYSTEM_TABLE = 32768
        SYNONYM = 65536
        SERVICE_QUEUE = 131072
        CLR_TRIGGER = 262144
        SQL_TABLE_VALUED_FUNCTION = 524288
        SQL_TRIGGER = 1048576
        TABLE_TYPE = 2097152
        USER_TABLE = 4194304
        UNIQUE_CONSTRAINT = 8388608
        VIEW = 16777216
        EXTENDED_STORED_PROCEDURE = 33554432
        DATABASE = 67108864
        SERVER_JOB = 134217728
        SERVER_JOB_STEP = 268435456
        SERVER_USER = 536870912
        CODE_SCRIPT = 1073741824
    End Enum

    Public Enum EnumSQLServerConnectionStringProvider As Integer
        ProviderDotNet = 0
        ProviderOleDb = 1
        ProviderNativeClient9 = 2
        ProviderNativeClient10 = 3
        ProviderNativeClient11 = 4
    End Enum

    ''' <summary>
    ''' Controls where % wildcards are added to the search text in _SearchBuildStringForDatabase.
    ''' </summary>
    Public Enum EnumSearchWildCardSwitch As Integer
        ExactMatch = 0
        Contains = 1
        BeginsWith = 2
        EndsWith = 3
    End Enum

    Public Enum SQLDMO_DBSTATUS_TYPE As Integer
        ''' <summary>
        ''' SQLDMODBStat_All is the bitwise Or of the other non-zero values: 32768 Or 1024 Or 992 =
        ''' 34784. Inaccessible (992) is itself 32 Or 192 Or 256 Or 512.
        ''' </summary>
        SQLDMODBStat_All = 34784
        SQLDMODBStat_EmergencyMode = 32768
        SQLDMODBStat_Inaccessible = 992
        SQLDMODBStat_Loading = 32
        SQLDMODBStat_Normal = 0
        SQLDMODBStat_Offline = 512
        SQLDMODBStat_Recovering = 192
        SQLDMODBStat_Standby = 1024
        SQLDMODBStat_Suspect = 256
    End Enum

    Public Delegate Sub SQLExecutionProgressEventHandler(ByVal Item As Integer, ByVal OutOfItem As Integer, ByVal percent As Integer)

    ''' <summary>
    ''' NotChecked (-1) means no query has run yet. Unknown (0) means a query ran but nothing
    ''' matched.
    ''' </summary>
    Public Enum SQLServerArchitecture_Enum As Integer
        Architecture_NotChecked = -1
        Architecture_Unknown = 0
        Architecture_32Bit = 1
        Architecture_64Bit = 2
    End Enum

    ''' <summary>
    ''' Values are assigned by GetSQLServerVersion from text matches on the edition. Edition_CE has
    ''' a display name but is never assigned there.
    ''' </summary>
    Public Enum SQLServerEdition_Enum As Integer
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
    ''' ServicePack_Unknown (11) is set when the service pack text matches none of RTM or SP1 to
    ''' SP5.
    ''' </summary>
    Public Enum SQLServerServicePack_Enum As Integer
        ServicePack_NotChecked = -1
        ServicePack_RTM = 0
        ServicePack_SP1 = 1
        ServicePack_SP2 = 2
        ServicePack_SP3 = 3
        ServicePack_SP4 = 4
        ServicePack_SP5 = 5
        ServicePack_Unknown = 11
    End Enum

End Class
End Namespace
