Imports UCRepositoryWrapper.GalteZa

''' <summary>
''' Repository configuration: the MS SQL Server that holds the DLRepository database, and whether
''' instant groups are shown. Save writes the registry values that UCRepository.loadSettingsFromReg
''' reads and asks for a reload; Create Repository asks for the repository database to be deployed
''' on that server.
''' </summary>
Public Class frmRepositoryConfigHost

#Region "Declarations"

    ''' <summary>
    ''' Raised only after the user confirms the Create Repository prompt and the settings are saved;
    ''' the handler gets a new SqlLib built from the entries on the form, which targets the master
    ''' database.
    ''' </summary>
    Public Event AskingToCreateRepository(ByVal sqlConn As GalteZa.SqlLib)
    ''' <summary>
    ''' Raised by Save after the window is closed, and by Create Repository after the handlers of
    ''' AskingToCreateRepository have returned, so the reload always reads the values just written.
    ''' </summary>
    Public Event AskingToReloadRepository()

#End Region

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#Region "Settings"

    Private Sub frmRepositoryConfigHost_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Fills the controls from the registry before the window is shown.
        loadSettingsFromReg()
    End Sub

    ''' <summary>
    ''' Shows the saved values, with the same defaults UCRepository uses.
    ''' </summary>
    Private Sub loadSettingsFromReg()
        Try
            Dim authType As SQLLibConnectionSettings.Authentication_Type_Enum = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows
            Me.txtServerAddress.Text = CStr(If(Reg.GetValue("Server_Address", Nothing, False), ""))
            ' saveSettingsToReg stores the name of the enum member as text, so it is parsed back
            ' here. Any result other than SQL authentication selects index 0.
            [Enum].TryParse(CStr(Reg.GetValue("Authentication_Type", SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows, True)), authType)
            If authType = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL Then
                ' Index 1 means SQL authentication and index 0 means Windows, matching
                ' _AuthenticationType. A change of index raises
                ' cboAuthentication_SelectedIndexChanged, which sets whether the credential boxes
                ' are enabled.
                Me.cboAuthentication.SelectedIndex = 1
            Else
                Me.cboAuthentication.SelectedIndex = 0
            End If
            Me.txtUsername.Text = CStr(Reg.GetValue("Username", "sa", True))
            Me.txtPassword.Text = CStr(Reg.GetValue("Password", "", True))
            ' saveSettingsToReg writes Boolean.ToString, "True" or "False", and CBool converts
            ' that text back.
            Me.chkInstantGroups.Checked = CBool(Reg.GetValue("InstantGroups", "True", True))
        Catch ex As Exception
            ' A failure stops loading partway, so the controls after it keep their designer
            ' values.
            ReportError(ex, "frmRepositoryConfigHost.loadSettingsFromReg")
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try block of its own; its callers report any registry failure, and a failure stops
    ''' the close or the events that follow.
    ''' </summary>
    Private Sub saveSettingsToReg()
        Reg.SetValue("Server_Address", Me.txtServerAddress.Text, Microsoft.Win32.RegistryValueKind.String)
        Reg.SetValue("Authentication_Type", _AuthenticationType().ToString(), Microsoft.Win32.RegistryValueKind.String)
        Reg.SetValue("Username", Me.txtUsername.Text, Microsoft.Win32.RegistryValueKind.String)
        Reg.SetValue("Password", Me.txtPassword.Text, Microsoft.Win32.RegistryValueKind.String)
        Reg.SetValue("InstantGroups", Me.chkInstantGroups.Checked.ToString(), Microsoft.Win32.RegistryValueKind.String)
    End Sub

    Private Function _AuthenticationType() As SQLLibConnectionSettings.Authentication_Type_Enum
        ' Any index other than 1, including -1 when nothing is selected, gives Windows
        ' authentication.
        If Me.cboAuthentication.SelectedIndex = 1 Then
            Return SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_SQL
        End If
        Return SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows
    End Function

    ''' <summary>
    ''' A connection to the repository server as entered, on its master database.
    ''' </summary>
    Private Function _NewConnection() As SqlLib
        ' Each call builds a new connection object from the current text of the form, so unsaved
        ' edits are used too.
        Dim sqlConn As New SqlLib(MyLogger)
        sqlConn.Settings = New SQLLibConnectionSettings
        sqlConn.Settings.SetAll(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer, Me.txtServerAddress.Text, _AuthenticationType(), Me.txtUsername.Text, Me.txtPassword.Text, "master")
        Return sqlConn
    End Function

    Private Sub cboAuthentication_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAuthentication.SelectedIndexChanged
        ' The username and password are editable only for SQL authentication.
        Me.txtUsername.Enabled = (Me.cboAuthentication.SelectedIndex = 1)
        Me.txtPassword.Enabled = (Me.cboAuthentication.SelectedIndex = 1)
    End Sub

#End Region

#Region "Buttons"

    Private Sub btnTestConnection_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnTestConnection.ButtonClick
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.lblStatus.Text = "Connecting..."
            Me.lblStatus.ForeColor = SystemColors.ControlText
            ' Refresh repaints the label now, because the connection check that follows blocks the
            ' UI thread.
            Me.lblStatus.Refresh()
            Dim status As SqlLib.Connection_Status_Enum = _NewConnection().ValidateConnectionStatus()
            If status = SqlLib.Connection_Status_Enum.Connection_Status_Online Then
                Me.lblStatus.Text = "Connected"
                Me.lblStatus.ForeColor = Color.DarkGreen
            Else
                ' The prefix is removed and underscores become spaces, so a status named
                ' Connection_Status_A_B shows as "Could not connect: A B".
                Me.lblStatus.Text = "Could not connect: " & status.ToString().Replace("Connection_Status_", "").Replace("_", " ")
                Me.lblStatus.ForeColor = Color.DarkRed
            End If
        Catch ex As Exception
            ReportError(ex, "frmRepositoryConfigHost.TestConnection")
        End Try
        ' This sits outside the Try block, so the cursor is restored even after an error.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnCreateRepository_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnCreateRepository.ButtonClick
        Try
            If MsgBox("Create or upgrade the DLRepository database on " & Me.txtServerAddress.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Saving first means the reload raised next reads the server the user just
                ' confirmed.
                saveSettingsToReg()
                RaiseEvent AskingToCreateRepository(_NewConnection())
                RaiseEvent AskingToReloadRepository()
            End If
        Catch ex As Exception
            ReportError(ex, "frmRepositoryConfigHost.CreateRepository")
        End Try
    End Sub

    Private Sub btnSave_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnSave.ButtonClick
        Try
            saveSettingsToReg()
            ' If saving throws, the window stays open and no reload is requested.
            Me.Close()
            RaiseEvent AskingToReloadRepository()
        Catch ex As Exception
            ReportError(ex, "frmRepositoryConfigHost.Save")
        End Try
    End Sub

    Private Sub btnCancel_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnCancel.ButtonClick
        ' Closes without writing to the registry or raising any event.
        Me.Close()
    End Sub

#End Region

End Class
