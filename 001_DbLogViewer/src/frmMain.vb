' Browses log rows kept in a SQL Server, MySQL or PostgreSQL database, choosing the query text
' from settings by the connection's server type. FillTree first builds a tree of sources under
' "OK", "Warning" and "Error" roots by each source's highest severity. It later loads one source's
' recent entries when that source node is selected. The Config tab reads and writes My.Settings
' and the connection settings, and saving reconnects and rebuilds the tree. Switching tabs turns
' the log and server timers on or off. The bIsRefreshing_LogData flag keeps FillTree from running
' twice at once, LogLastID marks where real-time display starts, and the lblHG label with the wait
' cursor shows that a query is running.
Imports Ascend.Windows.Forms
Imports DLCoreEngine
Imports GalteZa
Imports UCRepository

Partial Public Class frmMain
    Inherits Form

#Region "Variables"
    ''' <summary>
    ''' Real-time start point; 0 means the real-time buffer has not been seeded yet, and
    ''' _SetSelectionUI then seeds it from GetMaxLogID when the Real-time tab opens.
    ''' </summary>
    Private LogLastID As Integer
    ''' <summary>
    ''' Icon that FillTree restores when no source is at error level; it is only read in the code
    ''' shown.
    ''' </summary>
    Private formOriginalIcon As Icon
    Public WithEvents fRepository As UCRepository.frmRepositoryMain
    Private WithEvents webClient As WebBrowser

    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents btnRefresh As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents log_date As ColumnHeader
    Friend WithEvents Source As ColumnHeader
    Friend WithEvents Message As ColumnHeader
    Friend WithEvents TimerLogMain As Timer
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents stxt_TimeFromLastLine As ToolStripStatusLabel
    Friend WithEvents txtConfig_DaysBackDefault As TextBox
    Friend WithEvents txtConfig_RealTimeInitalPreviewSize As TextBox
    Friend WithEvents txtConfig_RealTimeListViewMaxRows As TextBox
    Friend WithEvents txtConfig_RealTimePreviewSizeOnMaxBuffer As TextBox
    Friend WithEvents txtConfig_RealTimeMaxBufferSize As TextBox
    Friend WithEvents DlsqlAuthDialog1 As DLSQLAuthDialog
    Friend WithEvents TimerTimeDisplay As Timer
    Friend WithEvents lblSaved As Label
    Friend WithEvents txtConfig_SQLTopDefault As TextBox
    Friend WithEvents lblHG As ToolStripStatusLabel
    Friend WithEvents chkMinimizeToTray As CheckBox

#End Region

#Region "UI functions"
    Private Sub _SetSize()
    End Sub
    ''' <summary>
    ''' Calls do not nest: the Visible check makes a second show do nothing, and the first
    ''' _HideHourglass clears the label. So when FillTree calls GetSourceLogDetails, the label goes
    ''' away as soon as that query returns. Refreshing the strip paints the label before the
    ''' blocking query starts.
    ''' </summary>
    Private Sub _ShowHourglass()
        If lblHG.Visible = False Then
            lblHG.Visible = True
            Me.StatusStrip1.Refresh()
            Cursor = Cursors.WaitCursor
        End If
    End Sub
    Private Sub _HideHourglass()
        If lblHG.Visible = True Then
            lblHG.Visible = False
            Cursor = Cursors.Default
        End If
    End Sub
#End Region

#Region "Config functions"

