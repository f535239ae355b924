''' <summary>
''' SqlLib on MariaDB and PostgreSQL, the way the program uses it.
''' </summary>
Public Class SqlLibTests

    ''' <summary>
    ''' This runs once for each server type that TestDb.ServerTypes supplies.
    ''' </summary>
    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub ValidateConnectionStatus_IsOnlineWithGoodCredentialsAndNotWithAWrongPassword(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim good = TestDb.Connect(serverType)
        Assert.Equal(SqlLib.Connection_Status_Enum.Connection_Status_Online, good.ValidateConnectionStatus())

        Dim bad As New SqlLib(New DLLogger)
        bad.Settings = TestDb.Settings(serverType, "wrong-password")
        ' Only Online is ruled out, so any other status the library reports for a refused login
        ' passes.
        Assert.NotEqual(SqlLib.Connection_Status_Enum.Connection_Status_Online, bad.ValidateConnectionStatus())
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub ExecuteCommand_CreatesAndFillsATable_ThatReadsBackAndExists(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim db = TestDb.Connect(serverType)
        Dim sTable = TestDb.UniqueName("t_sqllib")

        Assert.True(db.ExecuteCommand("CREATE TABLE " & sTable & " (id INT, name VARCHAR(50))"))
        ' A multi-row VALUES list is accepted by both MariaDB and PostgreSQL, so one statement
        ' serves both.
        Assert.True(db.ExecuteCommand("INSERT INTO " & sTable & " VALUES (1, 'one'), (2, 'two')"))

        ' ORDER BY id makes row index 1 the id-2 row that the next assert reads.
        Dim dt = db.OpenDataTable("SELECT id, name FROM " & sTable & " ORDER BY id", "", -1, False, Nothing, False)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("two", CStr(dt.Rows(1)("name")))
        Assert.Equal(2, CInt(db.ExecuteCommand_GetSingleResult("SELECT COUNT(*) FROM " & sTable)))

        Assert.True(db.ObjectExists(sTable))
        ' A name that was never created must report False, so ObjectExists cannot simply answer
        ' True.
        Assert.False(db.ObjectExists(sTable & "_missing"))
        db.ExecuteCommand("DROP TABLE " & sTable)
    End Sub

    <Fact>
    Public Sub OpenDataTableOnAllDatabases_OneAtATime_LeavesTheConnectionOnItsOwnDatabase()
        Dim db = TestDb.Connect(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL)
        Dim dt = db.OpenDataTableOnAllDatabases("SELECT DATABASE() AS db", False)
        ' One result row comes from each database it visits, and EmptyDatabase must be among them.
        Assert.Contains(TestDb.EmptyDatabase, From r As DataRow In dt.Rows Select CStr(r("db")))
        Assert.Equal(TestDb.Database, db.Settings.Database)
        ' Both the stored setting and the live session are checked, because a session left on
        ' another database would pass the first check alone.
        Assert.Equal(TestDb.Database, CStr(db.ExecuteCommand_GetSingleResult("SELECT DATABASE()")))
    End Sub

    <Fact>
    Public Sub Multiplier_OpenDataTable_OnItsThreads_KeepsTheCallersThrowChoice()
        Dim m As New SQLLibMultiplier(New DLLogger)
        m.SQLLibCollection.Add(TestDb.Connect(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL))
        m.SQLLibCollection.Add(TestDb.Connect(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL))
        ' Each of the two connections returns its single row, and the multiplier merges them into
        ' 2.
        Assert.Equal(2, m.OpenDataTable("SELECT 1 AS x").Rows.Count)
        ' The fourth argument True asks for an exception, and it must still surface although the
        ' queries run on the multiplier's threads.
        Assert.ThrowsAny(Of Exception)(Function() m.OpenDataTable("SELECT * FROM no_such_table", "", -1, True))
    End Sub

    <Fact>
    Public Sub RowsAndTypesAsSQL_DoNotDependOnTheCulture_AndTextOfAnyLengthHasAType()
        Dim db As New SqlLib(New DLLogger)
        Dim dt As New DataTable
        dt.Columns.Add("d", GetType(Date))
        dt.Columns.Add("n", GetType(Decimal))
        dt.Rows.Add(New Date(2020, 1, 2, 3, 4, 5), 1.5D)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes 1,5 and orders dates differently, so any culture-bound formatting would
        ' show in the values.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim sValues = db.getDataRowValues(dt.Rows(0))
            Assert.Contains("2020/1/2 03:04:05", sValues)
            Assert.EndsWith("1.5", sValues)
        Finally
            ' Restoring the culture in Finally keeps a failed assert from leaving de-DE on the
            ' thread for later tests.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        Assert.Equal(50, db.ConvertDataTableTypeToSQLTypeAndSize("String", 50).DataLength)
        ' A length of -1, for text of any length, comes back as -1 rather than being refused.
        Assert.Equal(-1, db.ConvertDataTableTypeToSQLTypeAndSize("String", -1).DataLength)
    End Sub

End Class

''' <summary>
''' These tests run script files through ExecuteCommandFromFile on a live server and check what they
''' left in the database.
''' </summary>
Public Class SqlLibScriptTests

    ''' <summary>Writes a script with CRLF line ends, as the shipped scripts may have.</summary>
    Private Function ScriptFile(ParamArray lines() As String) As String
        Dim sFile = IO.Path.GetTempFileName()
        ' The trailing CRLF gives the last GO line the same line end as the others, so the CRLF GO
        ' CRLF delimiter matches it too.
        IO.File.WriteAllText(sFile, String.Join(vbCrLf, lines) & vbCrLf)
        Return sFile
    End Function

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub ExecuteCommandFromFile_RunsEachBatchAndSkipsTheListedLines(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim db = TestDb.Connect(serverType)
        Dim sTable = TestDb.UniqueName("t_script")
        Dim bMySQL = serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL
        Dim sFile = ScriptFile("DELIMITER GO", "CREATE TABLE " & sTable & " (id INT)", "GO",
                               "INSERT INTO " & sTable & " VALUES (1)", "GO",
                               "CREATE VIEW " & sTable & "_v AS SELECT id FROM " & sTable, "GO")

        ' The program's delimiters: LF + GO with "DELIMITER GO" skipped for MySQL, a GO line otherwise.
        Dim bOK = db.ExecuteCommandFromFile(sFile, If(bMySQL, vbLf & "GO", vbNewLine & "GO" & vbNewLine), False, {"DELIMITER GO"})

        Assert.True(bOK)
        Assert.True(db.ObjectExists(sTable & "_v"))
        ' A count of 1 through the view shows that all three batches ran, and in order, since each
        ' needs the one before it.
        Assert.Equal(1, CInt(db.ExecuteCommand_GetSingleResult("SELECT COUNT(*) FROM " & sTable & "_v")))
        db.ExecuteCommand("DROP VIEW " & sTable & "_v")
        db.ExecuteCommand("DROP TABLE " & sTable)
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub ExecuteCommandFromFile_StopsAtABadBatchWithoutIgnoreErrors(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim db = TestDb.Connect(serverType)
        Dim sTable = TestDb.UniqueName("t_bad")
        Dim sFile = ScriptFile("SELEKT nothing", "GO", "CREATE TABLE " & sTable & " (id INT)", "GO")

        ' The first batch is not valid SQL, so the run reports False.
        Assert.False(db.ExecuteCommandFromFile(sFile, vbNewLine & "GO" & vbNewLine, False, Nothing))
        ' The second batch never ran, so its table must not exist.
        Assert.False(db.ObjectExists(sTable))
    End Sub

    <Fact>
    Public Sub Server_Port_ReachesTheConnection()
        Dim db As New SqlLib(New DLLogger)
        db.Settings = TestDb.Settings(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL)
        ' This test server is expected to have nothing listening on port 1. A status other than
        ' Online therefore shows that the port in Settings is the one dialled.
        db.Settings.Server_Port = 1
        Assert.NotEqual(SqlLib.Connection_Status_Enum.Connection_Status_Online, db.ValidateConnectionStatus())
    End Sub

End Class

Public Class DLLoggerTests

    <Fact>
    Public Sub WriteToLog_WithTheProgramsSetup_WritesTheFileAndTheMemoryLog()
        Dim sFile = IO.Path.Combine(IO.Path.GetTempPath(), TestDb.UniqueName("log") & ".log")
        Dim logger As New DLLogger
        ' These flags are added together, which for distinct flag values gives the same result as
        ' combining them with Or.
        logger.LogType = DLLogger.LogDataType_Enum.LogToConsole + DLLogger.LogDataType_Enum.LogToScreen + DLLogger.LogDataType_Enum.LogToFile
        logger.logFilename = sFile

        ' Warning is written as its number, "[3]", as both asserts expect.
        logger.WriteToLog("disk almost full", DLLogger.LogSeverity_Enum.Warning)

        Assert.Contains("[3] disk almost full", IO.File.ReadAllText(sFile))
        Assert.Contains(logger.MemoryLog, Function(l) l.EndsWith("[3] disk almost full"))
    End Sub

    <Fact>
    Public Sub WriteToLog_FirstWriteWhenTheOversizedLogCannotBeMoved_StillWrites()
        ' Recycling strips ".log" from the whole path, so the move target's folder is missing.
        Dim sDir = IO.Path.Combine(IO.Path.GetTempPath(), TestDb.UniqueName("old.logs"))
        IO.Directory.CreateDirectory(sDir)
        Dim sFile = IO.Path.Combine(sDir, "app.log")
        ' At 4096 bytes against a 1 K limit, the first write has to recycle the file before it
        ' writes.
        IO.File.WriteAllText(sFile, New String("x"c, 4096))
        Dim logger As New DLLogger
        logger.LogType = DLLogger.LogDataType_Enum.LogToFile
        logger.logFilename = sFile
        logger.logfileMaxSizeK = 1

        logger.WriteToLog("started")

        Assert.Contains("started", IO.File.ReadAllText(sFile))
    End Sub

End Class

''' <summary>
''' The SqlLib pieces that only QuadeLio.dll compiles.
''' </summary>
Public Class QuadeLioSqlLibTests

    ''' <summary>
    ''' Server and authentication types cross into the other assembly's settings as Integers, and a
    ''' Nothing database falls back to TestDb.Database.
    ''' </summary>
    Private Function NewLib(serverType As SQLLibConnectionSettings.Server_Type_Enum, Optional sDatabase As String = Nothing) As QuadeLio.GalteZa.SqlLib
        Dim db As New QuadeLio.GalteZa.SqlLib(New QuadeLio.GalteZa.DLLogger)
        db.Settings.SetAll(CInt(serverType), TestDb.Host, CInt(SQLLibConnectionSettings.Authentication_Type_Enum.SQL_Authentication), TestDb.User, TestDb.Password, If(sDatabase, TestDb.Database))
        db.Settings.Server_Port = TestDb.DefaultPort(serverType)
        Return db
    End Function

    <Fact>
    Public Sub Dispose_LeavesOtherInstancesWorking()
        Dim db = NewLib(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL)
        ' A second instance is built and disposed at once, and the first must still be able to
        ' query afterwards.
        NewLib(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL).Dispose()
        Assert.Equal(1, CInt(db.ExecuteCommand_GetSingleResult("SELECT 1")))
    End Sub

    <Fact>
    Public Sub ConvertDataTableTypeToSQLTypeAndSize_StringOfAnyLength_GivesMax()
        Dim t = NewLib(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL).ConvertDataTableTypeToSQLTypeAndSize("System.String", -1)
        Assert.Equal("NVARCHAR", t.DataType)
        Assert.Equal(-1, t.DataLength)
    End Sub

    <Theory, InlineData("System.Int64", "NUMBER(19)"), InlineData("System.Byte", "NUMBER(3)")>
    Public Sub ConvertDataTableTypeToSQL_ForOracle_HoldsTheWholeRange(sType As String, sExpected As String)
        Dim db = NewLib(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL)
        ' The MySQL settings only serve construction. Switching to Oracle needs no connection,
        ' because ConvertDataTableTypeToSQL only maps type names.
        db.Settings.Server_Type = QuadeLio.GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_Oracle
        ' Int64 reaches 9,223,372,036,854,775,807, which has 19 digits, and Byte reaches 255,
        ' which has 3, so both precisions cover the full range.
        Assert.Equal(sExpected, db.ConvertDataTableTypeToSQL(sType, 0))
    End Sub

    <Fact>
    Public Sub GetDataRowValues_WithACommaCulture_WritesAPoint()
        Dim dt As New DataTable("t")
        dt.Columns.Add("n", GetType(Decimal))
        dt.Rows.Add(1.5D)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' A row with a single column gives exactly its one value, with no separator around it.
            Assert.Equal("1.5", NewLib(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL).getDataRowValues(dt.Rows(0)))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub OpenDataTableOnAllDatabases_WithoutUnion_LeavesTheDatabaseAsItWas(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim db = NewLib(serverType, TestDb.EmptyDatabase)
        ' MariaDB and PostgreSQL report the current database through different functions.
        Dim sCurrent = If(serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL, "SELECT DATABASE()", "SELECT current_database()")

        Assert.NotNull(db.OpenDataTableOnAllDatabases("SELECT 1 AS x", False))

        ' After visiting every database, the session must still be on EmptyDatabase, the database
        ' it was opened with.
        Assert.Equal(TestDb.EmptyDatabase, CStr(db.ExecuteCommand_GetSingleResult(sCurrent)))
    End Sub

End Class
