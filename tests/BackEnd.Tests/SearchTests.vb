Imports System.Windows.Forms
Imports DbLogViewer

''' <summary>
''' The Search tab: BuildSearchSQL's filters run on the program's connection against a real log
''' table, quotes, the archive union, and the row limit as the Search button shows it.
''' </summary>
Public Class SearchTests

    ''' <summary>The messages a search returns, in the order it returns them.</summary>
    Private Function Messages(sSQL As String) As String()
        ' The program's own shared connection runs the query, so the search is checked on the
        ' connection that UseDatabase pointed at this test's table.
        Dim dt = mdlMain.SqlConn.OpenDataTable(sSQL, "", 60, False, Nothing, False)
        ' A missing table fails here rather than as a null reference in the projection below.
        Assert.NotNull(dt)
        Return (From r As DataRow In dt.Rows Select CStr(r("message"))).ToArray
    End Function

    Public Shared ReadOnly Property FilterCases As IEnumerable(Of Object())
        Get
            ' Each row of TestDb.ServerTypes gives its first element, the server type, and each
            ' one is paired with all seven filter cases.
            Return From t In TestDb.ServerTypes, c In {"none", "message", "source", "severity", "date", "date To before From", "all"}
                   Select New Object() {t(0), c}
        End Get
    End Property

    <Theory, MemberData(NameOf(FilterCases))>
    Public Sub BuildSearchSQL_EachFilterAloneAndAllTogether_ReturnExactlyTheMatchingRows(serverType As SQLLibConnectionSettings.Server_Type_Enum, sCase As String)
        ' DAY is a day in minutes, matching the ages passed as the last AddLog argument.
        Const DAY As Integer = 24 * 60
        ProgramHost.FreshLogTable(serverType)
        ProgramHost.AddLog(serverType, "Alpha", "disk full", 0, 10)
        ProgramHost.AddLog(serverType, "Alpha", "payment failed", 3, 2 * DAY)
        ProgramHost.AddLog(serverType, "Beta", "disk quota near", 2, 3 * DAY)
        ProgramHost.AddLog(serverType, "Beta", "login ok", 1, 30)
        ' Inserted in this order, the rows come back newest insert first, so every expected list
        ' runs in reverse insertion order.
        ProgramHost.AddLog(serverType, "Gamma", "disk failed", 3, 10 * DAY)
        ProgramHost.UseDatabase(serverType)
        ' Each entry follows from the rows above. For "all", "disk" matches three messages, Beta
        ' narrows them to "disk quota near" and "login ok", severities 2 and 3 drop "login ok",
        ' and the date range keeps "disk quota near".
        Dim expected As New Dictionary(Of String, String()) From {
            {"none", {"disk failed", "login ok", "disk quota near", "payment failed", "disk full"}},
            {"message", {"disk failed", "disk quota near", "disk full"}},
            {"source", {"login ok", "disk quota near"}},
            {"severity", {"disk failed", "disk quota near", "payment failed"}},
            {"date", {"disk quota near", "payment failed"}},
            {"date To before From", {"disk failed", "login ok", "disk quota near", "payment failed", "disk full"}},
            {"all", {"disk quota near"}}}
        ' From four days ago to one day ago keeps only the rows aged 2 and 3 days; rows aged 10
        ' minutes, 30 minutes and 10 days fall outside.
        Dim dtFrom = Now.AddDays(-4), dtTo = Now.AddDays(-1)
        ' A range whose end is not after its start is left out, as the error image tells the user.
        If sCase = "date To before From" Then dtFrom = Now.AddDays(-1) : dtTo = Now.AddDays(-4)

        ' The filters pair a flag with its value in the order message, source, severity and date.
        ' The False after dtTo leaves out the archive table, as the archive test shows by changing
        ' only that argument.
        Dim sSQL = mdlMain.BuildSearchSQL(sCase = "message" Or sCase = "all", "disk",
                                          sCase = "source" Or sCase = "all", "Beta",
                                          sCase = "severity" Or sCase = "all", "2,3",
                                          sCase.StartsWith("date") Or sCase = "all", dtFrom, dtTo, False, True)

        Assert.Equal(expected(sCase), Messages(sSQL))
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub BuildSearchSQL_QuotesInMessageAndSource_MatchLiterally(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        ProgramHost.AddLog(serverType, "O'Neil", "it's here", 1)
        ProgramHost.AddLog(serverType, "O'Neil", "its here", 1)
        ProgramHost.AddLog(serverType, "ONeil", "it's there", 1)
        ProgramHost.UseDatabase(serverType)

        ' Only the first row has both the apostrophe in its message and the source O'Neil. "its
        ' here" lacks the apostrophe and "it's there" comes from ONeil, so both quotes must reach
        ' the server as literal characters.
        Assert.Equal({"it's here"}, Messages(mdlMain.BuildSearchSQL(True, "it's", True, "O'Neil", False, "")))
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub BuildSearchSQL_IncludeArchive_AddsTheArchiveRowsUnderEveryFilter(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        ProgramHost.AddLog(serverType, "Alpha", "disk live", 2)
        ProgramHost.AddLog(serverType, "Beta", "disk other source", 2)
        Assert.True(TestDb.Connect(serverType).ExecuteCommand(
            "INSERT INTO tbllog_archive (log_id, log_date, severity, source, message) VALUES (900000, '2020-01-02 03:04:05', 2, 'Alpha', 'disk archived')"))
        ProgramHost.UseDatabase(serverType)

        ' The archived row matches every filter, including its 2020 date inside the
        ' 2019-to-tomorrow range. Even so, it appears only when the archive flag is True, and the
        ' Beta row is never returned.
        Assert.Equal({"disk live"}, Messages(mdlMain.BuildSearchSQL(True, "disk", True, "Alpha", True, "2", True, #1/1/2019#, Now.AddDays(1), False, True)))
        Assert.Equal({"disk archived", "disk live"}, Messages(mdlMain.BuildSearchSQL(True, "disk", True, "Alpha", True, "2", True, #1/1/2019#, Now.AddDays(1), True, True)))
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub Search_OverTheLimit_ListsTheNewestMaximumLinesUnderShowingOnly(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        Dim iMax As Integer = ProgramHost.AppSettings.Search_MaximumLines
        Dim db = TestDb.Connect(serverType)
        ' This adds iMax + 5 rows in one statement, each one minute older than the one before, so
        ' the table is over the limit by a known margin.
        Assert.True(db.ExecuteCommand(If(serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL,
            "INSERT INTO tbllog (log_date, severity, source, message) SELECT NOW() - INTERVAL seq MINUTE, seq MOD 4, 'Bulk', CONCAT('bulk ', seq) FROM seq_1_to_" & (iMax + 5),
            "INSERT INTO tbllog (log_date, severity, source, message) SELECT now() - g * interval '1 minute', g % 4, 'Bulk', 'bulk ' || g FROM generate_series(1, " & (iMax + 5) & ") g")))
        Dim iNewest = CInt(db.ExecuteCommand_GetSingleResult("SELECT MAX(log_id) FROM tbllog"))
        Dim f = ProgramHost.NewMainForm(serverType)
        ' The query itself stops at one row past the limit, iMax + 1 of the iMax + 5 rows, and
        ' leaves trimming to the form.
        Assert.Equal(iMax + 1, Messages(mdlMain.BuildSearchSQL(False, "", False, "", False, "")).Length)

        ' Descending order must be set before the click, so that the list begins at the newest
        ' row.
        CType(ProgramHost.GetPrivate(f, "chkSearch_OrderByDESC"), CheckBox).Checked = True
        ProgramHost.CallPrivate(f, "btnSearch_Click", Nothing, EventArgs.Empty)

        ' Newest first: the list starts at the newest row and holds the limit, no more.
        Dim lv = CType(ProgramHost.GetPrivate(f, "lvSearchResults"), ListView)
        Assert.Equal(iMax, lv.Items.Count)
        Assert.StartsWith("Showing only " & iMax, lv.Groups(0).Header)
        Assert.Equal(CStr(iNewest), lv.Items(0).Text)
        ' IDs run down by one from the newest. With iMax = 100 and a newest ID of 1105, the last
        ' item would be 1006.
        Assert.Equal(CStr(iNewest - iMax + 1), lv.Items(iMax - 1).Text)
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub SearchThisSource_FromRealTime_WithASourceNotInTheList_SearchesThatSource(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        ProgramHost.AddLog(serverType, "Known", "known row", 1)
        Dim f = ProgramHost.NewMainForm(serverType)
        Dim cbo = CType(ProgramHost.GetPrivate(f, "cboSources"), ComboBox)
        ' The combo is filled while "Known" is the only source, so "Newcomer", added next, is not
        ' in its list.
        mdlMain.FillComboWithSources(cbo, True)
        ' A source that starts logging after the list was filled.
        ProgramHost.AddLog(serverType, "Newcomer", "new row", 1)
        Dim lvRT = CType(ProgramHost.GetPrivate(f, "ListView1"), ListView)
        ' Under Mono a list reports its selected items only once it has a handle.
        Assert.NotEqual(IntPtr.Zero, lvRT.Handle)
        Dim lvItem = lvRT.Items.Add("2")
        ' The Real Time columns after the ID are an empty one, the source and the message, so the
        ' source sits at subitem 2.
        lvItem.SubItems.AddRange({"", "Newcomer", "new row"})
        lvItem.Selected = True

        ' The menu hands the selected row's source to the Search tab, and the button then runs
        ' that search.
        ProgramHost.CallPrivate(f, "mnuSearchThisSource_RT_Click", Nothing, EventArgs.Empty)
        ProgramHost.CallPrivate(f, "btnSearch_Click", Nothing, EventArgs.Empty)

        Dim lv = CType(ProgramHost.GetPrivate(f, "lvSearchResults"), ListView)
        ' Subitem 3 of a search result holds the message. Only the newcomer's row comes back, not
        ' "known row".
        Assert.Equal({"new row"}, (From i As ListViewItem In lv.Items Select i.SubItems(3).Text).ToArray)
    End Sub

End Class
