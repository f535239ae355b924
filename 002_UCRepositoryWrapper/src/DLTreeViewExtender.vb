' A TreeView subclass that adds case-insensitive searching with optional highlighting, owner-drawn
' colouring of a delimited part of node text, and press-and-hold dragging. FindAll walks the node
' collections recursively and collects matches in the shared TNC list. It passes each match to
' _ExpandMarkNode, which colours or outlines the node, appends "/hl/" to its Tag and records it in
' HighlightedNodes; unHighlightNode undoes that marking on later highlighted searches. The
' getNodeBy helpers and RemoveAllByName are thin wrappers over FindAll. A left press on a node
' starts a 500 ms timer, and if it ticks before MouseUp or MouseLeave stops it, a drag of the
' selected node's clone begins, which the drag handlers then follow through _HoverNode and
' _DraggedNode.
Imports System.Windows.Forms.TreeView

<System.ComponentModel.DefaultEvent("NodeMouseClick")>
Partial Public Class DLTreeViewExtender
    Inherits TreeView

#Region "Variables"
    Public Property ExMultipleSelection As Boolean = False
    ''' <summary>
    ''' Used as the back colour of highlighted nodes in normal mode and as the border colour in
    ''' wrapped-text mode; FindAll swaps Black for Yellow before highlighting.
    ''' </summary>
    Public Property HighlightColor As Color = Color.Yellow
    ''' <summary>
    ''' Every node passed to _ExpandMarkNode is appended here, even when highlightNode is False;
    ''' only a top-level FindAll with clearPreviouslyHighlightedItems empties it.
    ''' </summary>
    Public Property HighlightedNodes As List(Of System.Windows.Forms.TreeNode)
    Public Property HighlightWrappedTextColor As Color
    ''' <summary>
    ''' When True, a node counts as highlighted if its Tag contains "/hl/"; when False, it counts as
    ''' highlighted if its BackColor equals HighlightColor.
    ''' </summary>
    Public Property HighlightUseTag As Boolean = True

    Dim WithEvents fx As New GalteZa.Effects.DLEffects

#Region "Property HighlightWrappedText"
    Dim _HighlightWrappedText As Boolean = False

    ''' <summary>
    ''' The setter also switches DrawMode: OwnerDrawText makes DrawNode run for each node's text,
    ''' and Normal lets the control draw text itself.
    ''' </summary>
    Public Property HighlightWrappedText() As Boolean
        Get
            Return _HighlightWrappedText
        End Get
        Set(ByVal value As Boolean)
            _HighlightWrappedText = value
            If value Then
                Me.DrawMode = TreeViewDrawMode.OwnerDrawText
            Else
                Me.DrawMode = TreeViewDrawMode.Normal
            End If
        End Set
    End Property
#End Region


    ''' <summary>
    ''' DrawNode looks for the first occurrence of each delimiter; the coloured segment includes
    ''' both delimiters.
    ''' </summary>
    Public Property HighlightWrappedTextLeftString As String = "("
    Public Property HighlightWrappedTextRightString As String = ")"

    ''' <summary>
    ''' Created on first use by TimerTickBegin; WithEvents attaches _swTimer_Tick as soon as it is
    ''' assigned.
    ''' </summary>
    Private WithEvents _swTimer As System.Windows.Forms.Timer

    ''' <summary>
    '''     The node that is being dragged.
    ''' </summary>
    Private _DraggedNode As TreeNode = Nothing
    ''' <summary>
    '''     The node the mouse was last over.
    ''' </summary>
    Private _HoverNode As TreeNode = Nothing
    ''' <summary>
    '''     The original BackColor of the dragged node.
    ''' </summary>
    Private _DraggedNodeOriginalBackColor As Color = Color.White

    ''' <summary>
    ''' Result list shared by every level of a recursive FindAll and returned by it, so a list
    ''' returned earlier is the same object and is emptied and refilled by the next top-level
    ''' search.
    ''' </summary>
    Private TNC As New List(Of TreeNode)
