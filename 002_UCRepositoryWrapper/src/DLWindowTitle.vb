Imports System.Drawing.Drawing2D

''' <summary>
''' A title bar for borderless windows: a gradient strip with an icon, the title and the window
''' buttons (menu, shade, minimise, maximise, close). Dragging it moves the parent form when
''' Moveable is set. The close button raises Close_MouseClick and, unless OverrideAutoEvent_Close
''' is set, closes the parent form.
''' </summary>
Public Class DLWindowTitle
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    ''' <summary>
    ''' Raised before the parent form is closed, so handlers still see the form open. The event
    ''' argument is the MouseEventArgs of the click.
    ''' </summary>
    Public Event Close_MouseClick(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' None means no button is under the pointer; _ButtonAt returns it for any point outside the
    ''' button squares.
    ''' </summary>
    Private Enum TitleButton_Enum
        None = 0
        WindowMenu = 1
        Shade = 2
        Minimize = 3
        Maximize = 4
        Close = 5
    End Enum

    ''' <summary> Distance in pixels at which a docking window snaps to a screen edge </summary>
    Private Const DockSnapDistance As Integer = 20

    ''' <summary>
    ''' Changes only in OnMouseMove and OnMouseLeave, so the hot highlight in OnPaint follows the
    ''' pointer without a repaint on every move.
    ''' </summary>
    Private _MouseOverButton As TitleButton_Enum = TitleButton_Enum.None
    Private _MouseOver As Boolean
    ''' <summary>
    ''' Set in OnMouseDown and cleared in OnMouseUp; while set, OnMouseMove moves the parent form.
    ''' </summary>
    Private _Dragging As Boolean
    Private _DragStart As Point
    ''' <summary>
    ''' Zero means the form is not shaded; otherwise it holds the form height from before shading,
    ''' which the next Shade click restores.
    ''' </summary>
    Private _ShadedHeight As Integer = 0

    ''' <summary>
    ''' The default True is only stored here; Anchor is written only when the property setter runs
    ''' with True.
    ''' </summary>
    Private _AnchorInParentWindow As Boolean = True
    Private _CloseButtonVisible As Boolean = True
    Private _ControlsAlphaLevel As Integer = 255
    Private _Curve As Integer = 8
    Private _GradientHighColor As Color = Color.DimGray
    Private _GradientLowColor As Color = Color.Gainsboro
    Private _Icon As Icon
    Private _IconMouseOver As Icon
    Private _Image As Image
    Private _MaxButtonVisible As Boolean
    Private _MinButtonVisible As Boolean
    Private _PanelAlphaLevel As Integer = 255
    ''' <summary>
    ''' Passed to the gloss painter in OnPaint.
    ''' </summary>
    Private _RenderMode As Ascend.Windows.Forms.RenderMode = Ascend.Windows.Forms.RenderMode.Normal
    Private _ShadeButtonVisible As Boolean
    Private _ShowBorder As Boolean
    Private _Title As String = ""
    Private _TitleFont As Font
    Private _TitleForeColor As Color = Color.DarkBlue
    Private _WindowMenuButtonVisible As Boolean
    Private _WindowState As FormWindowState = FormWindowState.Normal

#End Region

    Public Sub New()
        ' UserPaint with double buffering lets OnPaint draw the whole strip without flicker.
        ' ResizeRedraw repaints on resize, because button squares and icon size depend on Width
        ' and Height. The transparent back colour lets a PanelAlphaLevel below 255 show what lies
        ' behind.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        Me.Size = New Size(300, 27)
    End Sub

#Region "Properties"

    ''' <summary> True: the buttons fade in when the mouse is over the title </summary>
    Public Property AlphaAnimation As Boolean = True

    ''' <summary> True: the title keeps to the top of its parent, stretching with its width </summary>
    Public Property AnchorInParentWindow As Boolean
        Get
            Return _AnchorInParentWindow
        End Get
        Set(value As Boolean)
            ' Setting False leaves Anchor as it was; only True writes it.
            _AnchorInParentWindow = value
            If value Then
                Me.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            End If
        End Set
    End Property

    Public Property CloseButtonVisible As Boolean
        Get
            Return _CloseButtonVisible
        End Get
        Set(value As Boolean)
            _CloseButtonVisible = value
            ' Visibility flags feed _ButtonRects, so a change moves the other buttons and changes
            ' the title width. The visibility setters below repaint for the same reason.
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Opacity (0-255) of the icon and buttons </summary>
    Public Property ControlsAlphaLevel As Integer
        Get
            Return _ControlsAlphaLevel
        End Get
        Set(value As Integer)
            ' Clamped because Color.FromArgb in OnPaint needs an alpha of 0 to 255, e.g. 300
            ' becomes 255 and -5 becomes 0.
            _ControlsAlphaLevel = Math.Max(0, Math.Min(255, value))
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Radius of the two upper corners </summary>
    Public Property Curve As Integer
        Get
            Return _Curve
        End Get
        Set(value As Integer)
            _Curve = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: the icon fills the title's height; False: it is 16 pixels </summary>
    Public Property DynamicIconSize As Boolean = True

    ''' <summary> True: the title font is sized to the title's height </summary>
    Public Property DynamicTitleSize As Boolean

    ''' <summary> True: the parent form takes Icon as its own icon when the title is loaded </summary>
    Public Property ExportIconToParentForm As Boolean

    Public Property GradientHighColor As Color
        Get
            Return _GradientHighColor
        End Get
        Set(value As Color)
            _GradientHighColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property GradientLowColor As Color
        Get
            Return _GradientLowColor
        End Get
        Set(value As Color)
            _GradientLowColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property Icon As Icon
        Get
            Return _Icon
        End Get
        Set(value As Icon)
            _Icon = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: the icon is drawn in grey while the mouse is elsewhere </summary>
    Public Property IconAutoBlackAndWhite As Boolean

    ''' <summary> Icon drawn while the mouse is over the title </summary>
    Public Property IconMouseOver As Icon
        Get
            Return _IconMouseOver
        End Get
        Set(value As Icon)
            _IconMouseOver = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: the icon is drawn with a shadow </summary>
    Public Property Icons3D As Boolean

    ''' <summary> Image drawn in place of the icon when no Icon is set </summary>
    Public Property Image As Image
        Get
            Return _Image
        End Get
        Set(value As Image)
            _Image = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: an empty Title shows the parent form's text </summary>
    Public Property InheritParentTitle As Boolean

    ''' <summary> True: a moved window snaps to the edges of the screen </summary>
    Public Property IsDockingWindow As Boolean

    ''' <summary>
    ''' Read by _DoButton, which ignores a maximise request while it is False, and by OnPaint, which
    ''' greys the glyph.
    ''' </summary>
    Public Property MaxButtonEnabled As Boolean = True

    Public Property MaxButtonVisible As Boolean
        Get
            Return _MaxButtonVisible
        End Get
        Set(value As Boolean)
            _MaxButtonVisible = value
            Me.Invalidate()
        End Set
    End Property

    Public Property MinButtonVisible As Boolean
        Get
            Return _MinButtonVisible
        End Get
        Set(value As Boolean)
            _MinButtonVisible = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: dragging the title moves the parent form </summary>
    Public Property Moveable As Boolean = True

    ''' <summary> True: the close button only raises Close_MouseClick and leaves the form open </summary>
    Public Property OverrideAutoEvent_Close As Boolean

    ''' <summary> Opacity (0-255) of the gradient </summary>
    Public Property PanelAlphaLevel As Integer
        Get
            Return _PanelAlphaLevel
        End Get
        Set(value As Integer)
            ' Clamped to 0–255 for the same Color.FromArgb reason as ControlsAlphaLevel.
            _PanelAlphaLevel = Math.Max(0, Math.Min(255, value))
            Me.Invalidate()
        End Set
    End Property

    Public Property RenderMode As Ascend.Windows.Forms.RenderMode
        Get
            Return _RenderMode
        End Get
        Set(value As Ascend.Windows.Forms.RenderMode)
            _RenderMode = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> The shade button rolls the parent form up to the title and down again </summary>
    Public Property ShadeButtonVisible As Boolean
        Get
            Return _ShadeButtonVisible
        End Get
        Set(value As Boolean)
            _ShadeButtonVisible = value
            Me.Invalidate()
        End Set
    End Property

    Public Property ShowBorder As Boolean
        Get
            Return _ShowBorder
        End Get
        Set(value As Boolean)
            _ShowBorder = value
            Me.Invalidate()
        End Set
    End Property

    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Font of the title; the control's Font when not set </summary>
    Public Property TitleFont As Font
        Get
            ' Falls back to the control's Font, so painting always has a font to measure with.
            If _TitleFont Is Nothing Then Return Me.Font
            Return _TitleFont
        End Get
        Set(value As Font)
            _TitleFont = value
            Me.Invalidate()
        End Set
    End Property

    Public Property TitleForeColor As Color
        Get
            Return _TitleForeColor
        End Get
        Set(value As Color)
            _TitleForeColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: the parent form stays on top while the mouse is over the title </summary>
    Public Property TopMostPreview As Boolean

    ''' <summary> Menu shown by the window menu button and by a right click on the title </summary>
    Public Property WindowMenu As ContextMenuStrip

    Public Property WindowMenuButtonVisible As Boolean
        Get
            Return _WindowMenuButtonVisible
        End Get
        Set(value As Boolean)
            _WindowMenuButtonVisible = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> The parent form's window state; kept until the title is on a form </summary>
    Public Property WindowState As FormWindowState
        Get
            ' Once the title sits on a form, the form's real state is answered, so a user
            ' maximising by other means is still reflected.
            If Me.ParentForm IsNot Nothing Then Return Me.ParentForm.WindowState
            Return _WindowState
        End Get
        Set(value As FormWindowState)
            ' Stored even without a form so DLWindowTitle_Load can apply it later.
            _WindowState = value
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.WindowState = value
        End Set
    End Property

#End Region

#Region "Buttons"

    ''' <summary>
    ''' The visible buttons from right to left, each a square as high as the title.
    ''' </summary>
    Private Function _ButtonRects() As List(Of KeyValuePair(Of TitleButton_Enum, Rectangle))
        Dim result As New List(Of KeyValuePair(Of TitleButton_Enum, Rectangle))
        ' Each button is a square 4 pixels less than the height, but at least 8. For a 300 by 27
        ' title: sz is 23, the first square starts at x 273 and y 2.
        Dim sz As Integer = Math.Max(8, Me.Height - 4)
        Dim x As Integer = Me.Width - sz - 4
        Dim y As Integer = (Me.Height - sz) \ 2
        ' The order fixes the right-to-left placement: Close is always rightmost, then Maximize,
        ' Minimize, Shade and WindowMenu. Hidden buttons leave no gap.
        For Each b As TitleButton_Enum In New TitleButton_Enum() {TitleButton_Enum.Close, TitleButton_Enum.Maximize, TitleButton_Enum.Minimize, TitleButton_Enum.Shade, TitleButton_Enum.WindowMenu}
            Dim visible As Boolean
            Select Case b
                Case TitleButton_Enum.Close : visible = _CloseButtonVisible
                Case TitleButton_Enum.Maximize : visible = _MaxButtonVisible
                Case TitleButton_Enum.Minimize : visible = _MinButtonVisible
                Case TitleButton_Enum.Shade : visible = _ShadeButtonVisible
                Case TitleButton_Enum.WindowMenu : visible = _WindowMenuButtonVisible
            End Select
            If visible Then
                result.Add(New KeyValuePair(Of TitleButton_Enum, Rectangle)(b, New Rectangle(x, y, sz, sz)))
                ' The next square moves left by its size plus a 2-pixel gap; 273 becomes 248 in
                ' the 27-pixel example.
                x -= sz + 2
            End If
        Next
        Return result
    End Function

    Private Function _ButtonAt(ByVal p As Point) As TitleButton_Enum
        For Each kv In _ButtonRects()
            ' Squares never overlap, since each step is sz+2, so the first hit is the only one.
            If kv.Value.Contains(p) Then Return kv.Key
        Next
        Return TitleButton_Enum.None
    End Function

    Private Sub _DoButton(ByVal b As TitleButton_Enum, ByVal e As MouseEventArgs)
        ' Failures in any button action go to ReportError instead of leaving the mouse handler.
        Try
            Dim f As Form = Me.ParentForm
            Select Case b
                Case TitleButton_Enum.Close
                    RaiseEvent Close_MouseClick(Me, e)
                    ' The event is raised first so a handler can react before the form goes. With
                    ' OverrideAutoEvent_Close the handler alone decides.
                    If Not OverrideAutoEvent_Close AndAlso f IsNot Nothing Then f.Close()
                Case TitleButton_Enum.Maximize
                    If MaxButtonEnabled AndAlso f IsNot Nothing Then
                        If f.WindowState = FormWindowState.Maximized Then
                            ' The change goes through the WindowState property so _WindowState
                            ' stays in step with the form.
                            Me.WindowState = FormWindowState.Normal
                        Else
                            Me.WindowState = FormWindowState.Maximized
                        End If
                    End If
                Case TitleButton_Enum.Minimize
                    ' Unlike Maximize, no enabled flag and no form check apply. Without a form the
                    ' state is only stored for Load.
                    Me.WindowState = FormWindowState.Minimized
                Case TitleButton_Enum.Shade
                    If f IsNot Nothing Then
                        If _ShadedHeight = 0 Then
                            ' The non-client height (frame and caption) is added to the title's
                            ' Bottom. Only the client area down to the title's lower edge stays
                            ' visible.
                            _ShadedHeight = f.Height
                            f.Height = Me.Bottom + (f.Height - f.ClientSize.Height)
                        Else
                            f.Height = _ShadedHeight
                            _ShadedHeight = 0
                        End If
                    End If
                Case TitleButton_Enum.WindowMenu
                    ' The menu opens just below the title's lower-left corner.
                    If WindowMenu IsNot Nothing Then WindowMenu.Show(Me, New Point(0, Me.Height))
            End Select
        Catch ex As Exception
            ReportError(ex, "DLWindowTitle.Button")
        End Try
    End Sub

#End Region

#Region "Mouse"

    Private Sub DLWindowTitle_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Load is the first point at which ParentForm can be used, so a stored non-Normal
            ' state and the exported icon are pushed to the form here.
            If Me.ParentForm IsNot Nothing Then
                If ExportIconToParentForm AndAlso _Icon IsNot Nothing Then Me.ParentForm.Icon = _Icon
                If _WindowState <> FormWindowState.Normal Then Me.ParentForm.WindowState = _WindowState
            End If
        Catch ex As Exception
            ReportError(ex, "DLWindowTitle_Load")
        End Try
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        _MouseOver = True
        ' TopMost is set on enter and cleared on leave, so the form is on top only while hovered.
        If TopMostPreview AndAlso Me.ParentForm IsNot Nothing Then Me.ParentForm.TopMost = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        _MouseOver = False
        ' Clearing the hot button here keeps a highlight from staying after the pointer leaves
        ' through a button.
        _MouseOverButton = TitleButton_Enum.None
        If TopMostPreview AndAlso Me.ParentForm IsNot Nothing Then Me.ParentForm.TopMost = False
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' A drag starts only with the left button on a free part of the strip. A press on a button
        ' is left to OnMouseClick.
        If e.Button = MouseButtons.Left AndAlso _ButtonAt(e.Location) = TitleButton_Enum.None AndAlso Moveable AndAlso Me.ParentForm IsNot Nothing Then
            _Dragging = True
            _DragStart = e.Location
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim b As TitleButton_Enum = _ButtonAt(e.Location)
        ' Repaint only when the hot button changes, not on every move.
        If b <> _MouseOverButton Then
            _MouseOverButton = b
            Me.Invalidate()
        End If
        If _Dragging AndAlso Me.ParentForm IsNot Nothing Then
            With Me.ParentForm
                ' e.Location is relative to the title, which moves with the form. The form shifts
                ' by the pointer's offset from the grab point. From (50,10) to (60,12), the form
                ' moves 10 right and 2 down, and the pointer is at (50,10) in the title again.
                .Location = New Point(.Left + e.X - _DragStart.X, .Top + e.Y - _DragStart.Y)
            End With
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If _Dragging Then
            _Dragging = False
            ' Snapping is done once on release, not during the drag.
            If IsDockingWindow Then _SnapToScreenEdges()
        End If
        ' The menu opens at the pointer when the right button is released; a drag needs the left
        ' button, so the two never combine.
        If e.Button = MouseButtons.Right AndAlso WindowMenu IsNot Nothing Then
            WindowMenu.Show(Me, e.Location)
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If e.Button = MouseButtons.Left Then
            Dim b As TitleButton_Enum = _ButtonAt(e.Location)
            ' Only a left click on a button square acts; clicks elsewhere do nothing here.
            If b <> TitleButton_Enum.None Then _DoButton(b, e)
        End If
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' A double click on the free strip toggles maximise only while the maximise button is
        ' visible. _DoButton still honours MaxButtonEnabled.
        If e.Button = MouseButtons.Left AndAlso _ButtonAt(e.Location) = TitleButton_Enum.None AndAlso _MaxButtonVisible Then
            _DoButton(TitleButton_Enum.Maximize, e)
        End If
    End Sub

    ''' <summary>
    ''' Moves the parent form flush with any edge of its screen's working area that it is within
    ''' DockSnapDistance of.
    ''' </summary>
    Private Sub _SnapToScreenEdges()
        Try
            Dim f As Form = Me.ParentForm
            If f Is Nothing Then Exit Sub
            ' The working area excludes the taskbar, so snapping lands against its edge, not the
            ' screen's.
            Dim wa As Rectangle = Screen.FromControl(f).WorkingArea
            Dim x As Integer = f.Left
            Dim y As Integer = f.Top
            If Math.Abs(f.Left - wa.Left) < DockSnapDistance Then x = wa.Left
            ' Right is tested after left, so when both are within range on a narrow area, the
            ' right edge wins. Example: with the working area's left at 0 and the form's Left at
            ' 15, x becomes 0.
            If Math.Abs(wa.Right - f.Right) < DockSnapDistance Then x = wa.Right - f.Width
            If Math.Abs(f.Top - wa.Top) < DockSnapDistance Then y = wa.Top
            ' Likewise the bottom edge wins over the top when both are within range.
            If Math.Abs(wa.Bottom - f.Bottom) < DockSnapDistance Then y = wa.Bottom - f.Height
            f.Location = New Point(x, y)
        Catch ex As Exception
            ReportError(ex, "DLWindowTitle._SnapToScreenEdges")
        End Try
    End Sub

#End Region

#Region "Painting"

    Private Function _DisplayTitle() As String
        ' The parent's text is used only when Title is empty and InheritParentTitle is set;
        ' otherwise the own Title is shown even if empty.
        If String.IsNullOrEmpty(_Title) AndAlso InheritParentTitle AndAlso Me.ParentForm IsNot Nothing Then
            Return Me.ParentForm.Text
        End If
        Return _Title
    End Function

    ''' <summary>
    ''' Drawing order is gradient, gloss, border, icon, buttons, then title, because the title's
    ''' width depends on where the icon ends and the leftmost button begins.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Try
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' With a size of 1 or less, rect would be empty or negative.
            If Me.Width <= 1 OrElse Me.Height <= 1 Then Exit Sub
            ' One pixel less than the size keeps the border pen inside the control.
            Dim rect As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)

            ' Gradient strip with rounded upper corners.
            Dim radius As New Ascend.CornerRadius(_Curve, _Curve, 0, 0)
            Using path As GraphicsPath = radius.GetPath(rect)
                ' The gradient runs horizontally, from GradientLowColor on the left to
                ' GradientHighColor on the right, both at PanelAlphaLevel.
                Using br As New LinearGradientBrush(New Rectangle(0, 0, Me.Width, Me.Height), Color.FromArgb(_PanelAlphaLevel, _GradientLowColor), Color.FromArgb(_PanelAlphaLevel, _GradientHighColor), LinearGradientMode.Horizontal)
                    g.FillPath(br, path)
                End Using
                ' Drawn over the filled path with the same panel alpha, before the border.
                Ascend.Windows.Forms.GradientPanel.PaintGloss(g, rect, _RenderMode, _PanelAlphaLevel)
                If _ShowBorder Then
                    Using pen As New Pen(_GradientHighColor)
                        g.DrawPath(pen, path)
                    End Using
                End If
            End Using

            Dim controlsAlpha As Integer = _ControlsAlphaLevel
            ' Without the pointer over the title, icon and buttons are dimmed to two thirds, e.g.
            ' 255 becomes 170.
            If AlphaAnimation AndAlso Not _MouseOver Then controlsAlpha = controlsAlpha * 2 \ 3

            ' Icon (or Image)
            Dim x As Integer = 4
            ' With DynamicIconSize, a 27-pixel title gives a 21-pixel icon at y 3; the size never
            ' drops below 8.
            Dim iconSize As Integer = If(DynamicIconSize, Math.Max(8, Me.Height - 6), 16)
            Dim iconRect As New Rectangle(x, (Me.Height - iconSize) \ 2, iconSize, iconSize)
            Dim bmp As Bitmap = Nothing
            ' IconMouseOver is used only while hovered; Image is used only when no icon was
            ' chosen.
            Dim ico As Icon = If(_MouseOver AndAlso _IconMouseOver IsNot Nothing, _IconMouseOver, _Icon)
            If ico IsNot Nothing Then
                ' Either branch makes a new bitmap owned by this paint, so it can be disposed
                ' without touching _Icon or _Image.
                bmp = ico.ToBitmap()
            ElseIf _Image IsNot Nothing Then
                bmp = New Bitmap(_Image)
            End If
            If bmp IsNot Nothing Then
                If IconAutoBlackAndWhite AndAlso Not _MouseOver Then
                    ' The grey copy replaces the bitmap, and the colour one is disposed at once.
                    Dim grey As Bitmap = CType(ToolStripRenderer.CreateDisabledImage(bmp), Bitmap)
                    bmp.Dispose()
                    bmp = grey
                End If
                If Icons3D Then
                    ' The greyed shadow is offset 2 pixels down and right and drawn first, so the
                    ' icon covers it.
                    Using shadow As Bitmap = CType(ToolStripRenderer.CreateDisabledImage(bmp), Bitmap)
                        g.DrawImage(shadow, New Rectangle(iconRect.X + 2, iconRect.Y + 2, iconRect.Width, iconRect.Height))
                    End Using
                End If
                g.DrawImage(bmp, iconRect)
                bmp.Dispose()
                ' The title starts 4 pixels right of the icon; with no icon or image it starts at
                ' x 4.
                x = iconRect.Right + 4
            End If

            ' Buttons
            Dim buttons = _ButtonRects()
            Dim titleRight As Integer = Me.Width - 4
            For Each kv In buttons
                ' titleRight ends 2 pixels left of the leftmost button; with only Close at 273 it
                ' is 271.
                titleRight = Math.Min(titleRight, kv.Value.Left - 2)
                Dim hot As Boolean = (kv.Key = _MouseOverButton)
                If hot Then
                    ' The hot square gets white at a third of the control alpha, e.g. 85 for 255.
                    Using br As New SolidBrush(Color.FromArgb(controlsAlpha \ 3, Color.White))
                        g.FillRectangle(br, kv.Value)
                    End Using
                End If
                Dim glyph As String = ""
                Select Case kv.Key
                    Case TitleButton_Enum.Close : glyph = "x"
                    Case TitleButton_Enum.Maximize : glyph = "o"
                    Case TitleButton_Enum.Minimize : glyph = "_"
                    Case TitleButton_Enum.Shade : glyph = "^"
                    Case TitleButton_Enum.WindowMenu : glyph = "="
                End Select
                Dim fc As Color = Color.FromArgb(controlsAlpha, If(hot, Color.DarkRed, _TitleForeColor))
                ' A disabled maximise glyph is drawn in GrayText, which ignores the control alpha.
                If kv.Key = TitleButton_Enum.Maximize AndAlso Not MaxButtonEnabled Then fc = SystemColors.GrayText
                TextRenderer.DrawText(g, glyph, Me.TitleFont, kv.Value, fc, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPadding)
            Next

            ' Title
            Dim f As Font = Me.TitleFont
            Dim ownFont As Font = Nothing
            If DynamicTitleSize Then
                ' The font is sized in pixels to 55% of the height, at least 6; a 27-pixel title
                ' gets about 14.85.
                ownFont = New Font(f.FontFamily, Math.Max(6.0!, Me.Height * 0.55!), f.Style, GraphicsUnit.Pixel)
                f = ownFont
            End If
            ' Width is clamped at zero, because buttons can reach past the icon on a narrow title.
            Dim titleRect As New Rectangle(x, 0, Math.Max(0, titleRight - x), Me.Height)
            ' The title is not dimmed by the alpha settings. Text too long for the space is cut
            ' with an ellipsis.
            TextRenderer.DrawText(g, _DisplayTitle(), f, titleRect, _TitleForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
            ' Only the font made here is disposed; TitleFont belongs to the caller or the control.
            If ownFont IsNot Nothing Then ownFont.Dispose()
        Catch ex As Exception
            ReportError(ex, "DLWindowTitle.OnPaint")
        End Try
    End Sub

#End Region

End Class
