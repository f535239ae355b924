''' <summary>
''' The test databases that .ci/run creates on this machine: one MariaDB and one PostgreSQL
''' database with the same user, reached on 127.0.0.1 (TEST_DB_HOST and friends override them).
''' </summary>
Public Module TestDb

    Public ReadOnly Host As String = If(Environment.GetEnvironmentVariable("TEST_DB_HOST"), "127.0.0.1")
    Public ReadOnly Database As String = If(Environment.GetEnvironmentVariable("TEST_DB_NAME"), "logtest")
    ''' <summary>A database of the same user with no log table.</summary>
    Public ReadOnly EmptyDatabase As String = If(Environment.GetEnvironmentVariable("TEST_DB_EMPTY"), "logempty")
    Public ReadOnly User As String = If(Environment.GetEnvironmentVariable("TEST_DB_USER"), "loguser")
    Public ReadOnly Password As String = If(Environment.GetEnvironmentVariable("TEST_DB_PASSWORD"), "logpass")

    Public ReadOnly Property ServerTypes As IEnumerable(Of Object())
        Get
            Return {New Object() {SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL},
                    New Object() {SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL}}
        End Get
    End Property

    Public Function DefaultPort(serverType As SQLLibConnectionSettings.Server_Type_Enum) As Integer
        Return If(serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL, 3306, 5432)
    End Function

    ''' <summary>Settings as the program fills them from its Config tab.</summary>
    Public Function Settings(serverType As SQLLibConnectionSettings.Server_Type_Enum, Optional pass As String = Nothing) As SQLLibConnectionSettings
        Dim s As New SQLLibConnectionSettings
        s.Server_Type = serverType
        s.Server_Address = Host
        s.Server_Port = DefaultPort(serverType)
        s.Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.SQL_Authentication
        s.Username = User
        s.Password = If(pass, Password)
        s.Database = Database
        Return s
    End Function

    Public Function Connect(serverType As SQLLibConnectionSettings.Server_Type_Enum, Optional sDatabase As String = Nothing) As SqlLib
        Dim lib1 As New SqlLib(New DLLogger)
        lib1.Settings = Settings(serverType)
        If sDatabase IsNot Nothing Then lib1.Settings.Database = sDatabase
        Return lib1
    End Function

    Public Function UniqueName(prefix As String) As String
        Return prefix & "_" & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

End Module
