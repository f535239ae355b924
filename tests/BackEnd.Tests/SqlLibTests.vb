''' <summary>
''' SqlLib on MariaDB and PostgreSQL, the way the program uses it.
''' </summary>
Public Class SqlLibTests

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub ValidateConnectionStatus_IsOnlineWithGoodCredentialsAndNotWithAWrongPassword(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim good = TestDb.Connect(serverType)
        Assert.Equal(SqlLib.Connection_Status_Enum.Connected, good.ValidateConnectionStatus())

        Dim bad As New SqlLib(New DLLogger)
        bad.Settings = TestDb.Settings(serverType, "wrong-password")
        Assert.NotEqual(SqlLib.Connection_Status_Enum.Connected, bad.ValidateConnectionStatus())
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub ExecuteCommand_CreatesAndFillsATable_ThatReadsBackAndExists(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim db = TestDb.Connect(serverType)
        Dim sTable = TestDb.UniqueName("t_sqllib")

        Assert.True(db.ExecuteCommand("CREATE TABLE " & sTable & " (id INT, name VARCHAR(50))"))
        Assert.True(db.ExecuteCommand("INSERT INTO " & sTable & " VALUES (1, 'one'), (2, 'two')"))

        Dim dt = db.OpenDataTable("SELECT id, name FROM " & sTable & " ORDER BY id", "", -1, False, Nothing, False)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("two", CStr(dt.Rows(1)("name")))
        Assert.Equal(2, CInt(db.ExecuteCommand_GetSingleResult("SELECT COUNT(*) FROM " & sTable)))

        Assert.True(db.ObjectExists(sTable))
        Assert.False(db.ObjectExists(sTable & "_missing"))
        db.ExecuteCommand("DROP TABLE " & sTable)
    End Sub

End Class
