Option Strict Off
''' <summary>
''' Intellisense box, used to give the user autocomplete and selection of values by using keyboard and mouse. 
''' the user can then select the one value using enter / click
''' </summary>
''' <remarks></remarks>
Public Class DLIntellisenseBox


    Public Structure structListValuesRank
        Dim key As String ' key of this item in the list
        Dim Value As String ' value of the item ( if an image, maybe its the description of the image)
        Dim rank As Integer ' this is usefull for sorting, it tell the HELP widget to display this at a top of bottom of the list, depending how much this is important
        Dim icon As System.Drawing.Icon
    End Structure

#Region "Properties"

    ' a list with simple values that are displayed in the intellisense when the user is selecting values
    Public Property intellisenseValues As List(Of structListValuesRank)

    ' when the user will change his selection this will recorder the current value he has selected
    Public Property lastSelectedValue As String


    ' show a maximum or this number of options
    Public Property showNoMoreThan As Integer


#End Region


    ''' <summary>
    ''' remove all values from the intellisense box
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' The list is created here when missing, so callers can add values right after Clear.
        If (intellisenseValues Is Nothing) Then
            intellisenseValues = New List(Of structListValuesRank)
        End If
        If (intellisenseValues.Count > 0) Then
            intellisenseValues.Clear()
        End If
    End Sub

    Public Sub PopulateValuesBySimpleList(ByVal lst As List(Of String))
        Try
            ' Structures are copied on Add, so reusing one variable for every entry is safe: each
            ' list element keeps its own key and value. Icon stays Nothing.
            Dim item2fill As New structListValuesRank

            ' if the object was not initiated yet, do it
            If (intellisenseValues Is Nothing) Then
                intellisenseValues = New List(Of structListValuesRank)
            End If

            With intellisenseValues
                For Each item In lst
                    item2fill.key = item.ToString
                    item2fill.Value = item.ToString
                    item2fill.rank = 0
                    intellisenseValues.Add(item2fill)
                Next
            End With
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub


    Private Sub _selectItem(ByVal bForward As Boolean)
        ' when the intellisense is opened, by pressing the arrows, you can select the next /previous item 
        Try

            With ListView1
                If (.Items.Count > 0) Then
                    If (.SelectedItems.Count > 0) Then
                        Dim selectedIndex As Integer = .SelectedItems(0).Index
                        If (bForward) Then
                            If ((selectedIndex + 1) < .Items.Count) Then
                                ' MultiSelect is off, so selecting the neighbour also clears the
                                ' old selection.
                                .Items(selectedIndex + 1).Selected = True
                            End If
                        Else
                            If (selectedIndex > 0) Then
                                .Items(selectedIndex - 1).Selected = True
                            End If
                        End If
                    Else
                        If (bForward) Then
                            .Items(0).Selected = True
                        End If

                    End If
                    .SelectedItems(0).EnsureVisible()
                End If
            End With
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Public Sub SelectNextItem()
        _selectItem(True)
    End Sub

    Public Sub SelectPreviousItem()
        _selectItem(False)
    End Sub


    Private Function fillListViewWithData(Optional ByVal stFilter As String = Nothing) As Integer
        ' fill the box with the values as they were defined into the dictionary
        Dim LoadOK As Boolean
        Dim nbOfItemsInserted As Integer = 0

        Try
            With ListView1
                .SuspendLayout()
                .Items.Clear()

                If (intellisenseValues IsNot Nothing) Then
                    For Each value In intellisenseValues
                        LoadOK = True
                        If (stFilter IsNot Nothing) Then
                            ' Case-insensitive substring match on Value, not on key: the filter
                            ' "an" keeps "Banana". A Nothing filter keeps every entry.
                            If (Not (LCase(value.Value).Contains(stFilter.ToLower))) Then
                                LoadOK = False
                            End If
                        End If

                        If (LoadOK) And nbOfItemsInserted < showNoMoreThan Then
                            ' add value as there is no filter
                            .Items.Add(value.key, value.Value)
                            nbOfItemsInserted += 1
                        End If
                    Next
                End If
                .ResumeLayout()
            End With

        Catch ex As Exception
            ReportError(ex)
        End Try
        Return nbOfItemsInserted
    End Function

    ''' <summary>
    ''' show the intellisense box and filter all values by the text
    ''' </summary>
    ''' <param name="theText"></param>
    ''' <remarks></remarks>
    Public Sub Popup(ByVal theText As String, ByVal where As System.Drawing.Point)
        Dim nbOFVisibleItems As Integer = fillListViewWithData(theText)

        ' The position is applied even when nothing matches and the box stays hidden.
        Me.Location = where
        If (nbOFVisibleItems > 0) Then
            Me.Visible = True
        Else
            Me.Visible = False
        End If
    End Sub

    Public Sub New()

        showNoMoreThan = 100
        ' This call is required by the designer.
        InitializeComponent()
        ' Stays hidden until Popup finds at least one match.
        Me.Visible = False
        ' Add any initialization after the InitializeComponent() call.
    End Sub


