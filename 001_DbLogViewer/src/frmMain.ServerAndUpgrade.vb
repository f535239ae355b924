' Handles part of the main form's behaviour: highlighting matches in the explorer tree, colouring
' log sources in the list, filling the server statistics tab, loading repository servers into the
' connection dialog, checking or deploying the database log objects, and the trial and upgrade
' checks. The server tab keeps LastServerTime and LastServerTimeSW as shared state, and the timer
' and the resync button both go through _UpdateServerData. The two background workers pass results
' to their completion handlers through form fields: IsTrialExpired and TrialExpiresInDays, and
' IsUpgradeAvailable. The DoWork handler fills these fields, and the UI-thread completion handler
' reads them afterwards. setAlertIcon caches the form's first icon in formOriginalIcon, so each
' badge is drawn on that icon rather than on an earlier badge.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has two modes. Exact mode (bSearchContains False) matches on the node Name key at every
    ''' depth and only paints matches, so earlier highlights stay. Contains mode compares Text
    ''' case-insensitively and walks only the top-level categories and their direct children. In
    ''' that mode it resets every non-match to the tree's default colours, so each search replaces
    ''' the previous one.
    ''' </summary>
    Private Sub FindAndHighlight(bSearchContains As Boolean, NodeName As String, HLColor As Color)
        Dim currNode As TreeNode
        ' Layout is suspended so that many colour changes don't cause a relayout per node; the
        ' matching ResumeLayout comes at the end of both branches.
        TreeView1.SuspendLayout()
        Dim aRGB As Byte
        Dim bRGB As Byte
        Dim cRGB As Byte

        If bSearchContains = False Then
            ' The second argument True makes Find search all nested levels. Find matches the
            ' node's Name, not its displayed Text.
            Dim srhResult() As TreeNode = TreeView1.Nodes.Find(NodeName, True)
            For Each currNode In srhResult
                currNode.BackColor = HLColor
                currNode.EnsureVisible()
            Next
        Else
            Dim currCategory As TreeNode
            For Each currCategory In TreeView1.Nodes
                For Each currNode In currCategory.Nodes
                    ' Both sides are lower-cased, so typing "err" matches a node shown as "Error".
                    If LCase(currNode.Text).Contains(LCase(NodeName)) Then
                        currNode.BackColor = HLColor
                        'Text color should be negative of HL color
                        aRGB = FX.CalcColorDiff(HLColor.R, TreeView1.ForeColor.R, 50)
                        bRGB = FX.CalcColorDiff(HLColor.G, TreeView1.ForeColor.G, 50)
                        cRGB = FX.CalcColorDiff(HLColor.B, TreeView1.ForeColor.B, 50)

                        currNode.ForeColor = Color.FromArgb(255, aRGB, bRGB, cRGB)
                        ' Expands the parent and scrolls so each match can be seen. With several
                        ' matches, the view ends on the last one.
                        currNode.EnsureVisible()
                    Else
                        currNode.BackColor = TreeView1.BackColor
                        currNode.ForeColor = TreeView1.ForeColor
                    End If
                Next
            Next
        End If
        TreeView1.ResumeLayout()
    End Sub

    Private Sub txtExplorerTreeSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtExplorerTreeSearch.KeyDown
        ' Only Enter runs the search. An empty box does nothing, so highlights from the previous
        ' search remain.
        If e.KeyCode = Keys.Enter Then
            If txtExplorerTreeSearch.Text <> "" Then
                FindAndHighlight(True, txtExplorerTreeSearch.Text, Color.Yellow)
            End If
        End If
    End Sub

    Private Sub btnExplorerQuickSearch_Click(sender As Object, e As EventArgs) Handles btnExplorerQuickSearch.Click
        If txtExplorerTreeSearch.Text <> "" Then
            FindAndHighlight(True, txtExplorerTreeSearch.Text, Color.Yellow)
        End If
    End Sub

    Private Sub mnuSearchThisSource_RT_Click(sender As Object, e As EventArgs) Handles mnuSearchThisSource_RT.Click
        If ListView1.SelectedItems.Count > 0 Then
            ' Column index 2 of the log list holds the message source. The source goes into the
            ' search tab's source box, and focus moves to the message field ready for typing.
            cboSources.Text = ListView1.SelectedItems(0).SubItems(2).Text
            TabControl1.SelectTab(2)
            txtSearch_Message.Select()
        End If
    End Sub

    ''' <summary>
    ''' Serves two menu items. Each selected row's source is highlighted with the colour stored in
    ''' My.Settings.Highlight_Color. The list colours are refreshed once after the loop, not once
    ''' per row. An exception stops the remaining rows and skips the refresh.
    ''' </summary>
    Private Sub DefaultColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DefaultColorToolStripMenuItem.Click, mnuHighlightSelectedSource.Click
        Dim oSelectedItems As ListView.SelectedListViewItemCollection = ListView1.SelectedItems
        Dim CurrentCell As ListViewItem.ListViewSubItem = Nothing

        Try
            ' The loop variable is Object, so SubItems is resolved late-bound at run time.
            For Each oItem As Object In oSelectedItems
                CurrentCell = oItem.SubItems(2)
                HighlightSourceOnOff(CurrentCell.Text, Color.FromArgb(My.Settings.Highlight_Color))
            Next
            RefreshHistoryLogColors(ListView1)
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Sub

    Private Sub RandomColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RandomColorToolStripMenuItem.Click
        Dim oSelectedItems As ListView.SelectedListViewItemCollection = ListView1.SelectedItems
        Dim CurrentCell As ListViewItem.ListViewSubItem = Nothing

        ' R and G are drawn from 220 to 255, and B and L from 100 to 255. For example, Rnd() = 0.5
        ' gives R = 220 + 17.5, which rounds to 238.
        Dim rMin As Byte = 220
        Dim gBMin As Byte = 100
        Dim R As Byte = rMin + (Rnd() * (255 - rMin)) 'Make sure the resulting color is "light", so colors like "FF0000" are avoided
        Dim G As Byte = rMin + (Rnd() * (255 - rMin))
        Dim B As Byte = gBMin + (Rnd() * (255 - gBMin))
        Dim L As Byte = gBMin + (Rnd() * (255 - gBMin))

        ' Rnd() is below 1, so the product lies in [0, 5). Converting to Int16 rounds it, so every
        ' case 0 to 5 can occur; for example 4.7 becomes 5.
        Dim rInt As Int16 = Rnd() * 5
        Dim Color_R As Byte
        Dim Color_G As Byte
        Dim Color_B As Byte

        ' Generate color using random numbers between two limits
        Select Case rInt
            Case 0
                Color_R = R
                Color_G = G
                Color_B = B
            Case 1
                Color_R = B
                Color_G = R
                Color_B = G
            Case 2
                Color_R = L
                Color_G = G
                Color_B = B
            Case 3
                Color_R = R
                Color_G = G
                Color_B = G
            Case 4
                Color_R = B
                Color_G = R
                Color_B = L
            Case 5
                Color_R = R
                Color_G = L
                Color_B = B
        End Select

        ' One colour is chosen per click, and every selected source gets that same colour.
        Try
            For Each oItem As Object In oSelectedItems
                CurrentCell = oItem.SubItems(2)
                HighlightSourceOnOff(CurrentCell.Text, Color.FromArgb(255, Color_R, Color_G, Color_B))
            Next
            RefreshHistoryLogColors(ListView1)
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Sub

