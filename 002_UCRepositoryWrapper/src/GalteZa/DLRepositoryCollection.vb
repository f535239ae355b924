' Wraps a repository database of servers and groups behind one shared SqlLib connection. Load
' checks that the connection is online and upgrades the schema when the stored version is older
' than the application setting. It then reads the Servers and Groups tables into a shared DataSet,
' which Data, Count and FindEntryByName query. The save, load and delete methods instead send
' command texts taken from the settings object straight to the database with named parameters, and
' most of them report exceptions and return a default. Successful edits raise RepositoryChanged,
' mostly through RaiseRepositoryChangedEvent, which first runs the cache command for "Repository".
Namespace GalteZa
Public Class DLRepositoryCollection

    ''' <summary>
    ''' Holds the Servers and Groups tables only once Load has run. Before that it has no tables, so
    ''' Data returns Nothing and lookups through it fail.
    ''' </summary>
    Private _RepositoryDataset As New DataSet("Repository")
    ''' <summary>
    ''' Replaced by a fresh table on every Load that reaches the query, so Clear empties whichever
    ''' table this field currently points to.
    ''' </summary>
    Private _DT_RepositoryServers As New DataTable("Servers")
    Private _DT_RepositoryGroups As New DataTable("Groups")

    '' Database Connection
    Private WithEvents _MyConnection As New SqlLib
    ''' <summary>
    ''' WithEvents lets the SQLExecutionProgress handler at the end of the class relay progress from
    ''' whichever SqlLib DeployRepositoryDatabase assigns here. When validateRepositoryVersion calls
    ''' it, that is the same object as _MyConnection.
    ''' </summary>
    Private WithEvents _DeployRepositoryConnection As New SqlLib

    ''' <summary>
    ''' Supplies the command texts (Servers, Groups, serverLoad, groupSave and so on) that the
    ''' database methods send; their content is defined outside this class.
    ''' </summary>
    Private _Settings As New DLRepositoryCollectionSettings
    Private _Source_Type As Repository_Source_Type_Enum
    Private _XMLFileLocation As String = ""
    Private _Common As New Common.DLCommonFunctions

    ''' <summary>
    ''' Set False at the start of each Load and True only once the connection is found online.
    ''' </summary>
    Private _ConnectedToRepository As Boolean = False