#Region "Core control methods"
    ''' <summary>
    ''' Picks the max-id query for the current server type; any other type leaves the query empty.
    ''' Any exception from the query or from the CInt conversion is swallowed, and the function
    ''' returns 0.
    ''' </summary>
    Private Function GetMaxLogID() As Integer
        Dim sSQLQuery As String = ""
        If SqlConn.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
            sSQLQuery = My.Settings.SQL_MaxLogID
        ElseIf SqlConn.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
            sSQLQuery = My.Settings.SQL_MaxLogID_MySQL
        ElseIf SqlConn.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
            sSQLQuery = My.Settings.SQL_MaxLogID_PostgreSQL
        End If
        Dim oResult As Integer = 0
        Try
            oResult = CInt(SqlConn.ExecuteCommand_GetSingleResult(sSQLQuery))
        Catch ex As Exception
            'OTHER ERROR
        End Try
        ' On failure this is 0, so _SetSelectionUI would set LogLastID to 0 - 10 = -10.
        Return oResult

    End Function

    ''' <summary>
    ''' A -1 argument means "use the setting" (DaysBackDefault, SQLTopDefault). The query template
    ''' holds %1 for days back, %2 for the source name and %3 for the row limit. The result is
    ''' Nothing if any step throws.
    ''' </summary>
    Private Function GetSourceLogDetails(ByVal SourceName As String, Optional ByVal DaysBack As Integer = -1, Optional ByVal TopRows As Integer = -1) As DataTable
        Dim oResult As DataTable = Nothing
        _ShowHourglass()
        Try
            If DaysBack = -1 Then DaysBack = My.Settings.DaysBackDefault
            If TopRows = -1 Then TopRows = My.Settings.SQLTopDefault

            Dim sSQLQuery As String = ""
            If SqlConn.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                sSQLQuery = Replace(My.Settings.SQL_GetSourceDetails, "%1", DaysBack.ToString)
            ElseIf SqlConn.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                sSQLQuery = Replace(My.Settings.SQL_GetSourceDetails_MySQL, "%1", DaysBack.ToString)
            ElseIf SqlConn.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                sSQLQuery = Replace(My.Settings.SQL_GetSourceDetails_ALL_PostgreSQL, "%1", DaysBack.ToString)
            End If
            ' The name goes straight into the SQL text, so single quotes are doubled (a'b becomes
            ' a''b) and, on MySQL, backslashes too.
            sSQLQuery = Replace(sSQLQuery, "%2", EscapeSqlLiteral(SourceName))
            ' TopRows is converted to text here; for example, Integer.MaxValue becomes
            ' "2147483647".
            sSQLQuery = Replace(sSQLQuery, "%3", TopRows)

            ' DoEvents keeps the window painting around the blocking call, but other event
            ' handlers can also run here. FillTree's bIsRefreshing_LogData flag keeps a nested
            ' FillTree from starting during that time.
            Application.DoEvents()
            oResult = SqlConn.OpenDataTable(sSQLQuery, "", -1, False, Nothing, False)
            Application.DoEvents()
        Catch ex As Exception
            'OTHER ERROR
        End Try
        _HideHourglass()
        Return oResult
    End Function

#End Region

