Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' The repository parts that need no MS SQL Server: the deploy script as
''' DLRepositoryCollection.DeployRepositoryDatabase runs it, and a server row as the repository
''' procedures return it.
''' </summary>
Public Class RepositoryTests

    ''' <summary>
    ''' The script where DeployRepositoryDatabase looks for it: DatabaseScript\DLRepository.sql in
    ''' the application base directory, where the library's build copies it.
    ''' </summary>
    Private Function ScriptPath() As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DatabaseScript", "DLRepository.sql")
    End Function

    ''' <summary>
    ''' The batches ExecuteCommandFromFile(file, True, True) runs: the text split on CRLF GO CRLF,
    ''' pieces of only line breaks and spaces skipped.
    ''' </summary>
    Private Function Batches(sText As String) As List(Of String)
        Return Split(sText, vbCrLf & "GO" & vbCrLf).Where(Function(q) Trim(Replace(q, vbLf, "")) <> "").ToList()
    End Function

    ''' <summary>The batch without its comments, from its first statement on.</summary>
    Private Function FirstStatement(sBatch As String) As String
        Return Regex.Replace(Regex.Replace(sBatch, "/\*.*?\*/", "", RegexOptions.Singleline), "--[^\n]*", "").TrimStart()
    End Function

    <Fact>
    Public Sub DLRepositorySql_SplitsAsTheDeployRunsIt_WithEachProcedureAloneInItsBatch()
        Dim sText = IO.File.ReadAllText(ScriptPath())
        Dim lBatches = Batches(sText)

        ' CRLF line ends throughout, so every GO line separates two batches.
        Assert.DoesNotContain(vbLf, sText.Replace(vbCrLf, ""))
        Assert.All(lBatches, Sub(b) Assert.DoesNotMatch("(?m)^\s*GO\s*$", b))
        Assert.All(lBatches, Sub(b) Assert.NotEqual("", FirstStatement(b).Trim()))

        ' The library's own splitter runs as many batches: the connection fails at once and
        ' errors are ignored, so each non-blank batch reports progress once.
        Dim db As New SqlLib(New DLLogger)
        db.Settings = TestDb.Settings(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL)
        db.Settings.Server_Port = 1
        Dim iRun As Integer = 0
        AddHandler db.SQLExecutionProgress, Sub(item, outOf, percent) iRun += 1
        db.ExecuteCommandFromFile(ScriptPath(), True, True)
        Assert.Equal(lBatches.Count, iRun)

        ' Every procedure the collection calls is created once, as the first statement of its
        ' batch, and so is the view.
        Dim cfg As New UCRepositoryWrapper.DLRepositoryCollectionSettings
        Dim procs = {cfg.Servers, cfg.Groups, cfg.ServersInGroup, cfg.serverLoad, cfg.serverSave, cfg.serverDelete,
                     cfg.groupLoad, cfg.groupSave, cfg.serverGroupAssign, cfg.serverGroupUnassign, "groupDelete"}
        For Each sProc In procs
            Dim found = lBatches.Where(Function(b) Regex.IsMatch(b, "CREATE PROCEDURE dbo\." & sProc & "\s")).ToList()
            Assert.Single(found)
        Next
        Dim creates = lBatches.Where(Function(b) Regex.IsMatch(b, "CREATE (PROCEDURE|VIEW)")).ToList()
        Assert.Equal(procs.Length + 1, creates.Count)
        Assert.All(creates, Sub(b) Assert.Matches("^CREATE (PROCEDURE|VIEW) ", FirstStatement(b)))
        Assert.All(creates, Sub(b) Assert.Single(Regex.Matches(b, "CREATE (PROCEDURE|VIEW)").Cast(Of Match)()))
    End Sub

    <Fact>
    Public Sub DLRepositorySql_StampsTheVersionTheLibraryExpects()
        Dim sText = IO.File.ReadAllText(ScriptPath())
        Dim tSettings = GetType(DLRepositoryCollection).Assembly.GetType("UCRepositoryWrapper.My.MySettings")
        Dim oDefault = tSettings.GetProperty("Default").GetValue(Nothing)
        Dim sngLatest = CSng(tSettings.GetProperty("LatestRepositoryVersion").GetValue(oDefault))

        Dim mUpdate = Regex.Match(sText, "UPDATE dbo\.repositoryVersion SET \[Version\] = ([0-9.]+);")
        Dim mInsert = Regex.Match(sText, "INSERT INTO dbo\.repositoryVersion \(\[Version\]\) VALUES \(([0-9.]+)\);")
        Assert.True(mUpdate.Success And mInsert.Success)
        Assert.Equal(sngLatest, Single.Parse(mUpdate.Groups(1).Value, Globalization.CultureInfo.InvariantCulture))
        Assert.Equal(sngLatest, Single.Parse(mInsert.Groups(1).Value, Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>A row as serverLoadAll returns it: the columns of the script's vRepositoryServers.</summary>
    Private Function ServerRow(sTypeValue As String, oDefaultDatabase As Object) As DataRow
        Dim dt As New DataTable("Servers")
        dt.Columns.Add("ServerAddress", GetType(String))
        dt.Columns.Add("ServerLogicalName", GetType(String))
        dt.Columns.Add("serverGuid", GetType(Guid))
        dt.Columns.Add("Port", GetType(Integer))
        dt.Columns.Add("serverComments", GetType(String))
        dt.Columns.Add("ServerTypeEnum", GetType(Integer))
        dt.Columns.Add("ServerTypeValue", GetType(String))
        dt.Columns.Add("AuthenticationTypeValue", GetType(Integer))
        dt.Columns.Add("serverUsername", GetType(String))
        dt.Columns.Add("serverPassword", GetType(String))
        dt.Columns.Add("DefaultDatabase", GetType(String))
        dt.Columns.Add("protocol", GetType(Integer))
        dt.Columns.Add("Encrypt", GetType(Boolean))
        dt.Columns.Add("dtInsert", GetType(DateTime))
        dt.Columns.Add("dtUpdate", GetType(DateTime))
        dt.Rows.Add("127.0.0.1", "Logs", Guid.NewGuid, DBNull.Value, DBNull.Value, 2, sTypeValue, 2,
                    "loguser", "logpass", oDefaultDatabase, 1, True, DateTime.Now, DBNull.Value)
        Return dt.Rows(0)
    End Function

    <Fact>
    Public Sub serverDataRowToSqlLibSettings_FillsTheConnectionFromAServerLoadAllRow()
        Dim s = New DLRepositoryCollection().serverDataRowToSqlLibSettings(ServerRow("MySQL", "logtest"))

        Assert.Equal(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL, s.Server_Type)
        Assert.Equal("127.0.0.1", s.Server_Address)
        Assert.Equal(SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL, s.Authentication_Type)
        Assert.Equal("loguser", s.Username)
        Assert.Equal("logpass", s.Password)
        Assert.Equal("logtest", s.Database)
        Assert.Equal(SQLLibConnectionSettings.Server_Protocol_Enum.adProtocolTCPIP, s.Server_Protocol)
        Assert.True(s.Encrypt)
    End Sub

    <Fact>
    Public Sub serverDataRowToSqlLibSettings_WithNoDefaultDatabase_KeepsMasterAndReadsTheRest()
        Dim s = New DLRepositoryCollection().serverDataRowToSqlLibSettings(ServerRow("SQL Server", DBNull.Value))

        Assert.Equal(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer, s.Server_Type)
        Assert.Equal("master", s.Database)
        Assert.Equal(SQLLibConnectionSettings.Server_Protocol_Enum.adProtocolTCPIP, s.Server_Protocol)
        Assert.True(s.Encrypt)
    End Sub

    ''' <summary>
    ''' The repository tree as FillTree builds it (image keys "Group_All", "Group" + count,
    ''' "Server", "Server_Online"; group names in Tag), searched and right-clicked without a
    ''' repository server.
    ''' </summary>
    <Fact>
    Public Sub RepositoryTree_SearchAndContextMenu_FollowTheNodesFillTreeMakes()
        Dim uc As New UCRepositoryWrapper.UCRepository
        Dim tv As TreeView = GetPrivate(uc, "TreeView1")
        Dim txt As TextBox = GetPrivate(uc, "txtSuperSearch")
        Dim search = Sub(sText As String)
                         txt.Text = sText
                         CallPrivate(uc, "txtSuperSearch_KeyUp", txt, New KeyEventArgs(Keys.Enter))
                     End Sub

        ' An empty tree (repository offline): no hits, and the hit navigator has nothing to move to.
        search("prod")
        Assert.Equal("0", CStr(GetPrivate(uc, "lblNumSearchResults").Text))
        CallPrivate(uc, "_SearchResultsTagNext", True)

        Dim nAll = tv.Nodes.Add("<All>", "<All>")
        nAll.ImageKey = "Group_All"
        nAll.Nodes.Add("db1", "db1").ImageKey = "Server"
        Dim nGroup = tv.Nodes.Add("Prod", "Prod")
        nGroup.ImageKey = "Group1"
        nGroup.Tag = "Prod"
        Dim nServer = nGroup.Nodes.Add("db1", "db1")
        nServer.ImageKey = "Server_Online"
        nServer.Tag = "host1"

        ' Two hits, moved to the second; a new search with one hit starts again at its first.
        search("db")
        CallPrivate(uc, "_SearchResultsTagNext", True)
        search("prod")
        CallPrivate(uc, "_SearchResultsTagNext", True)
        Assert.Same(nGroup, tv.SelectedNode)
        ' The highlighted group still answers its own name.
        Assert.Equal("Prod", uc.selectedGroup)

        Dim mnuServer As ToolStripMenuItem = GetPrivate(uc, "cMenu_Server")
        Dim mnuGroup As ToolStripMenuItem = GetPrivate(uc, "cMenu_Group")
        CallPrivate(uc, "EnableDisableMenuByContext")
        Assert.True(mnuGroup.Available)
        Assert.False(mnuServer.Available)
        tv.SelectedNode = nServer
        CallPrivate(uc, "EnableDisableMenuByContext")
        Assert.True(mnuServer.Available)
        Assert.False(mnuGroup.Available)
    End Sub

End Class
