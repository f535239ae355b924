Imports UCRepositoryWrapper.GalteZa

''' <summary>
''' Connection editor: server type, address, port, authentication, user, password and database.
''' ConnectionSettings is kept in step with the controls both ways: every edit is written into it
''' at once, and ApplySettingsToUI shows values that were set on it in code.
''' </summary>
Public Class DLSQLAuthDialog

#Region "Declarations"

    Public Event serverNameChanged(ByVal serverName As String)

    Public Enum DialogTypeEnum
        DialogType_SQLServer = 0
    End Enum

    Private _ConnectionSettings As SQLLibConnectionSettings
    Private _SqllibConnection As SqlLib
    Private _LoggerObject As DLLogger
    Private _defaultDatabase As String = ""

    ''' <summary> Set while ApplySettingsToUI fills the controls, so their events do not write back </summary>
    Private _ApplyingSettings As Boolean

#End Region

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _ConnectionSettings = New SQLLibConnectionSettings
        ApplySettingsToUI()
    End Sub

#Region "Properties"

    ''' <summary>
    ''' The settings edited by this dialog. The same object is returned every time, so values set
    ''' on it in code show after ApplySettingsToUI, and edits in the dialog are in it at once.
    ''' </summary>
    Public Property ConnectionSettings As SQLLibConnectionSettings
        Get
            If _ConnectionSettings Is Nothing Then _ConnectionSettings = New SQLLibConnectionSettings
            Return _ConnectionSettings
        End Get
        Set(value As SQLLibConnectionSettings)
            _ConnectionSettings = value
            ApplySettingsToUI()
        End Set
    End Property

    ''' <summary>
    ''' A connection built on ConnectionSettings, with LoggerObject as its logger.
    ''' </summary>
    Public ReadOnly Property SqllibConnection As SqlLib
        Get
            If _SqllibConnection Is Nothing Then
                If _LoggerObject Is Nothing Then
                    _SqllibConnection = New SqlLib()
                Else
                    _SqllibConnection = New SqlLib(_LoggerObject)
                End If
            End If
            _SqllibConnection.Settings = Me.ConnectionSettings
            ' The connection string is kept by SqlLib once built, so it is cleared to follow edits.
            _SqllibConnection.ConnectionString = Nothing
            If _LoggerObject IsNot Nothing Then _SqllibConnection.LoggerObject = _LoggerObject
            Return _SqllibConnection
        End Get
    End Property

    Public Property LoggerObject As DLLogger
        Get
            Return _LoggerObject
        End Get
        Set(value As DLLogger)
            _LoggerObject = value
        End Set
    End Property

    ''' <summary> Caption of the database box </summary>
    Public Property DatabaseLabelValue As String
        Get
            Return Me.lblDatabase.Text
        End Get
        Set(value As String)
            Me.lblDatabase.Text = value
        End Set
    End Property

    ''' <summary> True: opening the database box lists the server's databases </summary>
    Public Property DatabaseSelectionEnabled As Boolean = True

    ''' <summary> Database used when the settings name none </summary>
    Public Property defaultDatabase As String
        Get
            Return _defaultDatabase
        End Get
        Set(value As String)
            _defaultDatabase = value
            If Me.cboDatabase.Text = "" AndAlso value <> "" Then Me.cboDatabase.Text = value
        End Set
    End Property

    Public Property DialogType As DialogTypeEnum = DialogTypeEnum.DialogType_SQLServer

    ''' <summary> True: opening the server box lists the servers of the local network (Windows only) </summary>
    Public Property ServerBrowserEnabled As Boolean = True

    Public Property ShowServerType As Boolean
        Get
            Return Me.cboServerType.Visible
        End Get
        Set(value As Boolean)
            Me.cboServerType.Visible = value
            Me.lblServerType.Visible = value
        End Set
    End Property

    Public Property ShowTestConnection As Boolean
        Get
            Return Me.btnTestConnection.Visible
        End Get
        Set(value As Boolean)
            Me.btnTestConnection.Visible = value
        End Set
    End Property

    Public Property showTestConnectionResultLabel As Boolean
        Get
            Return Me.lblTestConnectionResult.Visible
        End Get
        Set(value As Boolean)
            Me.lblTestConnectionResult.Visible = value
        End Set
    End Property

#End Region

#Region "Settings and UI"

    Private Shared Function _ServerTypeToIndex(ByVal t As SQLLibConnectionSettings.Server_Type_Enum) As Integer
        Select Case t
            Case SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer
                Return 0
            Case SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL
                Return 1
            Case SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL
                Return 2
            Case Else
                Return -1
        End Select
    End Function

    Private Shared Function _IndexToServerType(ByVal i As Integer) As SQLLibConnectionSettings.Server_Type_Enum
        Select Case i
            Case 1
                Return SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL
            Case 2
                Return SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL
            Case Else
                Return SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer
        End Select
    End Function

    ''' <summary>
    ''' Shows the values of ConnectionSettings in the controls.
    ''' </summary>
    Public Sub ApplySettingsToUI()
        _ApplyingSettings = True
        Try
            With Me.ConnectionSettings
                Me.cboServerType.SelectedIndex = _ServerTypeToIndex(.Server_Type)
                Me.cboServerName.Text = If(.Server_Address, "")
                Me.numPort.Value = Math.Max(Me.numPort.Minimum, Math.Min(Me.numPort.Maximum, CDec(.Server_Port)))
                If .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL Then
                    Me.cboAuthentication.SelectedIndex = 1
                Else
                    Me.cboAuthentication.SelectedIndex = 0
                End If
                Me.txtUsername.Text = If(.Username, "")
                Me.txtPassword.Text = If(.Password, "")
                If String.IsNullOrEmpty(.Database) Then
                    Me.cboDatabase.Text = _defaultDatabase
                Else
                    Me.cboDatabase.Text = .Database
                End If
            End With
            _EnableCredentials()
        Catch ex As Exception
            ReportError(ex, "DLSQLAuthDialog.ApplySettingsToUI")
        Finally
            _ApplyingSettings = False
        End Try
    End Sub

    ''' <summary>
    ''' Writes the controls' values into ConnectionSettings.
    ''' </summary>
    Private Sub _ApplyUIToSettings()
        If _ApplyingSettings Then Exit Sub
        Try
            With Me.ConnectionSettings
                If Me.cboServerType.SelectedIndex >= 0 Then .Server_Type = _IndexToServerType(Me.cboServerType.SelectedIndex)
                .Server_Address = Me.cboServerName.Text
                .Server_Port = CInt(Me.numPort.Value)
                If Me.cboAuthentication.SelectedIndex = 1 Then
                    .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL
                Else
                    .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows
                End If
                .Username = Me.txtUsername.Text
                .Password = Me.txtPassword.Text
                If Me.cboDatabase.Text = "" Then
                    .Database = _defaultDatabase
                Else
                    .Database = Me.cboDatabase.Text
                End If
            End With
        Catch ex As Exception
            ReportError(ex, "DLSQLAuthDialog._ApplyUIToSettings")
        End Try
    End Sub

    ''' <summary> User and password are only used by SQL authentication </summary>
    Private Sub _EnableCredentials()
        Dim bSqlAuth As Boolean = (Me.cboAuthentication.SelectedIndex = 1)
        Me.txtUsername.Enabled = bSqlAuth
        Me.txtPassword.Enabled = bSqlAuth
    End Sub

    Private Sub Control_Changed(sender As Object, e As EventArgs) Handles cboServerType.SelectedIndexChanged, numPort.ValueChanged, txtUsername.TextChanged, txtPassword.TextChanged, cboDatabase.TextChanged
        _ApplyUIToSettings()
    End Sub

    Private Sub cboAuthentication_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAuthentication.SelectedIndexChanged
        _EnableCredentials()
        _ApplyUIToSettings()
    End Sub

    Private Sub cboServerName_TextChanged(sender As Object, e As EventArgs) Handles cboServerName.TextChanged
        _ApplyUIToSettings()
        If Not _ApplyingSettings Then RaiseEvent serverNameChanged(Me.cboServerName.Text)
    End Sub