#Region "Server Info Tab Control"

    Private Sub _updateServerStats()
        ' The default query is replaced with a PostgreSQL variant when connected to PostgreSQL;
        ' every other server type uses the default.
        Dim sSQL As String = My.Settings.SQL_GetLogData_Stats
        If SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
            sSQL = My.Settings.SQL_GetLogData_Stats_PostgreSQL
        End If

        Try
            ' Clear Server Info Stats
            lblServerStats_1_Debug.Text = "0"
            lblServerStats_12_Debug.Text = "0"
            lblServerStats_Total_Debug.Text = "0"
            lblServerStats_1_Info.Text = "0"
            lblServerStats_12_Info.Text = "0"
            lblServerStats_Total_Info.Text = "0"
            lblServerStats_1_Warning.Text = "0"
            lblServerStats_12_Warning.Text = "0"
            lblServerStats_Total_Warning.Text = "0"
            lblServerStats_1_Error.Text = "0"
            lblServerStats_12_Error.Text = "0"
            lblServerStats_Total_Error.Text = "0"

            '--- Update Server Info Data
            Dim tblServerStats As DataTable = SqlConn.OpenDataTable(sSQL, "", 10, False, Nothing, False)
            If Not tblServerStats Is Nothing Then
                For Each oCurrentRow As DataRow In tblServerStats.Rows
                    '--- Last 1 Hour Stats
                    If oCurrentRow("Period").ToString.ToLower = "last hour" Then
                        If oCurrentRow("Message Severity") = "Debug" Then
                            lblServerStats_1_Debug.Text = oCurrentRow("NumMessages")
                            ' The label colour comes from the row's severity column, not from the
                            ' Message Severity text used to choose the label.
                            lblServerStats_1_Debug.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Info" Then
                            lblServerStats_1_Info.Text = oCurrentRow("NumMessages")
                            lblServerStats_1_Info.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Warning" Then
                            lblServerStats_1_Warning.Text = oCurrentRow("NumMessages")
                            lblServerStats_1_Warning.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Error" Then
                            lblServerStats_1_Error.Text = oCurrentRow("NumMessages")
                            lblServerStats_1_Error.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If
                    End If

                    '--- Last 12 Hour Stats
                    If oCurrentRow("Period").ToString.ToLower = "last 12 hours" Then
                        If oCurrentRow("Message Severity") = "Debug" Then
                            lblServerStats_12_Debug.Text = oCurrentRow("NumMessages")
                            lblServerStats_12_Debug.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Info" Then
                            lblServerStats_12_Info.Text = oCurrentRow("NumMessages")
                            lblServerStats_12_Info.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Warning" Then
                            lblServerStats_12_Warning.Text = oCurrentRow("NumMessages")
                            lblServerStats_12_Warning.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Error" Then
                            lblServerStats_12_Error.Text = oCurrentRow("NumMessages")
                            lblServerStats_12_Error.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If
                    End If

                    '--- Total Stats
                    If oCurrentRow("Period") = "Total" Then
                        If oCurrentRow("Message Severity") = "Debug" Then
                            lblServerStats_Total_Debug.Text = oCurrentRow("NumMessages")
                            lblServerStats_Total_Debug.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Info" Then
                            lblServerStats_Total_Info.Text = oCurrentRow("NumMessages")
                            lblServerStats_Total_Info.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Warning" Then
                            lblServerStats_Total_Warning.Text = oCurrentRow("NumMessages")
                            lblServerStats_Total_Warning.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If

                        If oCurrentRow("Message Severity") = "Error" Then
                            lblServerStats_Total_Error.Text = oCurrentRow("NumMessages")
                            lblServerStats_Total_Error.ForeColor = GetColorBySeverity(oCurrentRow("severity"))
                        End If
                    End If

                    oCurrentRow = Nothing
                Next
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs only while LastServerTime is still unset or when bForceRefresh is True. After the first
    ''' load, timer ticks therefore do nothing, and only the resync button reloads.
    ''' </summary>
    Private Sub _UpdateServerData(Optional bForceRefresh As Boolean = False)
        If LastServerTime = Nothing Or bForceRefresh = True Then
            ' The stopwatch restarts right after the server time is read, so LastServerTime plus
            ' the elapsed time can track the server clock between refreshes.
            LastServerTimeSW.Reset()
            LastServerTime = SqlConn.GetServerTime()
            LastServerTimeSW.Start()
            Try
                _updateServerStats()

                '--- Update Disk Info
                If SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                    UcServerInfo1.Enabled = True
                    UcServerInfo1.sqlControl = SqlConn
                    UcServerInfo1.logicalServerName = SqlConn.getMachineName()
                    UcServerInfo1.setData()
                Else
                    UcServerInfo1.Enabled = False
                End If

            Catch ex As Exception
                ReportError(ex, "_UpdateServerData", GalteZa.DLLogger.LogSeverity_Enum.Warning, False, Nothing)
            End Try

            '--- Set Last Data Sync Label
            Dim sLabel As String = lblServerStatsLastSyncInfo.Tag
            sLabel = sLabel.Replace("%1", SqlConn.Settings.Server_Address)
            sLabel = sLabel.Replace("%2", Now.ToString)
            lblServerStatsLastSyncInfo.Text = sLabel
        End If

    End Sub

    Private Sub TimerServerInfo_Tick(sender As Object, e As EventArgs) Handles TimerServerInfo.Tick
        _UpdateServerData()
    End Sub

    Private Sub btnServerInfoResync_Click(sender As Object, e As EventArgs) Handles btnServerInfoResync.Click
        _UpdateServerData(True)
    End Sub
