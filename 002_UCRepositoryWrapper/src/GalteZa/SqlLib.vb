#Region "Imports"

Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Threading

#End Region

Namespace GalteZa
Partial Public Class SqlLib
    Inherits Exception
    Implements IDisposable
    Implements ICloneable

#Region "Internals/Privates"

    ''' <summary>
    ''' Lookup of database object types read by SearchConvertTypeToString: column 0 holds the type
    ''' code written into the TYPE IN filter and column 2 holds its bit flag, which is tested
    ''' against a combined Long mask. The table is read in place, not copied.
    ''' </summary>
    Friend DTObjectTypes As DataTable

    ''' <summary>
    ''' Threads started elsewhere in the class; _StopAllThreads walks this list by index and aborts
    ''' the ones still alive.
    ''' </summary>
    Private ThreadCollection As List(Of Thread)



#End Region

#Region "Helper Functions"

    ''' <summary>
    ''' Probes the connected server and caches its version, service pack, architecture, edition and
    ''' a display string in the class fields. The whole body is skipped once _SQLServerVersion is no
    ''' longer Version_SQL_Server_NotChecked. Each server type runs its own query from Config and
    ''' parses the first row differently. A positive overrideQueryTimeout replaces
    ''' Settings.QueryTimeout, but only on the SQL Server path. Any exception goes to ReportError
    ''' and leaves whatever fields were already set, including an empty result where Rows(0) fails.
    ''' </summary>
    Private Sub GetSQLServerVersion(Optional overrideQueryTimeout As Integer = -1)
        Try

            If _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_NotChecked Then

                Dim sSQL As String
                Dim timeOut As Integer

                If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

                    sSQL = Config.sql_GetVersion_SQLServer.ToString

                    timeOut = Settings.QueryTimeout
                    If overrideQueryTimeout > 0 Then timeOut = overrideQueryTimeout
                    ' SQL Server is the only branch that uses OpenDataTableAsync with a timeout;
                    ' the other branches call OpenDataTable with -1.
                    Dim SQL_dt As DataTable = OpenDataTableAsync(sSQL, "", timeOut, False)

                    Dim sVersion As String = ""
                    Dim i As Integer = 0

                    ' A Nothing table marks the version Unknown rather than NotChecked, so later
                    ' calls do not query again. The display string is built here because Exit Sub
                    ' skips the common step at the end.
                    If SQL_dt Is Nothing Then
                        MyLogger.WriteToLog("Could not get version back from server " & Settings.Server_Address, DLLogger.LogSeverity_Enum.LogSeverity_Warning, "")
                        _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_Unknown
                        _SQLServerVersionString = convertVersionInfoEnumToString()
                        Exit Sub
                    End If

                    With SQL_dt.Rows(0)
                        _SQLServerVersionString = ""

                        _SQLServerRawVersion = .Item("SQLVersion")

                        sVersion = .Item("SQLVersion")

                        ' Keeps only the text before the first dot as the major number. For
                        ' "10.50.1600.1", InStr gives 3 and Left(...,2) gives "10", which maps to
                        ' Version_SQL_Server_2008; "9.00.5000.00" gives "9" and 2005. A value with
                        ' no dot gives InStr 0, so Left(s,-1) throws and control lands in the
                        ' Catch.
                        i = InStr(sVersion, ".")
                        sVersion = Left(sVersion, i - 1)

                        Select Case sVersion
                            Case "6" : _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_6_5
                            Case "7" : _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_7
                            Case "8" : _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2000
                            Case "9" : _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2005
                            Case "10" : _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2008
                            Case "10.5" : _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2008
                            Case "11" : _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_2012
                            Case Else : _SQLServerVersion = SQLServerVersion_Enum.Version_SQL_Server_Unknown
                        End Select

                        ' Service pack text is matched exactly, so any label outside RTM and SP1
                        ' to SP5 becomes ServicePack_Unknown.
                        Select Case .Item("SQLServicePack")
                            Case "RTM" : _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_RTM
                            Case "SP1" : _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP1
                            Case "SP2" : _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP2
                            Case "SP3" : _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP3
                            Case "SP4" : _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP4
                            Case "SP5" : _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_SP5
                            Case Else : _SQLServerServicePack = SQLServerServicePack_Enum.ServicePack_Unknown
                        End Select

                        sVersion = .Item("SQLEdition")

                        ' Any edition text without "64-bit" is recorded as 32 bit, including text
                        ' that names no architecture at all.
                        If sVersion.Contains("64-bit") Then
                            _SQLServerArchitecture = SQLServerArchitecture_Enum.Architecture_64Bit
                        Else
                            _SQLServerArchitecture = SQLServerArchitecture_Enum.Architecture_32Bit
                        End If

                        ' The first matching word wins, checked in this order, and matching is
                        ' case-sensitive. Text matching none of the words becomes Edition_Unknown.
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

                    ' ############################################################################################################

                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then

                    ' The MySQL branch never sets the service pack, architecture or raw version
                    ' fields, so the display string built at the end uses whatever those fields
                    ' already hold.
                    sSQL = Config.sql_GetVersion_MySQL

                    Dim SQL_dt As DataTable = OpenDataTable(sSQL, "", -1, False)
                    Dim sVersion As String = ""
                    Dim i As Integer = 0

                    ' A Nothing table still moves the version off NotChecked, so the probe is not
                    ' repeated on the next call.
                    If SQL_dt Is Nothing Then
                        _SQLServerVersion = SQLServerVersion_Enum.Version_MYSQL_Unknown
                    Else
                    With SQL_dt.Rows(0)
                        sVersion = .Item("@@VERSION")

                        ' Tests run in order on the leading characters of @@VERSION. "4.1.22"
                        ' gives MYSQL_4 and "5.1.73" gives MYSQL_5_1, while a 5.x other than 5.0
                        ' or 5.1, such as "5.5.62", reaches MYSQL_Unknown.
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

                        ' This is a lower-case, case-sensitive search. When neither word appears,
                        ' the edition field keeps its prior value.
                        If sVersion.Contains("community") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Community
                        ElseIf sVersion.Contains("enterprise") Then
                            _SQLServerEdition = SQLServerEdition_Enum.Edition_Enterprise
                        End If

                        ' This raw banner is later overwritten by the common step at the end,
                        ' which replaces it with the enum-derived text.
                        _SQLServerVersionString = sVersion

                    End With
                    End If

                    ' ############################################################################################################

                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then

                    sSQL = Config.sql_GetVersion_PostgreSQL

                    Dim SQL_dt As DataTable = OpenDataTable(sSQL, "", -1, False)
                    Dim sVersion As String = ""
                    Dim i As Integer = 0

                    If SQL_dt IsNot Nothing Then

                        With SQL_dt.Rows(0)

                            ' "PostgreSQL 9.6.3 on x86_64..." contains "PostgreSQL 9" and maps to
                            ' Version_PostgreSQL_9. A banner such as "PostgreSQL 12.3" matches
                            ' none of the tests and becomes Version_PostgreSQL_Unknown.
                            sVersion = .Item("version")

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
                        _SQLServerVersion = SQLServerVersion_Enum.Version_PostgreSQL_Unknown
                    End If

                    ' ############################################################################################################

                ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then

                    ' The Oracle branch reads the first column of the first row by position rather
                    ' than by name.
                    sSQL = Config.sql_GetVersion_Oracle


                    Dim SQL_dt As DataTable = OpenDataTable(sSQL, "", -1, False)
                    Dim sVersion As String = ""
                    Dim i As Integer = 0

                    If SQL_dt IsNot Nothing Then

                        sVersion = SQL_dt.Rows(0)(0)

                        ' Only a banner containing "Release" is parsed. Otherwise, or when the
                        ' table is Nothing, _SQLServerVersion stays NotChecked and the next call
                        ' queries again. The leading space in each pattern stops " 8." from
                        ' matching inside "18.". For example, "... Release 11.2.0.1.0 ..."
                        ' contains " 11." and maps to 11g.
                        If sVersion.Contains("Release") Then
                            If sVersion.Contains(" 8.") Then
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
                            ' Oracle keeps the raw banner as its display string. Its version
                            ' values have no case in convertEnumToServerVersion, so converting
                            ' them would give "Unchecked".
                            _SQLServerVersionString = sVersion
                        End If
                    End If

                End If

                ' Every server type except Oracle gets its display string rebuilt from the parsed
                ' enums, replacing any raw text set above.
                If Settings.Server_Type <> SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle Then
                    _SQLServerVersionString = convertVersionInfoEnumToString()
                End If

            End If
        Catch ex As Exception
            ' Exceptions are logged and kept as the last exception rather than rethrown, so
            ' callers see only the fields that were set before the failure.
            ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" for any value other than 32 or 64 bit, and convertVersionInfoEnumToString then
    ''' drops that part through RTrim.
    ''' </summary>
    Private Function convertEnumToArchitecture() As String
        Dim sSQLServerArchitecture As String = ""

        Select Case _SQLServerArchitecture
            Case SQLServerArchitecture_Enum.Architecture_32Bit : sSQLServerArchitecture = "32 Bit"
            Case SQLServerArchitecture_Enum.Architecture_64Bit : sSQLServerArchitecture = "64 Bit"
        End Select

        Return sSQLServerArchitecture
    End Function
    ''' <summary>
    ''' Returns "" for ServicePack_Unknown or any unset value, so no service pack text appears in
    ''' the display string.
    ''' </summary>
    Private Function convertEnumToServicePack() As String
        Dim sSQLServerServicePack As String = ""

        Select Case _SQLServerServicePack
            Case SQLServerServicePack_Enum.ServicePack_RTM : sSQLServerServicePack = "RTM"
            Case SQLServerServicePack_Enum.ServicePack_SP1 : sSQLServerServicePack = "SP1"
            Case SQLServerServicePack_Enum.ServicePack_SP2 : sSQLServerServicePack = "SP2"
            Case SQLServerServicePack_Enum.ServicePack_SP3 : sSQLServerServicePack = "SP3"
            Case SQLServerServicePack_Enum.ServicePack_SP4 : sSQLServerServicePack = "SP4"
            Case SQLServerServicePack_Enum.ServicePack_SP5 : sSQLServerServicePack = "SP5"
        End Select

        Return sSQLServerServicePack
    End Function
    ''' <summary>
    ''' Maps the edition enum to its label, or to "" for Edition_Unknown and anything unlisted. The
    ''' caller uses "" to leave out the " Edition" suffix.
    ''' </summary>
    Private Function convertEnumToServerEdition() As String
        Dim sSQLServerEdition As String = ""

        Select Case _SQLServerEdition
            Case SQLServerEdition_Enum.Edition_Beta : sSQLServerEdition = "Beta"
            Case SQLServerEdition_Enum.Edition_Community : sSQLServerEdition = "Community"
            Case SQLServerEdition_Enum.Edition_CE : sSQLServerEdition = "CE"
            Case SQLServerEdition_Enum.Edition_Developer : sSQLServerEdition = "Developer"
            Case SQLServerEdition_Enum.Edition_Enterprise : sSQLServerEdition = "Enterprise"
            Case SQLServerEdition_Enum.Edition_Azure : sSQLServerEdition = "Azure"
            Case SQLServerEdition_Enum.Edition_Express : sSQLServerEdition = "Express"
            Case SQLServerEdition_Enum.Edition_MSDE : sSQLServerEdition = "MSDE"
            Case SQLServerEdition_Enum.Edition_Personal : sSQLServerEdition = "Personal"
            Case SQLServerEdition_Enum.Edition_Standard : sSQLServerEdition = "Standard"
            Case SQLServerEdition_Enum.Edition_Web : sSQLServerEdition = "Web"
            Case SQLServerEdition_Enum.Edition_WorkGroup : sSQLServerEdition = "Workgroup"
        End Select

        Return sSQLServerEdition
    End Function
    ''' <summary>
    ''' Builds the product and version label. NotChecked, every Oracle value and any other unlisted
    ''' value fall through to "Unchecked", and MySQL or PostgreSQL Unknown give the bare product
    ''' name.
    ''' </summary>
    Private Function convertEnumToServerVersion() As String
        Dim sEnum As String = ""

        Select Case _SQLServerVersion
            Case SQLServerVersion_Enum.Version_SQL_Server_6_5 : sEnum += "SQL Server 6.5"
            Case SQLServerVersion_Enum.Version_SQL_Server_7 : sEnum += "SQL Server 7.0"
            Case SQLServerVersion_Enum.Version_SQL_Server_2000 : sEnum += "SQL Server 2000"
            Case SQLServerVersion_Enum.Version_SQL_Server_2005 : sEnum += "SQL Server 2005"
            Case SQLServerVersion_Enum.Version_SQL_Server_2008 : sEnum += "SQL Server 2008"
            Case SQLServerVersion_Enum.Version_SQL_Server_2008 : sEnum += "SQL Server 2008 R2"
            Case SQLServerVersion_Enum.Version_SQL_Server_2012 : sEnum += "SQL Server 2012"
            Case SQLServerVersion_Enum.Version_SQL_Server_Unknown : sEnum += "SQL Server Unknown"

            Case SQLServerVersion_Enum.Version_MYSQL_3 : sEnum += "MySQL 3"
            Case SQLServerVersion_Enum.Version_MYSQL_4 : sEnum += "MySQL 4"
            Case SQLServerVersion_Enum.Version_MYSQL_5 : sEnum += "MySQL 5"
            Case SQLServerVersion_Enum.Version_MYSQL_5_1 : sEnum += "MySQL 5.1"
            Case SQLServerVersion_Enum.Version_MYSQL_6 : sEnum += "MySQL 6"
            Case SQLServerVersion_Enum.Version_MYSQL_7 : sEnum += "MySQL 7"
            Case SQLServerVersion_Enum.Version_MYSQL_Unknown : sEnum += "MySQL"

            Case SQLServerVersion_Enum.Version_PostgreSQL_Unknown : sEnum += "PostgreSQL"
            Case SQLServerVersion_Enum.Version_PostgreSQL_7 : sEnum += "PostgreSQL 7"
            Case SQLServerVersion_Enum.Version_PostgreSQL_8 : sEnum += "PostgreSQL 8"
            Case SQLServerVersion_Enum.Version_PostgreSQL_9 : sEnum += "PostgreSQL 9"
            Case SQLServerVersion_Enum.Version_PostgreSQL_10 : sEnum += "PostgreSQL 10"
            Case SQLServerVersion_Enum.Version_PostgreSQL_Unknown : sEnum += "PostgreSQL"

            Case Else : sEnum += "Unchecked"

        End Select

        Return sEnum
    End Function
    ''' <summary>
    ''' Compares the Double exactly against each known major.minor literal, so only those values map
    ''' to names. Any other value, such as 6.3, gives "Windows 6.3", formatted with the current
    ''' culture's decimal separator.
    ''' </summary>
    Private Function WindowsVersionToString(ByVal v As Double) As String
        Dim s As String = ""

        If v = 5 Then s = "Windows 2000"
        If v = 5.1 Then s = "Windows XP"
        If v = 5.2 Then s = "Windows Server 2003/R2"
        If v = 6 Then s = "Windows Vista/Server 2008"
        If v = 6.1 Then s = "Windows 7/Server 2008 R2"
        If v = 6.2 Then s = "Windows 8/Server 8"

        If s = "" Then s = "Windows " & v.ToString

        Return s
    End Function
    ''' <summary>
    ''' Builds a column definition fragment. It starts with the type from ConvertDataTableTypeToSQL,
    ''' adds " PRIMARY KEY" when the column is Unique, then adds an auto-increment clause for the
    ''' current server type. A unique, auto-incrementing column with seed 1 and step 1 on SQL Server
    ''' ends in " PRIMARY KEY IDENTITY (1,1)". PostgreSQL and Oracle get no auto-increment clause.
    ''' </summary>
    Private Function convertDataColumnToSQL(ByVal dc As DataColumn) As String
        Dim sResult As String = ""

        sResult = ConvertDataTableTypeToSQL(dc.DataType.ToString, dc.MaxLength)

        If dc.Unique Then sResult += " PRIMARY KEY"
        If dc.AutoIncrement Then
            If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                sResult += " IDENTITY (" & dc.AutoIncrementSeed.ToString & "," & dc.AutoIncrementStep.ToString & ")"
            ElseIf Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                sResult += " AUTO_INCREMENT"
            End If
        End If

        Return sResult
    End Function
    ''' <summary>
    ''' Clears ReadOnly on every column of the passed table itself and returns that same instance,
    ''' so its rows can be edited afterwards.
    ''' </summary>
    Private Function makeDatatableWritable(ByVal dt As DataTable) As DataTable

        For Each dc In dt.Columns
            dc.ReadOnly = False
        Next

        Return dt

    End Function
    ''' <summary>
    ''' Joins the version, service pack, architecture, edition and raw version. Each part is
    ''' prefixed by a space that RTrim removes when the part is empty. For SQL Server 2008, RTM, 64
    ''' bit, Standard and raw "10.50.1600.1", the result is "SQL Server 2008 RTM 64 Bit Standard
    ''' Edition (10.50.1600.1)".
    ''' </summary>
    Private Function convertVersionInfoEnumToString() As String

        Dim sResult As String = ""

        sResult += convertEnumToServerVersion()

        sResult += RTrim(" " & convertEnumToServicePack())
        sResult += RTrim(" " & convertEnumToArchitecture())

        If convertEnumToServerEdition() <> "" Then
            sResult += RTrim(" " & convertEnumToServerEdition() & " Edition")
        End If

        ' The parentheses are always appended, so this part is never trimmed away, even when the
        ' raw version is empty.
        sResult += RTrim(" (" & _SQLServerRawVersion & ")")

        Return sResult

    End Function
    ''' <summary>
    ''' Central error sink for the class. The message is prefixed with the local time and tagged
    ''' with the exception source: source "System.Data" gives "[source:SqlLib.System.Data]". It is
    ''' written to MyLogger, or to the console when no logger exists. The exception is then stored
    ''' in _LastException, replacing the previous one.
    ''' </summary>
    Friend Sub ReportError(ByVal ex As Exception, Optional ByVal MoreInfo As String = "", Optional ByVal Severity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Error)

        Dim msg As String = ""

        msg = Now & " - " & ex.Message & " [source:SqlLib"

        If ex.Source = "" Then
            msg += "]"
        Else
            msg += "." & ex.Source & "]"
        End If

        If MyLogger IsNot Nothing Then
            MyLogger.WriteToLog(msg & " " & MoreInfo, Severity, "")
        Else
            Console.WriteLine("{0} {1} {2}", msg, MoreInfo, Severity.ToString)
        End If

        _LastException = ex

    End Sub
    ''' <summary>
    ''' The Try wraps the whole loop, so the first exception, such as a Nothing ThreadCollection or
    ''' a failed Abort, ends the loop and skips the remaining threads. Application.DoEvents around
    ''' each Abort pumps pending UI messages on the calling thread.
    ''' </summary>
    Private Sub _StopAllThreads()

        Dim i As Integer

        Try
            For i = 0 To ThreadCollection.Count - 1
                If ThreadCollection(i).IsAlive Then
                    Application.DoEvents()
                    ThreadCollection(i).Abort()
                    Application.DoEvents()
                End If
            Next

        Catch ex As Exception
            ReportError(ex, "_StopAllThreads")
        End Try

    End Sub

    ''' <summary>
    ''' Fills a search query template for one database. MySQL uses its template unchanged apart from
    ''' the placeholders. SQL Server switches clauses: a mask equal to CODE_SCRIPT alone disables
    ''' the name match with "0=1". Any mask containing the CODE_SCRIPT bit turns the "1=0"
    ''' placeholder into a definition LIKE test, so a mixed mask keeps both tests.
    ''' </summary>
    Private Function _SearchBuildStringForDatabase(ByVal sDatabase As String, ByVal SearchString As String, ByVal MatchType As EnumSearchWildCardSwitch, ByVal ObjectTypesBitwise As Long) As String
        Dim sResult As String = ""

        If Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then

            sResult = Config.sql_SearchString_Template_Basic_MySQL

        Else

            sResult = Config.sql_SearchString_Template_Basic_SQLServer

            If ObjectTypesBitwise = EnumDatabaseObjectInternalType.CODE_SCRIPT Then
                sResult = Replace(sResult, "so.name like '{search_string}'", "0=1")
            End If

            If (ObjectTypesBitwise And EnumDatabaseObjectInternalType.CODE_SCRIPT) > 0 Then
                sResult = Replace(sResult, "1=0", "sm.definition LIKE '{search_string}'")
            End If

        End If

        ' The 1 is Replace's start position, not a count, so every "{db_name}" in the template is
        ' replaced.
        sResult = Replace(sResult, "{db_name}", sDatabase, 1)

        ' Wildcards are added before quotes are doubled. "abc" becomes "abc%" for BeginsWith,
        ' "%abc" for EndsWith and "%abc%" for Contains. Any other match type leaves the text as
        ' typed.
        If MatchType = EnumSearchWildCardSwitch.BeginsWith Then
            SearchString = SearchString & "%"
        End If
        If MatchType = EnumSearchWildCardSwitch.EndsWith Then
            SearchString = "%" & SearchString
        End If
        If MatchType = EnumSearchWildCardSwitch.Contains Then
            SearchString = "%" & SearchString & "%"
        End If

        ' Doubling quotes keeps the value inside its SQL string literal, so o'brien becomes
        ' o''brien.
        SearchString = Replace(SearchString, "'", "''")

        sResult = Replace(sResult, "{search_string}", SearchString)

        ' An empty filter from SearchConvertTypeToString becomes "1=1", so a mask naming no known
        ' type applies no type restriction.
        Dim sObjectTypes As String = SearchConvertTypeToString(ObjectTypesBitwise)
        If sObjectTypes = "" Then sObjectTypes = "1=1"
        sResult = Replace(sResult, "{object_type_filter}", sObjectTypes)

        Return sResult
    End Function
    ''' <summary>
    ''' Walks DTObjectTypes in table order and collects the code in column 0 of each row whose
    ''' column 2 bit is set in the mask. With rows A=1, B=2 and C=4 and a mask of 5, the result is "
    ''' TYPE IN ('A' ,'C') ". No match returns "".
    ''' </summary>
    Private Function SearchConvertTypeToString(ByVal CombinedBitwiseTypes As Long) As String
        'outputs combination of whether view, sproc, function, table...


        Dim dtwork As New DataTable
        Dim lTypeValue As Long
        Dim sTypes As String = ""

        ' This points dtwork at the shared table, so the New DataTable above is discarded and
        ' setting dtwork to Nothing later leaves DTObjectTypes intact.
        dtwork = DTObjectTypes

        With dtwork
            For Each dr As DataRow In dtwork.Rows
                lTypeValue = dr.Item(2)

                If (CombinedBitwiseTypes And lTypeValue) > 0 Then
                    If sTypes = "" Then
                        sTypes += " TYPE IN ('" & dr.Item(0) & "'"
                    Else
                        sTypes += " ,'" & dr.Item(0) & "'"
                    End If

                End If
            Next

            If sTypes <> "" Then sTypes += ") "

        End With

        dtwork = Nothing

        Return sTypes
    End Function
    ''' <summary>
    ''' Makes every column part of the primary key of the passed table, in place. A later row equal
    ''' to an existing one in all columns is then rejected. Assigning the key fails if the table
    ''' already holds such duplicates.
    ''' </summary>
    Private Function MakeDataTableUnique(ByVal inDT As DataTable) As DataTable
        ' Makes all columns inside the datatable primary keys
        ' This is used to detect and remove duplicates

        Dim aPK(0 To inDT.Columns.Count) As DataColumn

        With inDT

            For i As Integer = 0 To .Columns.Count - 1

                aPK(i) = .Columns(i)

            Next

            .PrimaryKey = aPK

        End With

        Return inDT

    End Function
    ''' <summary>
    ''' Works like MakeDataTableUnique but keys only on the named columns, looked up through
    ''' Columns(name). The passed table is changed in place and returned.
    ''' </summary>
    Private Function setDatatablePrimarykey(ByVal inDT As DataTable, ByVal columnNames() As String) As DataTable
        ' Sets the columns as primary key to detect and remove duplicates

        Dim aPK(0 To columnNames.Count) As DataColumn

        With inDT

            For i As Integer = 0 To columnNames.Count - 1

                aPK(i) = .Columns(columnNames(i))
            Next

            .PrimaryKey = aPK

        End With

        Return inDT

    End Function

#End Region

End Class

End Namespace
