' A Windows Forms user control that shows a repository of database servers as a tree, grouped
' under an "<All>" node and one node per group, and lets the user search, add, delete, assign and
' connect to them. FillTree is the central path: it reads settings, checks the repository
' connection, starts the data-table load (background or inline), then rebuilds every node, icon,
' font and search list from _RepositoryItems and DT_Groups. Changes reported by _RepositoryItems
' through RepositoryChanged call FillTree again, and two background workers fill
' DT_ServersByStatus and DT_ServersByVersion for instant groups. Search hits are stepped through
' with _NodeNavigator, an index into the tree's highlighted nodes that each new search resets to
' 0.
Option Compare Text

Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Threading
Imports UCRepositoryWrapper.GalteZa.Common
Imports System.Xml.Serialization

Partial Public Class UCRepository
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Sets the control's defaults before the designer runs. Loading is manual (AutoLoad False) and
    ''' runs in the background (AsyncLoad True). DTIsReady and both background flags start False,
    ''' meaning no data has been loaded yet.
    ''' </summary>
    Public Sub New()
        Me.GroupNumberDisplay = GroupNumberDisplayEnum.DisplayIconNumber
        Me.AutoExpandAll = True
        Me.EnterActsAsDoubleClick = True
        Me.EnableInstantGroups = True
        Me.ShowDatabases = True
        Me.TreeShowGroups = True
        Me.TreeShowConnectedGroup = True
        Me.AutoLoad = False
        Me.AsyncLoad = True
        Background1Complete = False
        Background2Complete = False
        DTIsReady = False
        _UseDynamicFonts = True
        _DLCommon = New GalteZa.Common.DLCommonFunctions()
        _showLowerStats = False
        ' An empty table here means the group loop in FillTree and fillGroupsSubMenu add nothing
        ' until the table has been filled.
        DT_Groups = New DataTable()
        ' Index into TreeView1.HighlightedNodes of the search hit currently shown; 0 is the first
        ' hit.
        _NodeNavigator = 0
        ConfigForm = New frmRepositoryConfigHost()
        FX = New GalteZa.Effects.DLEffects()
        AnimationStyle = AnimationStyleEnum.None
        InitializeComponent()
        ' Because the handlers use Handles _RepositoryItems..., assigning this field is what
        ' connects RepositoryChanged, the deploy events and SQLExecutionProgress to this control.
        _RepositoryItems = New GalteZa.DLRepositoryCollection()
    End Sub

    ''' <summary>
    ''' Uses the host's logger and registry for the whole library. The collection made by New()
    ''' took the library's logger, so its connection is given the host's.
    ''' </summary>
    Public Sub New(logger As GalteZa.DLLogger, reg As GalteZa.DLRegistry)
        ' Runs the parameterless constructor first, so _RepositoryItems already exists when its
        ' connection's logger is replaced below. A Nothing logger or registry leaves the library's
        ' own in place.
        Me.New()
        If logger IsNot Nothing Then
            mdlMain.MyLogger = logger
            _RepositoryItems.Connection.LoggerObject = logger
        End If
        If reg IsNot Nothing Then mdlMain.Reg = reg
    End Sub

#Region "Tree Events"

#Region "MainMenu and Buttons handlers"

    Private Sub ServerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ServerToolStripMenuItem.Click
        _AddNewServerWindow(True)
    End Sub

#End Region

#Region "Delete object"
    ''' <summary>
    ''' The toolbar button and the menu item share one handler, so both delete in the same way.
    ''' </summary>
    Private Sub DeleteServerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.ButtonClick, DeleteServerToolStripMenuItem.Click
        _DoDeleteSelectedObject()
    End Sub

    ''' <summary>
    ''' A selected server is handled before a selected group. If neither is selected, nothing
    ''' happens.
    ''' </summary>
    Private Sub _DoDeleteSelectedObject()
        If selectedServer IsNot Nothing Then
            _confirmDeleteServer()
        ElseIf selectedGroup IsNot Nothing Then
            _confirmDeleteGroup()
        End If
    End Sub

#End Region