#Region "Debug"

    Private Sub ReportError(ByVal ex As Exception, Optional ByVal sExtra As String = "")
        System.Console.WriteLine(ex.Message)
    End Sub

#End Region


    Private Sub _Selectvalue()

        With ListView1
            If (.SelectedItems.Count > 0) Then
                lastSelectedValue = .SelectedItems(0).Text
                ' The argument is the item text, which is the key. The event fires before the box
                ' is hidden.
                RaiseEvent intellisenseItemSelected(lastSelectedValue)
                Me.Visible = False
            End If
        End With
    End Sub


    ''' <summary>
    ''' Activation is OneClick, so a single click already commits the choice.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick, ListView1.Click
        ' the user selected a new value, raise an event
        _Selectvalue()
    End Sub

    ''' <summary>
    ''' HoverSelection is on, so hovering moves the selection and updates lastSelectedValue without
    ''' raising the event. Enter in the host box then takes the hovered item.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

        With ListView1
            If (.SelectedItems.Count > 0) Then
                lastSelectedValue = .SelectedItems(0).Text
            End If
        End With

    End Sub

    Private Sub DLIntellisenseBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' if the escape key was pressed, the end user want to 
        If (e.KeyCode = Windows.Forms.Keys.Escape) Then
            Me.Hide()
        End If
    End Sub


#Region "Host Text Box"

    Public Delegate Sub intellisenseItemSelectedEventHandler(ByVal itemKey As String)
    Public Event intellisenseItemSelected As intellisenseItemSelectedEventHandler

    ''' <summary>
    ''' Because this is WithEvents, assigning a new text box moves the handlers to it and detaches
    ''' them from the old one.
    ''' </summary>
    Private WithEvents __textBoxHost As System.Windows.Forms.TextBox
    Public Property TextBoxHost As System.Windows.Forms.TextBox
        Get
            Return __textBoxHost
        End Get
        Set(ByVal value As System.Windows.Forms.TextBox)
            __textBoxHost = value
        End Set
    End Property


#Region "Test Hosted Textbox "

    Private Sub __textBoxHost_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles __textBoxHost.KeyDown
        If (e.KeyCode = Windows.Forms.Keys.Down) Then
            With Me
                If (.ListView1.Items.Count > 0) Then
                    .SelectNextItem()
                End If
            End With
        End If
        If (e.KeyCode = Windows.Forms.Keys.Up) Then
            With Me
                If (.ListView1.Items.Count > 0) Then
                    .SelectPreviousItem()
                End If
            End With
        End If

        If (e.KeyCode = Windows.Forms.Keys.Enter) Then

            If (lastSelectedValue <> "") And Me.Visible Then
                ' Only a choice shown in the open box is taken. Setting Text raises TextChanged, which opens the box again, so the Hide below
                ' must stay after this.
                __textBoxHost.Text = Me.lastSelectedValue
                __textBoxHost.SelectionStart = __textBoxHost.TextLength
            End If
            Me.Hide()
        End If
        If (e.KeyCode = Windows.Forms.Keys.Escape) Then
            ' Resets the stored choice to the typed text, so a later Enter keeps what was typed.
            lastSelectedValue = __textBoxHost.Text
            Me.Hide()
        End If
    End Sub

    Private Sub _hostPopup()
        If (__textBoxHost IsNot Nothing) Then
            Dim where As System.Drawing.Point
            ' The point is the text box position plus its parent offset, then shifted by the fixed
            ' margins. The parent must exist. Example: box at (10,30), height 20, parent at (5,40)
            ' gives (29,110).
            where.X = __textBoxHost.Left + __textBoxHost.Parent.Left + 14
            where.Y = __textBoxHost.Top + __textBoxHost.Height + __textBoxHost.Parent.Top + 20

            Me.Popup(__textBoxHost.Text, where)
        End If
    End Sub

    Private Sub __textBoxHost_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles __textBoxHost.LostFocus
        Me.Hide()
    End Sub

    Private Sub __textBoxHost_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles __textBoxHost.TextChanged
        ' Clearing the text neither refreshes nor hides the box.
        If (__textBoxHost.Text <> "") Then
            _hostPopup()
        End If
    End Sub


#End Region

#End Region

End Class