#Region "Capture Environment"
    ''' <summary>
    ''' Writes the stored connection values into the dialog's ConnectionSettings object, then has
    ''' the dialog show them. _SetSelectionUI runs this only on the first visit to the Config tab. A
    ''' non-numeric Conn_Port makes CInt throw, which ends in the critical message box.
    ''' </summary>
    Private Sub FillSQLAuthDialogConfig()
        Try
            If MyLogger IsNot Nothing Then DlsqlAuthDialog1.LoggerObject = MyLogger

            Dim sett As SQLLibConnectionSettings = DlsqlAuthDialog1.ConnectionSettings
            sett.Server_Address = My.Settings.Conn_Server
            ' Server type and authentication mode are stored as integers and cast back to their
            ' enums.
            sett.Server_Type = CType(My.Settings.Conn_Server_Type, SQLLibConnectionSettings.Server_Type_Enum)
            sett.Authentication_Type = CType(My.Settings.Conn_AuthMode, SQLLibConnectionSettings.Authentication_Type_Enum)
            sett.Username = My.Settings.Conn_Username
            sett.Password = My.Settings.Conn_Password
            sett.Database = My.Settings.Conn_Database
            sett.Server_Port = CInt(My.Settings.Conn_Port)

            DlsqlAuthDialog1.ApplySettingsToUI()
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.[Error], False, Nothing)
            'OTHER ERROR
            MsgBox("Critical Error: Could not load configuration:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Copies settings into the Config controls; numbers become text by implicit conversion.
    ''' Highlight_Color is stored as an ARGB integer.
    ''' </summary>
    Private Sub FillConfig()
        Try

            txtConfig_DaysBackDefault.Text = My.Settings.DaysBackDefault
            txtConfig_RealTimeInitalPreviewSize.Text = My.Settings.RealTimeInitalPreviewSize
            txtConfig_RealTimeListViewMaxRows.Text = My.Settings.RealTimeListViewMaxRows
            txtConfig_RealTimeMaxBufferSize.Text = My.Settings.RealTimeMaxBufferSize
            txtConfig_RealTimePreviewSizeOnMaxBuffer.Text = My.Settings.RealTimePreviewSizeOnMaxBuffer
            txtConfig_SQLTopDefault.Text = My.Settings.SQLTopDefault
            chkMinimizeToTray.Checked = My.Settings.MinimizeToTray
            btnHighlightColor.BackColor = Color.FromArgb(CInt(My.Settings.Highlight_Color))
            txtConfig_SearchTimeout.Text = My.Settings.SearchTimeout
            lblExploreHistoryDaysLabel.Text = "History for the past " & CStr(My.Settings.DaysBackDefault) & " day/s"
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.[Error], False, Nothing)
            'OTHER ERROR
            MsgBox("Critical Error: Could not load configuration:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' An empty string falls back to the default; for example, ("", "7") gives "7" and ("14", "7")
    ''' gives "14". A box holding only spaces is not empty, so the spaces are passed on as the new
    ''' value.
    ''' </summary>
    Private Function _DefaultValue(ByVal NewValue As String, ByVal DefaultValue As String) As String
        If NewValue = "" Then NewValue = DefaultValue
        Return NewValue
    End Function

    ''' <summary>
    ''' Blank boxes keep their previous settings. Text that can't be converted to a setting's type
    ''' throws, and every later assignment in the block is skipped. After the display settings, the
    ''' dialog's connection values are written back, the connection is reloaded, and the combo and
    ''' tree are refilled.
    ''' </summary>
    Private Sub SaveConfig()
        Try
            My.Settings.DaysBackDefault = _DefaultValue(txtConfig_DaysBackDefault.Text, My.Settings.DaysBackDefault)
            My.Settings.RealTimeInitalPreviewSize = _DefaultValue(txtConfig_RealTimeInitalPreviewSize.Text, My.Settings.RealTimeInitalPreviewSize)
            My.Settings.RealTimeListViewMaxRows = _DefaultValue(txtConfig_RealTimeListViewMaxRows.Text, My.Settings.RealTimeListViewMaxRows)
            My.Settings.RealTimeMaxBufferSize = _DefaultValue(txtConfig_RealTimeMaxBufferSize.Text, My.Settings.RealTimeMaxBufferSize)
            My.Settings.RealTimePreviewSizeOnMaxBuffer = _DefaultValue(txtConfig_RealTimePreviewSizeOnMaxBuffer.Text, My.Settings.RealTimePreviewSizeOnMaxBuffer)
            My.Settings.SQLTopDefault = _DefaultValue(txtConfig_SQLTopDefault.Text, My.Settings.SQLTopDefault)
            ' Checked turns into "True" or "False" and CBool turns it back; that text is never
            ' empty, so the default is never used.
            My.Settings.MinimizeToTray = CBool(_DefaultValue(chkMinimizeToTray.Checked, My.Settings.MinimizeToTray))
            ' ToArgb gives an integer whose text is never empty, so the current button color is
            ' always saved.
            My.Settings.Highlight_Color = _DefaultValue(btnHighlightColor.BackColor.ToArgb, My.Settings.Highlight_Color)

            My.Settings.SearchTimeout = _DefaultValue(txtConfig_SearchTimeout.Text, My.Settings.SearchTimeout)
            lblSaved.Visible = True
            lblExploreHistoryDaysLabel.Text = "History for the past " & CStr(My.Settings.DaysBackDefault) & " day/s"
            Dim SqlS As SQLLibConnectionSettings = DlsqlAuthDialog1.ConnectionSettings
            My.Settings.Conn_Server_Type = CInt(SqlS.Server_Type)
            My.Settings.Conn_Server = SqlS.Server_Address
            My.Settings.Conn_AuthMode = CInt(SqlS.Authentication_Type)
            My.Settings.Conn_Database = SqlS.Database
            My.Settings.Conn_Port = CStr(SqlS.Server_Port)

            ' User name and password are stored only for SQL authentication; other modes leave the
            ' stored credentials unchanged.
            If SqlS.Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.SQL_Authentication Then
                My.Settings.Conn_Username = SqlS.Username
                My.Settings.Conn_Password = SqlS.Password
            End If
            SqlS = Nothing

            ' The combo and explorer tree are reloaded only when LoadSQLSettings reports a working
            ' connection.
            IsConnectionOK = LoadSQLSettings()
            If IsConnectionOK Then
                FillComboWithSources(cboSources, True, True)
                RefillExplorerTree()
            End If

            LastServerTime = Date.MinValue

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.[Error], False, Nothing)
            'OTHER ERROR
        End Try

    End Sub
#End Region

#End Region