#Region "Search Results Navigator"

    ''' <summary>
    ''' Moves through the highlighted search hits without wrapping. With 3 hits at index 2, moving
    ''' forward stays at 2; at index 0, moving back stays at 0. With no hits, the selection is left
    ''' alone.
    ''' </summary>
    Private Sub _SearchResultsTagNext(Optional bMoveForward As Boolean = True)
        If Me.TreeView1.HighlightedNodes IsNot Nothing AndAlso Me.TreeView1.HighlightedNodes.Count > 0 Then
            With Me.TreeView1.HighlightedNodes
                If bMoveForward Then
                    If _NodeNavigator < (.Count - 1) Then
                        _NodeNavigator += 1
                    End If
                Else
                    If _NodeNavigator > 0 Then
                        _NodeNavigator -= 1
                    End If
                End If
                ' The node is selected again even when the index did not change, so pressing again
                ' at either end keeps the first or last hit in view.
                Me.TreeView1.SelectedNode = .Item(_NodeNavigator)
                Me.TreeView1.SelectedNode.EnsureVisible()
            End With
        End If
    End Sub

    Private Sub btnSearchNavigateNext_ButtonClick(sender As System.Object, e As System.EventArgs) Handles btnSearchNavigateNext.ButtonClick
        _SearchResultsTagNext(True)
    End Sub

    Private Sub btnSearchNavigatePrev_ButtonClick(sender As System.Object, e As System.EventArgs) Handles btnSearchNavigatePrev.ButtonClick
        _SearchResultsTagNext(False)
    End Sub

#End Region

    ''' <summary>
    ''' Shared by the control, the search box and the tree. Delete acts only while the tree has
    ''' focus, so Delete in the search box still edits its text. Shift with period or comma steps
    ''' forward or back through hits; Alt+A adds a server, Alt+G adds a group and Alt+S moves focus
    ''' to search. Each key is tested separately, and errors are reported without being rethrown.
    ''' </summary>
    Private Sub Global_Control_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, txtSuperSearch.KeyDown, TreeView1.KeyDown
        Try
            If e.KeyCode = Keys.Delete And Me.TreeView1.Focused Then
                _DoDeleteSelectedObject()
            End If
            If e.KeyCode = Keys.OemPeriod And e.Shift Then
                _SearchResultsTagNext(True)
            End If
            If e.KeyCode = Keys.Oemcomma And e.Shift Then
                _SearchResultsTagNext(False)
            End If
            If e.KeyCode = Keys.A And e.Alt Then
                _AddNewServerWindow(True)
            End If
            If e.KeyCode = Keys.G And e.Alt Then
                _DoAddNewGroup()
            End If
            If e.KeyCode = Keys.S And e.Alt Then
                txtSuperSearch.Focus()
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    Private Sub TreeView1_QueryContinueDrag(sender As Object, e As System.Windows.Forms.QueryContinueDragEventArgs) Handles TreeView1.QueryContinueDrag

    End Sub

    Private Sub TreeView1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseMove
        ' Shows the pointer position as "X.Y"; for example, a point at 40,12 is shown as "40.12".
        txtMouseXY.Text = e.X & "." & e.Y
    End Sub

    ''' <summary>
    ''' Only StateChanged rebuilds the tree. forceReload is True only when groups changed; on the
    ''' async path this clears DTIsReady, and inline it is passed to LoadDataTables.
    ''' </summary>
    Private Sub _RepositoryItems_RepositoryChanged(NewState As GalteZa.DLRepositoryCollection.RepositoryState_Enum, WhichObjects As GalteZa.DLRepositoryCollection.RepositoryType_Enum) Handles _RepositoryItems.RepositoryChanged
        If NewState = GalteZa.DLRepositoryCollection.RepositoryState_Enum.StateChanged Then
            If WhichObjects = GalteZa.DLRepositoryCollection.RepositoryType_Enum.Groups Then
                FillTree(True)
            Else
                FillTree(False)
            End If
        End If
    End Sub

    Private Sub btnEditServer_ButtonClick(sender As System.Object, e As System.EventArgs) Handles btnEditServer.ButtonClick
        getItemProperties()
    End Sub

    Private Sub PropertiesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click
        getItemProperties()
    End Sub

#Region "Global Search"
    ''' <summary>
    ''' Enter with non-empty text runs FindAll over the tree and shows the hit count. It resets the
    ''' navigator so the next or previous buttons start from the first hit. It then focuses the
    ''' tree, so Delete and Enter act on the selected node.
    ''' </summary>
    Private Sub txtSuperSearch_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSuperSearch.KeyUp
        If e.KeyCode = Keys.Enter And txtSuperSearch.Text <> "" Then
            Dim rgx As List(Of TreeNode)
            rgx = Me.TreeView1.FindAll(txtSuperSearch.Text, True, False, True, False, Nothing, True, True, True, True, True, True, False)
            _NodeNavigator = 0
            Me.lblNumSearchResults.Text = rgx.Count
            Me.TreeView1.Select()
        End If
    End Sub

    Private Sub txtSuperSearch_TextChanged(sender As Object, e As System.EventArgs) Handles txtSuperSearch.TextChanged

    End Sub

    ''' <summary>
    ''' Opens the suggestion box 14 pixels right of the search box's left edge and 14 pixels below
    ''' the search panel. With Left 10, panel Top 0 and Height 30, it opens at 24,44.
    ''' </summary>
    Private Sub _textbox1Popup()
        Dim xy As Point
        xy.X = txtSuperSearch.Left + 14
        xy.Y = Me.pSearchPanel.Top + pSearchPanel.Height + 14
        Me.DlIntellisenseBox1.Popup(txtSuperSearch.Text, xy)
    End Sub

    ''' <summary>
    ''' Runs the same search as Enter and puts the caret at the end of the text. It does not update
    ''' the hit-count label or move focus to the tree.
    ''' </summary>
    Private Sub DlIntellisenseBox1_intellisenseItemSelected(itemKey As String) Handles DlIntellisenseBox1.intellisenseItemSelected
        Me.txtSuperSearch.Text = itemKey
        Me.txtSuperSearch.SelectionStart = (Me.txtSuperSearch.TextLength)
        Me.TreeView1.FindAll(txtSuperSearch.Text, True, False, True, False, Nothing, True, True, True, True, True, True, False)
        _NodeNavigator = 0
    End Sub