#Region " Objects Type Enumerators "


    ''' <summary>
    ''' The first Load raises StateLoaded and later Loads that replace existing tables raise
    ''' StateReloaded. Edits and Save raise StateChanged, and only StateChanged also runs the cache
    ''' command.
    ''' </summary>
    Public Enum RepositoryState_Enum
        StateLoaded = 0
        StateReloaded = 1
        StateChanged = 2
    End Enum


    ''' <summary>
    ''' AllObjects is used for whole-repository events; Data and Count map only Servers and Groups
    ''' to a table.
    ''' </summary>
    Public Enum RepositoryType_Enum
        Servers = 0
        Groups = 1
        AllObjects = 2
    End Enum


    Public Enum Repository_Source_Type_Enum
        Repository_Source_Type_Database = 1
        Repository_Source_Type_XMLFile = 2
    End Enum
#End Region

#Region " Events "

    ''' <summary>
    ''' Raised after a Load or a successful edit, telling handlers which state applies and which
    ''' kind of object changed.
    ''' </summary>
    Public Event RepositoryChanged(ByVal NewState As RepositoryState_Enum, ByVal WhichObjects As RepositoryType_Enum)
    ''' <summary>
    ''' Relays the deployment connection's script progress: current item, item total and percent.
    ''' </summary>
    Public Event SQLExecutionProgress(ByVal Item As Integer, ByVal OutOfItem As Integer, ByVal percent As Integer)
    ''' <summary>
    ''' Brackets DeployRepositoryDatabase; the completed event fires after both success and failure.
    ''' </summary>
    Public Event RepositoryDeployStarted()
    Public Event RepositoryDeployCompleted()

#End Region

#Region " Properties "

    ''' <summary>
    ''' Reflects only the last Load; a later change in the connection is not seen until Load runs
    ''' again.
    ''' </summary>
    Public ReadOnly Property ConnectedToRepository As Boolean
        Get
            Return _ConnectedToRepository
        End Get
    End Property

    ''' <summary>
    ''' Exposes the shared SqlLib, so callers changing its settings affect every command this class
    ''' sends.
    ''' </summary>
    Public ReadOnly Property Connection() As SqlLib
        Get
            Return _MyConnection
        End Get
    End Property


    ''' <summary>
    ''' Maps the enum to the table name that Load gave each table.
    ''' </summary>
    Public ReadOnly Property Data(ByVal RepositoryObjectType As RepositoryType_Enum) As DataTable
        Get
            Dim TableName As String = ""
            If RepositoryObjectType = RepositoryType_Enum.Servers Then
                TableName = "Servers"
            ElseIf RepositoryObjectType = RepositoryType_Enum.Groups Then
                TableName = "Groups"
            End If

            Return _RepositoryDataset.Tables(TableName)
        End Get
    End Property

    ''' <summary>
    ''' Builds the command by replacing the {0} placeholder with the object name as a quoted SQL
    ''' literal, doubling any single quote (Srv'1 becomes 'Srv''1'), then converts the single result
    ''' with CInt. Nothing is caught here, so a failed query or a non-numeric result reaches the
    ''' caller.
    ''' </summary>
    Public ReadOnly Property RepositoryCacheDataNumerator(ByVal Repository_Object As String) As Integer
        Get
            Dim CMDText As String = _Settings.RepositoryCacheData.ToString.Replace("{0}", "'" & Replace(Repository_Object, "'", "''") & "'")
            Return CInt(_MyConnection.ExecuteCommand_GetSingleResult(CMDText))
        End Get

    End Property


    ''' <summary>
    ''' Load and every command use these same settings, so they must be set (here or by
    ''' InitStandaloneConnection) before Load.
    ''' </summary>
    Public Property ConnectionSettings() As SQLLibConnectionSettings
        Get
            Return _MyConnection.Settings
        End Get
        Set(ByVal value As SQLLibConnectionSettings)
            _MyConnection.Settings = value
        End Set
    End Property


    ''' <summary>
    ''' Reads the loaded tables, so it only works after Load has filled the dataset.
    ''' </summary>
    Public ReadOnly Property Count(ByVal RepositoryObjectType As RepositoryType_Enum) As Integer
        Get
            Return Data(RepositoryObjectType).Rows.Count
        End Get
    End Property


    Public Property Source_Type() As Repository_Source_Type_Enum
        Get
            Return _Source_Type
        End Get
        Set(ByVal value As Repository_Source_Type_Enum)
            _Source_Type = value
        End Set
    End Property


    Public Property XMLFileLocation() As String
        Get
            Return _XMLFileLocation
        End Get
        Set(ByVal value As String)
            _XMLFileLocation = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Runs the RepositoryCacheDataSet command with the same {0} quoting as
    ''' RepositoryCacheDataNumerator. RaiseRepositoryChangedEvent calls it with "Repository" before
    ''' every StateChanged event, and errors are not caught here.
    ''' </summary>
    Public Sub RepositoryCacheDataRaise(ByVal Repository_Object As String)
        Dim CMDText As String = _Settings.RepositoryCacheDataSet.ToString.Replace("{0}", "'" & Replace(Repository_Object, "'", "''") & "'")
        _MyConnection.ExecuteCommand(CMDText, False)
    End Sub

    Public Function ServersInGroup(ByVal GroupName As String) As DataTable
        Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim strSQL As String
        If (GroupName <> "<All>") Then
            strSQL = _Settings.ServersInGroup.ToString()
            CMD.CommandText = strSQL
            CMD.Parameters.Add(New SqlClient.SqlParameter("@GroupName", GroupName)).Value = GroupName
        Else
            ' all servers
            CMD.CommandText = _Settings.Servers.ToString()
            strSQL = _Settings.Servers.ToString()
        End If

        Return _MyConnection.ExecuteCommandWithParametersReturnDataTable(CMD, "")
    End Function

    'sp procedures
    ''server CRUD methods

    ''create update server
    Public Function ServerSave(ByVal serverName As String, ByVal ServerDetails As SQLLibConnectionSettings, _
                               Optional ByVal serverComments As String = Nothing, _
                               Optional ByVal serverGuid As System.Guid = Nothing, _
                               Optional ByVal enforceInsert As Boolean = False) As Boolean

        ' Saves or updates one server through the serverSave command, taking the address, type,
        ' credentials, protocol, database and Encrypt flag from the given settings.
        Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim strSQL As String
        Dim retVal As Boolean = True

        Try
            strSQL = _Settings.serverSave.ToString()
            CMD.CommandText = strSQL
            With CMD.Parameters
                .Add(New SqlClient.SqlParameter("@ServerLogicalName", serverName))
                .Add(New SqlClient.SqlParameter("@ServerAddress", ServerDetails.Server_Address))
                .Add(New SqlClient.SqlParameter("@ServerTypeEnum", ServerDetails.Server_Type))
                .Add(New SqlClient.SqlParameter("@AuthenticationTypeEnum", ServerDetails.Authentication_Type))
                .Add(New SqlClient.SqlParameter("@ServerUsername", ServerDetails.Username))
                .Add(New SqlClient.SqlParameter("@ServerPassword", ServerDetails.Password))
                .Add(New SqlClient.SqlParameter("@enforceInsert", enforceInsert))
                ' For a Guid, Nothing means Guid.Empty, so an omitted or empty Guid leaves out
                ' @ServerGuid; likewise, comments of Nothing leave out @ServerComments.
                If serverGuid <> Nothing Then .Add(New SqlClient.SqlParameter("@ServerGuid", serverGuid))
                If serverComments IsNot Nothing Then .Add(New SqlClient.SqlParameter("@ServerComments", serverComments))
                .Add(New SqlClient.SqlParameter("@OverrideProtocolEnum", ServerDetails.Server_Protocol))
                .Add(New SqlClient.SqlParameter("@OverrideDefaultDatabase", ServerDetails.Database))
                .Add(New SqlClient.SqlParameter("@Encrypt", ServerDetails.Encrypt))
            End With
            ' The scalar result is converted implicitly to Boolean, so zero means failure and any
            ' non-zero number means success.
            retVal = _MyConnection.ExecuteCommandWithParametersReturnScalar(CMD)
            If retVal Then
                ' Raised directly rather than through RaiseRepositoryChangedEvent, so the
                ' "Repository" cache command is not run after a server save.
                RaiseEvent RepositoryChanged(RepositoryState_Enum.StateChanged, RepositoryType_Enum.Servers)
            End If
        Catch ex As Exception
            ' Failures are logged and reported to the caller as False rather than thrown.
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            retVal = False
        End Try

        Return retVal
    End Function

    ''delete server
    Public Function serverDelete(ByVal serverName As String) As Boolean
        ' Deletes by logical name only. A successful delete raises no RepositoryChanged event, so
        ' listeners learn of it only through their own reload.
        Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim strSQL As String
        Dim retVal As Boolean = True

        Try
            strSQL = _Settings.serverDelete.ToString()
            CMD.CommandText = strSQL
            ' parameter match with sp
            CMD.Parameters.Add(New SqlClient.SqlParameter("@ServerLogicalName", serverName)).Value = serverName
            retVal = _MyConnection.ExecuteCommandWithParametersReturnScalar(CMD)
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            retVal = False
        End Try

        Return retVal
    End Function

    ''load group details
    Public Function groupLoad(Optional ByVal groupGuid As System.Guid = Nothing _
                               , Optional ByVal groupName As String = Nothing _
                               ) As Interfaces.DLGlobalInterfaces.IRepositoryGroup
        ' Returned even when nothing matches or the query fails, so callers get an object with
        ' unset fields rather than Nothing.
        Dim retVal As New Interfaces.DLGlobalInterfaces.IRepositoryGroup
        Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim strSQL As String
        Try
            strSQL = _Settings.groupLoad.ToString()
            CMD.CommandText = strSQL
            ' Guid.Empty counts as not given; the Guid, the name or both may be sent.
            If groupGuid <> Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@groupGuid", groupGuid))
            End If
            If groupName IsNot Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@groupName", groupName))
            End If
            CMD.Parameters.Add(New SqlClient.SqlParameter("@ReturnServersInGroup", 0))

            Dim dt As DataTable = _MyConnection.ExecuteCommandWithParametersReturnDataTable(CMD, "")
            ' When several rows match, only the first is used.
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                retVal.groupGuid = dr("groupGuid")
                retVal.groupName = dr("groupName")
                ' A group that has never been updated reports its insert time as lastUpdated.
                If IsDBNull(dr("dtUpdate")) Then
                    retVal.lastUpdated = dr("dtInsert")
                Else
                    retVal.lastUpdated = dr("dtUpdate")
                End If
                dr = Nothing
            Else
                WriteDebug("Group not Found: " & groupName & " / " & groupGuid.ToString, _
                           3, DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
            End If

            dt = Nothing
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return retVal
    End Function

    ''load server details
    Public Function serverLoad(Optional ByVal ServerGuid As System.Guid = Nothing _
                               , Optional ByVal serverAddress As String = Nothing _
                               , Optional ByVal serverLogicalName As String = Nothing _
                               ) As Interfaces.DLGlobalInterfaces.IRepositoryServer
        ' serverLoadSQLLibConnectionSettings and serverLoadDr make the same lookup, each sending
        ' the serverLoad command with whichever of Guid, address and logical name are given. This
        ' one copies the first row into a server object, which stays empty when nothing matches or
        ' an error occurs.
        Dim retVal As New Interfaces.DLGlobalInterfaces.IRepositoryServer
        Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim strSQL As String
        Try
            strSQL = _Settings.serverLoad.ToString()
            CMD.CommandText = strSQL
            If ServerGuid <> Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@ServerGuid", ServerGuid))
            End If
            If serverAddress IsNot Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@serverAddress", serverAddress))
            End If
            If serverLogicalName IsNot Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@serverLogicalName", serverLogicalName))
            End If
            Dim dt As DataTable = _MyConnection.ExecuteCommandWithParametersReturnDataTable(CMD, "")
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                retVal.serverGuid = dr("serverGuid")
                retVal.serverAddress = dr("serverAddress")
                retVal.serverLogicalname = dr("serverLogicalname")
                ' Nullable columns (comments, default database, server type) are copied only when
                ' present, so otherwise they keep the new object's defaults.
                If Not IsDBNull(dr("serverComments")) Then retVal.serverComments = dr("serverComments")
                ' An unrecognised AuthenticationTypeValue or protocol makes Enum.Parse throw; the
                ' catch logs it and the partly filled object is still returned.
                retVal.AuthenticationType = [Enum].Parse(GetType(SQLLibConnectionSettings.Authentication_Type_Enum), dr("AuthenticationTypeValue"))
                retVal.username = dr("serverUsername")
                retVal.password = dr("serverPassword")
                If Not IsDBNull(dr("DefaultDatabase")) Then retVal.defaultDatabase = dr("DefaultDatabase")
                If Not IsDBNull(dr("ServerTypeEnum")) Then retVal.serverType = dr("ServerTypeEnum")
                retVal.protocol = [Enum].Parse(GetType(SQLLibConnectionSettings.Server_Protocol_Enum), dr("protocol"))
                retVal.Encrypt = dr("Encrypt")
                dr = Nothing

            Else
                WriteDebug("Server not found: " & ServerGuid.ToString & "/" & serverAddress & "/" & serverLogicalName, _
                           "DLRepositoryCollection.serverLoad", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
            End If

            dt = Nothing
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return retVal
    End Function

    ''load server details into sql connection obj
    Public Function serverLoadSQLLibConnectionSettings(Optional ByVal ServerGuid As System.Guid = Nothing _
                               , Optional ByVal serverAddress As String = Nothing _
                               , Optional ByVal serverLogicalName As String = Nothing _
                               ) As SQLLibConnectionSettings
        ' Builds connection settings from the serverLoad row so the result can be given to a
        ' SqlLib. Unlike serverDataRowToSqlLibSettings, it takes the server type from the
        ' ServerTypeEnum column rather than the ServerTypeValue text.
        Dim retVal As New SQLLibConnectionSettings
        Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim strSQL As String
        Try
            strSQL = _Settings.serverLoad.ToString()
            CMD.CommandText = strSQL
            If ServerGuid <> Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@ServerGuid", ServerGuid))
            End If
            If serverAddress IsNot Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@serverAddress", serverAddress))
            End If
            If serverLogicalName IsNot Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@serverLogicalName", serverLogicalName))
            End If
            Dim dt As DataTable = _MyConnection.ExecuteCommandWithParametersReturnDataTable(CMD, "")
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                retVal.Server_Address = dr("serverAddress")
                retVal.Authentication_Type = [Enum].Parse(GetType(SQLLibConnectionSettings.Authentication_Type_Enum), dr("AuthenticationTypeValue"))
                retVal.Username = dr("serverUsername")
                retVal.Password = dr("serverPassword")
                If Not IsDBNull(dr("DefaultDatabase")) Then retVal.Database = dr("DefaultDatabase")
                If Not IsDBNull(dr("ServerTypeEnum")) Then retVal.Server_Type = dr("ServerTypeEnum")
                retVal.Server_Protocol = [Enum].Parse(GetType(SQLLibConnectionSettings.Server_Protocol_Enum), dr("protocol"))
                retVal.Encrypt = dr("Encrypt")
                dr = Nothing

            Else
                WriteDebug("Server not found: " & ServerGuid.ToString & "/" & serverAddress & "/" & serverLogicalName, _
                           "DLRepositoryCollection.serverLoad", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
            End If

            dt = Nothing
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return retVal
    End Function

    Public Function serverLoadDr(Optional ByVal ServerGuid As System.Guid = Nothing _
                               , Optional ByVal serverAddress As String = Nothing _
                               , Optional ByVal serverLogicalName As String = Nothing _
                               ) As DataRow
        Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
        ' Stays Nothing when no row matches or the query fails, so callers must check it before
        ' use.
        Dim retVal As DataRow = Nothing
        Dim strSQL As String
        Try
            strSQL = _Settings.serverLoad.ToString()
            CMD.CommandText = strSQL
            If ServerGuid <> Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@ServerGuid", ServerGuid))
            End If
            If serverAddress IsNot Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@serverAddress", serverAddress))
            End If
            If serverLogicalName IsNot Nothing Then
                CMD.Parameters.Add(New SqlClient.SqlParameter("@serverLogicalName", serverLogicalName))
            End If
            Dim dt As DataTable = _MyConnection.ExecuteCommandWithParametersReturnDataTable(CMD, "")
            If dt.Rows.Count > 0 Then
                retVal = dt.Rows(0)
            Else
                WriteDebug("Server not found: " & ServerGuid.ToString & "/" & serverAddress & "/" & serverLogicalName, _
                           "DLRepositoryCollection.serverLoad", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
            End If

            dt = Nothing
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Converts a server row, such as one from serverLoadDr, reading the server type from the
    ''' ServerTypeValue text.
    ''' </summary>
    Public Function serverDataRowToSqlLibSettings(ByVal dr As DataRow) As SQLLibConnectionSettings
        Dim retVal As New SQLLibConnectionSettings
        Try
            With dr
                ' For example, "PostgreSQL" gives Server_Type_PostgreSQL, while any other text or
                ' DBNull leaves the default of a new SQLLibConnectionSettings. A row lacking any
                ' column read here throws, and the settings built so far are returned after the
                ' error is reported.
                If Not IsDBNull(.Item("ServerTypeValue")) Then
                    If .Item("ServerTypeValue") = "SQL Server" Then
                        retVal.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer
                    ElseIf .Item("ServerTypeValue") = "MySQL" Then
                        retVal.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL
                    ElseIf .Item("ServerTypeValue") = "PostgreSQL" Then
                        retVal.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL
                    End If
                End If

                retVal.Server_Address = .Item("serverAddress")
                ' Authentication type and protocol are stored as enum names or numbers and parsed
                ' back. An unknown value throws, and the settings built so far are returned.
                retVal.Authentication_Type = [Enum].Parse(GetType(SQLLibConnectionSettings.Authentication_Type_Enum), .Item("AuthenticationTypeValue"))
                retVal.Username = .Item("serverUsername")
                retVal.Password = .Item("serverPassword")
                If Not IsDBNull(.Item("DefaultDatabase")) Then retVal.Database = .Item("DefaultDatabase")
                retVal.Server_Protocol = [Enum].Parse(GetType(SQLLibConnectionSettings.Server_Protocol_Enum), .Item("protocol"))
                retVal.Encrypt = .Item("Encrypt")
            End With
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return retVal
    End Function

    ''create update group
    Public Function groupSave(ByVal GroupName As String, Optional ByVal groupGuid As System.Guid = Nothing) As Boolean
        ' A name of Nothing or an empty name returns False before any database call. The function
        ' name serves as the return value, so an exception leaves it at its default of False.
        If Not GroupName Is Nothing And Not (GroupName = "") Then
            Try
                Dim strSQL As String = _Settings.groupSave.ToString
                Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
                CMD.CommandText = strSQL

                CMD.Parameters.Add(New SqlClient.SqlParameter("@groupName", GroupName))
                ' Guid.Empty means no @GroupGuid is sent, so the command receives only the name.
                If groupGuid <> Nothing Then
                    CMD.Parameters.Add(New SqlClient.SqlParameter("@GroupGuid", groupGuid))
                End If
                groupSave = _MyConnection.ExecuteCommandWithParametersReturnScalar(CMD)

                ' Success goes through RaiseRepositoryChangedEvent, so the "Repository" cache
                ' command runs before listeners hear of the change.
                If groupSave = True Then
                    RaiseRepositoryChangedEvent(RepositoryState_Enum.StateChanged, RepositoryType_Enum.Groups)
                End If
            Catch ex As Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            End Try
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Links a server to a group by their names. The result comes from the scalar and stays False
    ''' after an exception, and a change is reported as a Groups change.
    ''' </summary>
    Public Function serverGroupAssign(ByVal ServerName As String, ByVal groupName As String) As Boolean
        Try
            Dim strSQL As String = _Settings.serverGroupAssign.ToString()

            Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
            CMD.CommandText = strSQL

            CMD.Parameters.Add(New SqlClient.SqlParameter("@ServerName", ServerName))
            CMD.Parameters.Add(New SqlClient.SqlParameter("@groupName", groupName))

            serverGroupAssign = _MyConnection.ExecuteCommandWithParametersReturnScalar(CMD)

            If serverGroupAssign = True Then
                RaiseRepositoryChangedEvent(RepositoryState_Enum.StateChanged, RepositoryType_Enum.Groups)
            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Mirror of serverGroupAssign that sends the serverGroupUnassign command instead.
    ''' </summary>
    Public Function serverGroupUnassign(ByVal ServerName As String, ByVal groupName As String) As Boolean
        Try
            Dim strSQL As String = _Settings.serverGroupUnassign.ToString()

            Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
            CMD.CommandText = strSQL

            CMD.Parameters.Add(New SqlClient.SqlParameter("@ServerName", ServerName))
            CMD.Parameters.Add(New SqlClient.SqlParameter("@groupName", groupName))

            serverGroupUnassign = _MyConnection.ExecuteCommandWithParametersReturnScalar(CMD)

            If serverGroupUnassign = True Then
                RaiseRepositoryChangedEvent(RepositoryState_Enum.StateChanged, RepositoryType_Enum.Groups)
            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

    End Function

    ''delete
    Public Function groupDelete(Optional ByVal GroupName As String = Nothing, Optional ByVal groupGuid As System.Guid = Nothing) As Boolean
        ' A group name is required even though both arguments are optional, so a call with only a
        ' Guid returns False. When both are given, both are sent.
        If Not GroupName Is Nothing And Not (GroupName = "") Then
            Try
                ' The command text is this literal rather than one taken from the settings object.
                Dim strSQL As String = "groupDelete"

                Dim CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
                CMD.CommandText = strSQL

                If Not GroupName Is Nothing Then
                    CMD.Parameters.Add(New SqlClient.SqlParameter("@groupName", GroupName))
                End If
                If groupGuid <> Nothing Then
                    CMD.Parameters.Add(New SqlClient.SqlParameter("@GroupGuid", groupGuid))
                End If

                groupDelete = _MyConnection.ExecuteCommandWithParametersReturnScalar(CMD)

                If groupDelete = True Then
                    RaiseRepositoryChangedEvent(RepositoryState_Enum.StateChanged, RepositoryType_Enum.Groups)
                End If
            Catch ex As Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            End Try
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Searches only the tables filled by Load. Servers are matched by logical name with a linear
    ''' scan, because that table's key is the address plus the logical name; Groups use Rows.Find on
    ''' their GroupName key. Both return the first match or Nothing. An error, such as calling
    ''' before Load, is reported and also gives Nothing.
    ''' </summary>
    Public Function FindEntryByName(ByVal ObjectType As RepositoryType_Enum, ByVal ObjectName As String) As DataRow
        Dim Result As DataRow = Nothing
        Try
            If ObjectType = RepositoryType_Enum.Servers Then
                Result = _RepositoryDataset.Tables("Servers").Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) r("ServerLogicalName").ToString() = ObjectName)
            ElseIf ObjectType = RepositoryType_Enum.Groups Then
                Result = _RepositoryDataset.Tables("Groups").Rows.Find(ObjectName)
            End If
        Catch ex As Exception
            ReportError(ex, "RepositoryCollection.FindEntryByName", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
        Return Result
    End Function


    Public Function GetVariablesForServer(ByVal ServerName As String) As DataTable
        ' Here the placeholder is %1 rather than {0}; the name is inserted as a quoted literal
        ' with single quotes doubled.
        Dim CMDText As String = _Settings.ServerVariables.ToString.Replace("%1", "'" & Replace(ServerName, "'", "''") & "'")
        Dim RV As New DataTable
        Try
            RV = _MyConnection.OpenDataTable(CMDText, "", -1, False)
            Return RV
        Catch ex As Exception
            ReportError(ex, "GetVariablesForServer", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            ' A failure returns Nothing rather than an empty table, so callers must check for it.
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Reads the stored version as a Single and deploys the bundled script when it is lower than
    ''' the LatestRepositoryVersion setting. For example, stored 1.2 against 1.3 deploys, while an
    ''' equal or higher value leaves the database alone. Exceptions are not caught here, so they
    ''' reach Load's handler.
    ''' </summary>
    Private Sub validateRepositoryVersion()

        Dim repositoryVersion As Single
        With _MyConnection

            repositoryVersion = .ExecuteCommand_GetSingleResult("SELECT [Version] FROM repositoryVersion")

            If repositoryVersion < My.Settings.LatestRepositoryVersion Then
                MyLogger.WriteToLog("Deploying updated repository. Found version: " & repositoryVersion & ", New version: " & My.Settings.LatestRepositoryVersion, DLLogger.LogSeverity_Enum.LogSeverity_Information, "")
                ' Runs on the same connection Load uses, and its script progress is relayed
                ' through SQLExecutionProgress.
                DeployRepositoryDatabase(_MyConnection)
                MyLogger.WriteToLog("Deploying updated repository completed.", DLLogger.LogSeverity_Enum.LogSeverity_Information, "")
            End If
        End With


    End Sub

    ''' <summary>
    ''' Points the connection at the DLRepository database on the repository server saved in the
    ''' registry by the repository configuration (the values UCRepository.loadSettingsFromReg
    ''' reads), so serverLoad and the other commands work without a UCRepository tree, as for the
    ''' program's /connect:{guid}.
    ''' </summary>
    Public Sub InitStandaloneConnection()
        Dim authType As String
        Try
            With _MyConnection.Settings
                .Server_Address = Reg.GetValue("Server_Address", Nothing, False)
                authType = Reg.GetValue("Authentication_Type", SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows, True)
                [Enum].TryParse(authType, .Authentication_Type)
                .Username = Reg.GetValue("Username", "sa", True)
                .Password = Reg.GetValue("Password", "", True)
                .Database = "DLRepository"
            End With
            ' The connection string is built again from these settings on its next use.
            _MyConnection.ConnectionString = Nothing
        Catch ex As Exception
            ReportError(ex, "DLRepositoryCollection.InitStandaloneConnection", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when both tables were read and swapped into the dataset. An offline
    ''' connection returns False with no event and leaves the previous tables in place; an exception
    ''' also returns False after being reported.
    ''' </summary>
    Public Function Load() As Boolean
        Dim CMDText As String = ""
        Dim Removed As Boolean = False
        Dim ReLoaded As Boolean = False

        WriteDebug("DLRepositoryCollection.Load Started", "", DLLogger.LogSeverity_Enum.LogSeverity_Verbose)

        Try
            With _MyConnection

                .Settings.Server_Type = _MyConnection.Settings.Server_Type
                .Settings.Database = _MyConnection.Settings.Database
                .Settings.Server_Address = _MyConnection.Settings.Server_Address
                .Settings.Authentication_Type = _MyConnection.Settings.Authentication_Type
                .Settings.Encrypt = _MyConnection.Settings.Encrypt
                ' The connection details come from ConnectionSettings or InitStandaloneConnection;
                ' only AsyncConnection is forced here, before the status check.
                .Settings.AsyncConnection = True

                _ConnectedToRepository = False

                Dim cmd As New SqlClient.SqlCommand

                ' Only an online connection goes on to the version check and the queries.
                If (.CurrentConnectionStatus = SqlLib.Connection_Status_Enum.Connection_Status_Online) Then
                    _ConnectedToRepository = True

                    ' The version check and any upgrade run before the tables are read, so the
                    ' queries see the current schema.
                    validateRepositoryVersion()

                    Dim pks() As DataColumn

                    CMDText = _Settings.Servers.ToString


                    cmd.CommandText = _Settings.Servers.ToString
                    _DT_RepositoryServers = .ExecuteCommandWithParametersReturnDataTable(cmd, "Servers")

                    ' A two-slot array makes the server key the address and logical name pair.
                    ' Setting the key over rows with a duplicate pair throws, which the catch
                    ' reports as a failed Load.
                    pks = New DataColumn(1) {}
                    pks(0) = _DT_RepositoryServers.Columns("ServerAddress")
                    pks(1) = _DT_RepositoryServers.Columns("ServerLogicalName")
                    _DT_RepositoryServers.PrimaryKey = pks


                    cmd.CommandText = _Settings.Groups.ToString
                    CMDText = _Settings.Groups.ToString
                    _DT_RepositoryGroups = .ExecuteCommandWithParametersReturnDataTable(cmd, "Groups")

                    ' A one-column key on GroupName lets FindEntryByName use Rows.Find(name).
                    pks = New DataColumn(0) {}
                    pks(0) = _DT_RepositoryGroups.Columns("GroupName")
                    _DT_RepositoryGroups.PrimaryKey = pks

                    ' The old tables are removed only after both new ones have been read, so a
                    ' failed query leaves the dataset's previous data in place.
                    If _RepositoryDataset.Tables.Count > 0 Then
                        Removed = True
                        _RepositoryDataset.Tables.Clear()
                    End If

                    _RepositoryDataset.Tables.Add(_DT_RepositoryServers)
                    _RepositoryDataset.Tables.Add(_DT_RepositoryGroups)

                    ReLoaded = True

                    ' Neither of these states runs the cache command, which
                    ' RaiseRepositoryChangedEvent keeps for StateChanged.
                    If Removed Then
                        RaiseRepositoryChangedEvent(RepositoryState_Enum.StateReloaded, RepositoryType_Enum.AllObjects)
                    Else
                        RaiseRepositoryChangedEvent(RepositoryState_Enum.StateLoaded, RepositoryType_Enum.AllObjects)
                    End If


                Else
                    ReLoaded = False

                End If
            End With
        Catch ex As Exception
            ReLoaded = False
            ReportError(ex, "RepositoryCollection.Load", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        WriteDebug("DLRepositoryCollection.Load Completed", "", DLLogger.LogSeverity_Enum.LogSeverity_Verbose)

        Return ReLoaded
    End Function

    ''' <summary>
    ''' Only marks every row in memory as unchanged via AcceptChanges; nothing is written to the
    ''' database here. It then raises StateChanged for all objects, which runs the "Repository"
    ''' cache command.
    ''' </summary>
    Public Sub Save()
        Dim i As Integer = 0
        For i = 0 To _RepositoryDataset.Tables.Count - 1
            _RepositoryDataset.Tables.Item(i).AcceptChanges()
        Next
        RaiseRepositoryChangedEvent(RepositoryState_Enum.StateChanged, RepositoryType_Enum.AllObjects)
    End Sub

    ''' <summary>
    ''' Every StateChanged first runs RepositoryCacheDataRaise("Repository"). If that throws, the
    ''' event is not raised and the exception goes to the caller's handler.
    ''' </summary>
    Private Sub RaiseRepositoryChangedEvent(ByVal NewState As RepositoryState_Enum, ByVal WhichObjects As RepositoryType_Enum)
        If NewState = RepositoryState_Enum.StateChanged Then
            RepositoryCacheDataRaise("Repository")
        End If
        RaiseEvent RepositoryChanged(NewState, WhichObjects)
    End Sub

#End Region

#Region " Database Modifications Code "
    '====================================
    '=== Database Modifications Code ====
    '====================================

    Public Sub New()
        ' Defaults the source to the database and gives the shared connection the program's
        ' logger.
        Source_Type = Repository_Source_Type_Enum.Repository_Source_Type_Database
        _MyConnection.LoggerObject = MyLogger
    End Sub


    ''' <summary>
    ''' Removes the rows but keeps the columns and keys. After a successful Load these are the same
    ''' table objects the dataset holds.
    ''' </summary>
    Public Sub Clear()
        _DT_RepositoryServers.Clear()
        _DT_RepositoryGroups.Clear()
    End Sub


    ''' <summary>
    ''' Accepts any SqlLib and keeps it in the WithEvents field so its progress is relayed. Returns
    ''' the script result, or False after a critical error is reported.
    ''' </summary>
    Friend Function DeployRepositoryDatabase(ByVal ConnLib As SqlLib) As Boolean

        Dim result As Boolean
        Dim DBScriptFile As String
        Try

            RaiseEvent RepositoryDeployStarted()
            ConnLib.LoggerObject = MyLogger
            _DeployRepositoryConnection = ConnLib

            'Set the initial database to DLRepository.
            'If it doesn't exist, create it from 'master'
            _DeployRepositoryConnection.Settings.Database = "DLRepository"
            ' Database is set just before it is saved, so the connection always ends up pointed at
            ' DLRepository.
            Dim SettingsDB As String = _DeployRepositoryConnection.Settings.Database
            ' CREATE DATABASE runs from master because DLRepository may not exist yet to connect
            ' to.
            _DeployRepositoryConnection.Settings.Database = "master"
            _DeployRepositoryConnection.ExecuteCommand("IF DB_ID('DLRepository') IS NULL CREATE DATABASE DLRepository", False)
            _DeployRepositoryConnection.Settings.Database = SettingsDB

            'Validate the connection now, because the error 'Cannot open database DLRepository requested by the login' can occur otherwise
            _DeployRepositoryConnection.ValidateConnectionStatus()

            'The database will now exist. Import scripts to create schemas
            DBScriptFile = System.AppDomain.CurrentDomain.BaseDirectory() & "\DatabaseScript\DLRepository.sql"
            ' The script is read from DatabaseScript\DLRepository.sql under the application base
            ' directory.
            result = _DeployRepositoryConnection.ExecuteCommandFromFile(DBScriptFile, True, True)
            RaiseEvent RepositoryDeployCompleted()

            Return result
        Catch ex As Exception
            ReportError(ex, "DeployRepositoryDatabase", DLLogger.LogSeverity_Enum.LogSeverity_Critical, False, Nothing)
            ' Raised on failure as well, so listeners that showed a start always see an end.
            RaiseEvent RepositoryDeployCompleted()
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Bound through WithEvents to whichever connection DeployRepositoryDatabase last assigned; it
    ''' only passes the numbers on.
    ''' </summary>
    Private Sub _DeployRepositoryConnection_SQLExecutionProgress(ByVal Item As Integer, ByVal OutOfItem As Integer, ByVal percent As Integer) Handles _DeployRepositoryConnection.SQLExecutionProgress
        RaiseEvent SQLExecutionProgress(Item, OutOfItem, percent)
    End Sub

#End Region

End Class
End Namespace
