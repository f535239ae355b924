Imports DbLogViewer

''' <summary>
''' The start path: the saved connection loaded as LoadSQLSettings loads it, checked for the log
''' table by ValidateConnectionAndLogTable.
''' </summary>
Public Class StartTests

    Private Sub SaveConnection(serverType As SQLLibConnectionSettings.Server_Type_Enum, sDatabase As String)
        ProgramHost.AppSettings.Conn_Server_Type = serverType
        ProgramHost.AppSettings.Conn_AuthMode = SQLLibConnectionSettings.Authentication_Type_Enum.SQL_Authentication
        ProgramHost.AppSettings.Conn_Server = TestDb.Host
        ProgramHost.AppSettings.Conn_Port = CStr(TestDb.DefaultPort(serverType))
        ProgramHost.AppSettings.Conn_Username = TestDb.User
        ProgramHost.AppSettings.Conn_Password = TestDb.Password
        ProgramHost.AppSettings.Conn_Database = sDatabase
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub LoadSQLSettings_FindsTheLogTable_AndNotOnAnEmptyDatabase(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        ' Disposing a main form clears SqlConn; the program starts with a new one.
        mdlMain.SqlConn = New SqlLib(New DLLogger)
        SaveConnection(serverType, TestDb.Database)
        Assert.True(mdlMain.LoadSQLSettings())
        Assert.Equal(TestDb.DefaultPort(serverType), mdlMain.SqlConn.Settings.Server_Port)

        SaveConnection(serverType, TestDb.EmptyDatabase)
        Dim result = mdlMain.ValidateConnectionAndLogTable(TestDb.Connect(serverType, TestDb.EmptyDatabase))
        Assert.Equal(SqlLib.Connection_Status_Enum.Connection_Status_Online, result.ConnectionStatus)
        Assert.False(result.TableExists)
        Assert.False(mdlMain.LoadSQLSettings())
    End Sub

End Class
