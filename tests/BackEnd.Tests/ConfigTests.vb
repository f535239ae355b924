Imports System.Drawing
Imports System.Windows.Forms
Imports DbLogViewer
Imports UCRepositoryWrapper
Imports UCRepositoryWrapper.GalteZa.Interfaces

''' <summary>
''' The Config tab: installing the log extension, verifying the connection, saving the settings
''' and loading a server from the repository.
''' </summary>
Public Class ConfigTests

    ''' <summary>
    ''' Runs action and closes each message box it shows; returns the boxes' texts.
    ''' </summary>
    Private Function ClosingMessageBoxes(action As Action) As List(Of String)
        ' Holds the text of each box the timer closes, in the order they were closed.
        Dim lTexts As New List(Of String)
        ' A WinForms timer ticks on this thread's message loop, which a modal message box keeps
        ' running, so the tick can close the box that blocks action.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 ' Message boxes are found by the type name MessageBoxForm and
                                 ' read through its non-public msgbox_text field. This only works
                                 ' on a WinForms implementation that has both. ToList copies the
                                 ' matches first, because closing a form changes OpenForms.
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                     lTexts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                     f.Close()
                                 Next
                             End Sub
        tmr.Start()
        Try
            action()
        Finally
            ' Stopped in Finally so the timer cannot go on closing forms after action throws.
            tmr.Stop()
        End Try
        Return lTexts
    End Function

    ''' <summary>The script, delimiter and skipped lines DeployDatabaseLogExtension picks.</summary>
    Private Function Deploy(db As SqlLib) As Boolean
        ' The MySQL script is split on a line-feed GO and skips the DELIMITER GO line. PostgreSQL
        ' splits on GO standing on its own CRLF-delimited line.
        If db.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
            Return db.ExecuteCommandFromFile(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SQL_Scripts", "mysql", "DeployAll.sql"), vbLf & "GO", False, New String() {"DELIMITER GO"})
        End If
        Return db.ExecuteCommandFromFile(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SQL_Scripts", "postgresql", "DeployAll.sql"), vbNewLine & "GO" & vbNewLine, False, Nothing)
    End Function

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub InstallExtension_CreatesTableAndProcedure_OnAnEmptyDatabase_AndASecondRunKeepsTheRows(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim db = TestDb.Connect(serverType)
        Dim bMySQL = serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL
        ' Drops the table, the archive and the routine. MySQL holds usp_write_to_log as a
        ' procedure and PostgreSQL as a function, so the DROP keyword follows the server type.
        For Each sDrop In {"DROP TABLE IF EXISTS tbllog", "DROP TABLE IF EXISTS tbllog_archive", If(bMySQL, "DROP PROCEDURE", "DROP FUNCTION") & " IF EXISTS usp_write_to_log"}
            Assert.True(db.ExecuteCommand(sDrop))
        Next
        ' Confirms the database really is empty of the log table before the first deploy.
        Assert.False(mdlMain.ValidateConnectionAndLogTable(db).TableExists)
        ' Counts the routine only in the connection's current schema, using each server's own
        ' function for it.
        Dim sRoutines = "SELECT COUNT(*) FROM information_schema.routines WHERE routine_name = 'usp_write_to_log' AND routine_schema = " & If(bMySQL, "DATABASE()", "current_schema()")

        Assert.True(Deploy(db))
        Assert.True(mdlMain.ValidateConnectionAndLogTable(db).TableExists)
        Assert.Equal(1, CInt(db.ExecuteCommand_GetSingleResult(sRoutines)))

        ' One row is written before redeploying. A count of 1 afterwards shows the second run
        ' neither empties nor recreates tbllog, and the routine count shows it is not duplicated.
        ProgramHost.AddLog(serverType, "Kept", "row before the second run", 1)
        Assert.True(Deploy(db))
        Assert.Equal(1, CInt(db.ExecuteCommand_GetSingleResult("SELECT COUNT(*) FROM tbllog")))
        Assert.Equal(1, CInt(db.ExecuteCommand_GetSingleResult(sRoutines)))
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub VerifyConnection_WritesTheTestMessage_AndAWrongPasswordShowsTheStatus(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        Dim frm = ProgramHost.NewMainForm(serverType)
        Dim bResult As Boolean

        ' A successful check must return True, show exactly one box and write one test row under
        ' the DatabaseLogTableViewer source.
        Dim lTexts = ClosingMessageBoxes(Sub() bResult = CBool(ProgramHost.CallPrivate(frm, "IsLogPackageInstalled", TestDb.Settings(serverType), True, True)))
        Assert.True(bResult)
        Assert.StartsWith("Server Connection & Log Table status OK", Assert.Single(lTexts))
        Dim dt = TestDb.Connect(serverType).OpenDataTable("SELECT source, message FROM tbllog", "", -1, False, Nothing, False)
        Assert.Equal("DatabaseLogTableViewer", CStr(Assert.Single(dt.Rows)("source")))
        Assert.Equal("Log Test Message: OK", CStr(dt.Rows(0)("message")))

        ' The same check with a wrong password must return False and report a Connection_Status_
        ' value in its one box. tbllog still holds only the first test row.
        lTexts = ClosingMessageBoxes(Sub() bResult = CBool(ProgramHost.CallPrivate(frm, "IsLogPackageInstalled", TestDb.Settings(serverType, "wrong"), True, True)))
        Assert.False(bResult)
        Assert.StartsWith("Verification Failed", Assert.Single(lTexts))
        Assert.Contains("Server Status: Connection_Status_", lTexts(0))
        Assert.Equal(1, CInt(TestDb.Connect(serverType).ExecuteCommand_GetSingleResult("SELECT COUNT(*) FROM tbllog")))
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub Save_ValuesComeBackFromANewSettingsLoad_AndAnEmptyBoxKeepsTheOldValue(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        Dim frm = ProgramHost.NewMainForm(serverType)
        ProgramHost.CallPrivate(frm, "FillConfig")
        ' The current values are kept so that Finally can put back what this test changes in the
        ' shared settings.
        Dim iDaysBack = ProgramHost.AppSettings.DaysBackDefault
        Dim iSQLTop = ProgramHost.AppSettings.SQLTopDefault
        Dim sColor = ProgramHost.AppSettings.Highlight_Color
        Dim sXmlHttpPath = ProgramHost.AppSettings.xmlHttpPath
        Try
            ' One day more than the stored value, so a reload that returned the old value would
            ' fail.
            CType(ProgramHost.GetPrivate(frm, "txtConfig_DaysBackDefault"), TextBox).Text = CStr(iDaysBack + 1)
            ' An empty box, after which SQLTopDefault must still hold its earlier value.
            CType(ProgramHost.GetPrivate(frm, "txtConfig_SQLTopDefault"), TextBox).Text = ""
            ' Highlight_Color is expected back as the decimal text of this colour's ToArgb value.
            CType(ProgramHost.GetPrivate(frm, "btnHighlightColor"), Button).BackColor = Color.FromArgb(-32576)
            ' The dialog supplies the connection fields, which must reappear in the Conn_ settings
            ' after the save.
            CType(ProgramHost.GetPrivate(frm, "DlsqlAuthDialog1"), DLSQLAuthDialog).ConnectionSettings = TestDb.Settings(serverType)

            ProgramHost.CallPrivate(frm, "btnConfig_Save_Click", Nothing, EventArgs.Empty)
            ' After the save, the main connection reports OK.
            Assert.True(mdlMain.IsConnectionOK)
            ' Reload reads the stored settings back, so the asserts check what was written rather
            ' than what is held in memory.
            ProgramHost.AppSettings.Reload()

            With ProgramHost.AppSettings
                Assert.Equal(iDaysBack + 1, .DaysBackDefault)
                Assert.Equal(iSQLTop, .SQLTopDefault)
                ' A setting SaveConfig does not assign is written by Settings.vb (Mono writes it empty).
                Assert.Equal(sXmlHttpPath, .xmlHttpPath)
                Assert.Equal("-32576", .Highlight_Color)
                Assert.Equal(CInt(serverType), .Conn_Server_Type)
                Assert.Equal(TestDb.Host, .Conn_Server)
                ' The port is stored as text, so the default port number is compared as a string.
                Assert.Equal(CStr(TestDb.DefaultPort(serverType)), .Conn_Port)
                Assert.Equal(TestDb.Database, .Conn_Database)
                Assert.Equal(TestDb.User, .Conn_Username)
                Assert.Equal(TestDb.Password, .Conn_Password)
            End With
        Finally
            ' Only these two were changed, because the empty box left SQLTopDefault as it was.
            ProgramHost.AppSettings.DaysBackDefault = iDaysBack
            ProgramHost.AppSettings.Highlight_Color = sColor
            ProgramHost.AppSettings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub LoadFromRepository_AServerFillsTheEditor_AGroupLeavesIt()
        Dim frm = ProgramHost.NewMainForm(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL)
        Dim dlg = CType(ProgramHost.GetPrivate(frm, "DlsqlAuthDialog1"), DLSQLAuthDialog)
        ' A server entry with a non-default port and SQL authentication, so each field is
        ' distinguishable in the editor.
        Dim svr As New DLGlobalInterfaces.IRepositoryServer With {
            .serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL, .serverAddress = "pg.local", .ServerPort = 5433,
            .AuthenticationType = SQLLibConnectionSettings.Authentication_Type_Enum.SQL_Authentication,
            .username = "reader", .password = "secret", .defaultDatabase = "logs"}

        ' The server selection fills the editor. The group selection that follows carries no
        ' server and must leave those fields as they are.
        ProgramHost.CallPrivate(frm, "f_RepositoryItemSelected", DLRepositoryCollection.RepositoryType_Enum.Servers, svr, Nothing)
        ProgramHost.CallPrivate(frm, "f_RepositoryItemSelected", DLRepositoryCollection.RepositoryType_Enum.Groups, Nothing, New DLGlobalInterfaces.IRepositoryGroup With {.groupName = "Group"})

        ' Index 2 of the server type combo is PostgreSQL, matching the DLSQLAuthDialog test.
        Assert.Equal(2, CType(dlg.Controls.Find("cboServerType", True)(0), ComboBox).SelectedIndex)
        Assert.Equal("pg.local", dlg.Controls.Find("cboServerName", True)(0).Text)
        Assert.Equal(5433D, CType(dlg.Controls.Find("numPort", True)(0), NumericUpDown).Value)
        Assert.Equal("reader", dlg.Controls.Find("txtUsername", True)(0).Text)
        Assert.Equal("logs", dlg.Controls.Find("cboDatabase", True)(0).Text)
        ' The password is read through ConnectionSettings rather than from a text box.
        Assert.Equal("secret", dlg.ConnectionSettings.Password)
    End Sub

End Class
