' Holds the viewer's shared state and its connection, search and display helpers. Main starts
' logging, then the registry, then the license key and the cache, and only then opens the main
' form. LoadSQLSettings builds the connection settings in layers: saved settings first, then
' command-line switches, then a repository server chosen by a /connect GUID. BuildSearchSQL fills
' a SQL template for the current server type, and FillListViewWithSQL shows the resulting rows
' colored by severity and source. GetSources and FillComboWithSources share the cached source list
' in cacheObjects.
Imports GalteZa.DLCoreEngineCs
Imports GalteZa.Interfaces.DLGlobalInterfaces

Module mdlMain

#Region "Global Variables"

    ''' <summary>
    ''' Used only by GetAutoConnectServerAddress, for command-line parsing and the GUID check.
    ''' </summary>
    Private CF As New GalteZa.Common.DLCommonFunctions
    ''' <summary>
    ''' Created when the module starts so that SqlConn and the wrapper can receive the same logger
    ''' instance.
    ''' </summary>
    Public WithEvents MyLogger As New GalteZa.DLLogger
    ''' <summary>
    ''' Stays Nothing until InitReg creates it. InitKey and GetAutoConnectServerAddress both read
    ''' it, so InitReg must run before either of them.
    ''' </summary>
    Private Wrapper As GalteZa.Common.DLProjectWrapper

    ''' <summary>
    ''' Its Settings are filled by LoadSQLSettings. Their Server_Type decides which SQL template
    ''' BuildSearchSQL and GetSources use.
    ''' </summary>
    Public SqlConn As New GalteZa.SqlLib(MyLogger)
    ''' <summary>
    ''' Maps a source name to a row back color for GetColorBySource. A source with no entry keeps
    ''' the item's existing back color.
    ''' </summary>
    Public SourceColor As New Generic.Dictionary(Of String, Color)
    Public IsConnectionOK As Boolean = False
    ''' <summary>
    ''' Holds the last non-null result of the sources query. initCache sets it to an empty table, so
    ''' the first GetSources call runs the query.
    ''' </summary>
    Public cacheObjects As DataTable
    ''' <summary>
    ''' Set in InitReg and cleared by LoadSQLSettings once the first-run reset is done.
    ''' bFirstRunBehavior keeps the value from startup after that.
    ''' </summary>
    Public IsFirstRun As Boolean
    Public bFirstRunBehavior As Boolean

#End Region

    Public WithEvents regData As DLRegData

    ''' <summary>
    ''' Loads the key file from the application folder. If the key is invalid, the reason goes into
    ''' RegistrationComments. If the reason mentions "denied" in any letter case, the program starts
    ''' a new elevated copy of itself and exits with code 1, so the non-elevated instance never goes
    ''' on.
    ''' </summary>
    Public Sub InitKey()

        Dim kh As New GalteZa.DLCoreEngineCs.DLKeyHandler
        kh.PW = Wrapper

        kh.Product = GalteZa.Common.DLProductInfo.ProductsEnum.DbLogViewer
        kh.keyPath = Application.StartupPath
        regData = kh.LoadKey()

        If regData.IsValid = False Then
            regData.RegistrationComments = kh.InvalidKeyReason
            If kh.InvalidKeyReason.ToLower.Contains("denied") Then
                MyLogger.WriteToLog("Re-running as Administrator", GalteZa.DLLogger.LogSeverity_Enum.Warning)

                Dim psProcessStart As New ProcessStartInfo(Application.ExecutablePath)
                ' Shell execute is required for the "runas" verb to request elevation.
                psProcessStart.UseShellExecute = True
                psProcessStart.Verb = "runas"
                System.Diagnostics.Process.Start(psProcessStart)
                Environment.Exit(1)
            End If
        End If
    End Sub

    Public TrialExpiresInDays As Integer = -1

    Public Reg As New GalteZa.DLRegistry

    Public Sub InitReg()
        If Wrapper Is Nothing Then Wrapper = New GalteZa.Common.DLProjectWrapper(MyLogger)

        ' Replaces the default registry object with the one the wrapper opens for this product and
        ' executable.
        Reg = Wrapper.InitReg(Application.ProductName, Application.ExecutablePath)
        ' The flag is true when the stored value does not convert to True. After LoadSQLSettings
        ' writes "1", CBool gives True, so every later start sees IsFirstRun as False.
        IsFirstRun = Not CBool(Reg.GetValue("IsFirstRun"))
        bFirstRunBehavior = IsFirstRun

    End Sub

    ''' <summary>
    ''' Builds the text "name.message", using ex.Source when no name is given, and adds extraInfo on
    ''' a new line. For example, sName "Load" and message "Timeout" give "Load.Timeout". The logger
    ''' always receives ex.Source as its source argument. Any exception raised while reporting is
    ''' written to the console, so this routine never throws.
    ''' </summary>
    Public Sub ReportError(ex As Exception, Optional ByVal sName As String = "", Optional overrideDefaultSeverity _
                           As GalteZa.DLLogger.LogSeverity_Enum = GalteZa.DLLogger.LogSeverity_Enum.Critical,
                           Optional ByVal includeMsgBox As Boolean = False, Optional ByVal extraInfo As String = Nothing)
        Try


            Dim s As String = ""

            If sName = "" Then sName = ex.Source

            If sName <> "" Then s = s + sName + "."

            s = s + ex.Message

            If extraInfo IsNot Nothing Then s = s + vbCrLf + extraInfo

            MyLogger.WriteToLog(s, overrideDefaultSeverity, ex.Source)

            If includeMsgBox Then
                MsgBox(s, MsgBoxStyle.Critical)
            End If

        Catch loggingError As Exception
            Console.WriteLine(loggingError)
        End Try
    End Sub
    Public Sub ShowMessageBox(ByVal stMessage As String)
        System.Windows.Forms.MessageBox.Show(stMessage)
    End Sub

    ''' <summary>
    ''' Paired with _HideHourglass around the sources query in GetSources.
    ''' </summary>
    Private Sub _ShowHourglass()
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Private Sub _HideHourglass()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns Nothing when no argument starts with the flag, "" when the flag appears alone, and
    ''' otherwise the text after the flag and one separator character. For example, "/server=db1"
    ''' with "/server" gives Remove(0, 8) = "db1". Matching is by case-insensitive prefix, and the
    ''' loop does not stop at the first match, so the last matching argument wins.
    ''' </summary>
    Public Function ParseCommandLineArgs(ByVal inputArgument As String) As String
        Dim result As String = Nothing

        For Each sArg In My.Application.CommandLineArgs

            If sArg.ToLower.StartsWith(LCase(inputArgument)) Then

                ' The flag plus one separator character is the shortest argument that can carry a
                ' value. Anything that long or shorter counts as a bare flag.
                If sArg.Length > inputArgument.Length + 1 Then
                    'ex. /server=123 would mean inputArgument > /server, then strip out everything but 123
                    result = sArg.Remove(0, inputArgument.Length + 1)
                Else
                    'flag is just in command line as /someflag
                    result = ""
                End If
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns True only when the connection is online and the log table exists. If an exception
    ''' occurs it is reported and the function falls through to the default False. Later sources
    ''' override earlier ones: saved settings, then command-line switches, then an auto-connect
    ''' repository server.
    ''' </summary>
    Public Function LoadSQLSettings() As Boolean
        Try

            ' On first run the saved server, database and credentials are wiped and IsFirstRun is
            ' written to the registry, so the next InitReg reads it as not first run.
            If IsFirstRun Then
                'first run, reset my default to no server/db
                WriteDebug("Resetting configuration", GalteZa.DLLogger.LogSeverity_Enum.Highlight)
                My.Settings.Conn_Server = ""
                My.Settings.Conn_Database = ""
                My.Settings.Conn_Password = ""
                My.Settings.Conn_Username = ""
                My.Settings.Save()

                Reg.SetValue("IsFirstRun", 1, Microsoft.Win32.RegistryValueKind.String)
                IsFirstRun = False
            End If


            With SqlConn.Settings
                .Server_Type = My.Settings.Conn_Server_Type
                .Authentication_Type = My.Settings.Conn_AuthMode
                .Server_Address = My.Settings.Conn_Server
                ' Val reads the leading digits and ignores the rest. "1433x" becomes 1433, and an
                ' empty string becomes 0.
                .Server_Port = CInt(Val(My.Settings.Conn_Port))
                .Username = My.Settings.Conn_Username
                .Password = My.Settings.Conn_Password
                .Database = My.Settings.Conn_Database
                .AsyncConnection = True
                .ConnectionTimeout = 60
                .QueryTimeout = My.Settings.SearchTimeout

                ' A bare switch such as "/server" returns "" rather than Nothing, so it still
                ' overrides the saved value with an empty string.
                If ParseCommandLineArgs("/server") IsNot Nothing _
                Then .Server_Address = ParseCommandLineArgs("/server")
                If ParseCommandLineArgs("/database") IsNot Nothing _
                Then .Database = ParseCommandLineArgs("/database")
                If ParseCommandLineArgs("/username") IsNot Nothing _
                Then .Username = ParseCommandLineArgs("/username")
                If ParseCommandLineArgs("/password") IsNot Nothing _
                Then .Password = ParseCommandLineArgs("/password")
                ' Only the presence of /trusted matters here. Any value after it is ignored.
                If ParseCommandLineArgs("/trusted") IsNot Nothing _
                Then .Authentication_Type = GalteZa.SQLLibConnectionSettings.Authentication_Type_Enum.Trusted

                'check for server address information on the registry and override with those settings if available
                Dim svr As IRepositoryServer = GetAutoConnectServerAddress()
                ' A resolved repository server replaces the server type, address, database,
                ' credentials and authentication mode all together.
                If svr.serverAddress IsNot Nothing Then
                    .Server_Type = svr.serverType
                    .Server_Address = svr.serverAddress
                    .Database = svr.defaultDatabase
                    .Username = svr.username
                    .Password = svr.password
                    .Authentication_Type = svr.AuthenticationType
                End If

            End With

            Return ValidateConnectionAndLogTable(SqlConn).TableExists

        Catch ex As Exception
            ReportError(ex)
        End Try
    End Function

    Public Structure StructConnectionStatusAndTableExists
        Public TableExists As Boolean
        Public ConnectionStatus As GalteZa.SqlLib.Connection_Status_Enum
    End Structure

    ''' <summary>
    ''' connStatus starts at TestFailure, so an exception before the status is known still reports a
    ''' failure. The table check runs only when the status is online.
    ''' </summary>
    Public Function ValidateConnectionAndLogTable(sql_control As GalteZa.SqlLib) As StructConnectionStatusAndTableExists
        Dim connStatus As GalteZa.SqlLib.Connection_Status_Enum = GalteZa.SqlLib.Connection_Status_Enum.TestFailure
        Dim bRes_Table As Boolean = False
        Try
            With sql_control
                connStatus = .ValidateConnectionStatus()
                If connStatus = GalteZa.SqlLib.Connection_Status_Enum.Connection_Status_Online Then
                    bRes_Table = .ObjectExists("tbllog")
                End If
            End With

        Catch ex As Exception
            ReportError(ex)
        End Try

        Dim oResult As New StructConnectionStatusAndTableExists
        oResult.TableExists = bRes_Table
        oResult.ConnectionStatus = connStatus

        Return oResult
    End Function

    ''' <summary>
    ''' Walks from the selected item (or from the last item for Up and the first item otherwise,
    ''' when nothing is selected) and stops at the first item whose fore color, or back color when
    ''' IsBackColor is set, equals TheColor. It moves that item into the selection and scrolls to
    ''' it. For example, with item 5 selected, Down, and the color at item 9, item 5 is deselected
    ''' and item 9 is selected. When nothing matches, the selection is left as it was.
    ''' </summary>
    Public Sub ListViewNavigateToColor(ByVal LV As ListView, ByVal TheColor As Color,
      ByVal Direction As Direction_Enum, Optional ByVal IsBackColor As Boolean = False) 'default to forecolor
        Dim bFound As Boolean = False

        Try

            Dim sSelectedItem As ListViewItem
            Dim sITemColor As Color
            If LV.SelectedItems.Count > 0 Then
                sSelectedItem = LV.SelectedItems.Item(0)
            Else
                If Direction = Direction_Enum.Up Then
                    sSelectedItem = LV.Items.Item(LV.Items.Count - 1)
                Else
                    sSelectedItem = LV.Items.Item(0)
                End If
            End If

            ' The index moves before the first comparison, so the starting item itself is never
            ' matched.
            Dim LVIndex As Integer = sSelectedItem.Index


            Do Until bFound
                ' Only Up walks backwards. Down, Left and Right all walk forwards.
                If Direction = Direction_Enum.Up Then
                    LVIndex -= 1
                    If LVIndex < 0 Then Exit Do
                Else
                    LVIndex += 1
                    If LVIndex >= LV.Items.Count Then Exit Do
                End If

                If IsBackColor = False Then
                    sITemColor = LV.Items.Item(LVIndex).ForeColor
                Else
                    sITemColor = LV.Items.Item(LVIndex).BackColor
                End If

                If sITemColor = TheColor Then
                    sSelectedItem.Selected = False
                    LV.Items.Item(LVIndex).Selected = True
                    LV.Items.Item(LVIndex).EnsureVisible()
                    bFound = True
                End If

            Loop

        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub

    Enum Direction_Enum
        Up = 1
        Down = 2
        Left = 3
        Right = 4
    End Enum
    ''' <summary>
    ''' Removes the first span running from SectionBegin through the end of the next SectionEnd. If
    ''' RemoveExtraLines is set, one carriage return right after the span is removed too. InStr is
    ''' 1-based, so lCutStart - 1 is the 0-based index for Remove. Example: "ab[cd]ef" with "[" and
    ''' "]" gives start 3, end 6, and removes 4 characters from index 2, leaving "abef". If
    ''' SectionBegin is absent, or SectionEnd is not found after it, the string is returned
    ''' unchanged.
    ''' </summary>
    Public Function CutStringSection(InString As String, SectionBegin As String, SectionEnd As String,
                                     Optional RemoveExtraLines As Boolean = True) As String
        Dim lCutStart As Integer
        Dim lCutEnd As Integer
        Dim iExtra As Integer

        Dim result As String = InString
        lCutStart = InStr(InString, SectionBegin)

        lCutEnd = 0
        iExtra = 0

        If lCutStart > 0 Then
            lCutEnd = InStr(lCutStart, result, SectionEnd)

            If (RemoveExtraLines And
              (Mid(result, lCutEnd + Len(SectionEnd), 1)) = vbCr) Then iExtra = 1

            If lCutEnd > lCutStart Then
                result = result.Remove(lCutStart - 1, lCutEnd - lCutStart + Len(SectionEnd) + iExtra)
            End If

        End If

        Return result
    End Function

    ''' <summary>
    ''' Fills a SQL template held in settings. #!#3 is the row limit, #!#2 the table source and #!#4
    ''' the sort direction. Each filter sits between "//name" and "\\name". An active filter turns
    ''' its opening marker into "WHERE " for the first active filter and "AND " for later ones,
    ''' fills its empty placeholder predicate, and drops the closing marker. An inactive filter is
    ''' cut out entirely. Example: message "fail" plus severities "2,3" gives "WHERE [message] LIKE
    ''' '%fail%' ... AND [severity] IN (2,3)".
    ''' </summary>
    Public Function BuildSearchSQL(bFilterMessage As Boolean, FilterMessage As String,
                                   bFilterSource As Boolean, FilterSource As String,
                                   bFilterSeverity As Boolean, SeverityList As String,
                                   Optional bFilterDate As Boolean = False,
                                   Optional dtFilterDateFrom As Date = Nothing, Optional dtFilterDateTo As Date = Nothing,
                                   Optional IncludeArchiveResults As Boolean = False, Optional SortDESC As Boolean = False) As String
        Dim sColMessage As String = ""
        Dim sColSeverity As String = ""
        Dim sColSource As String = ""
        Dim sColDate As String = ""

        Dim iFilterCount As Integer = 0
        Dim sSearch As String = ""

        ' The server type chooses both the template and the column text that the placeholder
        ' predicates must match exactly. Bracket quoting is used only for SQL Server.
        If SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            sSearch = My.Settings.SQL_Search

            sColMessage = "[message]"
            sColSeverity = "[severity]"
            sColSource = "[source]"
            sColDate = "[log_date]"

        ElseIf SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then

            sSearch = My.Settings.SQL_Search_MySQL

            sColMessage = "message"
            sColSeverity = "severity"
            sColSource = "source"
            sColDate = "log_date"
        ElseIf SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
            sSearch = My.Settings.SQL_Search_PostgreSQL

            sColMessage = "message"
            sColSeverity = "severity"
            sColSource = "source"
            sColDate = "log_date"
        End If

        sSearch = Replace(sSearch, "#!#3", My.Settings.Search_MaximumLines + 1) 'actually set limit to +1 from maxlines to show "Showing x of x.."

        If Not IncludeArchiveResults Then
            sSearch = Replace(sSearch, "#!#2", My.Settings.LogTable)
        Else
            ' The archive search swaps the table for a UNION ALL of the live and archive tables.
            ' The union is aliased with the live table's name, so the column references in the
            ' template still resolve.
            sSearch = Replace(sSearch, "#!#2", "(SELECT * FROM " + My.Settings.LogTable + " (nolock)" +
                                    " UNION ALL SELECT * from " + My.Settings.LogArchiveTable + ") " +
                                    My.Settings.LogTable + " ")

            ' The (nolock) hint is SQL Server syntax. For other servers it is removed, and every
            ' occurrence of the log table name is lower-cased.
            If SqlConn.Settings.Server_Type <> GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                'if not an MS server, remove the NOLOCK
                sSearch = Replace(sSearch, "(nolock)", "")
                sSearch = sSearch.Replace(My.Settings.LogTable, My.Settings.LogTable.ToLower)

            End If
        End If

        Dim sTypeOfJoin As String = "WHERE "

        If bFilterMessage And FilterMessage <> "" Then
            iFilterCount += 1
            sSearch = Replace(sSearch, "//message", sTypeOfJoin)
            ' The placeholder "LIKE '%%'" becomes a contains match on the escaped text.
            sSearch = Replace(sSearch, sColMessage + " LIKE '%%'", sColMessage + " LIKE '%" + EscapeSqlLiteral(FilterMessage) + "%'")

            sSearch = Replace(sSearch, "\\message", "")
            sTypeOfJoin = "AND "

        Else
            sSearch = CutStringSection(sSearch, "//message", "\\message")

        End If

        ' "<All>" is the entry FillComboWithSources can add at the top of the list, and it is
        ' treated as no source filter.
        If bFilterSource And FilterSource <> "" And FilterSource <> "<All>" Then
            iFilterCount += 1
            sSearch = Replace(sSearch, "//source", sTypeOfJoin)
            sSearch = Replace(sSearch, sColSource + " = ''", sColSource + " = '" + EscapeSqlLiteral(FilterSource) + "'")

            sSearch = Replace(sSearch, "\\source", "")
            sTypeOfJoin = "AND "
        Else
            sSearch = CutStringSection(sSearch, "//source", "\\source")
        End If

        If bFilterSeverity And SeverityList <> "" Then
            iFilterCount += 1
            sSearch = Replace(sSearch, "//severity", sTypeOfJoin)
            ' SeverityList goes in exactly as given between the parentheses. For example, "1,3"
            ' gives "IN (1,3)".
            sSearch = Replace(sSearch, sColSeverity + " IN ()", sColSeverity + " IN (" + SeverityList + ")")

            sSearch = Replace(sSearch, "\\severity", "")
            sTypeOfJoin = "AND "
        Else
            sSearch = CutStringSection(sSearch, "//severity", "\\severity")
        End If

        ' The date filter applies only when the end is strictly later than the start, so equal
        ' dates drop the section. Both bounds use a 24-hour format.
        If bFilterDate And dtFilterDateTo > dtFilterDateFrom Then
            iFilterCount += 1
            sSearch = Replace(sSearch, "//log_date", sTypeOfJoin)
            sSearch = Replace(sSearch, sColDate + " BETWEEN ()", sColDate + " BETWEEN '" +
                              Format(dtFilterDateFrom, "yyyy-MM-dd HH:mm:ss") + "' AND '" +
                              Format(dtFilterDateTo, "yyyy-MM-dd HH:mm:ss") + "'")
            sSearch = Replace(sSearch, "\\log_date", "")
            sTypeOfJoin = "AND "
        Else
            sSearch = CutStringSection(sSearch, "//log_date", "\\log_date")
        End If

        ' With SortDESC off, the marker is simply removed.
        If SortDESC Then
            sSearch = Replace(sSearch, "#!#4", "DESC")
        Else
            sSearch = Replace(sSearch, "#!#4", "")
        End If

        Return sSearch
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value stays inside a quoted literal: O'Brien becomes O''Brien.
    ''' For MySQL, backslashes are also doubled because MySQL treats a backslash as an escape
    ''' character in string literals. Nothing is returned as Nothing.
    ''' </summary>
    Friend Function EscapeSqlLiteral(ByVal value As String) As String
        If value Is Nothing Then Return value
        Dim escaped As String = value.Replace("'", "''")
        If SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
            escaped = escaped.Replace("\", "\\")
        End If
        Return escaped
    End Function

    ''' <summary>
    ''' Columns 0 to 3 of each row become the item text and three subitems, and the "Severity" and
    ''' "Source" columns set the colors. Every item goes into group 0, so when bClearExisting is
    ''' False the list must already have a group. When there are more rows than MaximumLines, the
    ''' leading rows are skipped. For example, 501 rows with a limit of 500 give a cut-off of 1, so
    ''' rows 1 to 500 are shown. Returns True on success and rethrows on failure.
    ''' </summary>
    Public Function FillListViewWithSQL(LV As ListView, _DT As DataTable, MaximumLines As Long,
      bClearExisting As Boolean, Optional bAutoScroll As Boolean = False, Optional bIsPreview As Boolean = False,
                                        Optional ByVal DefaultGroupName As String = "Default",
                                        Optional ByVal IncludeRowsInGroupName As Boolean = True
                                        ) As Boolean

        Dim lvItem As ListViewItem = Nothing
        Dim iStartLine As Long = MaximumLines
        Dim sSource As String = ""
        Dim iCutOff As Integer = 0
        Dim lvGroup As New ListViewGroup()
        Dim k As Integer = 0

        Try
            With LV
                If bClearExisting Then
                    .Items.Clear()
                    .Groups.Clear()

                    lvGroup.Name = "grp"
                    .Groups.Add(lvGroup)

                End If

                If DefaultGroupName <> "" Then .Groups.Item(0).Header = DefaultGroupName

                ' Prefixes the row count, for example "(12) Default". The cut-off branch below
                ' replaces this header.
                If IncludeRowsInGroupName Then .Groups.Item(0).Header = "(" & _DT.Rows.Count & ") " + .Groups.Item(0).Header

                If _DT.Rows.Count > MaximumLines Then
                    If iStartLine = 0 Then iStartLine = _DT.Rows.Count 'show all number of rows


                    iCutOff = _DT.Rows.Count - MaximumLines

                    lvGroup.Name = "grp"
                    lvGroup.Header = "Showing only " + MaximumLines.ToString + " search results, consider narrowing your search."
                    ' Replaces group 0 with a group whose header warns that the results were
                    ' truncated.
                    .Groups.Item(0) = lvGroup

                End If

                'add new ones
                For k = iCutOff To _DT.Rows.Count - 1


                    lvItem = .Items.Add(_DT.Rows(k).Item(0).ToString)
                    lvItem.Group = .Groups.Item(0)
                    lvItem.SubItems.Add(_DT.Rows(k).Item(1).ToString)
                    lvItem.SubItems.Add(_DT.Rows(k).Item(2).ToString)
                    lvItem.SubItems.Add(_DT.Rows(k).Item(3).ToString)

                    lvItem.ForeColor = GetColorBySeverity(_DT.Rows(k).Item("Severity"))

                    If Not IsDBNull(_DT.Rows(k).Item("Source")) Then
                        sSource = CStr(_DT.Rows(k).Item("Source"))
                    Else
                        sSource = "N/A"
                    End If

                    ' A source color overrides the default back color, and preview mode then
                    ' overrides both.
                    lvItem.BackColor = GetColorBySource(sSource, lvItem.BackColor)

                    If bIsPreview Then lvItem.BackColor = Color.WhiteSmoke

                    ' Lets the UI handle messages every 100 rows, so long fills do not freeze the
                    ' window.
                    If k Mod 100 = 0 Then Application.DoEvents()
                Next

                ' Scrolls to the last row added, which is the newest one when rows arrive in
                ' ascending order.
                If lvItem IsNot Nothing And bAutoScroll Then
                    Application.DoEvents()
                    .Refresh()
                    .TopItem = lvItem
                    lvItem.EnsureVisible()
                End If

                ' Keeps the list within the real-time row cap by trimming from the top.
                If .Items.Count > My.Settings.RealTimeListViewMaxRows Then
                    CleanupListViewMaxRows(LV)
                End If

                .Columns(3).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            End With

        Catch ex As Exception
            ReportError(ex)
            lvGroup = Nothing
            ' Rethrows after logging, so the caller sees the failure as well.
            Throw ex
        End Try

        lvGroup = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Removes the surplus items from the top. For example, with a cap of 1000 and 1200 items,
    ''' index 0 is removed 200 times. BeginUpdate and EndUpdate suppress redrawing while that
    ''' happens.
    ''' </summary>
    Public Sub CleanupListViewMaxRows(LV As ListView)
        With LV
            If .Items.Count > My.Settings.RealTimeListViewMaxRows Then
                Dim iStart As Integer = .Items.Count - My.Settings.RealTimeListViewMaxRows
                .BeginUpdate()
                For k = 1 To iStart
                    .Items.RemoveAt(0)
                Next
                .EndUpdate()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Severities 0 to 3 map to green, blue, brown and red. Any other value is shown in black.
    ''' </summary>
    Public Function GetColorBySeverity(Severity As Integer) As Color
        Select Case Severity
            Case 0
                Return Color.Green
            Case 1
                Return Color.Blue
            Case 2
                Return Color.Brown
            Case 3
                Return Color.Red
            Case Else
                Return Color.Black
        End Select
    End Function

    Public Function GetColorBySource(SourceName As String, DefaultColor As Color) As Color

        If SourceColor.ContainsKey(SourceName) Then
            Return SourceColor(key:=SourceName)
        Else
            Return DefaultColor
        End If

    End Function

    ''' <summary>
    ''' Returns the cached table when no refresh is forced and the cache has rows. The cache is not
    ''' keyed by DaysBack, so a cached result is reused whatever DaysBack is passed. Otherwise it
    ''' runs the sources query for the current server type, with %1 replaced by the day count, and
    ''' -1 means the DaysBackDefault setting. Errors are logged and the function returns Nothing.
    ''' </summary>
    Public Function GetSources(Optional DaysBack As Integer = -1, Optional forceRefresh As Boolean = False) As DataTable
        Dim _DT As DataTable = Nothing
        'If not forced to refresh and cache exists, use it!
        If forceRefresh = False AndAlso cacheObjects IsNot Nothing AndAlso (cacheObjects.Rows.Count > 0) Then
            _DT = cacheObjects
        Else
            _ShowHourglass()

            Try
                If DaysBack = -1 Then DaysBack = My.Settings.DaysBackDefault

                Dim sSql As String = ""

                If SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then

                    sSql = Replace(My.Settings.SQL_GetSources, "%1", DaysBack.ToString)
                ElseIf SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then

                    sSql = Replace(My.Settings.SQL_GetSources_MySQL, "%1", DaysBack.ToString)
                ElseIf SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then

                    sSql = Replace(My.Settings.SQL_GetSources_PostgreSQL, "%1", DaysBack.ToString)
                End If

                Application.DoEvents()

                _DT = SqlConn.OpenDataTable(sSql, "", 60)
                ' A null result leaves the previous cache in place.
                If _DT IsNot Nothing Then cacheObjects = _DT

                If DaysBack = -1 Then DaysBack = My.Settings.DaysBackDefault
                _HideHourglass()
                Return _DT

            Catch ex As Exception
                MyLogger.WriteToLog(ex.Message, GalteZa.DLLogger.LogSeverity_Enum.Critical)
            End Try

            _HideHourglass()
        End If

        Return _DT
    End Function


    ''' <summary>
    ''' Always asks for 30 days of sources. Null sources are skipped, and "&lt;All&gt;" comes first
    ''' when it is requested. Selecting items(0) throws when the list is empty, and that exception
    ''' is caught and reported.
    ''' </summary>
    Public Sub FillComboWithSources(MyCombo As ComboBox, bIncludeAll As Boolean, Optional forceRefresh As Boolean = False)

        Try
            Dim _DT As DataTable = GetSources(DaysBack:=30, forceRefresh:=forceRefresh)
            Dim iList As Integer = 0
            With MyCombo
                .Items.Clear()
                If bIncludeAll Then .Items.Add("<All>")
                For iList = 0 To _DT.Rows.Count - 1
                    If Not IsDBNull(_DT.Rows(iList).Item("Source")) Then .Items.Add(_DT.Rows(iList).Item("Source"))
                Next
                .Text = CStr(.Items(0))
            End With
        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub

    Public Sub InitLog()

        With MyLogger
            .Default_Severity = GalteZa.DLLogger.LogSeverity_Enum.Success
            ' Log destinations are flag values added together, so messages go to the console, the
            ' screen and the file.
            .LogType = GalteZa.DLLogger.LogDataType_Enum.LogToConsole +
              GalteZa.DLLogger.LogDataType_Enum.LogToScreen +
              GalteZa.DLLogger.LogDataType_Enum.LogToFile
            ' The file name is the product name with spaces removed, for example "Db Log Viewer"
            ' becomes "DbLogViewer.log".
            .logFilename = Replace(Application.ProductName, " ", "") + ".log"
            .logfileMaxSizeK = 2048
            .WriteToLog("Log Initilized", GalteZa.DLLogger.LogSeverity_Enum.Highlight)
        End With

    End Sub

    Public Sub WriteDebug(ByVal sText As String, Optional ByVal Sev _
                        As GalteZa.DLLogger.LogSeverity_Enum = GalteZa.DLLogger.LogSeverity_Enum.Success,
                                         Optional ByVal FunctionName As String = "")
        MyLogger.WriteToLog(sText, Sev, FunctionName)
    End Sub


    ''' <summary>
    ''' Reads /connect:&lt;guid&gt;, with or without braces, and loads that server from the
    ''' repository. Returns Nothing when the switch is absent, the value is not a GUID, the loaded
    ''' server has no address, or an error occurs.
    ''' </summary>
    Public Function GetAutoConnectServerAddress() As IRepositoryServer
        Try
            If CF.ParseCommandLineArgs(Environment.GetCommandLineArgs, "/connect") IsNot Nothing Then


                Dim s As String = CF.ParseCommandLineValues(Environment.GetCommandLineArgs, "/connect", ":", False)
                s = s.Replace("{", "")
                s = s.Replace("}", "")

                If CF.IsGuid(s) Then

                    Dim guid As New Guid(s)
                    ' Uses the wrapper's logger and registry, so InitReg must already have created
                    ' Wrapper.
                    Dim uc As New UCRepository.UCRepository(Wrapper.myLogger, Wrapper.Reg)
                    uc.RepositoryItems.InitStandaloneConnection()

                    Dim connObject = uc.RepositoryItems.serverLoad(guid)

                    If connObject.serverAddress Is Nothing Then
                        WriteDebug("Invalid auto-connect guid sent: " + s, GalteZa.DLLogger.LogSeverity_Enum.Warning)

                    Else
                        Return connObject
                    End If

                End If
            End If
        Catch ex As Exception
            ReportError(ex, "GetAutoConnectServerAddress")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Gives the cache an empty table, so the first GetSources call queries the database.
    ''' </summary>
    Public Sub initCache()
        cacheObjects = New DataTable
    End Sub

    ''' <summary>
    ''' Each initialisation step depends on the one before it: logging is ready before anything else
    ''' logs, InitReg creates the Wrapper that InitKey passes to the key handler, and IsFirstRun is
    ''' set before the main form loads its settings.
    ''' </summary>
    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        InitLog()
        InitReg()
        InitKey()
        initCache()
        Application.Run(New frmMain)
    End Sub

End Module
