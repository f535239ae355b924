Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' log_date of the newest row shown in the Real-time list; TimerTimeDisplay counts from it.
    ''' </summary>
    Private LastLineDate As DateTime = Date.MinValue
    ''' <summary>
    ''' True when Prev/Next look for the highlight back colour instead of a severity fore colour.
    ''' </summary>
    Private bNavigateByBackColor As Boolean = False

#Region "Form and tray"

    ''' <summary>
    ''' Order matters here: settings and the Critical navigation colour are applied before the
    ''' database is touched, and the connection result then picks the tab to show. Any exception
    ''' jumps to the Catch, so the steps after it, including both background workers, do not run on
    ''' that load.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FillConfig()
            ' 3 is the index SeverityChooser_Click gets for CriticalToolStripMenuItem, so at
            ' startup the Prev/Next buttons start on the same choice as that menu item.
            FillNavigationColors(3)
            lblVersionInfo.Text = "Version " & Application.ProductVersion
            lblVersionInfo2.Text = Application.ProductName & " " & Application.ProductVersion
            DlDebugConsole1.LoggerObject = MyLogger
            Me.wbHtmlHelp.Navigate(IO.Path.Combine(Application.StartupPath, "Help", "index.html"))

            ' The result is kept in IsConnectionOK for other code, and here it decides between
            ' filling the source combo and tree or sending the user to the Config tab.
            IsConnectionOK = LoadSQLSettings()
            If IsConnectionOK Then
                FillComboWithSources(cboSources, True, True)
                RefillExplorerTree()
            Else
                ' _SetSelectionUI does nothing without a connection, so the Config tab is filled
                ' here for the user to set one.
                FillSQLAuthDialogConfig()
                bFirstConfigLoad = False
                TabControl1.SelectedTab = TabPage3
                MyLogger.WriteToLog("Not connected to a log table on " & SqlConn.Settings.Server_Address, GalteZa.DLLogger.LogSeverity_Enum.Warning)
            End If
            UpdateWindowTitle()

            ' Both workers start whether or not the connection succeeded.
            bgBetaChecker.RunWorkerAsync()
            BackgroundWorker1.RunWorkerAsync()
        Catch ex As Exception
            ReportError(ex, "frmMain_Load", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Sub

    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' With MinimizeToTray the minimized form is hidden and only the tray icon remains.
        ' LastState is recorded only for non-minimized states, so it holds Normal or Maximized for
        ' RestoreFromTray.
        If Me.WindowState = FormWindowState.Minimized Then
            If My.Settings.MinimizeToTray Then
                Me.Hide()
                NotifyIcon1.Visible = True
            End If
        Else
            LastState = Me.WindowState
        End If
    End Sub

    ''' <summary>
    ''' Show comes first because a hidden form cannot be restored by setting WindowState alone.
    ''' LastState puts back a maximized window as maximized.
    ''' </summary>
    Private Sub RestoreFromTray(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick, RestoreToolStripMenuItem.Click
        Me.Show()
        Me.WindowState = LastState
        Me.Activate()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Timers are stopped first, so no tick runs against a closing form, and the tray icon is
        ' hidden so it does not stay in the notification area after exit.
        EnableDisableTimers(False)
        NotifyIcon1.Visible = False
    End Sub

    Private Sub UpdateWindowTitle()
        With SqlConn.Settings
            Me.Text = Application.ProductName & " - " & .Server_Address & " [" & .Database & "]"
        End With
    End Sub

    Private Function embedNumberInIcon(thenumber As Integer, theImage As Bitmap, Optional BackColor As Brush = Nothing,
                                       Optional ForeColor As Brush = Nothing, Optional BorderColor As Brush = Nothing) As Bitmap
        Return FX.embedNumberInIcon(thenumber, theImage, BackColor, ForeColor, BorderColor)
    End Function

#End Region

#Region "Explorer tab"

    ''' <summary>
    ''' The source node of the selection: the node itself on level 1, its parent for a message.
    ''' </summary>
    Private Function _SelectedSourceNode() As TreeNode
        ' A level-2 message node gives its level-1 parent; a level-1 node is returned as is. A
        ' root node at level 0, or no selection, returns Nothing, so callers must check.
        Dim tnNode As TreeNode = TreeView1.SelectedNode
        If tnNode IsNot Nothing AndAlso tnNode.Level = 2 Then tnNode = tnNode.Parent
        If tnNode IsNot Nothing AndAlso tnNode.Level = 1 Then Return tnNode
        Return Nothing
    End Function

    Private Sub RefreshListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshListToolStripMenuItem.Click
        RefillExplorerTree()
    End Sub

    Private Sub GetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GetToolStripMenuItem.Click
        Dim tnSource As TreeNode = _SelectedSourceNode()
        ' The node key is the bare source name, its text may carry " [n Items]".
        If tnSource IsNot Nothing Then FillTree(tnSource.Name, True)
    End Sub

    Private Sub CopyMessageToClipboardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyMessageToClipboardToolStripMenuItem.Click
        ' The node text is copied as shown, so a source node yields its name with any " [n Items]"
        ' suffix.
        If TreeView1.SelectedNode IsNot Nothing Then Clipboard.SetText(TreeView1.SelectedNode.Text)
    End Sub

    Private Sub SearchThisSourceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SearchThisSourceToolStripMenuItem.Click
        Dim tnSource As TreeNode = _SelectedSourceNode()
        If tnSource IsNot Nothing Then
            ' The source name goes into the search combo, then the tab at index 2 is shown and
            ' focus is put in the message box so typing starts there.
            cboSources.Text = tnSource.Name
            TabControl1.SelectTab(2)
            txtSearch_Message.Select()
        End If
    End Sub

    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        ' A right click selects the node first, so the context menu acts on it.
        If e.Button = MouseButtons.Right Then TreeView1.SelectedNode = e.Node
    End Sub

    ''' <summary>
    ''' Shows the Explorer tab with the source's node selected, which loads its history.
    ''' </summary>
    Private Sub _ExploreSource(sSource As String)
        TabControl1.SelectTab(0)
        ' Find with searchAllChildren matches the node Name (key), not its Text, so the source
        ' name must equal the key; the first match is used.
        Dim tnFound() As TreeNode = TreeView1.Nodes.Find(sSource, True)
        ' A source that started logging after the tree was filled needs a fresh tree.
        If tnFound.Length = 0 Then
            ' The tree is refilled at most once. If the source is still missing, the call only
            ' logs an Info line and stays on the Explorer tab.
            RefillExplorerTree()
            tnFound = TreeView1.Nodes.Find(sSource, True)
        End If

        If tnFound.Length > 0 Then
            ' Selecting the node triggers the tree's selection handling, and EnsureVisible expands
            ' and scrolls to it.
            TreeView1.SelectedNode = tnFound(0)
            tnFound(0).EnsureVisible()
        Else
            MyLogger.WriteToLog("Source not in the explorer tree: " & sSource, GalteZa.DLLogger.LogSeverity_Enum.Info)
        End If
    End Sub

#End Region

#Region "Real-time tab"

    ''' <summary>
    ''' Returns True when another query is running or when there are no new rows. It returns False
    ''' when the table is Nothing or an exception occurs, and otherwise returns whatever
    ''' FillListViewWithSQL returns.
    ''' </summary>
    Private Function DisplayNewLogData(ByVal bIsPreview As Boolean) As Boolean
        ' FillTree and this share the flag, so only one query runs at a time; a tick that finds it
        ' set is skipped.
        If bIsRefreshing_LogData Then Return True
        bIsRefreshing_LogData = True
        _ShowHourglass()
        Try
            Dim sSQL As String = ""
            If SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                sSQL = My.Settings.SQL_GetLogData
            ElseIf SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                sSQL = My.Settings.SQL_GetLogData_MySQL
            ElseIf SqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL Then
                sSQL = My.Settings.SQL_GetLogData_PostgreSQL
            End If
            ' The %1 placeholder in the chosen setting receives LogLastID, the highest log_id
            ' already taken, so each tick asks from that mark on.
            sSQL = Replace(sSQL, "%1", LogLastID.ToString)

            Dim dt As DataTable = SqlConn.OpenDataTable(sSQL, "", -1, False, Nothing, False)
            If dt Is Nothing Then Return False
            If dt.Rows.Count = 0 Then Return True

            ' Rows come in log_id order; the newest one moves the mark, shown or suppressed.
            LogLastID = CInt(dt.Rows(dt.Rows.Count - 1)("log_id"))
            ' Both marks come from the last row before suppressed sources are removed. A
            ' suppressed newest row still advances LogLastID, so it is not fetched again, and
            ' still resets the time display.
            LastLineDate = CDate(dt.Rows(dt.Rows.Count - 1)("log_date"))
            ' dt.Select() returns a separate array of rows, so removing rows from dt inside the
            ' loop does not break the iteration. Rows with a NULL source are never removed.
            For Each dr As DataRow In dt.Select()
                If Not IsDBNull(dr("source")) AndAlso SuppressedSources.Contains(CStr(dr("source"))) Then dt.Rows.Remove(dr)
            Next

            ' More new rows than the buffer holds are cut to a preview of the newest ones.
            Dim iMaxLines As Integer = My.Settings.RealTimeMaxBufferSize
            If bIsPreview Then
                iMaxLines = My.Settings.RealTimeInitalPreviewSize
            ElseIf dt.Rows.Count > My.Settings.RealTimeMaxBufferSize Then
                iMaxLines = My.Settings.RealTimePreviewSizeOnMaxBuffer
                bIsPreview = True
            End If
            ' Groups.Count = 0 is True on the first fill and after ClearToolStripMenuItem empties
            ' the groups.
            Return FillListViewWithSQL(ListView1, dt, iMaxLines, ListView1.Groups.Count = 0, bAutoScroll, bIsPreview, "Real-time", False)
        Catch ex As Exception
            ReportError(ex, "DisplayNewLogData", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
            Return False
        Finally
            ' Finally clears the flag on every path, including the early returns and exceptions,
            ' so one failed query does not block every later tick.
            _HideHourglass()
            bIsRefreshing_LogData = False
        End Try
    End Function

    Private Sub TimerLogMain_Tick(sender As Object, e As EventArgs) Handles TimerLogMain.Tick
        ' The return value is ignored here; a failed or skipped refresh simply waits for the next
        ' tick.
        DisplayNewLogData(False)
        txtCurrentInterval.Text = TimerLogMain.Interval.ToString
    End Sub

    Private Sub TimerTimeDisplay_Tick(sender As Object, e As EventArgs) Handles TimerTimeDisplay.Tick
        ' Until a row has been shown there is no line date to count from.
        If LastLineDate = Date.MinValue Then Exit Sub
        Try
            ' The server clock is read once, by the Server Stats load that sets LastServerTime and
            ' starts the stopwatch, and then advanced by the stopwatch.
            If LastServerTime = Date.MinValue Then _UpdateServerData()
            ' The estimated server time is the last server reading plus the stopwatch time since
            ' then. Example: LastServerTime 12:00:00, 90 s elapsed, LastLineDate 11:59:00 gives
            ' 0.00:02:30 in the days.hh:mm:ss format.
            Dim tsSince As TimeSpan = LastServerTime.Add(LastServerTimeSW.Elapsed) - LastLineDate
            stxt_TimeFromLastLine.Text = "Time from last line: " & tsSince.ToString("d\.hh\:mm\:ss")
        Catch ex As Exception
            ' Reported at Verbose because this timer fires often and a failure would otherwise
            ' flood the log.
            ReportError(ex, "TimerTimeDisplay", GalteZa.DLLogger.LogSeverity_Enum.Verbose, False, Nothing)
        End Try
    End Sub

    Private Sub PlayStop_EnableDisable(bPlayEnabled As Boolean, bStopEnabled As Boolean)
        btnRealTime_Play.Enabled = bPlayEnabled
        btnRealTime_Stop.Enabled = bStopEnabled
    End Sub

    Private Sub btnRealTime_Play_Click(sender As Object, e As EventArgs) Handles btnRealTime_Play.Click
        EnableDisableTimers(True)
        ' Play and Stop are kept mutually exclusive, so only the action that changes the state can
        ' be clicked.
        PlayStop_EnableDisable(False, True)
    End Sub

    Private Sub btnRealTime_Stop_Click(sender As Object, e As EventArgs) Handles btnRealTime_Stop.Click
        EnableDisableTimers(False)
        PlayStop_EnableDisable(True, False)
    End Sub

    Private Sub ClearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearToolStripMenuItem.Click
        ListView1.Items.Clear()
        ' Groups are cleared as well as items, so the next DisplayNewLogData sees Groups.Count = 0
        ' as on a first fill.
        ListView1.Groups.Clear()
    End Sub

    Private Sub AutoScrollListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoScrollListToolStripMenuItem.Click
        ' The flag is read when DisplayNewLogData passes bAutoScroll to the next fill, and the
        ' menu check mark mirrors it.
        bAutoScroll = Not bAutoScroll
        AutoScrollListToolStripMenuItem.Checked = bAutoScroll
    End Sub

    Private Sub CopyToClipboardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        _CopySelectedRows(ListView1)
    End Sub

    ''' <summary>
    ''' Copies the selected rows, one line each, with the columns separated by tabs.
    ''' </summary>
    Private Sub _CopySelectedRows(lv As ListView)
        Dim sb As New System.Text.StringBuilder
        For Each lvItem As ListViewItem In lv.SelectedItems
            ' SubItems includes the item's own text as SubItems(0). Example: a row "a", "b", "c"
            ' becomes "a<tab>b<tab>c" followed by a line break.
            sb.AppendLine(String.Join(vbTab, lvItem.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))
        Next
        ' With nothing selected the clipboard is left unchanged; Clipboard.SetText also rejects an
        ' empty string.
        If sb.Length > 0 Then Clipboard.SetText(sb.ToString)
    End Sub

    Private Sub btnSwapNavigartionSeverity_Click(sender As Object, e As EventArgs) Handles btnSwapNavigartionSeverity.Click
        ' The point is in the button's client coordinates, so the menu opens just below the
        ' button.
        cMenu_SeverityChooser.Show(btnSwapNavigartionSeverity, New Point(0, btnSwapNavigartionSeverity.Height))
    End Sub

    Private Sub SeverityChooser_Click(sender As Object, e As EventArgs) Handles VerboseToolStripMenuItem.Click, InformationToolStripMenuItem.Click, WarningToolStripMenuItem.Click, CriticalToolStripMenuItem.Click
        bNavigateByBackColor = False
        ' The sender's position in this array, 0 to 3 from Verbose to Critical, is passed on.
        ' Clearing bNavigateByBackColor first makes Prev/Next compare fore colours again.
        FillNavigationColors(Array.IndexOf({VerboseToolStripMenuItem, InformationToolStripMenuItem, WarningToolStripMenuItem, CriticalToolStripMenuItem}, sender))
    End Sub

    Private Sub HighlightedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HighlightedToolStripMenuItem.Click
        bNavigateByBackColor = True
        ' The setting holds the colour as a number and is turned back into a Color with FromArgb.
        ' Both buttons get it, because Prev/Next pass their own BackColor as the colour to find.
        btnEasyNavigate_Prev.BackColor = Color.FromArgb(CInt(My.Settings.Highlight_Color))
        btnEasyNavigate_Next.BackColor = btnEasyNavigate_Prev.BackColor
    End Sub

    Private Sub btnEasyNavigate_Prev_Click(sender As Object, e As EventArgs) Handles btnEasyNavigate_Prev.Click
        ' The colour searched for is always the button's BackColor. bNavigateByBackColor only
        ' tells ListViewNavigateToColor whether to compare it with the rows' back or fore colours.
        ListViewNavigateToColor(ListView1, btnEasyNavigate_Prev.BackColor, Direction_Enum.Up, bNavigateByBackColor)
    End Sub

    Private Sub btnEasyNavigate_Next_Click(sender As Object, e As EventArgs) Handles btnEasyNavigate_Next.Click
        ListViewNavigateToColor(ListView1, btnEasyNavigate_Next.BackColor, Direction_Enum.Down, bNavigateByBackColor)
    End Sub

    ''' <summary>
    ''' Turns the source's highlight off when it has one, else on in hlColor.
    ''' </summary>
    Private Sub HighlightSourceOnOff(sSource As String, hlColor As Color)
        ' The ContainsKey check makes repeated calls alternate, so calling twice for one source
        ' leaves it without a highlight. The list colours change only after
        ' RefreshHistoryLogColors runs.
        If SourceColor.ContainsKey(sSource) Then
            SourceColor.Remove(sSource)
        Else
            SourceColor.Add(sSource, hlColor)
        End If
    End Sub

    Private Sub RefreshHistoryLogColors(lv As ListView)
        For Each lvItem As ListViewItem In lv.Items
            ' SubItems(2) holds the source, as in the Explore menus. Every row is recoloured, so a
            ' removed highlight falls back to what GetColorBySource returns for the list's
            ' BackColor.
            lvItem.BackColor = GetColorBySource(lvItem.SubItems(2).Text, lv.BackColor)
        Next
    End Sub

    Private Sub mnuRealTime_ExploreThisSource_Click(sender As Object, e As EventArgs) Handles mnuRealTime_ExploreThisSource.Click
        ' Only the first selected row is explored.
        If ListView1.SelectedItems.Count > 0 Then _ExploreSource(ListView1.SelectedItems(0).SubItems(2).Text)
    End Sub

#End Region

#Region "Search tab"

    Private Function _BuildSearchSQLFromUI() As String
        ' Each checked box adds its severity code. Example: Verbose and Warning checked give
        ' "0,2"; none checked gives an empty string to BuildSearchSQL.
        Dim lSeverities As New List(Of String)
        If chkSearchSeverity_Verbose.Checked Then lSeverities.Add("0")
        If chkSearchSeverity_Information.Checked Then lSeverities.Add("1")
        If chkSearchSeverity_Warning.Checked Then lSeverities.Add("2")
        If chkSearchSeverity_Critical.Checked Then lSeverities.Add("3")

        ' BuildSearchSQL leaves out a range whose end is not after its start; the image says so.
        pbSearchDateErrorImage.Visible = rSearchDateRange_Range.Checked AndAlso dtSearchTo.Value <= dtSearchFrom.Value

        ' Message filtering is on only for non-empty text, while the source and severity filters
        ' are always passed as on.
        Return BuildSearchSQL(txtSearch_Message.Text <> "", txtSearch_Message.Text,
                              True, cboSources.Text,
                              True, String.Join(",", lSeverities),
                              rSearchDateRange_Range.Checked, dtSearchFrom.Value, dtSearchTo.Value,
                              chkSearchIncludeArchive.Checked, chkSearch_OrderByDESC.Checked)
    End Function

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        _ShowHourglass()
        Try
            ' The SearchTimeout setting replaces the -1 used by the real-time query; a Nothing
            ' table is how a failed query shows up here.
            Dim dt As DataTable = SqlConn.OpenDataTable(_BuildSearchSQLFromUI(), "", My.Settings.SearchTimeout, False, Nothing, False)
            If dt Is Nothing Then
                lvSearchResults.Items.Clear()
                MsgBox("The search failed, see the log for details.", MsgBoxStyle.Exclamation)
            Else
                ' The query returns one row past the limit, the last in the search order, to tell
                ' that more exist. FillListViewWithSQL leaves out the first rows past its maximum,
                ' so that extra row is moved to the top to be the one left out.
                If dt.Rows.Count > My.Settings.Search_MaximumLines Then
                    ' Example: with Search_MaximumLines 500 and 501 rows, row 501 is copied to a
                    ' new row at index 0. A row already in a table cannot be inserted again, so it
                    ' is copied with NewRow and ItemArray, and the original is removed.
                    Dim drExtra As DataRow = dt.NewRow
                    drExtra.ItemArray = dt.Rows(dt.Rows.Count - 1).ItemArray
                    dt.Rows.RemoveAt(dt.Rows.Count - 1)
                    dt.Rows.InsertAt(drExtra, 0)
                End If
                ' Only when the limit was exceeded does the table hold an extra first row for
                ' FillListViewWithSQL to leave out.
                FillListViewWithSQL(lvSearchResults, dt, My.Settings.Search_MaximumLines, True, False, False, "Results", True)
            End If
        Catch ex As Exception
            ReportError(ex, "btnSearch", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
        ' The Catch handles every exception, so this line is reached after failures too.
        _HideHourglass()
    End Sub

    Private Sub btnSearch_ShowSQL_Click(sender As Object, e As EventArgs) Handles btnSearch_ShowSQL.Click
        ' The same builder as the search is used, so this also updates the date-range warning
        ' image.
        ShowMessageBox(_BuildSearchSQLFromUI())
    End Sub

    Private Sub rSearchDateRange_CheckedChanged(sender As Object, e As EventArgs) Handles rSearchDateRange_Range.CheckedChanged
        ' The date pickers are enabled only while the Range option is selected.
        dtSearchFrom.Enabled = rSearchDateRange_Range.Checked
        dtSearchTo.Enabled = rSearchDateRange_Range.Checked
    End Sub

    Private Sub cMenu_Search_Copy_Click(sender As Object, e As EventArgs) Handles cMenu_Search_Copy.Click
        _CopySelectedRows(lvSearchResults)
    End Sub

    Private Sub cMenu_Search_ExploreSource_Click(sender As Object, e As EventArgs) Handles cMenu_Search_ExploreSource.Click
        If lvSearchResults.SelectedItems.Count > 0 Then _ExploreSource(lvSearchResults.SelectedItems(0).SubItems(2).Text)
    End Sub

#End Region

#Region "Config tab"

    Private Sub btnConfig_Save_Click(sender As Object, e As EventArgs) Handles btnConfig_Save.Click
        ' SaveConfig runs before My.Settings.Save, so whatever it changes is included in the
        ' settings written to disk.
        SaveConfig()
        My.Settings.Save()
    End Sub

    Private Sub btnHighlightColor_Click(sender As Object, e As EventArgs) Handles btnHighlightColor.Click
        ColorDialog1.Color = btnHighlightColor.BackColor
        ' The dialog opens on the button's current colour. Cancel leaves the button as it was.
        If ColorDialog1.ShowDialog() = DialogResult.OK Then btnHighlightColor.BackColor = ColorDialog1.Color
    End Sub

#End Region

End Class
