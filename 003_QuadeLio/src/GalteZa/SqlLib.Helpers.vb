Imports System.Data.SqlClient
Imports Ascend.Windows.Forms
Imports System.Data.Common


Namespace GalteZa
Partial Public Class SqlLib
    Inherits Exception
    Implements IDisposable
    Implements ICloneable


    '/ object list

    ' thread collection...allows us to keep track of threads for closing/aborting

    '/ Track the last exception d (useful in event handlers?)

    '[this object].logger

    '/ SQL Server information [optional]

    'SQL Templates...distribution



    Private Sub GetSQLServerVersion(Optional ByVal overrideQueryTimeout As Integer = -1)

        ' Reads the server's version, service pack, architecture and edition once, stores them in
        ' the _SQLServer* fields, and builds the display string from them. Each server type has
        ' its own query and its own text matching. Any exception, including a missing column or a
        ' version without a dot, goes to ReportError and leaves the fields as they were set up to
        ' that point.
        Try

            ' The query runs only while the version is still NotChecked. Any value set here,
            ' including Unknown, stops later calls from querying again.
            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then

                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then


                    Dim sSQL As String = Config.sql_GetVersion_SQLServer.ToString
                    Dim qto As Integer = Settings.QueryTimeout
                    ' The default of -1, or any value up to 0, keeps the connection's configured
                    ' timeout. Only a positive override replaces it.
                    If overrideQueryTimeout > 0 Then qto = overrideQueryTimeout


                    Dim dt As DataTable = OpenDataTableAsync(sSQL, "", qto, False)
                    Dim sVersion As String = ""
                    Dim iPos As Integer = 0

                    ' With no table there is nothing to parse. The version becomes Unknown, the
                    ' display string is built from that, and Exit Sub skips the shared rebuild at
                    ' the end of the method.
                    If dt Is Nothing Then
                        MyLogger.WriteToLog("Could not get version back from server " & Settings.Server_Address, DLLogger.LogSeverity_Enum.LogSeverity_Warning, "")
                        _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_Unknown
                        _SQLServerVersionString = convertVersionInfoEnumToString()
                        Exit Sub
                    End If



                    ' Only the first row is read. The query is expected to return the columns
                    ' SQLVersion, SQLServicePack and SQLEdition.
                    With dt.Rows(0)

                        _SQLServerVersionString = ""
                        _SQLServerRawVersion = .Item("SQLVersion")

                        'grab major version
                        sVersion = .Item("SQLVersion")
                        ' The major version is the text before the first dot. For example,
                        ' "11.0.2100.60" gives iPos 3, and Left(..., 2) gives "11", which selects
                        ' SQL Server 2012. With no dot, iPos is 0 and Left gets -1, which raises
                        ' an exception that the outer Catch reports.
                        iPos = InStr(sVersion, ".")
                        sVersion = Left(sVersion, iPos - 1)

                        Select Case sVersion
                            Case "6"
                                _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_6_5
                            Case "7"
                                _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_7
                            Case "8"
                                _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2000
                            Case "9"
                                _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2005
                            Case "10"
                                _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2008
                            Case "10.5"
                                _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2008
                            Case "11"
                                _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2012
                            Case Else
                                _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_Unknown
                        End Select

                        'grab SQL server service pack
                        Select Case .Item("SQLServicePack")

                            Case "RTM"
                                _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_RTM
                            Case "SP1"
                                _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP1
                            Case "SP2"
                                _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP2
                            Case "SP3"
                                _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP3
                            Case "SP4"
                                _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP4
                            Case "SP5"
                                _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP5
                            Case Else
                                _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_Unknown
                        End Select

                        'grab SQL edition and architecture (arch piggybacks on the edition)
                        sVersion = .Item("SQLEdition")
                        ' The architecture comes from the edition text. For example, "Enterprise
                        ' Edition (64-bit)" sets 64-bit here and Enterprise below. Any text
                        ' without "64-bit" counts as 32-bit.
                        If sVersion.Contains("64-bit") Then
                            _SQLServerArchitecture = SQLServerArchitecture_Enum.Architecture_64Bit
                        Else
                            _SQLServerArchitecture = SQLServerArchitecture_Enum.Architecture_32Bit
                        End If


                        ' The tests run in this order and the first match wins. Text that matches
                        ' none of them becomes Edition_Unknown.
                        If sVersion.Contains("Standard") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Standard
                        ElseIf sVersion.Contains("Enterprise") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Enterprise
                        ElseIf sVersion.Contains("Beta") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Beta
                        ElseIf sVersion.Contains("MSDE") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_MSDE
                        ElseIf sVersion.Contains("Personal") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Personal
                        ElseIf sVersion.Contains("Workgroup") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_WorkGroup
                        ElseIf sVersion.Contains("Express") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Express
                        ElseIf sVersion.Contains("Web") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Web
                        ElseIf sVersion.Contains("Developer") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Developer
                        ElseIf sVersion.Contains("Azure") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Azure
                        Else
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Unknown
                        End If

                    End With

                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then

                    Dim sSQL As String = Config.sql_GetVersion_MySQL
                    Dim dt As DataTable = OpenDataTable(sSQL, "", -1, False)
                    Dim sVersion As String = ""
                    Dim iPos As Integer = 0

                    ' This branch reads dt.Rows(0) without first checking dt for Nothing, so a
                    ' failed query ends in the Catch.
                    With dt.Rows(0)

                        sVersion = .Item("@@VERSION")

                        ' The tests compare prefixes of the version text. For example, "5.1.73"
                        ' matches "5.1" and gives MYSQL_5_1, while "5.5.40" matches none of the
                        ' tests and gives MYSQL_Unknown.
                        If Left(sVersion, 1) = "3" Then
                            _SQLServerVersion = SQLServerVersion_Enum.Version_MYSQL_3
                        ElseIf Left(sVersion, 1) = "4" Then
                            _SQLServerVersion = SQLServerVersion_Enum.Version_MYSQL_4
                        ElseIf Left(sVersion, 3) = "5.0" Then
                            _SQLServerVersion = SQLServerVersion_Enum.Version_MYSQL_5
                        ElseIf Left(sVersion, 3) = "5.1" Then
                            _SQLServerVersion = SQLServerVersion_Enum.Version_MYSQL_5_1
                        ElseIf Left(sVersion, 1) = "6" Then
                            _SQLServerVersion = SQLServerVersion_Enum.Version_MYSQL_6
                        ElseIf Left(sVersion, 1) = "7" Then
                            _SQLServerVersion = SQLServerVersion_Enum.Version_MYSQL_7
                        Else
                            _SQLServerVersion = SQLServerVersion_Enum.Version_MYSQL_Unknown
                        End If

                        'grab SQL edition and architecture (arch piggybacks on the edition)
                        If sVersion.Contains("community") Then 'MySQL-5.4.5-0.glibc23"
                            ' The edition changes only when the text contains "community" or
                            ' "enterprise" in lower case. Otherwise the edition field keeps its
                            ' earlier value.
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Community
                        ElseIf sVersion.Contains("enterprise") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Enterprise
                        End If

                        ' This raw text is replaced at the end of the method, because MySQL is not
                        ' Oracle and the string is rebuilt from the enums.
                        _SQLServerVersionString = sVersion

                    End With

                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then

                    Dim sSQL As String = Config.sql_GetVersion_PostgreSQL
                    Dim dt As DataTable = OpenDataTable(sSQL, "", -1, False)
                    Dim sVersion As String = ""
                    Dim iPos As Integer = 0


                    If Not dt Is Nothing Then

                        With dt.Rows(0)

                            sVersion = .Item("version")
                            ' Longer version numbers are tested first. For example, "PostgreSQL
                            ' 10.4 on ..." matches "PostgreSQL 10", and "PostgreSQL 9.6.2" falls
                            ' through to "PostgreSQL 9".
                            If sVersion.Contains("PostgreSQL 10") Then
                                _SQLServerVersion = SQLServerVersion_Enum.Version_PostgreSQL_10
                            ElseIf sVersion.Contains("PostgreSQL 9") Then
                                _SQLServerVersion = SQLServerVersion_Enum.Version_PostgreSQL_9
                            ElseIf sVersion.Contains("PostgreSQL 8") Then
                                _SQLServerVersion = SQLServerVersion_Enum.Version_PostgreSQL_8
                            ElseIf sVersion.Contains("PostgreSQL 7") Then
                                _SQLServerVersion = SQLServerVersion_Enum.Version_PostgreSQL_7
                            Else
                                _SQLServerVersion = SQLServerVersion_Enum.Version_PostgreSQL_Unknown
                            End If

                        End With

                    Else
                        '/ happens if user has connected to a database which can't be viewed
                        _SQLServerVersion = SQLServerVersion_Enum.Version_PostgreSQL_Unknown
                    End If

                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then

                    Dim sSQL As String = Config.sql_GetVersion_Oracle
                    Dim dt As DataTable = OpenDataTable(sSQL, "", -1, False)
                    Dim sVersion As String = ""
                    Dim iPos As Integer = 0


                    If Not dt Is Nothing Then

                        ' Only the first column of the first row is read. The version field is set
                        ' only when that text contains "Release". Otherwise it stays NotChecked
                        ' and the next call queries again.
                        sVersion = dt.Rows(0)(0)
                        If sVersion.Contains("Release") Then

                            ' Banner                                                                    
                            ' -------------------------------------------------------------------------------
                            ' 0  Oracle8i Enterprise Edition Release 8.1.6.0.0 - Production
                            '    PL/SQL Release 8.1.6.0.0 - Production
                            '    CORE    8.1.6.0.0       Production
                            '    TNS for 32-bit Windows: Version 8.1.6.0.0 - Production
                            '    NLSRTL Version 3.4.0.0.0 - Production
                            ' 1  Oracle 9i Enterprise Edition Release 9.0.1.0.0 - Beta
                            '    PL/SQL Release 9.0.1.0.0 - Beta



                            If sVersion.Contains(" 8.") Then
                                ' Each test looks for a space followed by the major number and a
                                ' dot. For example, "Release 9.0.1.0.0" contains " 9." and gives
                                ' 9g.
                                _SQLServerVersion = SQLServerVersion_Enum.Version_Oracle_8g
                            ElseIf sVersion.Contains(" 9.") Then
                                _SQLServerVersion = SQLServerVersion_Enum.Version_Oracle_9g
                            ElseIf sVersion.Contains(" 10.") Then
                                _SQLServerVersion = SQLServerVersion_Enum.Version_Oracle_10g
                            ElseIf sVersion.Contains(" 11.") Then
                                _SQLServerVersion = SQLServerVersion_Enum.Version_Oracle_11g
                            Else
                                _SQLServerVersion = SQLServerVersion_Enum.Version_Oracle_Unknown
                            End If

                            ' For Oracle, the banner text itself is kept as the display string.
                            _SQLServerVersionString = sVersion
                        End If

                    End If


                End If

                ' Every branch except Oracle rebuilds the display string from the enums. Oracle is
                ' skipped because its version values fall into the "Unchecked" case of
                ' convertEnumToServerVersion, which would overwrite the banner.
                If Settings.Server_Type <> SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then _SQLServerVersionString = convertVersionInfoEnumToString()

            End If

        Catch ex As Exception

            ReportError(ex)

        End Try

    End Sub


    'convert arch value to string
    Private Function convertEnumToArchitecture() As String
        ' Any architecture other than 32 or 64 bit, such as NotChecked or Unknown, gives an empty
        ' string. convertVersionInfoEnumToString then adds nothing for it.
        Dim res As String = ""

        Select Case _SQLServerArchitecture

            Case SQLServerArchitecture_Enum.Architecture_32Bit
                res = "32 Bit"
            Case SQLServerArchitecture_Enum.Architecture_64Bit
                res = "64 Bit"

        End Select

        Return res
    End Function

    'convert sp value to string
    Private Function convertEnumToServicePack() As String
        ' RTM and SP1 to SP5 map back to their own text. NotChecked and Unknown give "", so no
        ' service pack appears in the display string.
        Dim res As String = ""

        Select Case _SQLServerServicePack

            Case SQLServerServicePack_Enum.ServicePack_RTM
                res = "RTM"
            Case SQLServerServicePack_Enum.ServicePack_SP1
                res = "SP1"
            Case SQLServerServicePack_Enum.ServicePack_SP2
                res = "SP2"
            Case SQLServerServicePack_Enum.ServicePack_SP3
                res = "SP3"
            Case SQLServerServicePack_Enum.ServicePack_SP4
                res = "SP4"
            Case SQLServerServicePack_Enum.ServicePack_SP5
                res = "SP5"

        End Select

        Return res
    End Function


    'convert edition value to string
    Private Function convertEnumToServerEdition() As String
        ' Unknown and NotChecked give "". The caller uses that empty result to leave out the "
        ' Edition" suffix.
        Dim res As String = ""
        Select Case _SQLServerEdition
            Case SQLServerEdition_Enum.Edition_Beta
                res = "Beta"
            Case SQLServerEdition_Enum.Edition_Community
                res = "Community"
            Case SQLServerEdition_Enum.Edition_CE
                res = "CE"
            Case SQLServerEdition_Enum.Edition_Developer
                res = "Developer"
            Case SQLServerEdition_Enum.Edition_Enterprise
                res = "Enterprise"
            Case SQLServerEdition_Enum.Edition_Azure
                res = "Azure"
            Case SQLServerEdition_Enum.Edition_Express
                res = "Express"
            Case SQLServerEdition_Enum.Edition_MSDE
                res = "MSDE"
            Case SQLServerEdition_Enum.Edition_Personal
                res = "Personal"
            Case SQLServerEdition_Enum.Edition_Standard
                res = "Standard"
            Case SQLServerEdition_Enum.Edition_Web
                res = "Web"
            Case SQLServerEdition_Enum.Edition_WorkGroup
                res = "Workgroup"
        End Select

        Return res
    End Function

    'convert version value to string
    Private Function convertEnumToServerVersion() As String
        ' This maps the SQL Server, MySQL and PostgreSQL version values to their display names.
        ' Every other value, including NotChecked and all Oracle values, gives "Unchecked".
        Dim res As String = ""


        'common
        Select Case _SQLServerVersion
            Case SQLServerVersion_Enum.Version_SQL_Server_6_5
                res += "SQL Server 6.5"
            Case SQLServerVersion_Enum.Version_SQL_Server_7
                res += "SQL Server 7.0"
            Case SQLServerVersion_Enum.Version_SQL_Server_2000
                res += "SQL Server 2000"
            Case SQLServerVersion_Enum.Version_SQL_Server_2005
                res += "SQL Server 2005"
            Case SQLServerVersion_Enum.Version_SQL_Server_2008
                res += "SQL Server 2008"
            Case SQLServerVersion_Enum.Version_SQL_Server_2008 '10.5
                res += "SQL Server 2008 R2"
            Case SQLServerVersion_Enum.Version_SQL_Server_2012
                res += "SQL Server 2012"
            Case SQLServerVersion_Enum.Version_SQL_Server_Unknown
                res += "SQL Server Unknown"

            Case SQLServerVersion_Enum.Version_MYSQL_3
                res += "MySQL 3"
            Case SQLServerVersion_Enum.Version_MYSQL_4
                res += "MySQL 4"
            Case SQLServerVersion_Enum.Version_MYSQL_5
                res += "MySQL 5"
            Case SQLServerVersion_Enum.Version_MYSQL_5_1
                res += "MySQL 5.1"
            Case SQLServerVersion_Enum.Version_MYSQL_6
                res += "MySQL 6"
            Case SQLServerVersion_Enum.Version_MYSQL_7
                res += "MySQL 7"
            Case SQLServerVersion_Enum.Version_MYSQL_Unknown
                res += "MySQL"


            Case SQLServerVersion_Enum.Version_PostgreSQL_Unknown
                res += "PostgreSQL"
            Case SQLServerVersion_Enum.Version_PostgreSQL_7
                res += "PostgreSQL 7"
            Case SQLServerVersion_Enum.Version_PostgreSQL_8
                res += "PostgreSQL 8"
            Case SQLServerVersion_Enum.Version_PostgreSQL_9
                res += "PostgreSQL 9"
            Case SQLServerVersion_Enum.Version_PostgreSQL_10
                res += "PostgreSQL 10"
            Case SQLServerVersion_Enum.Version_PostgreSQL_Unknown
                res += "PostgreSQL"


            Case Else
                res += "Unchecked"
        End Select


        Return res
    End Function


    ''' <summary>
    ''' v must equal one of the listed values exactly. The only caller passes the first three
    ''' characters of the xp_msver WindowsVersion text, so "6.1 (7601)" becomes 6.1 and then
    ''' "Windows 7/Server 2008 R2".
    ''' </summary>
    Private Function WindowsVersionToString(ByVal v As Double) As String
        Dim res As String = ""


        If v = 5.0 Then
            '/ Source: https://msdn.microsoft.com/en-us/library/windows/desktop/ms724832(v=vs.85).aspx
            '/ mustn't change
            res = "Windows 2000"
        End If

        If v = 5.1 Then
            res = "Windows XP"
        End If

        If v = 5.2 Then
            res = "Windows Server 2003/R2"
        End If

        If v = 6 Then
            res = "Windows Vista/Server 2008"
        End If

        If v = 6.1 Then
            res = "Windows 7/Server 2008 R2"
        End If

        If v = 6.2 Then
            res = "Windows 8/Server 8"
        End If

        ' Any version not listed falls back to its number. For example, 6.3 gives "Windows 6.3".
        If res = "" Then res = "Windows " & v.ToString

        Return res
    End Function

    ''' <summary>
    ''' This builds one column's definition for a CREATE TABLE statement. For example, on SQL Server
    ''' a unique auto-increment column with seed 1 and step 1 gives its base type text followed by "
    ''' PRIMARY KEY IDENTITY (1,1)".
    ''' </summary>
    Private Function convertDataColumnToSQL(ByVal dc As DataColumn) As String
        Dim res As String = ""
        '   e.g. ID INT  NOT NULL  IDENTITY  (1 ,1 ) 

        'build base
        res = ConvertDataTableTypeToSQL(dc.DataType.ToString, dc.MaxLength)


        ' Any Unique column is declared as the primary key. More than one unique column would
        ' therefore produce more than one PRIMARY KEY clause.
        If dc.Unique Then
            res += " PRIMARY KEY"
        End If

        If dc.AutoIncrement Then
            ' Only SQL Server and MySQL get an auto-increment clause. For other server types the
            ' column is emitted without one.
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                res += " IDENTITY (" & dc.AutoIncrementSeed.ToString & "," & dc.AutoIncrementStep.ToString & ")"
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                res += " AUTO_INCREMENT"
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' This changes the columns of the table passed in and returns the same instance. getFileStats
    ''' depends on it to write its computed rate columns into rows loaded from a reader.
    ''' </summary>
    Private Function makeDatatableWritable(ByVal dt As DataTable) As DataTable

        'fix to make the dt writeable (in case it's being passed from the reader)
        For Each dc In dt.Columns
            With dc
                .ReadOnly = False
            End With
        Next

        Return dt
    End Function

    ''' <summary>
    ''' The display string is put together in a fixed order: version, service pack, architecture,
    ''' edition and raw version. For example: "SQL Server 2012 SP1 64 Bit Standard Edition
    ''' (11.0.3000.0)".
    ''' </summary>
    Private Function convertVersionInfoEnumToString() As String
        Dim res As String = ""


        res += convertEnumToServerVersion()
        ' RTrim removes the leading space again when the part is empty, so a missing service pack
        ' or architecture adds nothing.
        res += RTrim(" " & convertEnumToServicePack())
        res += RTrim(" " & convertEnumToArchitecture())


        If convertEnumToServerEdition() <> "" Then
            res += RTrim(" " & convertEnumToServerEdition() & " Edition")
        End If

        ' The raw version from the server is appended in parentheses. Only the SQL Server branch
        ' sets it.
        res += (RTrim(" (" & _SQLServerRawVersion & ")"))

        Return res
    End Function


    ''' <summary>
    ''' Every failure path in the class comes here. The error is written to the logger when there is
    ''' one, or to the console when there is not, and the exception is then kept as the last error.
    ''' </summary>
    Friend Sub ReportError(ByVal ex As Exception, Optional ByVal MoreInfo As String = "", Optional Severity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Error)

        Dim s As String = ""


        ' The message starts with the current time and the exception text. For example: "<time> -
        ' Timeout expired [source:SqlLib.<ex.Source>]".
        s = Now & " - " & ex.Message & " [source:SqlLib"

        ' In VB, a Nothing Source also equals "", so a source that is missing and one that is
        ' empty both close the bracket straight away.
        If ex.Source = "" Then
            s += "]"
        Else
            s += "." & ex.Source & "]"
        End If


        If Not MyLogger Is Nothing Then

            MyLogger.WriteToLog(s & " " & MoreInfo, Severity, "")


        Else
            ' Without a logger, the severity is printed as text, because there is no log severity
            ' field to carry it.
            Console.WriteLine(s & " " & MoreInfo & " " & Severity.ToString)
        End If


        ' The exception is stored after logging, so it is available to later callers even when
        ' logging is skipped.
        _LastException = ex

    End Sub

    ''' <summary>
    ''' Only threads in ThreadCollection whose state is exactly Running are aborted. Threads that
    ''' are sleeping, waiting or already finished are left alone.
    ''' </summary>
    Private Sub _StopAllThreads()
        Dim ci As Integer

        Try

            For ci = 0 To ThreadCollection.Count - 1

                If ThreadCollection(ci).ThreadState = Threading.ThreadState.Running Then
                    ' DoEvents is called before and after each abort so that the UI message queue
                    ' is pumped while threads are being stopped.
                    Application.DoEvents()
                    ThreadCollection(ci).Abort()
                    Application.DoEvents()

                End If
            Next

        Catch ex As Exception

            ReportError(ex, "_StopAllThreads") ' (to avoid deadlock)

        End Try


    End Sub


    ''' <summary>
    ''' This fills in a search query template. {db_name}, {search_string} and {object_type_filter}
    ''' are replaced in that order, after the SQL Server placeholders have been changed for code
    ''' searches. MySQL uses its own basic template, and the CODE_SCRIPT handling is skipped for it.
    ''' </summary>
    Private Function _SearchBuildStringForDatabase(ByVal sDatabase As String, ByVal SearchString As String, ByVal MatchType As EnumSearchWildCardSwitch, ByVal ObjectTypesBitwise As Long) As String
        Dim res As String = ""


        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
            res = (Config.sql_SearchString_Template_Basic_MySQL)
        Else
            res = (Config.sql_SearchString_Template_Basic_SQLServer)

            ' When CODE_SCRIPT is the only flag, the object name test becomes always false, so
            ' only matches inside object definitions are returned.
            If ObjectTypesBitwise = EnumDatabaseObjectInternalType.CODE_SCRIPT Then
                '/ Remove object lookup, only filter by SqlDefText in this case
                res = Replace(res, "so.name like '{search_string}'", "0=1")
            End If

            ' When the CODE_SCRIPT bit is set, the always-false "1=0" slot becomes a definition
            ' LIKE test. Its {search_string} is filled in at the later Replace, so this step must
            ' come first.
            If (ObjectTypesBitwise And EnumDatabaseObjectInternalType.CODE_SCRIPT) > 0 Then
                '/ Include SqlDefText search
                res = Replace(res, "1=0", "sm.definition LIKE '{search_string}'")
            End If
        End If

        'replace


        res = Replace(res, "{db_name}", sDatabase)


        'do wildcard
        'append based on type
        If MatchType = EnumSearchWildCardSwitch.BeginsWith Then
            ' The wildcards follow the match type. For example, "abc" gives "abc%" for BeginsWith,
            ' "%abc" for EndsWith and "%abc%" for Contains. ExactMatch leaves it unchanged. Any %
            ' or _ typed by the user still acts as a wildcard.
            SearchString += "%"
        ElseIf MatchType = EnumSearchWildCardSwitch.EndsWith Then
            SearchString = "%" & SearchString
        ElseIf MatchType = EnumSearchWildCardSwitch.Contains Then
            SearchString = "%" & SearchString & "%"
        End If

        ' Single quotes are doubled for the SQL literal. For example, O'Brien becomes O''Brien.
        res = Replace(res, "{search_string}", Replace(SearchString, "'", "''"))


        Dim filter As String = SearchConvertTypeToString(ObjectTypesBitwise)

        ' With no type bits matched, for example with ALL_OBJECTS (0), the filter becomes "1=1"
        ' and every object type is included.
        If filter = "" Then
            filter = "1=1"
        End If

        res = Replace(res, "{object_type_filter}", filter)


        Return res
    End Function

    ''' <summary>
    ''' This turns a combined flag value into a " TYPE IN (...) " clause. Each DTObjectTypes row
    ''' whose flag in column 2 shares a bit with the input adds its type code from column 0. For
    ''' example, two matching rows give " TYPE IN ('&lt;code1&gt;' ,'&lt;code2&gt;') ". If no row
    ''' matches, the result is "".
    ''' </summary>
    Private Function SearchConvertTypeToString(ByVal CombinedBitwiseTypes As Long) As String
        Dim myTable As New DataTable
        Dim tableValue As Long
        Dim res As String = ""

        ' myTable refers to the same table as DTObjectTypes. Setting myTable to Nothing further
        ' down only clears this local reference.
        myTable = DTObjectTypes
        For Each tableRow As DataRow In myTable.Rows
            tableValue = tableRow.Item(2)

            If (CombinedBitwiseTypes And tableValue) > 0 Then
                If res = "" Then
                    res += " TYPE IN ('" & tableRow.Item(0) & "'"
                Else
                    res += " ,'" & tableRow.Item(0) & "'"
                End If
            End If

        Next

        If res <> "" Then
            res += ") "
        End If
        myTable = Nothing

        Return res
    End Function

    ''' <summary>
    ''' Every column of the table passed in becomes part of the primary key, so rows must differ in
    ''' at least one column. Setting PrimaryKey raises an exception if the existing rows are
    ''' duplicated or hold nulls in a key column.
    ''' </summary>
    Private Function MakeDataTableUnique(ByVal inDT As DataTable) As DataTable

        '/ NB - should work for any datatable which meets the following criteria


        Dim theKey(inDT.Columns.Count - 1) As DataColumn
        Dim ci As Integer

        '/ need to populate Key with columns (legacy behaviour)
        For ci = 0 To inDT.Columns.Count - 1
            theKey(ci) = inDT.Columns(ci)
        Next

        inDT.PrimaryKey = theKey


        Return inDT
    End Function

    ''' <summary>
    ''' This sets the primary key of the table passed in from the named columns, in the order given.
    ''' For example, getFileStats passes {"database_name", "file_id"}. The same instance is
    ''' returned.
    ''' </summary>
    Private Function setDatatablePrimarykey(ByVal inDT As DataTable, ByVal columnNames() As String) As DataTable

        '/ NB - should work for any datatable which meets the following criteria


        Dim theKey(columnNames.Count - 1) As DataColumn
        Dim ci As Integer

        With inDT

            '/ need to populate Key with columns (legacy behaviour)
            For ci = 0 To columnNames.Count - 1
                theKey(ci) = inDT.Columns(columnNames(ci))
            Next

            inDT.PrimaryKey = theKey

        End With

        Return inDT
    End Function


End Class
End Namespace
