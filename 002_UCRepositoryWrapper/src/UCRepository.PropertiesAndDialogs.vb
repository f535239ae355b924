' Exposes the UCRepository control's settings and opens its add, edit, delete and config dialogs.
' Most properties hold no state of their own and pass through to child controls such as the title
' bar, the tree and the context menus, or to the shared repository collection. The tree selection
' is read through selectedServer and selectedGroup, which classify the node by its ImageKey. Those
' two feed deletion, the properties dialogs and the RepositoryItemSelected event. Server and group
' tables load lazily through LoadDataTables and are cached behind the DTIsReady flag. Option
' Compare Text makes the = and <> string comparisons in this file case-insensitive.
Option Compare Text
Imports UCRepositoryWrapper.GalteZa
Imports System.ComponentModel
Imports UCRepositoryWrapper.GalteZa.frmRepositoryConfig
Imports UCRepositoryWrapper.GalteZa.frmRepositoryConfigServerVar
Imports System.Text.RegularExpressions
Imports ASCEND.Common
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class UCRepository
    Inherits System.Windows.Forms.UserControl

    Public Event Closed As ClosedEventHandler
    ''' <summary>
    ''' Raised by ConnectToSelectedItems with the repository type and one payload. Servers carry
    ''' selectedServerDetails and Groups carry a loaded group; the other argument is always Nothing.
    ''' </summary>
    Public Event RepositoryItemSelected As RepositoryItemSelectedEventHandler

    ''' <summary>
    ''' Zero means no modification. The other four values separate adding from editing, for servers
    ''' and for groups.
    ''' </summary>
    Public Enum ModifyRepository_Enum
        ModifyRepository_None = 0
        ModifyRepository_AddNewServer = 1
        ModifyRepository_EditExistingServer = 2
        ModifyRepository_AddNewGroup = 3
        ModifyRepository_EditExistingGroup = 4
    End Enum

    Public Property GroupNumberDisplay As GroupNumberDisplayEnum
    Public Property AutoExpandAll As Boolean
    Public Property EnterActsAsDoubleClick As Boolean
    Public Property EnableInstantGroups As Boolean
    Public Property ShowDatabases As Boolean

    Private Structure NodeState
        Public Path As String
        Public Expanded As Boolean
        Public Selected As Boolean
    End Structure

    Private States As List(Of NodeState)
    Dim TIDviable As Integer


    ''' <summary>
    ''' Has no backing field. The value lives entirely in the Visible flag of the group context-menu
    ''' item.
    ''' </summary>
    Public Property AllowSelectGroup As Boolean
        Get
            Return Me.cMenu_Group.Visible
        End Get
        Set(value As Boolean)
            Me.cMenu_Group.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Each setter repaints at once through ApplyThemeColors, which reads both backing fields.
    ''' Setting ThemeColor1 alone therefore pairs it with whatever ThemeColor2 currently holds.
    ''' </summary>
    Public Property ThemeColor1 As Color
        Get
            Return Me._ThemeColor1
        End Get
        Set(value As Color)
            Me._ThemeColor1 = value
            ApplyThemeColors()
        End Set
    End Property
    Public Property ThemeColor2 As Color
        Get
            Return Me._ThemeColor2
        End Get
        Set(value As Color)
            Me._ThemeColor2 = value
            ApplyThemeColors()
        End Set
    End Property
    Public Property treeBackColor As Color
        Get
            Return Me.TreeView1.BackColor
        End Get
        Set(value As Color)
            Me.TreeView1.BackColor = value
        End Set
    End Property
    Public Property debugShowMouseXY As Boolean
        Get
            Return txtMouseXY.Visible
        End Get
        Set(value As Boolean)
            txtMouseXY.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' This property, Moveable, IsDockingWindow and closeButtonVisible store nothing here; they
    ''' read and write the title bar control directly.
    ''' </summary>
    Public Property AnchorInParentWindow As Boolean
        Get
            Return Me.DlWindowTitle1.AnchorInParentWindow
        End Get
        Set(value As Boolean)
            Me.DlWindowTitle1.AnchorInParentWindow = value
        End Set
    End Property
    Public Property Moveable As Boolean
        Get
            Return Me.DlWindowTitle1.Moveable
        End Get
        Set(value As Boolean)
            Me.DlWindowTitle1.Moveable = value
        End Set
    End Property
    Public Property IsDockingWindow As Boolean
        Get
            Return Me.DlWindowTitle1.IsDockingWindow
        End Get
        Set(value As Boolean)
            Me.DlWindowTitle1.IsDockingWindow = value
        End Set
    End Property

    Public Property TreeShowGroups As Boolean
    Public Property TreeShowConnectedGroup As Boolean
    Public Property AutoLoad As Boolean
    Public Property AsyncLoad As Boolean
    Public Property closeButtonVisible As Boolean
        Get
            Return Me.DlWindowTitle1.CloseButtonVisible
        End Get
        Set(value As Boolean)
            Me.DlWindowTitle1.CloseButtonVisible = value
        End Set
    End Property
    ''' <summary>
    ''' Keeps its own copy in _showLowerStats and also shows or hides the lower statistics panel.
    ''' </summary>
    Public Property showLowerStats As Boolean
        Get
            Return _showLowerStats
        End Get
        Set(value As Boolean)
            _showLowerStats = value
            Me.pLowerStats.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Nothing until a collection exists. The setter creates an empty
    ''' DLRepositoryCollection on demand. Assigning RepositoryItems afterwards replaces that
    ''' collection along with these settings.
    ''' </summary>
    Public Property ConnectionSettings As SQLLibConnectionSettings
        Get
            If _RepositoryItems IsNot Nothing Then
                Return _RepositoryItems.ConnectionSettings
            Else
                Return Nothing
            End If
        End Get
        Set(value As SQLLibConnectionSettings)
            If _RepositoryItems Is Nothing Then
                _RepositoryItems = New DLRepositoryCollection()
            End If
            _RepositoryItems.ConnectionSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Only swaps the reference. DT, DT_Groups and DTIsReady still describe whatever was loaded
    ''' before.
    ''' </summary>
    Public Property RepositoryItems As DLRepositoryCollection
        Get
            Return _RepositoryItems
        End Get
        Set(value As DLRepositoryCollection)
            _RepositoryItems = value
        End Set
    End Property

    Public Property UseDynamicFonts As Boolean
        Get
            Return _UseDynamicFonts
        End Get
        Set(value As Boolean)
            _UseDynamicFonts = value
        End Set
    End Property

    ''' <summary>
    ''' A node counts as a server only when its ImageKey contains "Server"; String.Contains is
    ''' case-sensitive. Callers test the result with IsNot Nothing, which is Nothing for any other
    ''' node or no selection.
    ''' </summary>
    Public ReadOnly Property selectedServer As String
        Get
            Dim result As String = Nothing
            If TreeView1.SelectedNode IsNot Nothing AndAlso TreeView1.SelectedNode.ImageKey.Contains("Server") Then
                result = TreeView1.SelectedNode.Text
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The name comes from the node's Tag, not its Text, with every "/hl/" marker removed.
    ''' FindAndHighlight appends that marker, so a Tag of "Sales/hl/" yields "Sales".
    ''' </summary>
    Public ReadOnly Property selectedGroup As String
        Get
            Dim result As String = Nothing
            If TreeView1.SelectedNode IsNot Nothing AndAlso TreeView1.SelectedNode.ImageKey.Contains("Group") Then
                result = Replace(CStr(TreeView1.SelectedNode.Tag), "/hl/", "")
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Handles cMenu_Tree.Opening requires cMenu_Tree to be WithEvents. Assigning a new strip
    ''' therefore moves the Opening handler to the new menu.
    ''' </summary>
    Public Property TreeContextMenu As ContextMenuStrip
        Get
            Return cMenu_Tree
        End Get
        Set(value As ContextMenuStrip)
            cMenu_Tree = value
        End Set
    End Property

    Private Structure pLabels
        Public LabelCaption As String
        Public Value As String
    End Structure

    ''' <summary>
    ''' The title bar runs its gradient from color 2 low to color 1 high, and the main panel uses
    ''' the reverse. The buttons and the stats panel take flat colors.
    ''' </summary>
    Private Sub ApplyThemeColors()
        Me.DlWindowTitle1.GradientLowColor = _ThemeColor2
        Me.DlWindowTitle1.GradientHighColor = _ThemeColor1
        Me.gMainPanel.GradientLowColor = _ThemeColor1
        Me.gMainPanel.GradientHighColor = _ThemeColor2
        Me.btnZoomIn.BackColor = _ThemeColor1
        Me.btnZoomOut.BackColor = _ThemeColor1
        Me.pLowerStats.BackColor = _ThemeColor1
        Me.btnAddGroup.BackColor = _ThemeColor2
        Me.btnAddServer.BackColor = _ThemeColor2
    End Sub

    ''' <summary>
    ''' Requires _RepositoryItems and its Connection to exist. Values are read in order, so an
    ''' exception keeps the ones already assigned and skips the rest. Username falls back to "sa",
    ''' Password to "", and instant groups to enabled. The database is always DLRepository.
    ''' </summary>
    Public Sub loadSettingsFromReg()
        Dim authType As String
        With _RepositoryItems.Connection.Settings
            Try
                .Server_Address = Reg.GetValue("Server_Address", Nothing, False)
                ' The registry default is an enum value, but the result is parsed as text. If
                ' Enum.TryParse fails, it writes the enum's zero value back into
                ' Authentication_Type, overwriting the previous setting.
                authType = Reg.GetValue("Authentication_Type", SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_Type_Windows, True)
                [Enum].TryParse(authType, .Authentication_Type)
                .Username = Reg.GetValue("Username", "sa", True)
                .Password = Reg.GetValue("Password", "", True)
                .Database = "DLRepository"
                ' The stored string is converted to Boolean implicitly. Text other than a Boolean
                ' literal throws into the Catch below.
                EnableInstantGroups = Reg.GetValue("InstantGroups", "True", True)
            Catch ex As Exception
                ReportError(ex)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Returns the cached DTIsReady when tables are ready and no reload is forced. Otherwise it
    ''' calls Load, refreshes DT and DT_Groups whatever Load returned, and caches Load's result.
    ''' Trace: first call, DTIsReady False and Load True; the second call returns True without
    ''' loading. If an exception occurs, DTIsReady is not updated and the return value is whatever
    ''' was assigned before the failure.
    ''' </summary>
    Private Function LoadDataTables(Optional ByVal forceReload As Boolean = False) As Boolean
        Try
            LoadDataTables = DTIsReady
            If Not (DTIsReady) Or (forceReload = True) Then
                LoadDataTables = _RepositoryItems.Load
                DT = _RepositoryItems.Data(DLRepositoryCollection.RepositoryType_Enum.Servers)
                DT_Groups = _RepositoryItems.Data(DLRepositoryCollection.RepositoryType_Enum.Groups)
            End If
            DTIsReady = LoadDataTables
        Catch ex As Exception
            ReportError(ex, "LoadDataTables")
        End Try
    End Function


    ''' <summary>
    ''' Each worker is cancelled only while its completion flag is False. CancelAsync only requests
    ''' a stop; the status objects' threads are cancelled and the references dropped. FX is cleared
    ''' outside the Try, so it is released even when cancellation throws.
    ''' </summary>
    Private Sub UCRepository_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            If (Background1Complete = False) Then
                WriteDebug("***ABORT Request on OnlineStatus")
                BackgroundWorker1_OnlineStatus.CancelAsync()
                mAllServerStatus.CancelAllThreads()
                mAllServerStatus = Nothing
            End If
            If (Background2Complete = False) Then
                WriteDebug("***ABORT Request on VersionStatus")
                BackgroundWorker2_VersionStatus.CancelAsync()
                mAllServerVersions.CancelAllThreads()
                mAllServerVersions = Nothing
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
        FX = Nothing
    End Sub

    Private Sub _confirmDeleteServer()

        Dim DeleteName As String = selectedServer
        ' Under Option Compare Text a Nothing string equals "", so a non-server selection skips
        ' the prompt entirely.
        If DeleteName <> "" Then
            Dim Answer As MsgBoxResult = MsgBox("Delete " & DeleteName & "?", MsgBoxStyle.YesNo)
            If Answer = MsgBoxResult.Yes Then
                Dim b As Boolean = _RepositoryItems.serverDelete(DeleteName)
                ' Tree nodes are removed and the count refreshed only when the repository reports
                ' the delete succeeded. RemoveAllByName clears every node with that name,
                ' including group copies.
                If b Then
                    TreeView1.RemoveAllByName(DeleteName)
                    updateNumberOfServersLowerStats()
                End If
            End If
        End If

    End Sub

    Private Sub updateNumberOfServersLowerStats()
        ' Counts the "<All>" group; the Integer becomes the label text through implicit
        ' conversion. With zero servers the add-server button starts flashing.
        lblStatsNumOfServers.Text = RepositoryItems.ServersInGroup("<All>").Rows.Count()
        If RepositoryItems.ServersInGroup("<All>").Rows.Count = 0 Then
            btnAddServer.FlashAlphaAnimation = True
        End If

    End Sub

    Private Sub _confirmDeleteGroup()
        Dim DeleteName As String = selectedGroup
        If DeleteName <> "" Then
            Dim Answer As MsgBoxResult = MsgBox("Delete " & DeleteName & "?", MsgBoxStyle.YesNo)
            If Answer = MsgBoxResult.Yes Then
                Dim ParentUUID As Guid
                Dim b As Boolean = _RepositoryItems.groupDelete(DeleteName, ParentUUID)
                If b Then
                    TreeView1.RemoveAllByName(DeleteName)
                End If
            End If
        End If
    End Sub


    Dim topStripeSelected As String
    Dim topGroupSelected As String

    Private Sub ConnectToSelectedItems(ByVal sender As Object, ByVal e As EventArgs, ByVal IsDoubleClick As Boolean)

        ' A server node reports the server and a group node the group; other nodes report
        ' nothing. IsDoubleClick is not passed on.
        If selectedServer IsNot Nothing Then
            ' The server check runs first, so a node whose ImageKey contains both words is
            ' reported as a server. A group is loaded fresh from the repository on each selection.
            RaiseEvent RepositoryItemSelected(DLRepositoryCollection.RepositoryType_Enum.Servers, selectedServerDetails(selectedServer), Nothing)
        ElseIf selectedGroup <> "" Then
            RaiseEvent RepositoryItemSelected(DLRepositoryCollection.RepositoryType_Enum.Groups, Nothing, _RepositoryItems.groupLoad(Nothing, selectedGroup))
        End If

    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles TreeView1.DoubleClick
        ConnectToSelectedItems(sender, e, True)

    End Sub

    ''' <summary>
    ''' Runs on the worker thread and does nothing when AsyncLoad is False. The loaded DT fields are
    ''' therefore written from outside the UI thread.
    ''' </summary>
    Private Sub Thread_DTLoader_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Thread_DTLoader.DoWork
        If Me.AsyncLoad Then
            LoadDataTables()
        End If
    End Sub

    Private Delegate Sub _FindAndMarkDelegate(ByVal NodeName As String, ByVal NodeImageKey As String)
    ''' <summary>
    ''' Called off the UI thread, it re-enters itself through Invoke, which blocks until the UI
    ''' thread finishes. It then gives every node whose key matches, at any depth, the new image and
    ''' selected image.
    ''' </summary>
    Private Sub FindAndMark(ByVal NodeName As String, ByVal NodeImageKey As String)
        If Me.InvokeRequired Then
            Me.Invoke(New _FindAndMarkDelegate(AddressOf FindAndMark), NodeName, NodeImageKey)
        Else

            Try
                Dim TN As TreeNode
                Dim TNS() As TreeNode
                TNS = TreeView1.Nodes.Find(NodeName, True)
                For Each TN In TNS
                    TN.ImageKey = NodeImageKey
                    TN.SelectedImageKey = NodeImageKey
                Next

            Catch ex As Exception
                ReportError(ex, "FindAndMark")
            End Try

        End If

    End Sub
    <Obsolete()>
    Private Sub FindAndHighlight(ByVal bSearchContains As Boolean, ByVal NodeName As String, ByVal HLColor As Color, Optional ByVal selectFirstItem As Boolean = True)
        Dim FirstIterationDone As Boolean = False


        Dim r, g, b As Byte

        Try
            Dim RepositoryNode As TreeNode
            Dim NodeCollection As TreeNodeCollection

            If TreeShowGroups = True Then
                NodeCollection = TreeView1.TopNode.Nodes
            Else
                NodeCollection = TreeView1.Nodes
            End If

            If bSearchContains = False Then
                Dim c() As TreeNode
                c = TreeView1.Nodes.Find(NodeName, True)
                For Each RepositoryNode In c
                    RepositoryNode.BackColor = HLColor
                    RepositoryNode.EnsureVisible()
                Next
            Else
                For Each RepositoryNode In NodeCollection
                    If LCase(RepositoryNode.Text).Contains(LCase(NodeName)) Then
                        RepositoryNode.BackColor = HLColor
                        r = FX.CalcColorDiff(HLColor.R, Color.Black.R, 50)
                        g = FX.CalcColorDiff(HLColor.G, Color.Black.G, 50)
                        b = FX.CalcColorDiff(HLColor.B, Color.Black.B, 50)
                        RepositoryNode.ForeColor = Color.FromArgb(255, r, g, b)
                        ' A node matched twice accumulates "/hl//hl/". Replace below and in
                        ' selectedGroup strips every occurrence.
                        RepositoryNode.Tag += "/hl/"
                        ' And evaluates both sides, so only the first match in scan order is
                        ' selected.
                        If selectFirstItem = True And FirstIterationDone = False Then
                            TreeView1.SelectedNode = RepositoryNode
                            FirstIterationDone = True
                        End If
                        RepositoryNode.EnsureVisible()

                    Else

                        RepositoryNode.BackColor = TreeView1.BackColor
                        RepositoryNode.ForeColor = TreeView1.ForeColor
                        RepositoryNode.Tag = Replace(RepositoryNode.Tag, "/hl/", "")
                    End If

                Next

            End If

        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub



    ''' <summary>
    ''' Adds a root node keyed "Opened Servers" when TreeShowConnectedGroup is on. The add and
    ''' remove helpers below look that key up, and each call adds another node with the same key.
    ''' </summary>
    Private Sub MarkOpenedServers()
        If TreeShowConnectedGroup = True Then
            Dim n As Integer
            Dim buf As String = ""
            n = 1
            Dim newNode As TreeNode = TreeView1.Nodes.Add("Opened Servers", "Opened Servers")
            newNode.ImageKey = "Group_Green"
            newNode.SelectedImageKey = "Group_Green"
            newNode.ForeColor = Color.DarkGreen
            If UseDynamicFonts Then

                newNode.NodeFont = New Font(TreeView1.Font.FontFamily, 12, FontStyle.Regular)
            End If
        End If
    End Sub

    Private Sub Tree_RemoveServerFromOpened(ByVal StripeName As String)
        ' Requires the "Opened Servers" node and a child keyed StripeName to exist. Otherwise the
        ' indexer returns Nothing and Remove throws.
        TreeView1.Nodes("Opened Servers").Nodes(StripeName).Remove()
    End Sub

    Private Sub Tree_AddServerToOpened(ByVal StripeName As String)
        If StripeName <> "" Then
            ' An empty name is ignored. Repeating a name adds a duplicate child, and Remove above
            ' deletes only the first match.
            TreeView1.Nodes("Opened Servers").Nodes.Add(StripeName, StripeName)
        End If
    End Sub

    Private Sub cMenu_Tree_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cMenu_Tree.Opening
        Try
            EnableDisableMenuByContext()
        Catch ex As Exception
            ReportError(ex, "cMenu_Tree_Opening")
        End Try
    End Sub

    Private Sub cMenu_Server_Click(sender As Object, e As EventArgs) Handles cMenu_Server.Click, cMenu_Group.Click
        ConnectToSelectedItems(sender, e, False)
    End Sub


    Private Sub txtSuperSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSuperSearch.KeyDown
        ' Shift with period or comma is swallowed here and focus moves to the tree.
        ' UCRepository_KeyDown maps the same keys to stepping through search results.
        If (e.KeyCode = Windows.Forms.Keys.OemPeriod Or e.KeyCode = Windows.Forms.Keys.Oemcomma) And e.Shift = True Then
            e.SuppressKeyPress = True
            Me.TreeView1.Focus()
        End If
    End Sub

    Private Sub mnuMain_Reload_Click(sender As Object, e As System.EventArgs) Handles mnuMain_Reload.Click
        FillTree(forceReload:=False)
    End Sub

    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TreeView1.MouseDown
    End Sub


    ''' <summary>
    ''' The dialog is shown before its properties are set, so code that runs on showing sees neither
    ''' enforceInsert nor the collection. It is placed at the parent's right edge: a parent at Left
    ''' 100 with Width 400 puts it at Left 500. A missing parent form throws after the dialog is
    ''' already visible.
    ''' </summary>
    Private Sub _AddNewServerWindow(ByVal enforceInsert As Boolean)
        Try
            Dim z As frmAddNewServerDialog = New frmAddNewServerDialog()
            z.Hide()

            z.Show()
            With Me.ParentForm
                z.Left = .Left + .Width
                z.Top = .Top
            End With
            z.UcRepositoryAddServer1.enforceInsert = enforceInsert
            z.UcRepositoryAddServer1.RepositoryCollection = _RepositoryItems
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub _doEditExistingServer(ByVal serverName As String)
        Try

            Dim z As frmAddNewServerDialog = New frmAddNewServerDialog
            z.UcRepositoryAddServer1.RepositoryCollection = _RepositoryItems
            z.Hide()
            ' Both the name and the address are seeded from the same serverName.
            z.UcRepositoryAddServer1.EditExistingServerName = serverName
            z.UcRepositoryAddServer1.EditExistingServerAddress = serverName
            z.Show()
            With Me.ParentForm
                z.Left = .Left + .Width
                z.Top = .Top
            End With
        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Has no Try, so a control without a parent form throws to the caller after the dialog has
    ''' been shown.
    ''' </summary>
    Private Sub _DoAddNewGroup()
        Dim w As frmRepositoryAddGroupHost = New frmRepositoryAddGroupHost
        w.UcRepositoryAddGroup1.RepositoryCollection = _RepositoryItems
        With Me.ParentForm
            w.Show()
            w.Left = .Left + .Width
            w.Top = .Top
        End With

    End Sub

    ''' <summary>
    ''' The group name comes from the current selection. This dialog is shown without being moved
    ''' beside the parent form.
    ''' </summary>
    Private Sub _DoEditExistingGroup()
        Dim w As frmRepositoryAddGroupHost = New frmRepositoryAddGroupHost
        w.UcRepositoryAddGroup1.ExistingGroupname = selectedGroup
        w.UcRepositoryAddGroup1.RepositoryCollection = _RepositoryItems
        w.Show()
    End Sub

    Private Sub getItemProperties()
        ' Servers take priority over groups; with neither selected, nothing opens.
        If selectedServer IsNot Nothing Then
            _doEditExistingServer(selectedServer)
        ElseIf selectedGroup IsNot Nothing Then
            _DoEditExistingGroup()
        End If
    End Sub

    Private Sub btnAddServer_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddServer.ButtonClick
        Me._AddNewServerWindow(True)
    End Sub

    ''' <summary>
    ''' Pumps pending messages. Exceptions escaping handlers that run during the pump are reported
    ''' instead of propagated.
    ''' </summary>
    Private Sub DoEvents()
        Try
            Application.DoEvents()
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub


    Private Sub UCRepository_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Delete acts only on server nodes, because _confirmDeleteServer returns silently for
            ' any other selection. Shift+period steps forward through search results and
            ' Shift+comma steps back.
            If e.KeyCode = Keys.Delete Then _confirmDeleteServer()
            If e.Shift And e.KeyCode = Keys.OemPeriod Then _SearchResultsTagNext(True)
            If e.Shift And e.KeyCode = Keys.Oemcomma Then _SearchResultsTagNext(False)

        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub UCRepository_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        mnuMain_Version_Disabled.Text = "Shared Repository v" & Me.ProductVersion
        ' The saved tree font size defaults to the tree's current size. Focus then goes to the
        ' search box so typing starts a search.
        setTreeFontSize(Reg.GetValue("TreeFontSize", TreeView1.Font.Size), False)

        txtSuperSearch.Focus()
        txtSuperSearch.Select()

    End Sub

    Private Sub DlAlphaButton2_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DlAlphaButton2.ButtonClick
        FillTree(False)
    End Sub

#Region "Config form"

    Private Sub ShowConfig()

        ' A closed form is disposed, so each reopen after closing builds a new host. ConfigForm
        ' must already be assigned, or reading IsDisposed throws.
        If ConfigForm.IsDisposed Then
            ConfigForm = New frmRepositoryConfigHost
        End If

        Dim OpenedForm As Form = Me.ParentForm

        ' Showing the form before positioning it lets the parent's current bounds place it flush
        ' against the right edge.
        ConfigForm.Show()

        ConfigForm.Left = OpenedForm.Left + OpenedForm.Width
        ConfigForm.Top = OpenedForm.Top

    End Sub

    Private Sub btnConfig_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMore.ButtonClick
        ShowConfig()
    End Sub

#End Region

End Class
