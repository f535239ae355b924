Imports System.Drawing
Imports System.Windows.Forms
Imports DbLogViewer

''' <summary>
''' The Explorer tab: the source tree under its severity roots, a source's history, all history,
''' and the error count on the window and tray icons.
''' </summary>
Public Class ExplorerTests

    Private Function Tree(f As frmMain) As TreeView
        ' Private controls are reached by field name through ProgramHost.
        Return CType(ProgramHost.GetPrivate(f, "TreeView1"), TreeView)
    End Function

    Private Function Names(nodes As TreeNodeCollection) As String()
        ' Sorted, so the comparison does not depend on the order the nodes were added.
        Return (From n As TreeNode In nodes Select n.Name Order By Name).ToArray
    End Function

    ''' <summary>
    ''' Compares the sizes, then every pixel's ARGB value. It returns True only when all of them
    ''' match.
    ''' </summary>
    Private Function SamePixels(a As Bitmap, b As Bitmap) As Boolean
        If a.Size <> b.Size Then Return False
        For x = 0 To a.Width - 1
            For y = 0 To a.Height - 1
                If a.GetPixel(x, y).ToArgb <> b.GetPixel(x, y).ToArgb Then Return False
            Next
        Next
        Return True
    End Function

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub RefreshList_PutsSourcesUnderTheirWorstSeverity_AndBadgesTheIconsWithTheErrorCount(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        ProgramHost.AppSettings.DaysBackDefault = 7
        ' Each source lands under the root of its worst severity. Quiet (0, 1) goes under OK, Busy
        ' (2, 1) under Warning, and Broken (0, 3) and the NULL-source row under Error.
        ProgramHost.AddLog(serverType, "Quiet", "q1", 0)
        ProgramHost.AddLog(serverType, "Quiet", "q2", 1)
        ProgramHost.AddLog(serverType, "Busy", "b1", 2)
        ProgramHost.AddLog(serverType, "Busy", "b2", 1)
        ProgramHost.AddLog(serverType, "Broken", "x1", 0)
        ProgramHost.AddLog(serverType, "Broken", "x2", 3)
        ProgramHost.AddLog(serverType, Nothing, "no source", 3)
        ' Eight days old, outside the seven-day window, so Old must appear under no root.
        ProgramHost.AddLog(serverType, "Old", "older than the window", 3, minutesAgo:=8 * 24 * 60)
        Dim f = ProgramHost.NewMainForm(serverType)

        ProgramHost.CallPrivate(f, "RefreshListToolStripMenuItem_Click", Nothing, EventArgs.Empty)

        Dim roots = Tree(f).Nodes
        ' Each root shows how many sources it holds. Error holds Broken and the NULL-source entry,
        ' hence [2].
        Assert.Equal({"[1] OK", "[1] Warning", "[2] Error"}, (From n As TreeNode In roots Select n.Text).ToArray)
        Assert.Equal({"Quiet"}, Names(roots(0).Nodes))
        Assert.Equal({"Busy"}, Names(roots(1).Nodes))
        Assert.Equal({"Broken", "Error: NULL Source/s"}, Names(roots(2).Nodes))
        Dim original = CType(ProgramHost.GetPrivate(f, "formOriginalIcon"), Icon).ToBitmap
        ' Draws 2, the Error count, onto the unbadged icon to get the image both the window and
        ' the tray are expected to show.
        Dim badge2 = CType(ProgramHost.CallPrivate(f, "embedNumberInIcon", 2, original, Nothing, Nothing, Nothing), Bitmap)
        Dim tray = CType(ProgramHost.GetPrivate(f, "NotifyIcon1"), NotifyIcon)
        Assert.False(SamePixels(original, badge2))
        Assert.True(SamePixels(badge2, f.Icon.ToBitmap))
        Assert.True(SamePixels(badge2, tray.Icon.ToBitmap))

        ' Once no source has an error, both icons lose the badge.
        Assert.True(TestDb.Connect(serverType).ExecuteCommand("DELETE FROM tbllog WHERE severity = 3"))
        ' With the severity 3 rows gone, the refresh must rebuild the tree and the icons from the
        ' smaller set.
        ProgramHost.CallPrivate(f, "RefreshListToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' The Error root stays in the tree with a zero count.
        Assert.Equal("[0] Error", Tree(f).Nodes(2).Text)
        Assert.True(SamePixels(original, f.Icon.ToBitmap))
        Assert.True(SamePixels(original, tray.Icon.ToBitmap))
    End Sub

    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub SelectingASource_ShowsItsNewestRowsUpToSQLTopDefault_AndGetAllHistoryShowsEveryRow(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ' Lowered to 3 below, so it is restored in Finally.
        Dim iTop = ProgramHost.AppSettings.SQLTopDefault
        Try
            ProgramHost.FreshLogTable(serverType)
            ProgramHost.AppSettings.DaysBackDefault = 7
            ProgramHost.AppSettings.SQLTopDefault = 3
            ' Five rows one to five minutes old, with recent 2 at severity 3. The two rows 10 and
            ' 11 days old fall outside the seven-day window.
            For i = 1 To 5
                ProgramHost.AddLog(serverType, "Big", "recent " & i, If(i = 2, 3, 1), minutesAgo:=i)
            Next
            ProgramHost.AddLog(serverType, "Big", "old 1", 2, minutesAgo:=10 * 24 * 60)
            ProgramHost.AddLog(serverType, "Big", "old 2", 2, minutesAgo:=11 * 24 * 60)
            ' A source name holding both a backslash and a single quote.
            Dim sQuoted = "C:\jobs\O'Neil"
            ' AddLog puts the name into a literal, where MySQL reads a backslash as an escape.
            ProgramHost.AddLog(serverType, If(serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL, sQuoted.Replace("\", "\\"), sQuoted), "quoted", 2)
            Dim f = ProgramHost.NewMainForm(serverType)
            ProgramHost.CallPrivate(f, "RefreshListToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Dim tv = Tree(f)
            Dim hTree = tv.Handle ' AfterSelect is raised by a tree that has its window
            Dim big = tv.Nodes.Find("Big", True)(0)

            ' Selecting loads the source. With SQLTopDefault at 3, only recent 1 to 3 are shown,
            ' newest first, although five rows are in the window.
            tv.SelectedNode = big
            Assert.Equal("Big [3 Items]", big.Text)
            ' Each node's text starts with a prefix ending in "] ", which is cut off so that only
            ' the messages are compared.
            Assert.Equal({"recent 1", "recent 2", "recent 3"}, (From n As TreeNode In big.Nodes Select n.Text.Substring(n.Text.IndexOf("] ") + 2)).ToArray)
            ' recent 2, at index 1, takes the severity 3 colour.
            Assert.Equal(mdlMain.GetColorBySeverity(3), big.Nodes(1).ForeColor)

            ' All history ignores both the row cap and the date window: 5 recent rows plus 2 old
            ' ones give 7 items, with old 2, the oldest, last.
            ProgramHost.CallPrivate(f, "GetToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.Equal("Big [7 Items]", big.Text)
            Assert.EndsWith("] old 2", big.Nodes(6).Text)

            ' The name goes into the SQL text: a quote, and on MySQL a backslash, must survive.
            Dim quoted = tv.Nodes.Find(sQuoted, True)(0)
            tv.SelectedNode = quoted
            ' [1 Items] shows the query matched the stored name exactly.
            Assert.Equal(sQuoted & " [1 Items]", quoted.Text)
        Finally
            ProgramHost.AppSettings.SQLTopDefault = iTop
        End Try
    End Sub

    <Fact>
    Public Sub SelectingASourceWithNoRowsInTheWindow_OpensItEmpty()
        Dim serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL
        ProgramHost.FreshLogTable(serverType)
        ProgramHost.AddLog(serverType, Nothing, "no source", 3)
        Dim f = ProgramHost.NewMainForm(serverType)
        ProgramHost.CallPrivate(f, "RefreshListToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Dim tv = Tree(f)
        ' Creating the handle lets AfterSelect fire, as in the previous test.
        Dim hTree = tv.Handle

        ' Selecting a node that has no matching rows must still set a zero count and expand the
        ' node.
        tv.SelectedNode = tv.Nodes.Find("Error: NULL Source/s", True)(0)
        Assert.Equal("Error: NULL Source/s [0 Items]", tv.SelectedNode.Text)
        Assert.True(tv.SelectedNode.IsExpanded)
    End Sub

    <Fact>
    Public Sub OnAMessage_CopyTakesItsText_AndSearchThisSourceOpensTheSearchTabOnItsSource()
        Dim serverType = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL
        ProgramHost.FreshLogTable(serverType)
        ProgramHost.AddLog(serverType, "Alpha", "a1", 1)
        ProgramHost.AddLog(serverType, "Beta", "b1", 2)
        Dim f = ProgramHost.NewMainForm(serverType)
        Dim cbo = CType(ProgramHost.GetPrivate(f, "cboSources"), ComboBox)
        ' The search combo is filled by hand, so SearchThisSource has Beta available to pick.
        mdlMain.FillComboWithSources(cbo, True, True) ' as Load fills it
        ProgramHost.CallPrivate(f, "RefreshListToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Dim tv = Tree(f)
        Dim hTree = tv.Handle
        tv.SelectedNode = tv.Nodes.Find("Beta", True)(0)
        ' Selecting Beta loads its rows. Its first child is the b1 message that the menu items act
        ' on.
        tv.SelectedNode = tv.SelectedNode.Nodes(0)

        ProgramHost.CallPrivate(f, "CopyMessageToClipboardToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' The copied text is the node text, which ends in the message.
        Assert.EndsWith("] b1", Clipboard.GetText)
        ProgramHost.CallPrivate(f, "SearchThisSourceToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Beta", cbo.Text)
        ' Index 2 is the tab the search opens.
        Assert.Equal(2, CType(ProgramHost.GetPrivate(f, "TabControl1"), TabControl).SelectedIndex)
    End Sub

    <Theory>
    <InlineData("Alpha [25 Items]", "Alpha")>
    <InlineData("Alpha [12]", "Alpha")>
    <InlineData("Job [nightly]", "Job [nightly]")>
    Public Sub StripNumOfItemsFromNodeText_StripsTheItemCount_AndKeepsOtherBrackets(sText As String, sExpected As String)
        ' A fresh frmMain serves only as the instance for the private call. A bracket holding a
        ' number, with or without Items, is stripped, while [nightly] stays part of the name.
        Assert.Equal(sExpected, ProgramHost.CallPrivate(New frmMain, "_StripNumOfItemsFromNodeText", sText))
    End Sub

End Class