#End Region

    Private Sub mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT_Click(sender As Object, e As EventArgs) Handles mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT.Click
        Try
            If ListView1.SelectedItems.Count > 0 Then
                ' Only the source of the first selected row is added, even when several rows are
                ' selected.
                SuppressedSources.Add(ListView1.SelectedItems(0).SubItems(2).Text)
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Sub

    Private Sub btnLoadFromRepository_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnLoadFromRepository.ButtonClick
        _ChooseServerFromRepository()
    End Sub

    Private Sub f_RepositoryItemSelected(ItemType As GalteZa.DLRepositoryCollection.RepositoryType_Enum, ServerDetails As GalteZa.Interfaces.DLGlobalInterfaces.IRepositoryServer, GroupDetails As GalteZa.Interfaces.DLGlobalInterfaces.IRepositoryGroup) Handles fRepository.RepositoryItemSelected
        ' A group carries no server details, so only a server selection fills the editor.
        If ItemType <> GalteZa.DLRepositoryCollection.RepositoryType_Enum.Servers Then Exit Sub
        ' The dialog's own settings object is changed in place. ApplySettingsToUI then pushes the
        ' new values into the dialog's controls, and the repository form is disposed once the
        ' choice is applied.
        Dim ConnSettings As GalteZa.SQLLibConnectionSettings = DlsqlAuthDialog1.ConnectionSettings

        With ConnSettings
            .Server_Type = ServerDetails.serverType
            .Server_Address = ServerDetails.serverAddress
            .Authentication_Type = ServerDetails.AuthenticationType
            .Username = ServerDetails.username
            .Password = ServerDetails.password
            .Encrypt = ServerDetails.Encrypt
            .Server_Port = ServerDetails.ServerPort
            If ServerDetails.defaultDatabase Is Nothing Then
                ' A server saved without a default database connects to tempdb.
                .Database = "tempdb"
            Else
                .Database = ServerDetails.defaultDatabase
            End If
        End With
        DlsqlAuthDialog1.ApplySettingsToUI()
        If Not fRepository Is Nothing Then
            fRepository.Dispose()
        End If
    End Sub

    Private Sub btnHelpMe_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnHelpMe.ButtonClick, btnHelpMe_Clone1.ButtonClick
        frmHelp.Show()
    End Sub

    ''' <summary>
    ''' Uses a separate connection object built from ConnSettings, so the form's main SqlConn is not
    ''' touched. The return value is only TableExists; the connection status affects only the
    ''' message box. Any exception is reported and gives False.
    ''' </summary>
    Private Function IsLogPackageInstalled(ConnSettings As GalteZa.SQLLibConnectionSettings, Optional PopupMessageBox As Boolean = False, Optional WriteTestMessage As Boolean = True) As Boolean
        Dim SqlConn1 As GalteZa.SqlLib = New GalteZa.SqlLib
        Try
            SqlConn1.Settings = ConnSettings
            Dim pStruct As StructConnectionStatusAndTableExists
            pStruct = ValidateConnectionAndLogTable(SqlConn1)

            If PopupMessageBox Then
                ' A test row is written only when PopupMessageBox and WriteTestMessage are both
                ' True and the check passed. Each server type calls usp_write_to_log with that
                ' dialect's syntax; the MySQL form passes arguments by position.
                If pStruct.TableExists = True And pStruct.ConnectionStatus = GalteZa.SqlLib.Connection_Status_Enum.Connection_Status_Online Then
                    If WriteTestMessage Then
                        Dim sSQL As String = ""
                        If SqlConn1.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                            sSQL = "exec usp_write_to_log @source='DatabaseLogTableViewer', @message='Log Test Message: OK'"
                        ElseIf SqlConn1.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                            sSQL = "SELECT usp_write_to_log(source:='DatabaseLogTableViewer', message:='Log Test Message: OK');"
                        ElseIf SqlConn1.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                            sSQL = "CALL usp_write_to_log('DatabaseLogTableViewer', 'Log Test Message: OK', 1, 1, 1, 1);"
                        End If
                        SqlConn1.ExecuteCommand(sSQL, False)
                    End If
                    MsgBox("Server Connection & Log Table status OK" & vbNewLine & "A test message has been written to your log" & vbNewLine & "You can view it on the various tabs.", MsgBoxStyle.Information)
                Else
                    MsgBox("Verification Failed" & vbNewLine & vbNewLine & "Server Status: " & pStruct.ConnectionStatus.ToString & vbNewLine & "tblLog Exists: " & pStruct.TableExists, MsgBoxStyle.Critical)
                End If
            End If

            SqlConn1 = Nothing
            Return pStruct.TableExists

        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
            Return False
        End Try
    End Function


    Private Sub btnVerifyConnection_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnVerifyConnection.ButtonClick
        ' The dialog gets the form's logger before the check if it has none yet.
        If DlsqlAuthDialog1.LoggerObject Is Nothing Then
            DlsqlAuthDialog1.LoggerObject = MyLogger
        End If
        IsLogPackageInstalled(DlsqlAuthDialog1.ConnectionSettings, True, True)
    End Sub

    Sub DeployDatabaseLogExtension()
        Dim rStatus As GalteZa.SqlLib.Connection_Status_Enum
        ' Nothing is deployed unless the dialog's connection validates as online; any other status
        ' is shown to the user.
        rStatus = DlsqlAuthDialog1.ConnectionValidate()
        If rStatus = GalteZa.SqlLib.Connection_Status_Enum.Connection_Status_Online Then
            Dim sFileName As String = "DeployAll.sql"
            Dim sSkipLines() As String = Nothing
            ' SQL Server scripts are split into batches at lines that contain only GO.
            Dim sBatchDelimiter As String = vbNewLine & "GO" & vbNewLine

            If DlsqlAuthDialog1.SqllibConnection.SQLServerEdition = GalteZa.SqlLib.SQLServerEdition_Enum.Edition_Azure Then
                MyLogger.WriteToLog("Azure Detected, Deploying relevant script", GalteZa.DLLogger.LogSeverity_Enum.Info, "DeployDatabaseLogExtension")
                sFileName = "DeployAll_Azure.sql"
            End If

            ' These server-type checks come after the Azure check, so they override it. A MySQL
            ' connection, for example, ends with "mysql\DeployAll.sql".
            If DlsqlAuthDialog1.SqllibConnection.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                sFileName = "postgresql\DeployAll.sql"
            End If


            If DlsqlAuthDialog1.SqllibConnection.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                sFileName = "mysql\DeployAll.sql"
                ' For MySQL, the "DELIMITER GO" line is skipped and the batch separator becomes a
                ' line feed followed by GO.
                sSkipLines = New String() {"DELIMITER GO"}
                sBatchDelimiter = vbLf & "GO"
            End If

            ' Scripts are read from the SQL_Scripts folder under the application's startup path;
            ' the returned Boolean picks the success or failure message.
            If DlsqlAuthDialog1.SqllibConnection.ExecuteCommandFromFile(Application.StartupPath & "\SQL_Scripts\" & sFileName, sBatchDelimiter, False, sSkipLines) Then
                MsgBox("Successfully deployed tblLog Extension on " & DlsqlAuthDialog1.ConnectionSettings.Database, MsgBoxStyle.Information)
            Else
                MsgBox("Could not deploy tblLog Extension on " & DlsqlAuthDialog1.ConnectionSettings.Database & ", see the log for details.", MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Could not install extension: " & rStatus.ToString, MsgBoxStyle.Exclamation)
        End If
    End Sub


    Private Sub btnInstallDbExtension_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnInstallDbExtension.ButtonClick
        ' Deployment runs only after the user answers Yes.
        If MsgBox("Deploy Server extension on [" & DlsqlAuthDialog1.ConnectionSettings.Database & "] Database?" & vbNewLine & "(Deploy creates tblLog table and usp_write_to_log stored procedure, which can be removed later)", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            DeployDatabaseLogExtension()
        End If
    End Sub

    Private Sub bgBetaChecker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgBetaChecker.DoWork
        ' Runs on the background thread and only fills fields. The completion handler reads them
        ' on the UI thread.
        IsTrialExpired = Not regData.IsValid
        ' A whole-day count from now to the expiry date; it is negative once the date has passed.
        TrialExpiresInDays = DateDiff(DateInterval.Day, Now, regData.ExpirationDate)
    End Sub
    Public Sub TouchAnalytics()
        Try
            ' A hidden browser control loads the usage page, and its logger call records the time
            ' the load took.
            webClient = New System.Windows.Forms.WebBrowser
            webClient.ScriptErrorsSuppressed = True
            Dim TouchURL = "http://www.vendor.example/app_usage.html?product=" & Replace(ProductName, " ", "")
            webClient.Navigate(TouchURL)
            webClient.Refresh(WebBrowserRefreshOption.Completely)
            WriteDebug("Touching " & TouchURL, GalteZa.DLLogger.LogSeverity_Enum.Debug, "")

            Dim LoadTimer As Stopwatch = New Stopwatch
            LoadTimer.Start()

            ' Messages are pumped with DoEvents until the page completes or 10 seconds pass, so
            ' other UI events can run during this wait.
            While webClient.ReadyState <> WebBrowserReadyState.Complete And LoadTimer.ElapsedMilliseconds < 10000
                System.Windows.Forms.Application.DoEvents()
            End While
            LoadTimer.Stop()
            MyLogger.WriteToLog("TOA: Render complete after " & LoadTimer.ElapsedMilliseconds & "ms", GalteZa.DLLogger.LogSeverity_Enum.Debug, "LoadOnlineResources")

            webClient.Dispose()
            webClient = Nothing
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after the trial fields are set. Any exception here is reported only at
    ''' Verbose severity.
    ''' </summary>
    Private Sub bgBetaChecker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgBetaChecker.RunWorkerCompleted
        Try
            TouchAnalytics()

            If regData.LicenseType = GalteZa.DLCoreEngineCs.DLRegData.LicenseTypeEnum.Beta Then
                If IsTrialExpired Then
                    ' An expired beta shows the trial dialog and then ends the whole application
                    ' with End.
                    frmTrialMessage.ShowDialog()
                    End
                Else
                    ' The warning label appears only when 1 to 7 days remain, but the days-left
                    ' text is added to the title for every unexpired beta.
                    If TrialExpiresInDays > 0 And TrialExpiresInDays < 8 Then
                        lblBetaExpiredMessage.Visible = True
                    End If
                    Me.Text = Me.Text & String.Format(" - (Trial, {0} Day/s left)", TrialExpiresInDays)
                End If
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Verbose, False, Nothing)
        End Try
    End Sub

#Region "Upgrade Module"

    ''' <summary>
    ''' The badge is always drawn on the cached first icon, so repeated calls don't stack numbers.
    ''' The new icon is also given to the tray icon.
    ''' </summary>
    Private Sub setAlertIcon(numAlerts As Integer)
        Dim origIcon As Icon = Icon
        If formOriginalIcon Is Nothing Then
            formOriginalIcon = origIcon.Clone
        Else
            origIcon = formOriginalIcon.Clone
        End If

        Dim oldIcon As Icon = Me.Icon
        Dim srcBmp As Bitmap = origIcon.ToBitmap
        Dim bmp As Bitmap = embedNumberInIcon(numAlerts, srcBmp, Nothing, Nothing, Nothing)
        Me.Icon = Icon.FromHandle(bmp.GetHicon)
        NotifyIcon1.Icon = Me.Icon
        ' The bitmaps, the clone and a badge icon of an earlier call are no longer used. The
        ' form's first icon is left alone.
        srcBmp.Dispose()
        bmp.Dispose()
        ' On the first call origIcon is the current icon, so nothing is disposed. On later calls
        ' origIcon is a fresh clone and is disposed, along with the previous badge icon unless
        ' that is the cached original.
        If origIcon IsNot oldIcon Then
            origIcon.Dispose()
            If oldIcon IsNot formOriginalIcon Then oldIcon.Dispose()
        End If
    End Sub

    Private Function BackgroundCheckForUpgrade() As Boolean
        ' The XML location is re-read from settings on every check.
        ver.xmlHttpPath = My.Settings.xmlHttpPath

        Try
            ' When the XML can't be loaded, or an exception is caught, the function reaches its
            ' end without a Return and so yields False.
            If ver.LoadUpgradeXML Then
                Dim Result As Boolean = ver.IsUpdateRequired
                WriteDebug("Version check using " & ver.xmlHttpPath, GalteZa.DLLogger.LogSeverity_Enum.Debug, "")
                MyLogger.WriteToLog("Version check result: " & Result, GalteZa.DLLogger.LogSeverity_Enum.Info, "")
                Return Result
            Else
                WriteDebug("Could not load " & ver.xmlHttpPath, GalteZa.DLLogger.LogSeverity_Enum.Debug, "")
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Function

    Private Sub btnUpgrade_Click(sender As Object, e As EventArgs) Handles btnUpgrade.Click
        ' The button is disabled first so a second click can't start another download; the
        ' progress panel is then shown.
        btnUpgrade.Enabled = False
        ver.DownloadNewVersion()
        pUpgradeProgress.Visible = True
    End Sub
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Runs on the worker thread and only stores the result; the UI changes happen in
        ' RunWorkerCompleted.
        IsUpgradeAvailable = BackgroundCheckForUpgrade()
    End Sub

    <STAThread>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Either the upgrade indicator or the "latest version" label and icon are made visible,
        ' never both.
        If IsUpgradeAvailable Then
            pbUpgrade1.Visible = True
        Else
            lblLatestVersionRunning.Visible = True
            imgLatestVersionOk.Visible = True
        End If
        MyLogger.WriteToLog("Upgrade available: " & IsUpgradeAvailable & " checked through " & ver.xmlHttpPath, GalteZa.DLLogger.LogSeverity_Enum.Verbose, "")
    End Sub
#End Region

End Class
