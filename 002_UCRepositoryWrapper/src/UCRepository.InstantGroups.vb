' Builds an "Instant Grouping" branch in the repository tree that regroups the existing server
' nodes by online status and by version/edition, using the tables DT_ServersByStatus and
' DT_ServersByVersion. Two background workers run the status and version lookups, and each
' completion handler sets its own flag and then calls ShowInstantGroupsWhenBackgroundIsDone. Only
' the call that finds both flags set builds the branch, so the tree is built once the second
' worker finishes, in either order. Status groups get icons with their child count embedded,
' cached in ImageList1 by embedNumberInTreenode. The remaining handlers open a server info form or
' launch RDP, SSMS or Profiler for selectedServer.
Option Compare Text

Imports System.ComponentModel
Imports UCRepositoryWrapper.GalteZa

Partial Public Class UCRepository
    Inherits System.Windows.Forms.UserControl
    '== Base Logic For the RepositoryManager Grid ====

    Private Enum AnimationStyleEnum
        None = 0
        InFocus = 1
        OutFocus = 2
    End Enum
    Public Enum GroupNumberDisplayEnum
        None = 0
        DisplayTextNumber = 1
        DisplayIconNumber = 2
    End Enum

    Public Delegate Sub ClosedEventHandler()
    Public Delegate Sub RepositoryItemSelectedEventHandler(ItemType As DLRepositoryCollection.RepositoryType_Enum, ServerDetails As Interfaces.DLGlobalInterfaces.IRepositoryServer, GroupDetails As Interfaces.DLGlobalInterfaces.IRepositoryGroup)


    ''' <summary>
    ''' Every row's first column is used as the tag for looking up the server's original node, and
    ''' its third column holds the status or version. Group members are clones of those original
    ''' nodes, not new nodes. Option Compare Text makes the "=" string tests here case-insensitive.
    ''' </summary>
    Private Sub applyInstantGroupsToTree()
        Dim nodeList As List(Of TreeNode)
        Dim rootNode As TreeNode
        Try
            'Check dataTables kown exists before starting!
            If DT_ServersByVersion IsNot Nothing And DT_ServersByStatus IsNot Nothing Then

                ' Nothing is built on an empty tree, since every group member must be cloned from
                ' a node that is already in it.
                If TreeView1.Nodes.Count > 0 Then

                    rootNode = TreeView1.Nodes.Add("Instant Grouping")
                    rootNode.StateImageKey = "Group_Auto"
                    rootNode.SelectedImageKey = "Group_Auto"
                    rootNode.ImageKey = "Group_Auto"

                    Dim VersionNode = rootNode.Nodes.Add("By Version/Edition")
                    Dim StatusNode = rootNode.Nodes.Add("By Status")

                    Dim subNode As TreeNode = Nothing
                    VersionNode.ImageKey = "Group"
                    VersionNode.SelectedImageKey = "Group"
                    StatusNode.ImageKey = "Group"
                    StatusNode.SelectedImageKey = "Group"

                    If DT_ServersByStatus IsNot Nothing AndAlso DT_ServersByStatus.Rows.Count > 0 Then
                        Dim dupCheckStatus As New List(Of TreeNode)
                        Dim IsExisting As Boolean
                        Dim NodeOnline, NodeOffline, NodeWarning As TreeNode
                        Dim GroupName As String = ""

                        For Each dr In DT_ServersByStatus.Rows
                            ' An exact "Online" maps to Online. Any other value containing "Login"
                            ' maps to Login Failed. Everything else maps to Offline.
                            ' String.Contains is case-sensitive, unlike "=" under Option Compare
                            ' Text.
                            If CStr(dr(2)) = "Online" Then
                                GroupName = "Online"
                            ElseIf dr(2).ToString.Contains("Login") Then
                                GroupName = "Login Failed"
                            Else
                                GroupName = "Offline"
                            End If

                            ' dupCheckStatus makes each group node get created only once. Later
                            ' rows with the same name find it by key, because Add(GroupName,
                            ' GroupName) uses the name as both key and text.
                            IsExisting = dupCheckStatus.Exists(Function(t) t.Text = GroupName)
                            If IsExisting = False Then
                                rootNode = StatusNode.Nodes.Add(GroupName, GroupName)

                                If GroupName = "Online" Then
                                    rootNode.ImageKey = "Group_Green"
                                    rootNode.SelectedImageKey = "Group_Green"
                                    NodeOnline = rootNode
                                ElseIf GroupName = "Offline" Then
                                    rootNode.ImageKey = "Group_Red"
                                    rootNode.SelectedImageKey = "Group_Red"
                                    NodeOffline = rootNode
                                Else
                                    rootNode.ImageKey = "Group_Yellow"
                                    rootNode.SelectedImageKey = "Group_Yellow"
                                    NodeWarning = rootNode
                                End If


                                dupCheckStatus.Add(rootNode)
                            Else
                                rootNode = StatusNode.Nodes(GroupName)
                            End If

                            subNode = New TreeNode
                            nodeList = TreeView1.getNodesByTag(CStr(dr(0))) 'Assume server name is first column

                            ' The image key is changed before cloning so that the clone below
                            ' carries "Server_Online" too.
                            For Each item In nodeList
                                If GroupName = "Online" Then
                                    item.ImageKey = "Server_Online"
                                End If

                            Next

                            ' Only the first matching node is cloned, together with its children.
                            ' An empty list makes nodeList(0) throw, and the Catch then ends the
                            ' rest of the build.
                            subNode = nodeList(0).Clone 'Clone a node from original treeview
                            rootNode.Nodes.Add(subNode)
                        Next

                        ' Counts are embedded only after every row has been placed, so each icon
                        ' shows the group's final number of children.
                        If NodeOnline IsNot Nothing Then
                            embedNumberInTreenode(NodeOnline, "Group_Green", ImageList1)
                        End If

                        If NodeOffline IsNot Nothing Then
                            embedNumberInTreenode(NodeOffline, "Group_Red", ImageList1)
                        End If

                        If NodeWarning IsNot Nothing Then
                            embedNumberInTreenode(NodeWarning, "Group_Yellow", ImageList1)
                        End If

                    End If

                    ' Version groups use the third column's text directly, with a blank value
                    ' becoming "Unknown". They keep the plain "Group" icon with no count.
                    If DT_ServersByVersion IsNot Nothing AndAlso DT_ServersByVersion.Rows.Count > 0 Then
                        Dim dupCheck As New List(Of TreeNode)
                        Dim IsExisting As Boolean

                        Dim GroupName As String = ""
                        For Each dr In DT_ServersByVersion.Rows
                            GroupName = dr(2).ToString

                            If GroupName = "" Then GroupName = "Unknown"
                            ' Does this group exist?
                            IsExisting = dupCheck.Exists(Function(t) t.Text = GroupName)
                            If IsExisting = False Then
                                rootNode = VersionNode.Nodes.Add(GroupName, GroupName)
                                dupCheck.Add(rootNode)
                                rootNode.ImageKey = "Group"
                                rootNode.SelectedImageKey = "Group"
                            Else
                                rootNode = VersionNode.Nodes(GroupName)
                            End If

                            subNode = New TreeNode
                            subNode = TreeView1.getNodeByTag(CStr(dr(0))).Clone
                            rootNode.Nodes.Add(subNode)
                        Next
                    End If

                End If
            End If

        Catch ex As Exception
            ' An exception leaves behind whatever part of the branch was already added.
            ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The cache key is the base key plus the number of direct children. For example, "Group_Red"
    ''' with 4 children gives "Group_Red4". Each numbered image is generated once and then reused by
    ''' every node with the same key and count. The function always returns True.
    ''' </summary>
    Private Function embedNumberInTreenode(tn As TreeNode, imageListKey As String, theImageList As ImageList) As Boolean
        Dim returnValue As Boolean = True

        Dim imageKeyMODIFIED As String = ""
        imageKeyMODIFIED = imageListKey & tn.GetNodeCount(False)
        If theImageList.Images.ContainsKey(imageKeyMODIFIED) = False Then
            Dim templateImage As Image = theImageList.Images(imageListKey)
            Dim newemImage As Image = embedNumberInIcon(tn.GetNodeCount(False), templateImage, Nothing, Nothing)
            theImageList.Images.Add(imageKeyMODIFIED, newemImage)
        End If
        tn.ImageKey = imageKeyMODIFIED
        tn.SelectedImageKey = imageKeyMODIFIED

        Return returnValue
    End Function

    ''' <summary>
    ''' Errors are logged here rather than left for the completion handler, so RunWorkerCompleted
    ''' still fires and sets the flag.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1_OnlineStatus.DoWork
        Try
            getAllServerStatuses()
        Catch ex As Exception
            ReportError(ex, "BackgroundWorker1_OnlineStatus", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Both completion handlers call this method. The first to finish only has its own flag set, so
    ''' it does nothing, and the second one builds the tree and hides the loading indicator.
    ''' </summary>
    Private Sub ShowInstantGroupsWhenBackgroundIsDone()
        If Background1Complete And Background2Complete Then
            applyInstantGroupsToTree()
            LoadingCircle2.Visible = False
        End If
    End Sub

    Private Sub BackgroundWorker1_OnlineStatus_ProgressChanged(sender As Object,
                                                  e As ProgressChangedEventArgs) _
            Handles BackgroundWorker1_OnlineStatus.ProgressChanged
    End Sub


    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1_OnlineStatus.RunWorkerCompleted
        Background1Complete = True
        MyLogger.WriteToLog("BackgroundWorker1_RunWorkerCompleted", DLLogger.LogSeverity_Enum.LogSeverity_Information, "")
        ShowInstantGroupsWhenBackgroundIsDone()
    End Sub


    Private Sub BackgroundWorker2_VersionStatus_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker2_VersionStatus.DoWork
        Try
            getAllServerVersions()
        Catch ex As Exception
            ReportError(ex, "BackgroundWorker2_VersionStatus_DoWork", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    Private Sub BackgroundWorker2_VersionStatus_ProgressChanged(sender As Object,
                                                  e As ProgressChangedEventArgs) _
            Handles BackgroundWorker2_VersionStatus.ProgressChanged
    End Sub


    Private Sub BackgroundWorker2_VersionStatus_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker2_VersionStatus.RunWorkerCompleted
        Background2Complete = True
        MyLogger.WriteToLog("BackgroundWorker2_RunWorkerCompleted", DLLogger.LogSeverity_Enum.LogSeverity_Information, "")
        ShowInstantGroupsWhenBackgroundIsDone()
    End Sub


    ''' <summary>
    ''' Connection settings come from the stored row for selectedServer. A SQL Server connection is
    ''' pointed at "master" before it is handed to the info form.
    ''' </summary>
    Private Sub ServerInfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServerInfoToolStripMenuItem.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim f As New frmRepositoryServerInfo

            f.UcServerInfo1.logicalServerName = selectedServer

            Dim sCon As New GalteZa.SqlLib(MyLogger)
            Dim SettingsDR As DataRow
            SettingsDR = RepositoryItems.serverLoadDr(Guid.Empty, Nothing, selectedServer)
            sCon.Settings = RepositoryItems.serverDataRowToSqlLibSettings(SettingsDR)
            If sCon.Settings.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.Server_Type_SQLServer Then
                sCon.Settings.Database = "master"
            End If

            f.UcServerInfo1.sqlControl = sCon
            f.Show()

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        ' The cursor is reset outside the Try, so the wait cursor is cleared even when opening the
        ' form fails.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub RDPToSelectedServer()
        Try
            Dim RDPAddress As String
            RDPAddress = selectedServerDetails(selectedServer).serverAddress
            ' An instance suffix is dropped so that only the host is passed to mstsc, for example
            ' "HOST\INST" becomes "HOST".
            If RDPAddress.Contains("\") Then
                RDPAddress = RDPAddress.Remove(RDPAddress.IndexOf("\"))

            End If
            ' Embedded quotes are removed before the address is wrapped in quotes, so it stays a
            ' single /v: argument.
            Dim LaunchString As String = "mstsc /v:""" & RDPAddress.Replace("""", "") & """"

            Shell(LaunchString, AppWinStyle.MinimizedFocus, False)


        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

    End Sub

    Private Sub SsmsToSelectedServer()
        Try
            Dim sql As GalteZa.SqlLib = getSelectedServerAsSqlLib()
            If sql IsNot Nothing Then
                ' A blank launch string means nothing is started. Shell with Wait False returns
                ' without waiting for the tool.
                Dim LaunchString As String = sql.getSSMSLaunchString
                If LaunchString <> "" Then
                    Shell(LaunchString, AppWinStyle.NormalFocus, False)
                End If
            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

    End Sub

    Private Sub ProfilerToSelectedServer()
        Try
            Dim sql As GalteZa.SqlLib = getSelectedServerAsSqlLib()
            If sql IsNot Nothing Then
                Dim LaunchString As String = sql.getProfilerLaunchString
                If LaunchString <> "" Then
                    Shell(LaunchString, AppWinStyle.NormalFocus, False)
                End If
            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

    End Sub

    Private Sub cMenu_Connect_RDP_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_RDP.Click
        RDPToSelectedServer()
    End Sub

    Private Sub cMenu_Connect_SSMS_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_SSMS.Click
        SsmsToSelectedServer()
    End Sub

    Private Sub ProfilerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProfilerToolStripMenuItem.Click
        ProfilerToSelectedServer()
    End Sub
End Class