#End Region

    Public Sub New()
        MyBase.New()
        ' Created here so _ExpandMarkNode can append without a null check.
        HighlightedNodes = New List(Of TreeNode)
    End Sub

    ''' <summary>
    ''' e.X and e.Y are screen coordinates, hence PointToClient; over empty space the last hover
    ''' node is used. Only a drop onto a node with a different Name restores the dragged node's
    ''' colour and ends the tracking; no node is moved here.
    ''' </summary>
    Private Sub DLTreeViewExtender_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim dropNode As TreeNode = Me.GetNodeAt(Me.PointToClient(New Point(e.X, e.Y)))

        If (dropNode Is Nothing) Then
            dropNode = _HoverNode
        End If

        If Not (_DraggedNode Is Nothing) And Not (dropNode Is Nothing) Then
            If _DraggedNode.Name <> dropNode.Name Then
                _DraggedNode.BackColor = _DraggedNodeOriginalBackColor
                _DraggedNode = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' DragEnter matches the hover node by FullPath, while DragOver matches by Name and
    ''' NodeMouseHover by Index.
    ''' </summary>
    Private Sub DLTreeViewExtender_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        Dim dropNode As TreeNode = Me.GetNodeAt(Me.PointToClient(New Point(e.X, e.Y)))

        If dropNode IsNot Nothing Then
            If _HoverNode Is Nothing OrElse _HoverNode.FullPath <> dropNode.FullPath Then
                _HoverNode = dropNode
            End If
        End If
    End Sub

    Private Sub DLTreeViewExtender_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        Dim dropNode As TreeNode = Nothing

        dropNode = Me.GetNodeAt(Me.PointToClient(New Point(e.X, e.Y)))

        If dropNode IsNot Nothing Then
            If _HoverNode Is Nothing OrElse _HoverNode.Name <> dropNode.Name Then
                _HoverNode = dropNode
            End If
        End If
        ' Move is reported wherever the pointer is, including empty space.
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Widens the bounds to the right by the measured Tag text plus 6 px, keeping the left edge:
    ''' for X=10, Width=100 and a measured width of 40, the offset gives X=30 and the inflate gives
    ''' X=10, Width=140. Any "/hl/" marker in the Tag is measured too.
    ''' </summary>
    Private Function NodeBounds(node As TreeNode) As Rectangle
        Dim bounds As Rectangle = node.Bounds
        If node.Tag IsNot Nothing Then
            ' Add the width of the text of the last item.
            Dim g As Graphics = Me.CreateGraphics()
            Dim lastItemWidth As Integer = CInt(g.MeasureString(node.Tag.ToString(), Me.Font).Width) + 6
            bounds.Offset(lastItemWidth \ 2, 0)
            bounds = Rectangle.Inflate(bounds, lastItemWidth \ 2, 0)
            g.Dispose()
        End If
        Return bounds
    End Function


