Imports System.Reflection
Imports DbLogViewer

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program as its tests drive it: the log extension deployed from its own SQL_Scripts into
''' the test database, the main connection (mdlMain.SqlConn) pointed there, and a main form whose
''' private members are called by name.
''' </summary>
Friend Module ProgramHost

    ''' <summary>
    ''' Runs the program's deploy script for the server type, as DeployDatabaseLogExtension does,
    ''' and empties the log and archive tables.
    ''' </summary>
    Public Sub FreshLogTable(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim db = TestDb.Connect(serverType)
        Dim bMySQL = serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL
        Dim sScript = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SQL_Scripts", If(bMySQL, "mysql", "postgresql"), "DeployAll.sql")
        Assert.True(db.ExecuteCommandFromFile(sScript, If(bMySQL, vbLf & "GO", vbNewLine & "GO" & vbNewLine), False, If(bMySQL, {"DELIMITER GO"}, Nothing)))
        Assert.True(db.ExecuteCommand("DELETE FROM tbllog"))
        Assert.True(db.ExecuteCommand("DELETE FROM tbllog_archive"))
    End Sub

    ''' <summary>Adds a row dated minutesAgo minutes before the server's now; returns its log_id.</summary>
    Public Function AddLog(serverType As SQLLibConnectionSettings.Server_Type_Enum, sSource As String, sMessage As String, iSeverity As Integer, Optional minutesAgo As Integer = 0) As Integer
        Dim db = TestDb.Connect(serverType)
        Dim sDate = If(serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL,
                       "NOW() - INTERVAL " & minutesAgo & " MINUTE", "now() - interval '" & minutesAgo & " minutes'")
        Assert.True(db.ExecuteCommand("INSERT INTO tbllog (log_date, severity, source, message) VALUES (" & sDate & ", " & iSeverity & ", " &
                                      If(sSource Is Nothing, "NULL", "'" & sSource.Replace("'", "''") & "'") & ", '" & sMessage.Replace("'", "''") & "')"))
        Return CInt(db.ExecuteCommand_GetSingleResult("SELECT MAX(log_id) FROM tbllog"))
    End Function

    ''' <summary>The program's My.Settings.</summary>
    Public ReadOnly Property AppSettings As Global.DbLogViewer.My.MySettings
        Get
            Return Global.DbLogViewer.My.MySettings.Default
        End Get
    End Property

    ''' <summary>Points the program's main connection at the test database.</summary>
    Public Sub UseDatabase(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        mdlMain.SqlConn = TestDb.Connect(serverType)
        mdlMain.cacheObjects = Nothing
    End Sub

    ''' <summary>A main form on the test database, not shown.</summary>
    Public Function NewMainForm(serverType As SQLLibConnectionSettings.Server_Type_Enum) As frmMain
        UseDatabase(serverType)
        Return New frmMain
    End Function

    ''' <summary>Calls a member of the form, private ones included.</summary>
    Public Function CallPrivate(o As Object, sName As String, ParamArray args() As Object) As Object
        Return o.GetType().InvokeMember(sName, BindingFlags.InvokeMethod Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, Nothing, o, args)
    End Function

    ''' <summary>Reads a field of the form, private ones included.</summary>
    Public Function GetPrivate(o As Object, sName As String) As Object
        Return o.GetType().InvokeMember(sName, BindingFlags.GetField Or BindingFlags.GetProperty Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, Nothing, o, Nothing)
    End Function

End Module