#End Region

#Region "Connection"

    ''' <summary>
    ''' Tries the connection described by the dialog, shows the result in the result label and
    ''' returns it.
    ''' </summary>
    Public Function ConnectionValidate() As SqlLib.Connection_Status_Enum
        Dim status As SqlLib.Connection_Status_Enum = SqlLib.Connection_Status_Enum.Connection_Status_Unknown
        Try
            Me.Cursor = Cursors.WaitCursor
            _ApplyUIToSettings()
            Me.lblTestConnectionResult.Text = "Connecting..."
            Me.lblTestConnectionResult.ForeColor = SystemColors.ControlText
            Me.lblTestConnectionResult.Refresh()
            status = Me.SqllibConnection.ValidateConnectionStatus()
            If status = SqlLib.Connection_Status_Enum.Connection_Status_Online Then
                Me.lblTestConnectionResult.Text = "Connected"
                Me.lblTestConnectionResult.ForeColor = Color.DarkGreen
            Else
                Me.lblTestConnectionResult.Text = "Could not connect: " & status.ToString().Replace("Connection_Status_", "").Replace("_", " ")
                Me.lblTestConnectionResult.ForeColor = Color.DarkRed
            End If
        Catch ex As Exception
            ReportError(ex, "DLSQLAuthDialog.ConnectionValidate")
            Me.lblTestConnectionResult.Text = "Could not connect: " & ex.Message
            Me.lblTestConnectionResult.ForeColor = Color.DarkRed
        End Try
        Me.Cursor = Cursors.Default
        Return status
    End Function

    Private Sub btnTestConnection_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnTestConnection.ButtonClick
        ConnectionValidate()
    End Sub

    ''' <summary>
    ''' Lists the servers of the local network in the server box. The browse list is Windows only;
    ''' elsewhere the box keeps its text and the failure is logged.
    ''' </summary>
    Private Sub cboServerName_DropDown(sender As Object, e As EventArgs) Handles cboServerName.DropDown
        If Not ServerBrowserEnabled OrElse Me.cboServerName.Items.Count > 0 Then Exit Sub
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim browser As New MasterBrowseList(If(_LoggerObject, MyLogger))
            Dim machines() As MasterBrowseList.MACHINE = browser.GetMasterBrowseList()
            If machines IsNot Nothing Then
                For Each m As MasterBrowseList.MACHINE In machines
                    If m.Name <> "" Then Me.cboServerName.Items.Add(m.Name)
                Next
            End If
        Catch ex As Exception
            WriteDebug("Server browse list is not available: " & ex.Message, "DLSQLAuthDialog", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Lists the server's databases in the database box.
    ''' </summary>
    Private Sub cboDatabase_DropDown(sender As Object, e As EventArgs) Handles cboDatabase.DropDown
        If Not DatabaseSelectionEnabled Then Exit Sub
        Try
            Me.Cursor = Cursors.WaitCursor
            _ApplyUIToSettings()
            Dim dt As DataTable = Me.SqllibConnection.GetDatabasesList(True, True)
            Dim sCurrent As String = Me.cboDatabase.Text
            Me.cboDatabase.Items.Clear()
            If dt IsNot Nothing Then
                For Each dr As DataRow In dt.Rows
                    Me.cboDatabase.Items.Add(CStr(dr(0)))
                Next
            End If
            Me.cboDatabase.Text = sCurrent
        Catch ex As Exception
            ReportError(ex, "DLSQLAuthDialog.cboDatabase_DropDown")
        End Try
        Me.Cursor = Cursors.Default
    End Sub

#End Region

End Class