#Region "functions"
    ''' <summary>
    ''' Fills in red background and white foreground brushes when none are given, then returns the
    ''' bitmap produced by fx.
    ''' </summary>
    Private Function embedNumberInIcon(ByVal thenumber As Integer, ByVal theImage As Bitmap, Optional BackColor As Brush = Nothing, Optional ForeColor As Brush = Nothing) As Bitmap
        If BackColor Is Nothing Then BackColor = Brushes.Red
        If ForeColor Is Nothing Then ForeColor = Brushes.White


        Dim cImage As Bitmap = CType(theImage.Clone, Bitmap)
        cImage = fx.embedNumberInIcon(thenumber, theImage, BackColor, ForeColor, Nothing)
        Return cImage
    End Function

    ''' <summary>
    ''' Runs only while DrawMode is OwnerDrawText. For "Item (3)" InStr gives startpos 6 and endpos
    ''' 8, so "Item " is drawn in black and Mid(s, 6, 3) = "(3)" is drawn after it in
    ''' HighlightWrappedTextColor.
    ''' </summary>
    Private Sub DLTreeViewExtender_DrawNode(sender As System.Object, e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles MyBase.DrawNode
        'Highlighting text in midle of node - and not the first occurance
        If Me.HighlightWrappedText Then
            Dim sFirstText As String = e.Node.Text
            Dim middletext As String = ""

            Dim startpos As Integer = InStr(sFirstText, HighlightWrappedTextLeftString)
            Dim endpos = InStr(sFirstText, HighlightWrappedTextRightString)

            Dim myPoint As Point
            myPoint = New Point(e.Bounds.Location.X, e.Bounds.Location.Y)

            Dim fontBrush As New SolidBrush(Color.Black)

            ' Both delimiters must be present (InStr returns 0 when not found) and the right one
            ' must come after the left; otherwise the node is drawn normally.
            If endpos > startpos And startpos > 0 Then
                middletext = Mid(sFirstText, startpos, endpos - startpos + 1)
                sFirstText = Microsoft.VisualBasic.Left(sFirstText, startpos - 1)
                e.Graphics.DrawString(sFirstText, Me.Font, fontBrush, myPoint)

                Dim size As SizeF = e.Graphics.MeasureString(sFirstText, Me.Font)


                Dim Dbl As Double

                'converting to double and back but truncation of pixels, giving 3-5 pixel gap
                Dbl = size.Width * 0.96


                myPoint.Offset(CInt(Dbl), 0)
                fontBrush = New SolidBrush(Me.HighlightWrappedTextColor)
                e.Graphics.DrawString(middletext, Me.Font, fontBrush, myPoint)

            Else
                'default rendering
                e.DrawDefault = True
            End If
        End If


    End Sub

    Private Sub DLTreeViewExtender_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag

    End Sub

    ''' <summary>
    ''' A right press selects the node under the pointer before any context menu acts on it. A left
    ''' press selects it and starts the drag timer.
    ''' </summary>
    Private Sub DLTreeViewExtender_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim currentnode As TreeNode = Me.GetNodeAt(e.X, e.Y)
        If e.Button = MouseButtons.Right Then
            Try
                If Not currentnode Is Nothing Then
                    Me.SelectedNode = currentnode
                End If
            Catch ex As Exception
                mdlMain.ReportError(ex, "RepositoryTree - MouseDown", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            End Try
        ElseIf e.Button = MouseButtons.Left Then
            ' A left press on empty space sets SelectedNode to Nothing and starts no timer.
            Me.SelectedNode = currentnode

            If Not currentnode Is Nothing Then
                TimerTickBegin()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reverses _ExpandMarkNode's highlight by restoring the tree's BackColor. Failures are
    ''' reported and not rethrown, so a search carries on.
    ''' </summary>
    Private Sub unHighlightNode(theNode As TreeNode)
        Try
            'clear highlighting if BackColor = highlight
            If theNode.Tag IsNot Nothing Or Not HighlightUseTag Then
                If HighlightUseTag Then
                    If theNode.Tag.ToString.Contains("/hl/") Then
                        theNode.BackColor = Me.BackColor
                        ' Replace strips every occurrence, so a node marked several times by one
                        ' search is cleared in one pass.
                        theNode.Tag = Replace(theNode.Tag, "/hl/", "")
                    End If
                Else
                    If theNode.BackColor = HighlightColor Then
                        theNode.BackColor = Me.BackColor
                    End If
                End If
            End If
        Catch ex As Exception
            mdlMain.ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Applies one search match: optionally highlights the node, scrolls it into view, selects it,
    ''' and always records it in HighlightedNodes.
    ''' </summary>
    Private Sub _ExpandMarkNode(theNode As TreeNode, Optional ByVal expandNode As Boolean = True, Optional ByVal highlightNode As Boolean = True, Optional ByVal selectNode As Boolean = False)

        If highlightNode Then
            If Not Me.HighlightWrappedText Then
                'Normal mode - just change the backcolor
                theNode.BackColor = HighlightColor
            Else
                ' dealing with wrapped text
                ' We draw a simple border around the node to help the user
                '   identify nodes
                Dim borderPen As New Pen(HighlightColor)
                Dim rect As Rectangle
                Dim g As Graphics

                Try
                    borderPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

                    rect = NodeBounds(theNode)
                    rect.Size = New Size(rect.Width - 1, rect.Height - 1)
                    g = Me.CreateGraphics()

                    g.DrawRectangle(borderPen, rect)
                Finally
                    borderPen.Dispose()
                End Try

            End If

            ' The marker is appended on each call, so a node that matches on both Name and Text in
            ' one search ends with "/hl//hl/" and appears twice in the results.
            If HighlightUseTag Then
                theNode.Tag += "/hl/"
            End If
        End If

        If expandNode Then theNode.EnsureVisible()
        If selectNode Then theNode.TreeView.SelectedNode = theNode
        HighlightedNodes.Add(theNode)
    End Sub


    ''' <summary>
    ''' Shallow copy: the list holds the same TreeNode objects as the collection.
    ''' </summary>
    Public Function treeNodeCollectionToList(tnCol As TreeNodeCollection) As List(Of TreeNode)
        Dim tmpList As New List(Of TreeNode)
        For Each tmp In tnCol
            tmpList.Add(CType(tmp, TreeNode))
        Next

        Return tmpList

    End Function


    ''' <summary>
    ''' Matching is case-insensitive: a substring match when bWildCard is set, otherwise equality.
    ''' Name, Text and Tag are tested independently, so one node can be added once per matching
    ''' field. Child levels recurse with the node as internalRoot, and all levels share TNC.
    ''' selectFirstItem is passed to every match, so the last match stays selected.
    ''' </summary>
    Public Function FindAll(ByVal FindString As String, ByVal bWildCard As Boolean, ByVal bSearchInName As Boolean, ByVal bSearchInText As Boolean, ByVal bSearchInTag As Boolean, Optional internalRoot As System.Windows.Forms.TreeNode = Nothing, Optional highLightResults As Boolean = False, Optional expandFoundNodes As Boolean = True, Optional clearPreviouslyHighlightedItems As Boolean = True, Optional addHighlightTag As Boolean = True, Optional selectFirstItem As Boolean = True, Optional stripHighlightTags As Boolean = True, Optional stopOnFirstMatch As Boolean = False) As List(Of System.Windows.Forms.TreeNode)

        Dim tcol As System.Windows.Forms.TreeNodeCollection

        Dim tView = Me
        Dim blnFirstNode As Boolean = False
        Dim theTag As String = ""

        'Fail Safes...
        If highLightResults = True And Me.HighlightColor = Color.Black Then
            Me.HighlightColor = Color.Yellow
        End If

        'Nothing passed - then we are on the main node
        If internalRoot Is Nothing Then
            'Clear the treeview of previously highlighted items
            If clearPreviouslyHighlightedItems Then
                If Me.HighlightedNodes Is Nothing Then
                    Me.HighlightedNodes = New List(Of TreeNode)
                End If
                Me.HighlightedNodes.Clear()
            End If
            ' Only the top-level call clears the results, so recursive calls keep adding to the
            ' same list.
            TNC.Clear()

            ' An empty tree has nothing to find.
            If tView.Nodes.Count = 0 Then Return TNC
            ' internalRoot is set to the first root node so that the error report below has a node
            ' text to name.
            internalRoot = tView.Nodes(0)
            tcol = tView.Nodes
        Else
            'We are scanning deeper into the nodes
            tcol = internalRoot.Nodes
        End If

        ' tn has no declared type, so the members used on it are late-bound.
        Dim tn
        Try
            For Each tn In tcol
                If highLightResults Then
                    ' Every visited node is unhighlighted before it is tested, so earlier markers
                    ' are stripped from the scanned branch.
                    Me.unHighlightNode(tn)
                End If
                If bSearchInName And tn.Name IsNot Nothing Then
                    If bWildCard Then
                        If tn.Name.ToString.ToLower.Contains(FindString.ToLower) Then
                            WriteDebug("Adding " & tn.fullpath, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
                            TNC.Add(tn)
                            Me._ExpandMarkNode(tn, expandFoundNodes, highLightResults, selectFirstItem)
                            If stopOnFirstMatch Then
                                Return TNC
                            End If
                        End If
                    Else
                        If tn.Name.ToString.ToLower = FindString.ToLower Then
                            TNC.Add(tn)
                            Me._ExpandMarkNode(tn, expandFoundNodes, highLightResults, selectFirstItem)
                            If stopOnFirstMatch Then
                                Return TNC
                            End If
                        End If
                    End If
                End If


                If bSearchInText And tn.Text IsNot Nothing Then
                    If bWildCard Then
                        If tn.Text.ToString.ToLower.Contains(FindString.ToLower) Then
                            TNC.Add(tn)
                            Me._ExpandMarkNode(tn, expandFoundNodes, highLightResults, selectFirstItem)
                        End If
                    Else
                        If tn.Text.ToString.ToLower = FindString.ToLower Then
                            TNC.Add(tn)
                            Me._ExpandMarkNode(tn, expandFoundNodes, highLightResults, selectFirstItem)
                            If stopOnFirstMatch Then
                                Return TNC
                            End If
                        End If
                    End If
                End If

                If bSearchInTag And tn.Tag IsNot Nothing Then
                    If stripHighlightTags Then
                        ' Stripping the marker lets a highlighted node still match exactly: Tag
                        ' "abc/hl/" matches "ABC".
                        theTag = tn.Tag.ToString.ToLower.Replace("/hl/", "")
                    Else
                        theTag = tn.Tag.ToString.ToLower
                    End If

                    If bWildCard Then
                        If theTag.Contains(FindString.ToLower) Then
                            TNC.Add(tn)
                            Me._ExpandMarkNode(tn, expandFoundNodes, highLightResults, selectFirstItem)
                        End If
                    Else
                        If theTag = FindString.ToLower Then
                            TNC.Add(tn)
                            Me._ExpandMarkNode(tn, expandFoundNodes, highLightResults, selectFirstItem)
                            If stopOnFirstMatch Then
                                Return TNC
                            End If
                        End If
                    End If
                End If

                ' Catches wildcard Text and Tag matches, which do not return at once, so stopping
                ' happens after this node's checks.
                if stopOnFirstMatch and TNC.Count > 0 then
                    Return TNC
                End If

                ' The recursive call returns the same TNC; its clearing flag has no effect because
                ' internalRoot is set.
                If tn.GetNodeCount(True) > 0 Then
                    FindAll = FindAll(FindString, bWildCard, bSearchInName, bSearchInText, bSearchInTag, tn, highLightResults, expandFoundNodes, True, addHighlightTag, selectFirstItem, stripHighlightTags, stopOnFirstMatch)
                End If

                ' Stops the loop at this level once a deeper level has matched, so the stop
                ' carries up to the top.
                if stopOnFirstMatch and TNC.Count > 0 then
                    Return TNC
                End If

            Next
        Catch ex As Exception
            ' The error is logged with the text of the current root and then rethrown to the
            ' caller.
            mdlMain.ReportError(ex, "findAll." & internalRoot.Text, GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            Throw ex
        End Try


        Return TNC

    End Function

    ''' <summary>
    ''' Keeps the font family but builds the new Font with the default style.
    ''' </summary>
    Public Sub setFontSize(newSize As Single)
        Dim family As FontFamily = MyBase.Font.FontFamily
        MyBase.Font = New Font(family, newSize)
    End Sub

    ''' <summary>
    ''' Runs FindAll with its defaults: an exact, case-insensitive match on Name, Text or Tag, with
    ''' each match scrolled into view and selected before removal. Returns False only when an
    ''' exception is reported.
    ''' </summary>
    Public Function RemoveAllByName(sNodeName As String) As Boolean

        Try
            TNC = Me.FindAll(sNodeName, False, True, True, True)

            For i = 0 To TNC.Count - 1
                Nodes.Remove(TNC(i))
            Next

            Return True

        Catch ex As Exception
            mdlMain.ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Compares Index values within each node's own parent collection: indices 2 and 5 give 3, and
    ''' a negative result means node2 comes first.
    ''' </summary>
    Public Function NodeDistance(node1 As TreeNode, node2 As TreeNode) As Integer

        Dim nPositionNode1 As Integer = node1.Index
        Dim nPositionNode2 As Integer = node2.Index

        Return nPositionNode2 - nPositionNode1

    End Function

#End Region

    ''' <summary>
    ''' Leaving the control cancels a pending drag, just as MouseUp does.
    ''' </summary>
    Private Sub DLTreeViewExtender_MouseLeave(sender As System.Object, e As System.EventArgs) Handles MyBase.MouseLeave
        TimerTickEnd()
    End Sub

    ''' <summary>
    ''' The button must be held for 500 ms on a node before a drag starts.
    ''' </summary>
    Private Sub TimerTickBegin()
        If _swTimer Is Nothing Then
            _swTimer = New System.Windows.Forms.Timer
            _swTimer.Interval = 500
        End If
        _swTimer.Enabled = True
    End Sub
    Private Sub TimerTickEnd()
        If Not _swTimer Is Nothing Then
            _swTimer.Enabled = False
        End If
    End Sub

    Private Sub _swTimer_Tick(sender As Object, e As System.EventArgs) Handles _swTimer.Tick
        ' One drag per press: the drag loop takes the MouseUp that would stop the timer.
        TimerTickEnd()
        ' Saves the colour so DragDrop can restore it; the drag carries a clone of the node, not
        ' the node itself.
        _DraggedNodeOriginalBackColor = Me.SelectedNode.BackColor
        _DraggedNode = Me.SelectedNode
        Me.DoDragDrop(Me.SelectedNode.Clone, DragDropEffects.All)
    End Sub

    Private Sub DLTreeViewExtender_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        TimerTickEnd()
    End Sub

    ''' <summary>
    ''' Tracks the last node under the pointer for DragDrop, replacing it only when the Index
    ''' differs.
    ''' </summary>
    Private Sub DLTreeViewExtender_NodeMouseHover(sender As Object, e As System.Windows.Forms.TreeNodeMouseHoverEventArgs) Handles Me.NodeMouseHover
        Try
            If e.Node IsNot Nothing Then

                If _HoverNode Is Nothing Then
                    _HoverNode = e.Node
                Else
                    If _HoverNode.Index <> e.Node.Index Then
                        _HoverNode = e.Node
                    End If
                End If
            End If

        Catch ex As Exception
            mdlMain.ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only clones of the root nodes, each with its subtree, are carried over; the new control
    ''' keeps its default property values.
    ''' </summary>
    Public Function Clone() As DLTreeViewExtender

        Dim localTreeEx As New DLTreeViewExtender
        Dim temp As TreeNode
        Dim origNode As TreeNode

        For Each origNode In Nodes
            temp = New TreeNode

            temp = CType(origNode.Clone, TreeNode)

            localTreeEx.Nodes.Add(temp)
        Next

        Return localTreeEx
    End Function

    Public Function CloneNodes() As TreeNode()
        Dim arrAllNodes() As TreeNode = Nothing

        ' On an empty tree this gives a zero-length array.
        ReDim arrAllNodes(Nodes.Count - 1)

        Dim temp As TreeNode
        Dim origNode As TreeNode
        Dim i As Integer = 0

        For Each origNode In Nodes
            temp = New TreeNode

            temp = CType(origNode.Clone, TreeNode)
            arrAllNodes(i) = temp
            i += 1
        Next

        Return arrAllNodes
    End Function

#Region "Get Node by ..."

    ''' <summary>
    ''' Exact, case-insensitive Text match that stops at the first hit, with no highlighting,
    ''' expanding or selecting. It still clears HighlightedNodes and TNC, and returns a new empty
    ''' TreeNode rather than Nothing when nothing matches.
    ''' </summary>
    Public Function getNodeByText(nodeText As String) As TreeNode

        Dim oTreeNode = New TreeNode
        Dim oTreeNodes As List(Of TreeNode)

        oTreeNodes = Me.FindAll(nodeText, False, False, True, False, Nothing, False, False, True, False, False, True, True)
        If oTreeNodes.Count > 0 Then
            oTreeNode = oTreeNodes(0)
        End If
        Return oTreeNode

    End Function

    ''' <summary>
    ''' Same as getNodeByText but matches Name only.
    ''' </summary>
    Public Function getNodeByName(nodeName As String) As TreeNode
        Dim oTreeNode = New TreeNode
        Dim oTreeNodes As List(Of TreeNode)

        oTreeNodes = Me.FindAll(nodeName, False, True, False, False, Nothing, False, False, True, False, False, True, True)
        If oTreeNodes.Count > 0 Then
            oTreeNode = oTreeNodes(0)
        End If
        Return oTreeNode

    End Function

    ''' <summary>
    ''' Same as getNodeByText but matches Tag only, ignoring any "/hl/" marker.
    ''' </summary>
    Public Function getNodeByTag(nodetag As String) As TreeNode

        Dim oTreeNode = New TreeNode
        Dim oTreeNodes As List(Of TreeNode)

        oTreeNodes = Me.FindAll(nodetag, False, False, False, True, Nothing, False, False, True, False, False, True, True)
        If oTreeNodes.Count > 0 Then
            oTreeNode = oTreeNodes(0)
        End If
        Return oTreeNode

    End Function

    ''' <summary>
    ''' Returns every exact Tag match instead of stopping at the first. The returned list is the
    ''' shared TNC, so the next search changes it.
    ''' </summary>
    Public Function getNodesByTag(nodetag As String) As List(Of treenode)

        Dim oTreeNodes As List(Of TreeNode)

        oTreeNodes = Me.FindAll(nodetag, False, False, False, True, Nothing, False, False, True, False, False)
        Return oTreeNodes

    End Function

#End Region

End Class
