''' <summary>
''' User control used to resize an application window
''' </summary>
''' <remarks></remarks>
Public Class DLWindowResizer



    ''' <summary>
    ''' Lets the user resize the parent form by dragging the pbResize grip. MouseDown records where
    ''' the press landed inside the grip, MouseMove adds the pointer's offset from that point to the
    ''' form's width and height, and MouseUp ends the drag and raises ResizeCompleted. _mouseDown
    ''' and the recorded point are shared across these three handlers. _SetAnchor pins the control
    ''' to the bottom-right corner, and the grip is hidden whenever a location change finds the form
    ''' maximized.
    ''' </summary>
    Private _mouseDown As Boolean
    Private _busy As Boolean
    ''' <summary>
    ''' Press point in pbResize coordinates, used as the reference for every later move in the same
    ''' drag.
    ''' </summary>
    Private _downX As Integer
    Private _downY As Integer


    ''' <summary>
    ''' Event raised when a the user has completed a resize, this is usefull if the user will store the new size of the form into a persistent object
    ''' </summary>        
    ''' <remarks></remarks>

    Delegate Sub ResizeCompletedEventHandler()
    Public Event ResizeCompleted As ResizeCompletedEventHandler


    'information used 
    Private _AnchorInParentWindow As Boolean = True


    Public Sub New()
        InitializeComponent()
    End Sub


    Public Property AnchorInParentWindow As Boolean
        ' For a transparent round rectangle this is false,
        ' for a transparent window this is true

        Get
            Return _AnchorInParentWindow
        End Get
        Set(ByVal value As Boolean)
            Try
                _AnchorInParentWindow = value
                ' _SetAnchor only acts when the value is true, so setting false leaves the current
                ' Anchor unchanged.
                _SetAnchor()
            Catch ex As Exception
                ReportError(ex)
            End Try
        End Set
    End Property

    Private Sub pbResize_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbResize.MouseDown
        _mouseDown = True
        _downX = e.X
        _downY = e.Y
    End Sub

    Private Sub pbResize_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbResize.MouseMove
        Try

            ' _busy drops move events that arrive while an earlier one is still resizing the form.
            If _mouseDown AndAlso e.Button = Windows.Forms.MouseButtons.Left AndAlso _
                                                                        Not _busy Then
                _busy = True
                Try
                    If Me.ParentForm IsNot Nothing Then
                        With Me.ParentForm
                            ' The offsets are in grip coordinates: pressing at (5,5) and moving to
                            ' (12,9) grows the form by 7 in width and 4 in height.
                            Dim dtX As Integer = (e.X - _downX)
                            Dim dtY As Integer = (e.Y - _downY)
                            ' A move with no offset skips the size change but still refreshes the
                            ' form.
                            If (dtX <> 0 Or dtY <> 0) Then
                                .Height += dtY
                                .Width += dtX
                            End If
                            .Refresh()
                        End With
                    End If
                Catch ex As Exception
                Finally
                    _busy = False
                End Try
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub


    Private Sub pbResize_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbResize.MouseUp
        _mouseDown = False
        ' Raised on every release, even when the pointer never moved.
        RaiseEvent ResizeCompleted()
    End Sub


    Private Sub DLWindowResizer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            If Me.ParentForm IsNot Nothing Then

                If Me.ParentForm.BackColor <> Me.ParentForm.TransparencyKey Then
                End If

                ' Applied only when a parent form exists; the AnchorInParentWindow setter can
                ' apply it again later.
                _SetAnchor()
            End If


        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub

    Private Sub DLWindowResizer_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        Try
            If Me.ParentForm IsNot Nothing Then

                ' Runs again each time this control's location changes, so the grip is shown or
                ' hidden to match the form's current state.
                If Me.ParentForm.WindowState = FormWindowState.Maximized Then
                    pbResize.Enabled = False
                    pbResize.Visible = False
                Else
                    pbResize.Enabled = True
                    pbResize.Visible = True
                End If
            End If

        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub _SetAnchor()
        Try


            If _AnchorInParentWindow Then

                ' the Window will be anchored to the lower right corner

                Me.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or _
                             System.Windows.Forms.AnchorStyles.Right)

            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub ReportError(ByVal ex As Exception)

        Console.WriteLine(ex.Message)
    End Sub

End Class
