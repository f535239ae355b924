Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports DbLogViewer

''' <summary>
''' The Real-time tab: DisplayNewLogData as the timer calls it, suppression, the row cap, and
''' Prev/Next by severity or highlight colour.
''' </summary>
Public Class RealTimeTests

    ''' <summary>
    ''' Used by the tests that run only against MySQL.
    ''' </summary>
    Private Shared ReadOnly MySQL As SQLLibConnectionSettings.Server_Type_Enum = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL

    ''' <summary>A main form whose Real-time mark is the newest row already in the table.</summary>
    Private Function FormAfterLastRow(serverType As SQLLibConnectionSettings.Server_Type_Enum) As frmMain
        ProgramHost.FreshLogTable(serverType)
        ' This row stands for history already in the table. Its id becomes LogLastID, so a poll
        ' shows only rows added after it.
        Dim iLastID = ProgramHost.AddLog(serverType, "Old", "before the tab opened", 1)
        Dim f = ProgramHost.NewMainForm(serverType)
        ' LogLastID is private, so it is set through reflection.
        GetType(frmMain).GetField("LogLastID", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, iLastID)
        Return f
    End Function

    Private Function Poll(f As frmMain) As Boolean
        ' One call is one poll. The tests expect it to return True.
        Return CBool(ProgramHost.CallPrivate(f, "DisplayNewLogData", False))
    End Function

    Private Function ListView(f As frmMain) As ListView
        Return DirectCast(ProgramHost.GetPrivate(f, "ListView1"), ListView)
    End Function

    Private Function ShownIDs(f As frmMain) As Integer()
        ' The first column holds the log_id, so the shown ids compare directly with the values
        ' AddLog returns.
        Return ListView(f).Items.Cast(Of ListViewItem).Select(Function(i) CInt(i.Text)).ToArray()
    End Function

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub DisplayNewLogData_AppendsNewRowsOnceInIdOrder_AndAdvancesLogLastID(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        Dim f = FormAfterLastRow(serverType)
        ' a and b arrive in one poll and c in the next. The third poll finds nothing new and must
        ' not repeat c, so the list is exactly a, b, c.
        Dim a = ProgramHost.AddLog(serverType, "Alpha", "first", 3)
        Dim b = ProgramHost.AddLog(serverType, "Beta", "second", 1)
        Assert.True(Poll(f))
        Dim c = ProgramHost.AddLog(serverType, "Alpha", "third", 2)
        Assert.True(Poll(f))
        Assert.True(Poll(f))

        Assert.Equal({a, b, c}, ShownIDs(f))
        Assert.Equal(c, CInt(ProgramHost.GetPrivate(f, "LogLastID")))
        ' Sub-items 2 and 3 hold the source and the message.
        Assert.Equal({"Alpha", "third"}, {ListView(f).Items(2).SubItems(2).Text, ListView(f).Items(2).SubItems(3).Text})
        ' Row a has severity 3 and is shown in red.
        Assert.Equal(Color.Red, ListView(f).Items(0).ForeColor)
    End Sub

    <Fact>
    Public Sub DisplayNewLogData_SkipsSuppressedSources_ButMovesPastTheirRows()
        Dim f = FormAfterLastRow(MySQL)
        ' The form's private list of sources whose new rows are not shown.
        DirectCast(ProgramHost.GetPrivate(f, "SuppressedSources"), List(Of String)).Add("Noisy")
        Dim a = ProgramHost.AddLog(MySQL, "Quiet", "kept", 1)
        Dim n = ProgramHost.AddLog(MySQL, "Noisy", "hidden", 3)
        Assert.True(Poll(f))

        Assert.Equal({a}, ShownIDs(f))
        ' LogLastID moves past the hidden row's id, so the next poll does not fetch it again.
        Assert.Equal(n, CInt(ProgramHost.GetPrivate(f, "LogLastID")))
    End Sub

    <Fact>
    Public Sub DisplayNewLogData_KeepsOnlyTheNewestMaxRows()
        Dim iOldMax = ProgramHost.AppSettings.RealTimeListViewMaxRows
        Try
            ' Eight new rows under a cap of five: the oldest three are dropped, leaving the last
            ' five ids.
            ProgramHost.AppSettings.RealTimeListViewMaxRows = 5
            Dim f = FormAfterLastRow(MySQL)
            Dim ids = Enumerable.Range(1, 8).Select(Function(i) ProgramHost.AddLog(MySQL, "Src", "row " & i, 1)).ToArray()
            Assert.True(Poll(f))
            Assert.Equal(ids.Skip(3).ToArray(), ShownIDs(f))
        Finally
            ProgramHost.AppSettings.RealTimeListViewMaxRows = iOldMax
        End Try
    End Sub

    <Fact>
    Public Sub PrevNext_LandOnTheNextRowOfTheChosenColour_AndStopAtTheEnd()
        Dim f = FormAfterLastRow(MySQL)
        ' Severity 3 rows end up at indexes 0 and 3, and Hot rows at 0, 2 and 4.
        For Each r In {("Hot", 3), ("Cold", 1), ("Hot", 1), ("Cold", 3), ("Hot", 1), ("Cold", 1)}
            ProgramHost.AddLog(MySQL, r.Item1, "row", r.Item2)
        Next
        Assert.True(Poll(f))
        Dim lv = ListView(f)
        ' SelectedItems, which navigation starts from, follows the selection only once the list has a handle.
        Assert.NotEqual(IntPtr.Zero, lv.Handle)
        Dim Selected = Function() lv.SelectedItems.Cast(Of ListViewItem).Single().Index

        ' Critical: rows 0 and 3 are red.
        ProgramHost.CallPrivate(f, "SeverityChooser_Click", ProgramHost.GetPrivate(f, "CriticalToolStripMenuItem"), EventArgs.Empty)
        ' Navigation starts from the selected row 0.
        lv.Items(0).Selected = True
        ProgramHost.CallPrivate(f, "btnEasyNavigate_Next_Click", Nothing, EventArgs.Empty)
        Assert.Equal(3, Selected())
        ' Row 3 is the last red row, so a second Next stays on it.
        ProgramHost.CallPrivate(f, "btnEasyNavigate_Next_Click", Nothing, EventArgs.Empty)
        Assert.Equal(3, Selected())

        ' Highlight "Hot" with Default colour, then navigate by that back colour.
        Try
            ' Row 0, a Hot row, is made the only selection again before highlighting.
            lv.Items(3).Selected = False
            lv.Items(0).Selected = True
            DirectCast(ProgramHost.GetPrivate(f, "DefaultColorToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            ProgramHost.CallPrivate(f, "HighlightedToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            ' Hot rows 0, 2 and 4 carry the back colour whose ARGB integer is stored in
            ' Highlight_Color.
            Assert.Equal({True, False, True, False, True, False}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.BackColor.ToArgb = CInt(ProgramHost.AppSettings.Highlight_Color)).ToArray())
            ProgramHost.CallPrivate(f, "btnEasyNavigate_Next_Click", Nothing, EventArgs.Empty)
            Assert.Equal(2, Selected())
            ' Two Nexts from 2 reach 4 and stay there, since 4 is the last Hot row. Prev then
            ' returns to 2.
            ProgramHost.CallPrivate(f, "btnEasyNavigate_Next_Click", Nothing, EventArgs.Empty)
            ProgramHost.CallPrivate(f, "btnEasyNavigate_Next_Click", Nothing, EventArgs.Empty)
            Assert.Equal(4, Selected())
            ProgramHost.CallPrivate(f, "btnEasyNavigate_Prev_Click", Nothing, EventArgs.Empty)
            Assert.Equal(2, Selected())
        Finally
            ' SourceColor is shared module state, so it is cleared even when an assert fails,
            ' keeping highlights out of later tests.
            mdlMain.SourceColor.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub HighlightSelectedSource_Click_TogglesTheSourcesHighlightColour()
        Dim f = FormAfterLastRow(MySQL)
        For Each s In {"Hot", "Cold", "Hot"}
            ProgramHost.AddLog(MySQL, s, "row", 1)
        Next
        Assert.True(Poll(f))
        Dim lv = ListView(f)
        Assert.NotEqual(IntPtr.Zero, lv.Handle)
        Dim mnu = DirectCast(ProgramHost.GetPrivate(f, "mnuHighlightSelectedSource"), ToolStripMenuItem)
        ' True for each row whose back colour equals the highlight colour.
        Dim Highlighted = Function() lv.Items.Cast(Of ListViewItem).Select(Function(i) i.BackColor.ToArgb = CInt(ProgramHost.AppSettings.Highlight_Color)).ToArray()
        Try
            ' Row 0 is Hot: the first click highlights both Hot rows and the second removes the
            ' highlight.
            lv.Items(0).Selected = True
            mnu.PerformClick()
            Assert.Equal({True, False, True}, Highlighted())
            mnu.PerformClick()
            Assert.Equal({False, False, False}, Highlighted())
        Finally
            mdlMain.SourceColor.Clear()
        End Try
    End Sub

End Class