#Region "TreeView Functions"

    ''' <summary>
    ''' Both navigation buttons take the severity color; the menu item always takes the stored
    ''' highlight color.
    ''' </summary>
    Private Sub FillNavigationColors(ByVal SeverityColor As Integer)
        btnEasyNavigate_Prev.BackColor = GetColorBySeverity(SeverityColor)
        btnEasyNavigate_Next.BackColor = GetColorBySeverity(SeverityColor)
        HighlightedToolStripMenuItem.BackColor = Color.FromArgb(CInt(My.Settings.Highlight_Color))
    End Sub
    ''' <summary>
    ''' Has two modes. With an empty FillSelectedSource it adds the severity roots and one node per
    ''' source; RefillExplorerTree clears the tree first. Otherwise it loads the history rows under
    ''' the node of that source. The count suffix is stripped first so the text can be used as a
    ''' node key.
    ''' </summary>
    Private Sub FillTree(Optional ByVal FillSelectedSource As String = "", Optional ByVal bGetALLHistory As Boolean = False, Optional ByVal FocusOnSelectedSources As Boolean = True, Optional ByVal AddSeverityLevel As Boolean = True)
        _ShowHourglass()

        Dim tnSeverity As TreeNode = Nothing
        Dim tnOK As TreeNode = Nothing
        Dim tnWarning As TreeNode = Nothing
        Dim tnCritical As TreeNode = Nothing
        Dim tnExplorer As TreeNode = Nothing

        Dim tnSource As TreeNode = Nothing
        Dim i As Integer = 0
        Dim NodeText As String = ""
        Dim NodeType As String = ""
        Dim CountOK As Integer = 0
        Dim CountWarning As Integer = 0
        Dim CountCritical As Integer = 0

        'Strip text
        If FillSelectedSource <> "" Then FillSelectedSource = _StripNumOfItemsFromNodeText(FillSelectedSource)

        ' A call made while another FillTree is running returns without doing anything; the call
        ' is not queued.
        If bIsRefreshing_LogData = False Then
            bIsRefreshing_LogData = True
            Try
                Me.TreeView1.BeginUpdate()

                If FillSelectedSource = "" Then
                    Dim dSources As DataTable = GetSources(-1, True)
                    'TREE OF SOURCES
                    With Me.TreeView1
                        ' The state image keys on the roots and on source nodes come from the
                        ' tree's image list.
                        If AddSeverityLevel = True Then
                            tnOK = .Nodes.Add("OK")
                            tnOK.StateImageKey = "root_OK"
                            tnWarning = .Nodes.Add("Warning")
                            tnWarning.StateImageKey = "root_Warning"
                            tnCritical = .Nodes.Add("Error")
                            tnCritical.StateImageKey = "root_Error"
                        Else
                            tnExplorer = TreeView1.Nodes.Add("Explorer")
                        End If

                        For i = 0 To dSources.Rows.Count - 1
                            ' Each NULL source row becomes its own node with the same placeholder
                            ' text.
                            If IsDBNull(dSources.Rows(i).Item("Source")) = False Then
                                NodeText = dSources.Rows(i).Item("Source")
                            Else
                                NodeText = "Error: NULL Source/s"
                            End If

                            ' MaxSeverity 2 goes to Warning and 3 goes to Error. Any other value,
                            ' such as 0 or 1, falls through to OK.
                            If dSources.Rows(i).Item("MaxSeverity") = 2 Then
                                NodeType = "HasWarning"
                                tnSeverity = tnWarning
                                CountWarning += 1
                            ElseIf dSources.Rows(i).Item("MaxSeverity") = 3 Then
                                NodeType = "HasCritical"
                                tnSeverity = tnCritical
                                CountCritical += 1
                            Else
                                NodeType = "OK"
                                tnSeverity = tnOK
                                CountOK += 1
                            End If

                            ' Key and text are both the raw source name. Later the text gains " [n
                            ' Items]", but the key stays as the name, so Nodes.Find still works.
                            tnSource = tnSeverity.Nodes.Add(NodeText, NodeText)
                            tnSource.StateImageKey = NodeType
                            tnSource.ForeColor = Color.DarkBlue
                        Next

                        ' Counts are prefixed after the loop, so three error sources give "[3]
                        ' Error".
                        tnCritical.Text = "[" & CountCritical & "] " & tnCritical.Text
                        tnWarning.Text = "[" & CountWarning & "] " & tnWarning.Text
                        tnOK.Text = "[" & CountOK & "] " & tnOK.Text

                        If CountCritical > 0 Then
                            setAlertIcon(CountCritical)
                        Else
                            ' With no error sources the window and tray icons go back to the one
                            ' kept in formOriginalIcon, if set.
                            If Not Me.formOriginalIcon Is Nothing Then
                                Me.Icon = Me.formOriginalIcon
                                NotifyIcon1.Icon = Me.Icon
                            End If
                        End If

                    End With

                Else
                    'SELECTED SOURCE HISTORY
                    Dim LogData As DataTable

                    If bGetALLHistory = False Then
                        LogData = GetSourceLogDetails(FillSelectedSource)
                    Else
                        ' 10000 days and Integer.MaxValue rows stand in for "all history" in the same
                        ' days-back query.
                        LogData = GetSourceLogDetails(FillSelectedSource, 10000, Integer.MaxValue)
                    End If

                    ' Searches the whole tree by key, including child nodes.
                    Dim thisNode As TreeNode() = Me.TreeView1.Nodes.Find(FillSelectedSource, True)
                    Dim sLastDate As String = ""
                    ' Tag "Filled" marks a node already loaded, so reselecting it does not query
                    ' again. All-history mode reloads it anyway. A node with no Tag compares as
                    ' unequal and is loaded.
                    If thisNode.Length > 0 AndAlso ((thisNode(0).Tag <> "Filled") Or bGetALLHistory = True) Then
                        thisNode(0).Tag = "Filled"
                        thisNode(0).Nodes.Clear()
                        ' For example, a source "Alpha" with 25 rows becomes "Alpha [25 Items]",
                        ' which _StripNumOfItemsFromNodeText turns back into "Alpha".
                        thisNode(0).Text = FillSelectedSource & " [" & CStr(LogData.Rows.Count) & " Items]"
                        thisNode(0).ToolTipText = LogData.Rows.Count.ToString()

                        For i = 0 To LogData.Rows.Count - 1
                            ' Each child reads "[log_date] Message", and its color comes from the
                            ' row's severity column.
                            NodeText = "[" & LogData.Rows(i).Item("log_date").ToString & "] " & LogData.Rows(i).Item("Message")
                            tnSource = thisNode(0).Nodes.Add(NodeText)
                            tnSource.ForeColor = GetColorBySeverity(CInt(LogData.Rows(i).Item("severity")))
                        Next

                    End If

                    If FocusOnSelectedSources = True AndAlso thisNode.Length > 0 Then
                        thisNode(0).EnsureVisible()
                        thisNode(0).Expand()
                    End If

                End If

            Catch ex As Exception

                ReportError(ex, "", DLLogger.LogSeverity_Enum.[Error], False, Nothing)

            Finally
                ' Runs on success and on error, so the flag is always released and the tree
                ' redraws again.
                _HideHourglass()
                Me.TreeView1.EndUpdate()
                bIsRefreshing_LogData = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Removes the item count FillTree appends to a source node. For example "Alpha [25 Items]" or
    ''' "Alpha [12]" becomes "Alpha". Any other bracket, or an error, returns the input unchanged.
    ''' </summary>
    Private Function _StripNumOfItemsFromNodeText(ByVal inText As String) As String
        Dim oResult As String = inText
        Try

            ' InStr is 1-based and finds only the first "[" and the first "]".
            Dim iFromNum As Integer = InStr(inText, "[")
            Dim iToNum As Integer = InStr(inText, "]")

            If iToNum > iFromNum Then
                ' For "Alpha [25 Items]", "[" is at 7 and "]" is at 16. Substring(7, 8) takes "25
                ' Items", and removing " Items" leaves the numeric "25". Left(…, 6) gives "Alpha
                ' ", which is trimmed to "Alpha".
                If IsNumeric(Replace(inText.Substring(iFromNum, iToNum - iFromNum - 1), " Items", "")) Then
                    oResult = Trim(Strings.Left(oResult, iFromNum - 1))
                End If
            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.[Error], False, Nothing)
            'If we have an error, then we do nothing and we pass the SourceName as the inText (Default)
        End Try
        Return oResult
    End Function
    ''' <summary>
    ''' Only level-1 nodes (sources under a root) with no Tag trigger a load. Once filled, the Tag
    ''' is set, so later selections skip it, and entry nodes at level 2 are ignored.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim tnNode As TreeNode = TreeView1.SelectedNode
        If tnNode.Tag Is Nothing And tnNode.Level = 1 Then
            FillTree(e.Node.Text)
        End If

        tnNode = Nothing
    End Sub

#End Region

#Region "Buttons and UI Selection"

    ''' <summary>
    ''' FillTree adds roots without clearing, so the tree is emptied first. The button stays
    ''' disabled while the rebuild runs.
    ''' </summary>
    Private Sub RefillExplorerTree()
        Me.btnRefresh.Enabled = False
        Me.TreeView1.Nodes.Clear()
        FillTree()
        UpdateWindowTitle()
        btnRefresh.Enabled = True
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefillExplorerTree()
    End Sub

    ''' <summary>
    ''' Sets both log timers together and resets the main timer's interval from the setting on every
    ''' call.
    ''' </summary>
    Private Sub EnableDisableTimers(ByVal bEnabled As Boolean)
        Me.TimerLogMain.Enabled = bEnabled
        Me.TimerTimeDisplay.Enabled = bEnabled
        Me.TimerLogMain.Interval = My.Settings.TimerMinimumInterval
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        _SetSelectionUI()

    End Sub

    ''' <summary>
    ''' Dispatches on the selected tab's caption, so a tab renamed in the designer falls into the
    ''' final Else branch. Nothing happens at all while IsConnectionOK is false.
    ''' </summary>
    Private Sub _SetSelectionUI()
        If IsConnectionOK Then
            Dim tc As TabControl = TabControl1
            If tc.SelectedTab.Text = "Real-time" Then
                'Set the colors
                Me.stxt_TimeFromLastLine.ForeColor = Color.Blue

                'If we already feeded the RealTime buffer then display new data
                If Me.LogLastID = 0 Then
                    'FILL THE RT BUFFER 
                    Me.LogLastID = GetMaxLogID() - 10
                    ' Seeds the start 10 ids below the current maximum; for example, a maximum of
                    ' 500 gives 490. If the maximum is exactly 10, LogLastID becomes 0 again and
                    ' is reseeded on the next visit, unless DisplayNewLogData moves it.
                    If DisplayNewLogData(True) = False Then MessageBox.Show("Could not display data", "Critical Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If


                'Enable Disable The Timers
                Me.TimerServerInfo.Enabled = False
                EnableDisableTimers(True)
                Me.pRealTimeNavigation.Visible = True

                PlayStop_EnableDisable(False, True)

            ElseIf tc.SelectedTab.Text = "Config" Then
                'DISABLE AND HIDE ALL TIMERS - CONFIG_UPDATE

                Me.TimerServerInfo.Enabled = False
                EnableDisableTimers(False)
                Me.stxt_TimeFromLastLine.ForeColor = Color.Gray
                Me.lblSaved.Visible = False
                Me.pRealTimeNavigation.Visible = False

                ' The dialog is filled from settings only once, so edits made in it survive later
                ' tab switches.
                If Me.bFirstConfigLoad = True Then
                    FillSQLAuthDialogConfig()
                    Me.bFirstConfigLoad = False
                End If

            ElseIf tc.SelectedTab.Text = "Search" Then
                'DISABLE AND HIDE ALL TIMERS - SEARCH

                Me.TimerServerInfo.Enabled = False
                EnableDisableTimers(False)
                Me.stxt_TimeFromLastLine.ForeColor = Color.Gray
                Me.pRealTimeNavigation.Visible = False

                'SET SELECT FOCUS ON SEARCH BUT
                Me.txtSearch_Message.Select()

            ElseIf tc.SelectedTab.Text = "Server Stats" Then
                'DISABLES THE LOG TIMERS AND ENABLES THE SERVER INFO TIMER

                EnableDisableTimers(False)
                ' Server Stats is the only tab that runs the server info timer; it stops both log
                ' timers.
                Me.TimerServerInfo.Enabled = True
                Me.stxt_TimeFromLastLine.ForeColor = Color.Gray
                Me.pRealTimeNavigation.Visible = False

            Else

                'DISABLE AND HIDE ALL TIMERS - EXPLORER TAB
                Me.TimerServerInfo.Enabled = False
                ' Any tab not matched above is treated as the explorer tab: all timers stop and
                ' focus goes to the tree search box.
                EnableDisableTimers(False)

                Me.stxt_TimeFromLastLine.ForeColor = Color.Gray
                Me.pRealTimeNavigation.Visible = False
                Me.txtExplorerTreeSearch.Select()

            End If
        End If
    End Sub

#End Region

End Class