#End Region

#End Region

    Private Sub mnuRepositoryConfiguration_Click(sender As System.Object, e As System.EventArgs) Handles mnuRepositoryConfiguration.Click, mnuMain_Configuration.Click
        ShowConfig()
    End Sub

    Private Sub GroupToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GroupToolStripMenuItem.Click
        _DoAddNewGroup()
    End Sub

    Private Sub btnAddGroup_ButtonClick(sender As System.Object, e As System.EventArgs) Handles btnAddGroup.ButtonClick
        _DoAddNewGroup()
    End Sub

    Public Sub AssignServerToGroup_Click(sender As Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Clears and rebuilds the assign submenu with one item per row of DT_Groups, named by
    ''' GroupName. Clearing first keeps repeated FillTree calls from adding items twice. Every item
    ''' shares one click handler, which reads the group name from the item's text.
    ''' </summary>
    Private Sub fillGroupsSubMenu()
        Me.mnuAssignServerToGroup.DropDownItems.Clear()
        Dim i As Integer
        Dim item As ToolStripItem
        For i = 0 To DT_Groups.Rows.Count - 1
            item = Me.mnuAssignServerToGroup.DropDownItems.Add(CStr(DT_Groups.Rows(i).Item("GroupName")))
            AddHandler item.Click, AddressOf mnuAssignServerToGroup_Click
        Next
    End Sub

    ''' <summary>
    ''' Only raises Closed; what closing does is left to the host.
    ''' </summary>
    Private Sub DlWindowTitle1_Close_MouseClick(sender As Object, e As System.EventArgs) Handles DlWindowTitle1.Close_MouseClick
        RaiseEvent Closed()
    End Sub

    ''' <summary>
    ''' The clicked item's text is the group name that fillGroupsSubMenu copied from GroupName. It
    ''' is paired with the currently selected server.
    ''' </summary>
    Private Sub mnuAssignServerToGroup_Click(sender As Object, e As System.EventArgs)
        Dim groupname As String
        groupname = CType(sender, ToolStripMenuItem).Text
        Me._RepositoryItems.serverGroupAssign(Me.selectedServer, groupname)

    End Sub

    Private Sub mnuUnassignServerFromGroup_Click(sender As System.Object, e As System.EventArgs) Handles mnuUnassignServerFromGroup.Click
        ' Group nodes carry their group name in Tag, set in FillTree, plus the search highlight
        ' marker while highlighted. Servers listed at the root have no parent and are ignored here.
        If TreeView1.SelectedNode.Parent IsNot Nothing Then
            ' Strips the highlight marker so the plain group name is used; a Tag holding "Prod"
            ' plus "/hl/" gives "Prod".
            Dim groupname As String = Replace(TreeView1.SelectedNode.Parent.Tag, "/hl/", "")
            Me._RepositoryItems.serverGroupUnassign(Me.selectedServer, groupname)
        End If
    End Sub

    ''' <summary>
    ''' Server-only entries (assign, unassign, server info) are visible only while a server is
    ''' selected.
    ''' </summary>
    Private Sub EnableDisableMenuByContext()
        If selectedServer IsNot Nothing Then
            Me.mnuAssignServerToGroup.Visible = True
            Me.mnuUnassignServerFromGroup.Visible = True
            Me.ServerInfoToolStripMenuItem.Visible = True
        Else
            Me.mnuAssignServerToGroup.Visible = False
            Me.mnuUnassignServerFromGroup.Visible = False
            Me.ServerInfoToolStripMenuItem.Visible = False
        End If
        If TreeView1.SelectedNode IsNot Nothing Then
            ' The context menu depends on the node's ImageKey ("Server..." or "Group..."), as read
            ' by selectedServer and selectedGroup. For any other node, both menus keep their
            ' current visibility.
            Select Case True
                Case selectedServer IsNot Nothing
                    Me.cMenu_Server.Visible = True
                    Me.cMenu_Group.Visible = False
                Case selectedGroup <> ""
                    Me.cMenu_Server.Visible = False
                    Me.cMenu_Group.Visible = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Paired with RepositoryDeployStarted; together they show the progress panel only while a
    ''' deploy runs.
    ''' </summary>
    Private Sub _RepositoryItems_RepositoryDeployCompleted() Handles _RepositoryItems.RepositoryDeployCompleted
        pProgressbarPanel.Visible = False
    End Sub

    Private Sub _RepositoryItems_RepositoryDeployStarted() Handles _RepositoryItems.RepositoryDeployStarted
        pProgressbarPanel.Visible = True
    End Sub

    ''' <summary>
    ''' The percent value must lie within the bar's Minimum and Maximum, or setting Value throws.
    ''' Refresh and DoEvents let the bar repaint while the deploy keeps the UI thread busy.
    ''' </summary>
    Private Sub _RepositoryItems_SQLExecutionProgress(Item As Integer, OutOfItem As Integer, percent As Integer) Handles _RepositoryItems.SQLExecutionProgress
        pbProgress.Value = percent
        pbProgress.Refresh()
        DoEvents()
    End Sub

    ''' <summary>
    ''' The configuration form's request to create a repository goes through
    ''' DeployRepositoryDatabase, which also manages the progress panel.
    ''' </summary>
    Private Sub ConfigForm_AskingToCreateRepository(sqlConn As GalteZa.SqlLib) Handles ConfigForm.AskingToCreateRepository
        DeployRepositoryDatabase(sqlConn)
    End Sub

    ''' <summary>
    ''' Registry settings are read again before the forced rebuild, so a changed repository
    ''' connection is used.
    ''' </summary>
    Private Sub ConfigForm_AskingToReloadRepository() Handles ConfigForm.AskingToReloadRepository
        Me.loadSettingsFromReg()
        FillTree(True)
    End Sub

    ''' <summary>
    ''' A newsize of 0 reads "TreeFontSize" from the registry (default 12) and writes nothing. Any
    ''' other size is applied and, when SaveToRegistry is True, stored as a DWord. FillTree always
    ''' calls with 0, so ZoomIn and ZoomOut must save first for the rebuild to keep the new size.
    ''' </summary>
    Private Sub setTreeFontSize(Optional newsize As Integer = 0, Optional SaveToRegistry As Boolean = True)
        Try
            If newsize = 0 Then
                newsize = Reg.GetValue("TreeFontSize", 12, True)
            Else
                If newsize = 0 Then newsize = 12
                If SaveToRegistry Then Reg.SetValue("TreeFontSize", newsize, Microsoft.Win32.RegistryValueKind.DWord)
            End If
            ' Keeps the current font family and replaces only the size.
            Dim fb As FontFamily = Me.TreeView1.Font.FontFamily
            Me.TreeView1.Font = New System.Drawing.Font(fb, newsize)
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            Exit Sub
        End Try

    End Sub

    Private Sub btnZoomIn_ButtonClick(sender As System.Object, e As System.EventArgs) Handles btnZoomIn.ButtonClick
        Me.ZoomIn()
    End Sub


    Private Sub btnZoomOut_ButtonClick(sender As System.Object, e As System.EventArgs) Handles btnZoomOut.ButtonClick
        Me.ZoomOut()
    End Sub
    ''' <summary>
    ''' Connect to server on enter
    ''' </summary>
    Private Sub TreeView1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyUp
        ' Only a selected server connects; on a group node, or with EnterActsAsDoubleClick off,
        ' Enter does nothing here. A selectedServer of Nothing compares equal to "" in Visual
        ' Basic, so it also does nothing.
        If e.KeyCode = Keys.Enter And Me.EnterActsAsDoubleClick = True And Me.selectedServer <> "" Then
            ConnectToSelectedItems(sender, e, True)
        End If
    End Sub

    ''' <summary>
    ''' Builds one SqlLib per server in the "&lt;All&gt;" group. With ignoreDefaultDatabase, SQL
    ''' Server connections use "master" and MySQL connections use "mysql", while other types keep
    ''' their database. forceTimeoutSec is applied only in that branch and only when above 0; the
    ''' callers pass True and 5. If an error occurs, it is reported and the multiplier is returned
    ''' with the servers added so far.
    ''' </summary>
    Private Function getRepositoryAsSQLLibMultiplierObject(Optional ignoreDefaultDatabase As Boolean = False, Optional forceTimeoutSec As Integer = -1) As GalteZa.SQLLibMultiplier
        Dim multiplier As New GalteZa.SQLLibMultiplier(MyLogger)
        Try
            Dim dtServers As DataTable = _RepositoryItems.ServersInGroup("<All>")
            For Each row As Object In dtServers.Rows
                Dim sqlConn As New GalteZa.SqlLib(MyLogger)
                sqlConn.Settings = RepositoryItems.serverDataRowToSqlLibSettings(CType(row, DataRow))
                If ignoreDefaultDatabase Then
                    If sqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                        sqlConn.Settings.Database = "master"
                    ElseIf sqlConn.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL Then
                        sqlConn.Settings.Database = "mysql"
                    End If
                    If forceTimeoutSec > 0 Then
                        sqlConn.Settings.ConnectionTimeout = forceTimeoutSec
                    End If
                End If
                multiplier.SQLLibCollection.Add(sqlConn)
                sqlConn = Nothing
            Next
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
        Return multiplier
    End Function

    ''' <summary>
    ''' Settings are loaded for selectedServer; if that fails, the error is reported and the SqlLib
    ''' is returned with whatever settings it had.
    ''' </summary>
    Private Function getSelectedServerAsSqlLib() As GalteZa.SqlLib
        Dim sqlConn As New GalteZa.SqlLib(MyLogger)
        Try
            sqlConn.Settings = RepositoryItems.serverLoadSQLLibConnectionSettings(Nothing, Nothing, selectedServer)
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
        Return sqlConn
    End Function

    ''' <summary>
    ''' Runs only with EnableInstantGroups on, using 5-second connection timeouts against the system
    ''' databases. The result is stored in DT_ServersByVersion, which _handleInstantGroups checks
    ''' before starting its workers.
    ''' </summary>
    Private Sub getAllServerVersions()
        Dim dtVersions As DataTable
        Try
            If EnableInstantGroups Then
                mAllServerVersions = getRepositoryAsSQLLibMultiplierObject(True, 5)
                dtVersions = mAllServerVersions.getSQLServerVersion(True)
                WriteDebug("getAllServerVersions completed with " & dtVersions.Rows.Count.ToString() & " Row/s", "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
                DT_ServersByVersion = dtVersions
            End If
        Catch ex As Exception
            ReportError(ex, "getAllServerVersions", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Like getAllServerVersions, but stores connection statuses in DT_ServersByStatus. An error is
    ''' reported and leaves the previous table in place.
    ''' </summary>
    Private Sub getAllServerStatuses()
        Dim dtStatuses As DataTable
        Try
            If EnableInstantGroups Then
                mAllServerStatus = New GalteZa.SQLLibMultiplier(MyLogger)
                mAllServerStatus = getRepositoryAsSQLLibMultiplierObject(True, 5)
                dtStatuses = mAllServerStatus.ValidateConnectionStatus()
                WriteDebug("getAllServerStatuses completed with " & dtStatuses.Rows.Count.ToString() & " Row/s", "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
                DT_ServersByStatus = dtStatuses
            End If
        Catch ex As Exception
            ReportError(ex, "getAllServerStatuses", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Defaults to white on red. The returned bitmap is a copy of theImage unless
    ''' GroupNumberDisplay is DisplayIconNumber, in which case it is the image FX draws with the
    ''' number. With DisplayTextNumber, FillTree puts the count in the node text instead.
    ''' </summary>
    Private Function embedNumberInIcon(thenumber As Integer, theImage As Bitmap, Optional BackColor As Brush = Nothing, Optional ForeColor As Brush = Nothing) As Bitmap
        If BackColor Is Nothing Then
            BackColor = Brushes.Red
        End If
        If ForeColor Is Nothing Then
            ForeColor = Brushes.White
        End If
        Dim newImage As Bitmap = CType(theImage.Clone(), Bitmap)
        If GroupNumberDisplay = GroupNumberDisplayEnum.DisplayIconNumber Then
            newImage = FX.embedNumberInIcon(thenumber, theImage, BackColor, ForeColor, Nothing)
        End If
        Return newImage
    End Function

    ''' <summary>
    ''' Rebuilds the whole tree. forceReload marks the loaded tables stale on the async path or is
    ''' passed to LoadDataTables inline. showConfigIfNotConnected opens the configuration instead
    ''' when the repository is offline.
    ''' </summary>
    Public Sub FillTree(Optional forceReload As Boolean = False, Optional showConfigIfNotConnected As Boolean = False)
        Dim searchList As List(Of String)
        Dim i, g As Integer
        Dim maxFontSize As Single = 0
        searchList = New List(Of String)
        loadSettingsFromReg()
        Application.DoEvents()
        ' When the repository is not online and showConfigIfNotConnected is False, nothing else
        ' runs and the existing tree stays as it was.
        If _RepositoryItems.Connection.ValidateConnectionStatus() <> GalteZa.SqlLib.Connection_Status_Enum.Connection_Status_Online Then
            If showConfigIfNotConnected Then
                MsgBox("Could not establish connection to repository database" & vbCrLf & " Click OK to configure", MsgBoxStyle.OkOnly)
                ShowConfig()
                Exit Sub
            End If
        Else
            ' A load still running when FillTree is entered again is not started a second time.
            ' Clearing DTIsReady on a forced reload marks the tables as stale until the loader
            ' finishes.
            If AsyncLoad Then
                If forceReload Then
                    DTIsReady = False
                End If
                If Not Thread_DTLoader.IsBusy Then Thread_DTLoader.RunWorkerAsync()
            Else
                LoadDataTables(forceReload)
            End If
            WriteDebug("FillTree Started", "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
            ' Reapplies the font size saved in the registry before nodes are measured.
            setTreeFontSize(0, False)
            Dim fontSize As Single
            Dim groupName, serverName As String
            Dim node As TreeNode
            Dim allImage, groupImage As Image
            With gLoading
                .StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.Custom
                .InnerCircleRadius = 10
                .OuterCircleRadius = 20
                .Active = True
                .Visible = True
            End With
            Application.DoEvents()
            ' When the tables are not ready yet, this only shows a wait cursor and pumps messages
            ' once, then builds the tree from what the collection returns at this point.
            If Not DTIsReady Then
                MyLogger.WriteToLog("Waiting for DataTables thread to load", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")
                Me.Cursor = Cursors.WaitCursor
                Me.Refresh()
                DoEvents()
            End If
            Try
                With TreeView1
                    ' The tree is hidden and its layout suspended while nodes are cleared and
                    ' added; it is shown again only after the build succeeds.
                    .SuspendLayout()
                    .Nodes.Clear()
                    .Visible = False
                    pSearchPanel.Visible = False
                    groupName = "<All>"
                    ' DT is a shared field. After the group loop it holds the last group's
                    ' servers, or the "<All>" servers when groups are hidden or there are none.
                    DT = _RepositoryItems.ServersInGroup(groupName)
                    If TreeShowGroups Then
                        node = .Nodes.Add(groupName, groupName)
                        If GroupNumberDisplay = GroupNumberDisplayEnum.DisplayTextNumber Then
                            node.Text = groupName & " (" & DT.Rows.Count & ")"
                        Else
                            node.Text = groupName
                        End If
                        node.ForeColor = Color.DarkRed
                        If UseDynamicFonts Then
                            node.NodeFont = New Font(TreeView1.Font.FontFamily, 14, FontStyle.Bold)
                        End If
                        allImage = ImageList1.Images("Group_Yellow")
                        allImage = embedNumberInIcon(DT.Rows.Count, CType(allImage, Bitmap))
                        ' The "Group_All" image is removed and added again on each rebuild because
                        ' its badge shows the current total.
                        If ImageList1.Images.ContainsKey("Group_All") Then ImageList1.Images.RemoveByKey("Group_All")
                        ImageList1.Images.Add("Group_All", allImage)
                        node.ImageKey = "Group_All"
                        node.SelectedImageKey = "Group_All"
                    Else
                        ' With groups hidden, groupName stays "" and servers are added at the
                        ' root.
                        groupName = ""
                    End If
                    If _showLowerStats Then
                        updateNumberOfServersLowerStats()
                    End If
                    i = 0
                    While i < DT.Rows.Count
                        serverName = DT.Rows(i)("ServerLogicalName").ToString()
                        If TreeShowGroups Then
                            ' Finds the "<All>" node by the key it was added with.
                            node = .Nodes(groupName).Nodes.Add(serverName)
                        Else
                            node = .Nodes.Add(serverName)
                        End If
                        node.Name = serverName
                        txtSuperSearch.AutoCompleteCustomSource.Add(node.Text)
                        searchList.Add(node.Text)
                        node.ImageKey = "Server"
                        node.SelectedImageKey = "Server_Opened"
                        serverName = "IP: " & DT.Rows(i)("ServerAddress").ToString() & vbCrLf & "Port: " & DT.Rows(i)("Port").ToString()
                        node.ToolTipText = serverName
                        ' Tag holds the server address.
                        node.Tag = DT.Rows(i)("ServerAddress").ToString()
                        i += 1
                        Application.DoEvents()
                    End While
                    i = 0
                    If TreeShowGroups Then
                        g = 0
                        While g < DT_Groups.Rows.Count
                            Application.DoEvents()
                            groupName = DT_Groups.Rows(g)("GroupName").ToString()
                            DT = Nothing
                            DT = _RepositoryItems.ServersInGroup(groupName)
                            node = .Nodes.Add(groupName, groupName)
                            If GroupNumberDisplay = GroupNumberDisplayEnum.DisplayTextNumber Then
                                node.Text = groupName & " (" & DT.Rows.Count & ")"
                            Else
                                node.Text = groupName
                            End If
                            node.Tag = groupName
                            node.ForeColor = Color.DarkBlue
                            ' Group icons are cached by count, so "Group3" is drawn once and
                            ' shared by every group with 3 servers.
                            If Not ImageList1.Images.ContainsKey("Group" & DT.Rows.Count) Then
                                groupImage = ImageList1.Images("Group")
                                groupImage = embedNumberInIcon(DT.Rows.Count, CType(groupImage, Bitmap))
                                ImageList1.Images.Add("Group" & DT.Rows.Count, groupImage)
                            End If
                            node.ImageKey = "Group" & DT.Rows.Count
                            node.SelectedImageKey = "Group" & DT.Rows.Count
                            txtSuperSearch.AutoCompleteCustomSource.Add(groupName)
                            searchList.Add(groupName)
                            If UseDynamicFonts Then
                                ' Font size grows with group size and is capped at 16: 0 servers
                                ' give 8, 5 give 11, 13 give 15.8, and 14 or more give 16.
                                fontSize = 8 + 0.6 * DT.Rows.Count
                                If fontSize > 16 Then
                                    fontSize = 16
                                End If
                                If fontSize > maxFontSize Then
                                    maxFontSize = fontSize
                                End If
                                node.NodeFont = New Font(TreeView1.Font.FontFamily, fontSize, FontStyle.Regular)
                            End If
                            MyLogger.WriteToLog("Adding to group " & groupName, GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "")
                            i = 0
                            While i < DT.Rows.Count
                                serverName = DT.Rows(i)("ServerLogicalName").ToString()
                                node = .Nodes(groupName).Nodes.Add(serverName)
                                node.ImageKey = "Server"
                                ' Inside groups the node name comes from the row's second column,
                                ' while under "<All>" it is ServerLogicalName.
                                node.Name = DT.Rows(i)(1).ToString()
                                node.Tag = DT.Rows(i)("ServerAddress").ToString()
                                serverName = "IP: " & DT.Rows(i)("ServerAddress").ToString() & vbCrLf & "Port: " & DT.Rows(i)("Port").ToString()
                                node.ToolTipText = serverName
                                i += 1
                                Application.DoEvents()
                            End While
                            g += 1
                        End While
                        If UseDynamicFonts And maxFontSize > 0 Then
                            ' Row height follows the largest group font, for example 16 * 1.6 =
                            ' 25.6, which CInt rounds to 26. Without dynamic fonts, or without
                            ' groups, it is twice the tree font, so 12 gives 24. The bold font of
                            ' the "<All>" node is not counted.
                            .ItemHeight = CInt(maxFontSize * 1.6)
                        Else
                            .ItemHeight = CInt(.Font.Size * 2)
                        End If
                    End If
                    With gLoading
                        .Visible = False
                        .Active = False
                    End With
                    ' Runs after every node exists, so opened servers can be found in any group.
                    MarkOpenedServers()
                    Me.Cursor = Cursors.Default
                    Application.DoEvents()
                    pSearchPanel.Visible = True
                    ' The suggestion list is rebuilt from the server and group names collected
                    ' during this build.
                    With DlIntellisenseBox1
                        .Clear()
                        .PopulateValuesBySimpleList(searchList)
                    End With
                    .Refresh()
                    If AutoExpandAll Then
                        .ExpandAll()
                    End If
                    .ResumeLayout()
                    .Visible = True
                End With
                ' Instant groups are applied only after the tree is visible, so the workers they
                ' start do not hold up the first display.
                If EnableInstantGroups Then
                    _handleInstantGroups()
                End If
            Catch ex As Exception
                ReportError(ex, "Repository.FillTree", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            End Try
            ' Runs outside the Try, so the assign submenu is rebuilt even when building the tree
            ' failed.
            fillGroupsSubMenu()
            WriteDebug("FillTree Completed", "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
        End If
    End Sub

    ''' <summary>
    ''' Starts only when both workers are idle; otherwise a warning is logged. The current
    ''' instant-group tables are applied first. If either table is still missing, a small spinner is
    ''' shown, both workers are started, and the method returns.
    ''' </summary>
    Private Sub _handleInstantGroups()
        Try
            If Not BackgroundWorker1_OnlineStatus.IsBusy And Not BackgroundWorker2_VersionStatus.IsBusy Then
                applyInstantGroupsToTree()
                If DT_ServersByStatus Is Nothing Or DT_ServersByVersion Is Nothing Then
                    With LoadingCircle2
                        .InnerCircleRadius = 5
                        .OuterCircleRadius = 7
                        .SpokeThickness = 2
                        .RotationSpeed = 60
                        .BackColor = Control.DefaultBackColor
                        .Visible = True
                    End With
                    BackgroundWorker1_OnlineStatus.RunWorkerAsync()
                    BackgroundWorker2_VersionStatus.RunWorkerAsync()
                    Exit Sub
                End If
            Else
                WriteDebug("Instant Groups worker is currently busy on previous request", "handleInstantGroups", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Warning)
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The server is chosen by serverName, not by the current selection.
    ''' </summary>
    Public Function selectedServerDetails(serverName As String) As GalteZa.Interfaces.DLGlobalInterfaces.IRepositoryServer
        Return _RepositoryItems.serverLoad(Nothing, Nothing, serverName)
    End Function

    ''' <summary>
    ''' Resets and shows the progress bar, runs the deploy on the calling thread while
    ''' SQLExecutionProgress moves the bar, then hides the panel and returns the collection's
    ''' result.
    ''' </summary>
    Public Function DeployRepositoryDatabase(ConnLib As GalteZa.SqlLib) As Boolean
        pbProgress.Value = 0
        pProgressbarPanel.Visible = True
        DeployRepositoryDatabase = _RepositoryItems.DeployRepositoryDatabase(ConnLib)
        pProgressbarPanel.Visible = False
    End Function

    ''' <summary>
    ''' Grows the font by 1 up to 23: 12 becomes 13, while 23 would become 24 and is ignored. The
    ''' size is saved before FillTree, because FillTree reads it back from the registry and
    ''' recalculates ItemHeight.
    ''' </summary>
    Public Sub ZoomIn()
        Dim newSize As Single = TreeView1.Font.Size + 1
        If newSize < 24 Then
            setTreeFontSize(CInt(newSize), True)
            FillTree(False, False)
        End If
    End Sub

    ''' <summary>
    ''' Shrinks the font by 1 down to 8: 9 becomes 8, while 8 would become 7 and is ignored. The
    ''' rebuild then reads the saved size.
    ''' </summary>
    Public Sub ZoomOut()
        Dim newSize As Single = TreeView1.Font.Size - 1
        If newSize > 7 Then
            setTreeFontSize(CInt(newSize), True)
            FillTree(False, False)
        End If
    End Sub
End Class
