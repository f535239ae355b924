Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' A gradient button that fades between AlphaMin (idle) and AlphaMax (mouse over). A left click
''' raises ButtonClick once; holding the left button down raises ButtonLongPress instead.
''' </summary>
Public Class DLAlphaButton
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    ''' <summary>
    ''' Raised from _DoClick for mouse releases, Enter/Space and mnemonics. Keyboard clicks carry a
    ''' synthetic left-button argument at the button's centre.
    ''' </summary>
    Public Event ButtonClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    ''' <summary>
    ''' Raised at most once per press, by _LongPressTimer. The release after it raises no
    ''' ButtonClick.
    ''' </summary>
    Public Event ButtonLongPress(ByVal sender As Object)

    ''' <summary> Milliseconds the left button must stay down to count as a long press </summary>
    Private Const LongPressMilliseconds As Integer = 700

    ''' <summary>
    ''' Drives the alpha fade. It runs only while the current alpha differs from the target, or
    ''' continuously in flash mode.
    ''' </summary>
    Private WithEvents _AnimationTimer As New Timer
    Private WithEvents _LongPressTimer As New Timer
    Private _ToolTip As New ToolTip

    ''' <summary>
    ''' The current drawn opacity, 0 to 255, moved toward _TargetAlpha by the animation timer. It
    ''' starts at 255, the default AlphaMin.
    ''' </summary>
    Private _CurrentAlpha As Integer = 255
    ''' <summary>
    ''' The direction of a flash pulse, flipped each time the current alpha reaches its flash
    ''' target.
    ''' </summary>
    Private _FlashUp As Boolean
    Private _MouseOver As Boolean
    Private _MouseDown As Boolean
    ''' <summary>
    ''' Set when a long press fires and cleared on the next left press; OnMouseUp checks it to drop
    ''' the click.
    ''' </summary>
    Private _LongPressRaised As Boolean
    ''' <summary>
    ''' The active state toggled by ActiveOnClick; while set, OnPaint uses the active gradient.
    ''' </summary>
    Private _IsActive As Boolean

    ''' <summary>
    ''' Color.Empty means "not set"; OnPaint then falls back to the normal or highlight colours.
    ''' </summary>
    Private _ActiveGradientHighColor As Color = Color.Empty
    Private _ActiveGradientLowColor As Color = Color.Empty
    Private _AlphaMax As Byte = 255
    Private _AlphaMin As Byte = 255
    Private _AlphaToolTip As String
    Private _AntiAlias As Boolean = True
    Private _BorderColor As New Ascend.BorderColor(SystemColors.ActiveCaption)
    Private _ButtonBorder As New Ascend.Border(1)
    Private _ButtonFont As Font
    Private _ButtonForeColor As Color = Color.Black
    Private _ButtonForeColorHigh As Color = Color.Empty
    Private _Caption As String = ""
    Private _CornerRadius As New Ascend.CornerRadius(8)
    Private _dynamicFontSize As Boolean
    Private _FlashAlphaAnimation As Boolean
    Private _GradientHighColor As Color = Color.White
    Private _GradientLowColor As Color = Color.Silver
    Private _GradientMode As LinearGradientMode = LinearGradientMode.Vertical
    Private _HighColorLumiance As Single = 1.4!
    Private _LowColorLuminance As Single = 1.3!
    Private _HighlightBorder As Boolean
    Private _HighlightGradientHighColor As Color = Color.Empty
    Private _HighlightGradientLowColor As Color = Color.Empty
    Private _Image As Image
    Private _ImageAlign As ContentAlignment = ContentAlignment.MiddleLeft
    Private _ImageHighlight As Image
    Private _ImageMakeHighlightBright As Boolean
    Private _RenderMode As Ascend.Windows.Forms.RenderMode = Ascend.Windows.Forms.RenderMode.Normal
    Private _ShowBorderOnHighlight As Boolean
    Private _TextAlign As ContentAlignment = ContentAlignment.MiddleCenter

#End Region

    Public Sub New()
        ' UserPaint with AllPaintingInWmPaint and OptimizedDoubleBuffer lets OnPaint draw
        ' everything without flicker. ResizeRedraw repaints on resize, and Selectable lets the
        ' control take focus for Enter, Space and the focus rectangle.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.Selectable, True)
        ' 30 ms ticks with the fixed 15-unit step move alpha from 0 to 255 in 17 ticks, about half
        ' a second.
        _AnimationTimer.Interval = 30
        _LongPressTimer.Interval = LongPressMilliseconds
        Me.Size = New Size(120, 30)
    End Sub

#Region "Properties"

    ''' <summary> Gradient shown while the button is pressed, or stays active (ActiveOnClick) </summary>
    Public Property ActiveGradientHighColor As Color
        Get
            Return _ActiveGradientHighColor
        End Get
        Set(value As Color)
            _ActiveGradientHighColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property ActiveGradientLowColor As Color
        Get
            Return _ActiveGradientLowColor
        End Get
        Set(value As Color)
            _ActiveGradientLowColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: each click toggles the button between its normal and active colours </summary>
    Public Property ActiveOnClick As Boolean

    ''' <summary> Opacity while the mouse is over the button </summary>
    Public Property AlphaMax As Byte
        Get
            Return _AlphaMax
        End Get
        Set(value As Byte)
            _AlphaMax = value
            ' A new maximum changes the target when the mouse is over the button or during a
            ' flash, so the animation is restarted to move toward it.
            _StartAnimation()
        End Set
    End Property

    ''' <summary> Opacity while the mouse is elsewhere </summary>
    Public Property AlphaMin As Byte
        Get
            Return _AlphaMin
        End Get
        Set(value As Byte)
            _AlphaMin = value
            ' At rest and not flashing, the new minimum is the target itself, so the alpha jumps
            ' to it at once rather than fading.
            If Not _MouseOver AndAlso Not _FlashAlphaAnimation Then
                _CurrentAlpha = value
                Me.Invalidate()
            End If
            _StartAnimation()
        End Set
    End Property

    ''' <summary> Tooltip shown while the mouse rests on the button </summary>
    Public Property AlphaToolTip As String
        Get
            Return _AlphaToolTip
        End Get
        Set(value As String)
            _AlphaToolTip = value
            ' The tooltip text is replaced on every set; an empty or Nothing value leaves no
            ' tooltip.
            _ToolTip.SetToolTip(Me, value)
        End Set
    End Property

    Public Property AntiAlias As Boolean
        Get
            Return _AntiAlias
        End Get
        Set(value As Boolean)
            _AntiAlias = value
            Me.Invalidate()
        End Set
    End Property

    Public Property BorderColor As Ascend.BorderColor
        Get
            Return _BorderColor
        End Get
        Set(value As Ascend.BorderColor)
            _BorderColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Border width; 0 draws no border </summary>
    Public Property ButtonBorder As Ascend.Border
        Get
            Return _ButtonBorder
        End Get
        Set(value As Ascend.Border)
            _ButtonBorder = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Font of the caption; the control's Font when not set </summary>
    Public Property ButtonFont As Font
        Get
            ' The getter never returns Nothing: without an own font it reports the control's Font.
            If _ButtonFont Is Nothing Then Return Me.Font
            Return _ButtonFont
        End Get
        Set(value As Font)
            _ButtonFont = value
            Me.Invalidate()
        End Set
    End Property

    Public Property ButtonForeColor As Color
        Get
            Return _ButtonForeColor
        End Get
        Set(value As Color)
            _ButtonForeColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Caption colour while the mouse is over the button </summary>
    Public Property ButtonForeColorHigh As Color
        Get
            Return _ButtonForeColorHigh
        End Get
        Set(value As Color)
            _ButtonForeColorHigh = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Text of the button; an ampersand marks the mnemonic, "&amp;&amp;" is an ampersand </summary>
    Public Property Caption As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            _Caption = value
            Me.Invalidate()
        End Set
    End Property

    Public Property CornerRadius As Ascend.CornerRadius
        Get
            Return _CornerRadius
        End Get
        Set(value As Ascend.CornerRadius)
            _CornerRadius = value
            Me.Invalidate()
        End Set
    End Property

    Public Property debugReset As Boolean

    ''' <summary> When not None, a click sets this result on the parent form, as a Button does </summary>
    Public Property DialogResult As DialogResult = DialogResult.None

    ''' <summary> True: the caption font grows or shrinks with the button's height </summary>
    Public Property dynamicFontSize As Boolean
        Get
            Return _dynamicFontSize
        End Get
        Set(value As Boolean)
            _dynamicFontSize = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: Enter (and Space) on the focused button act as a left click </summary>
    Public Property EnterActsLikeLeftClick As Boolean = True

    ''' <summary> True: the opacity pulses between AlphaMin and AlphaMax to draw attention </summary>
    Public Property FlashAlphaAnimation As Boolean
        Get
            Return _FlashAlphaAnimation
        End Get
        Set(value As Boolean)
            _FlashAlphaAnimation = value
            _StartAnimation()
        End Set
    End Property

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

    Public Property GradientMode As LinearGradientMode
        Get
            Return _GradientMode
        End Get
        Set(value As LinearGradientMode)
            _GradientMode = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Brightness factor of the high colour while the mouse is over the button, used when no
    ''' highlight colours are set.
    ''' </summary>
    Public Property HighColorLumiance As Single
        Get
            Return _HighColorLumiance
        End Get
        Set(value As Single)
            _HighColorLumiance = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Brightness factor of the low colour while the mouse is over the button </summary>
    Public Property LowColorLuminance As Single
        Get
            Return _LowColorLuminance
        End Get
        Set(value As Single)
            _LowColorLuminance = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: the border is drawn in the highlight colour while the mouse is over the button </summary>
    Public Property HighlightBorder As Boolean
        Get
            Return _HighlightBorder
        End Get
        Set(value As Boolean)
            _HighlightBorder = value
            Me.Invalidate()
        End Set
    End Property

    Public Property HighlightGradientHighColor As Color
        Get
            Return _HighlightGradientHighColor
        End Get
        Set(value As Color)
            _HighlightGradientHighColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property HighlightGradientLowColor As Color
        Get
            Return _HighlightGradientLowColor
        End Get
        Set(value As Color)
            _HighlightGradientLowColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property Image As Image
        Get
            Return _Image
        End Get
        Set(value As Image)
            _Image = value
            Me.Invalidate()
        End Set
    End Property

    Public Property ImageAlign As ContentAlignment
        Get
            Return _ImageAlign
        End Get
        Set(value As ContentAlignment)
            _ImageAlign = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> Image shown instead of Image while the mouse is over the button </summary>
    Public Property ImageHighlight As Image
        Get
            Return _ImageHighlight
        End Get
        Set(value As Image)
            _ImageHighlight = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: with no ImageHighlight, Image is drawn brighter while the mouse is over the button </summary>
    Public Property ImageMakeHighlightBright As Boolean
        Get
            Return _ImageMakeHighlightBright
        End Get
        Set(value As Boolean)
            _ImageMakeHighlightBright = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: the opacity fades between AlphaMin and AlphaMax; False: it jumps </summary>
    Public Property IsAlphaAnimationEnabled As Boolean = True

    ''' <summary> True: the gradient changes to the highlight colours while the mouse is over the button </summary>
    Public Property IsColorAnimationEnabled As Boolean = True

    ''' <summary> True: each fade step is a quarter of the remaining distance; False: fixed steps </summary>
    Public Property IsDynamicAnimationStep As Boolean

    Public Property RenderMode As Ascend.Windows.Forms.RenderMode
        Get
            Return _RenderMode
        End Get
        Set(value As Ascend.Windows.Forms.RenderMode)
            _RenderMode = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> True: the border is drawn only while the mouse is over the button </summary>
    Public Property ShowBorderOnHighlight As Boolean
        Get
            Return _ShowBorderOnHighlight
        End Get
        Set(value As Boolean)
            _ShowBorderOnHighlight = value
            Me.Invalidate()
        End Set
    End Property

    Public Property TextAlign As ContentAlignment
        Get
            Return _TextAlign
        End Get
        Set(value As ContentAlignment)
            _TextAlign = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Shows menu at position (client coordinates) when given; otherwise under the button when
    ''' showBelowButton is True, or at the mouse pointer.
    ''' </summary>
    Public Sub ShowContextMenu(ByVal menu As ContextMenuStrip, ByVal position As Point?, ByVal showBelowButton As Boolean)
        Try
            ' A Nothing menu is a no-op, and the Catch reports other failures rather than throwing
            ' them to the caller.
            If menu Is Nothing Then Exit Sub
            If position.HasValue Then
                menu.Show(Me, position.Value)
            ElseIf showBelowButton Then
                menu.Show(Me, New Point(0, Me.Height))
            Else
                ' The mouse position is in screen coordinates, while Show(control, point) takes
                ' client coordinates, so it is converted first.
                menu.Show(Me, Me.PointToClient(Control.MousePosition))
            End If
        Catch ex As Exception
            ReportError(ex, "DLAlphaButton.ShowContextMenu")
        End Try
    End Sub

    ''' <summary>
    ''' Raises ButtonClick once, and applies DialogResult and ActiveOnClick.
    ''' </summary>
    Private Sub _DoClick(ByVal e As MouseEventArgs)
        Try
            If ActiveOnClick Then
                ' The state is toggled before ButtonClick is raised, and Invalidate repaints in
                ' the active or normal gradient.
                _IsActive = Not _IsActive
                Me.Invalidate()
            End If
            ' Handlers run before DialogResult is copied to the form, so they finish before a
            ' modal form closes.
            RaiseEvent ButtonClick(Me, e)
            ' Without a parent form, or with DialogResult None, nothing is set on a form.
            If Me.DialogResult <> DialogResult.None AndAlso Me.FindForm() IsNot Nothing Then
                Me.FindForm().DialogResult = Me.DialogResult
            End If
        Catch ex As Exception
            ReportError(ex, "DLAlphaButton.ButtonClick")
        End Try
    End Sub

    Private Sub _StartAnimation()
        ' Before the handle exists there is nothing to animate, so the alpha is set straight to
        ' its target. A flash request still goes on to start the timer.
        If Not Me.IsHandleCreated AndAlso Not _FlashAlphaAnimation Then
            _CurrentAlpha = _TargetAlpha()
            Exit Sub
        End If
        ' With fading off and no flash the alpha jumps to the target; otherwise the timer moves it
        ' step by step.
        If IsAlphaAnimationEnabled OrElse _FlashAlphaAnimation Then
            _AnimationTimer.Enabled = True
        Else
            _CurrentAlpha = _TargetAlpha()
            Me.Invalidate()
        End If
    End Sub

    Private Function _TargetAlpha() As Integer
        If _FlashAlphaAnimation Then
            ' The low end of a flash is the smaller of AlphaMin and a third of AlphaMax. Example:
            ' AlphaMin 255 and AlphaMax 255 pulse between 255 and 85; AlphaMin 50 pulses between
            ' 255 and 50.
            If _FlashUp Then Return _AlphaMax Else Return Math.Min(CInt(_AlphaMin), CInt(_AlphaMax) \ 3)
        End If
        ' A disabled button stays at AlphaMin even under the mouse.
        If _MouseOver AndAlso Me.Enabled Then Return _AlphaMax
        Return _AlphaMin
    End Function

    Private Sub _AnimationTimer_Tick(sender As Object, e As EventArgs) Handles _AnimationTimer.Tick
        Dim target As Integer = _TargetAlpha()
        Dim diff As Integer = target - _CurrentAlpha
        ' On reaching the target, a flash reverses direction on the next tick, while a normal fade
        ' stops the timer until _StartAnimation is called again.
        If diff = 0 Then
            If _FlashAlphaAnimation Then
                _FlashUp = Not _FlashUp
            Else
                _AnimationTimer.Enabled = False
            End If
            Exit Sub
        End If
        Dim stepSize As Integer
        If IsDynamicAnimationStep Then
            ' A dynamic step is a quarter of the remaining distance, at least 1, so the fade slows
            ' as it nears the target. Example: 55 to 255 steps to 105, then 142, and so on.
            stepSize = Math.Max(1, Math.Abs(diff) \ 4)
        Else
            stepSize = 15
        End If
        ' When the remaining distance is at most one step the alpha snaps to the target, so it
        ' never overshoots and the diff = 0 case is always reached.
        If Math.Abs(diff) <= stepSize Then
            _CurrentAlpha = target
        Else
            _CurrentAlpha += Math.Sign(diff) * stepSize
        End If
        Me.Invalidate()
    End Sub

    Private Sub _LongPressTimer_Tick(sender As Object, e As EventArgs) Handles _LongPressTimer.Tick
        ' The timer is one-shot; a press fires at most one long press.
        _LongPressTimer.Enabled = False
        ' A release before the interval ends already stopped the timer, so this check covers a
        ' tick that arrives anyway.
        If _MouseDown Then
            _LongPressRaised = True
            RaiseEvent ButtonLongPress(Me)
        End If
    End Sub

#End Region

#Region "Mouse and keyboard"

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        ' _StartAnimation runs after the flag change, so the fade heads toward the new target,
        ' AlphaMax on enter.
        _MouseOver = True
        _StartAnimation()
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        _MouseOver = False
        _StartAnimation()
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            _MouseDown = True
            _LongPressRaised = False
            ' Disabling and re-enabling restarts the 700 ms countdown from this press.
            _LongPressTimer.Enabled = False
            _LongPressTimer.Enabled = True
            ' Focusing on press lets Enter, Space and the focus rectangle follow the mouse.
            If Me.CanFocus Then Me.Focus()
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' The _MouseDown check ignores a release with no left press on this control before it.
        If e.Button = MouseButtons.Left AndAlso _MouseDown Then
            _MouseDown = False
            _LongPressTimer.Enabled = False
            Me.Invalidate()
            ' A release outside the button, or after a long press, is not a click.
            If Not _LongPressRaised AndAlso Me.ClientRectangle.Contains(e.Location) Then
                _DoClick(e)
            End If
        End If
    End Sub

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        ' Returning True for Enter and Space keeps them from being used by the form's own key
        ' handling, so they reach OnKeyDown.
        If keyData = Keys.Enter OrElse keyData = Keys.Space Then Return True
        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' The base call raises KeyDown first, so a handler that sets Handled cancels the click.
        If EnterActsLikeLeftClick AndAlso Not e.Handled AndAlso (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space) Then
            e.Handled = True
            ' The synthetic event places a single left click at the button's centre, as a mouse
            ' click there would.
            _DoClick(New MouseEventArgs(MouseButtons.Left, 1, Me.Width \ 2, Me.Height \ 2, 0))
        End If
    End Sub

    Protected Overrides Function ProcessMnemonic(charCode As Char) As Boolean
        ' IsMnemonic checks the character after an ampersand in the caption. Example: Caption
        ' "&Save" clicks on S, and "&&" marks no mnemonic. Hidden or disabled buttons pass the key
        ' on.
        If Me.Enabled AndAlso Me.Visible AndAlso Control.IsMnemonic(charCode, _Caption) Then
            _DoClick(New MouseEventArgs(MouseButtons.Left, 1, Me.Width \ 2, Me.Height \ 2, 0))
            Return True
        End If
        Return MyBase.ProcessMnemonic(charCode)
    End Function

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' Enabled changes the target, since a disabled button goes to AlphaMin, so the fade is
        ' restarted.
        _StartAnimation()
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        ' Repainting on focus changes adds or removes the focus rectangle drawn at the end of
        ' OnPaint.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        Me.Invalidate()
    End Sub

#End Region

#Region "Painting"

    Private Shared Function _Brighter(ByVal c As Color, ByVal factor As Single) As Color
        ' Each channel is scaled and capped at 255, and alpha is kept. Example: (200, 100, 50) at
        ' 1.4 gives (255, 140, 70).
        Return Color.FromArgb(c.A, Math.Min(255, CInt(c.R * factor)), Math.Min(255, CInt(c.G * factor)), Math.Min(255, CInt(c.B * factor)))
    End Function

    Private Shared Function _WithAlpha(ByVal c As Color, ByVal alpha As Integer) As Color
        ' The colour's own alpha is scaled by alpha/255 with integer division. Example: A 255 at
        ' 128 gives 128; A 128 at 128 gives 64.
        Return Color.FromArgb(CInt(c.A) * alpha \ 255, c.R, c.G, c.B)
    End Function

    Private Shared Function _Aligned(ByVal box As Rectangle, ByVal sz As Size, ByVal align As ContentAlignment) As Rectangle
        ' Left and Top are the defaults that the two Select blocks override. Example: box (4, 2,
        ' 112×26) with a 16×16 image at MiddleLeft gives (4, 7).
        Dim x As Integer = box.Left
        Dim y As Integer = box.Top
        Select Case align
            Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                x = box.Left + (box.Width - sz.Width) \ 2
            Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                x = box.Right - sz.Width
        End Select
        Select Case align
            Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                y = box.Top + (box.Height - sz.Height) \ 2
            Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                y = box.Bottom - sz.Height
        End Select
        Return New Rectangle(New Point(x, y), sz)
    End Function

    Private Shared Function _ToTextFlags(ByVal align As ContentAlignment) As TextFormatFlags
        ' Captions are always one line, cut with an ellipsis when too long; alignment flags are
        ' added to this base.
        Dim f As TextFormatFlags = TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
        Select Case align
            Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                f = f Or TextFormatFlags.HorizontalCenter
            Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                f = f Or TextFormatFlags.Right
        End Select
        Select Case align
            Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                f = f Or TextFormatFlags.VerticalCenter
            Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                f = f Or TextFormatFlags.Bottom
        End Select
        Return f
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Try
            Dim g As Graphics = e.Graphics
            If _AntiAlias Then g.SmoothingMode = SmoothingMode.AntiAlias
            ' One pixel is taken off each size so the border path stays inside the control's
            ' pixels.
            Dim rect As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            ' A control 1 pixel wide or high has no area to paint.
            If rect.Width <= 0 OrElse rect.Height <= 0 Then Exit Sub
            Dim highlighted As Boolean = _MouseOver AndAlso Me.Enabled
            Dim alpha As Integer = _CurrentAlpha
            ' A disabled button is drawn at an opacity of no more than 120.
            If Not Me.Enabled Then alpha = Math.Min(alpha, 120)

            ' Gradient colours: pressed or active, then mouse over, then normal.
            Dim hi As Color = _GradientHighColor
            Dim lo As Color = _GradientLowColor
            ' Pressed or active wins over mouse-over. The active colours apply only when the high
            ' one is set; an unset low one falls back to the normal low colour.
            If (_MouseDown OrElse _IsActive) AndAlso Not _ActiveGradientHighColor.IsEmpty Then
                hi = _ActiveGradientHighColor
                lo = If(_ActiveGradientLowColor.IsEmpty, _GradientLowColor, _ActiveGradientLowColor)
            ElseIf highlighted AndAlso IsColorAnimationEnabled Then
                ' If either highlight colour is set, only the set ones replace the normal colours;
                ' with neither set, both normal colours are brightened.
                If Not _HighlightGradientHighColor.IsEmpty OrElse Not _HighlightGradientLowColor.IsEmpty Then
                    hi = If(_HighlightGradientHighColor.IsEmpty, hi, _HighlightGradientHighColor)
                    lo = If(_HighlightGradientLowColor.IsEmpty, lo, _HighlightGradientLowColor)
                Else
                    hi = _Brighter(hi, _HighColorLumiance)
                    lo = _Brighter(lo, _LowColorLuminance)
                End If
            End If

            ' A Nothing CornerRadius is replaced by one of 0.
            Dim radius As Ascend.CornerRadius = If(_CornerRadius, New Ascend.CornerRadius(0))
            Using path As GraphicsPath = radius.GetPath(rect)
                ' The brush covers the full control, one pixel larger than the path, and both
                ' colours carry the current alpha.
                Using br As New LinearGradientBrush(New Rectangle(0, 0, Me.Width, Me.Height), _WithAlpha(hi, alpha), _WithAlpha(lo, alpha), _GradientMode)
                    g.FillPath(br, path)
                End Using
                ' The gloss is drawn over the gradient one pixel in from the edges, with the same
                ' alpha.
                Ascend.Windows.Forms.GradientPanel.PaintGloss(g, New Rectangle(1, 1, Me.Width - 2, Me.Height - 2), _RenderMode, alpha)

                ' Border: hidden until highlighted when ShowBorderOnHighlight is set.
                Dim borderWidth As Integer = If(_ButtonBorder Is Nothing, 0, CInt(_ButtonBorder.Width))
                If borderWidth > 0 AndAlso (Not _ShowBorderOnHighlight OrElse highlighted) Then
                    Dim bc As Color = If(_BorderColor Is Nothing, SystemColors.ActiveCaption, _BorderColor.Color)
                    ' A highlighted border uses the highlight low colour, or
                    ' SystemColors.Highlight when that is not set.
                    If highlighted AndAlso _HighlightBorder Then bc = If(_HighlightGradientLowColor.IsEmpty, SystemColors.Highlight, _HighlightGradientLowColor)
                    Using pen As New Pen(_WithAlpha(bc, alpha), borderWidth)
                        g.DrawPath(pen, path)
                    End Using
                End If
            End Using

            ' Image
            Dim inner As Rectangle = Rectangle.Inflate(New Rectangle(0, 0, Me.Width, Me.Height), -4, -2)
            Dim img As Image = _Image
            Dim bright As Boolean = False
            If highlighted AndAlso _ImageHighlight IsNot Nothing Then
                img = _ImageHighlight
            ElseIf highlighted AndAlso _ImageMakeHighlightBright Then
                bright = True
            End If
            If img IsNot Nothing Then
                Dim sz As Size = img.Size
                ' Only images taller than the inner box are scaled, keeping the aspect ratio;
                ' smaller images keep their size. Example: 48×32 into a height of 26 gives 39×26.
                If sz.Height > inner.Height AndAlso sz.Height > 0 Then
                    sz = New Size(Math.Max(1, sz.Width * inner.Height \ sz.Height), inner.Height)
                End If
                Dim imgRect As Rectangle = _Aligned(inner, sz, _ImageAlign)
                Dim factor As Single = If(bright, 1.3!, 1.0!)
                ' The diagonal multiplies red, green and blue by 1.3 when brightening, and the
                ' alpha by the current opacity.
                Dim cm As New ColorMatrix(New Single()() {
                    New Single() {factor, 0, 0, 0, 0},
                    New Single() {0, factor, 0, 0, 0},
                    New Single() {0, 0, factor, 0, 0},
                    New Single() {0, 0, 0, alpha / 255.0!, 0},
                    New Single() {0, 0, 0, 0, 1}})
                Using ia As New ImageAttributes()
                    ia.SetColorMatrix(cm)
                    g.DrawImage(img, imgRect, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
                End Using
            End If

            ' Caption
            If Not String.IsNullOrEmpty(_Caption) Then
                Dim f As Font = Me.ButtonFont
                Dim ownFont As Font = Nothing
                If _dynamicFontSize Then
                    ' A dynamic font is 40 % of the height in pixels, at least 6. Example: a
                    ' 30-pixel button gets a 12-pixel font.
                    ownFont = New Font(f.FontFamily, Math.Max(6.0!, Me.Height * 0.4!), f.Style, GraphicsUnit.Pixel)
                    f = ownFont
                End If
                Dim fc As Color = _ButtonForeColor
                If highlighted AndAlso Not _ButtonForeColorHigh.IsEmpty Then fc = _ButtonForeColorHigh
                ' Disabled overrides both caption colours with SystemColors.GrayText.
                If Not Me.Enabled Then fc = SystemColors.GrayText
                ' The caption's opacity is at least 160, so text stays visible when the button is
                ' faded low.
                TextRenderer.DrawText(g, _Caption, f, inner, _WithAlpha(fc, Math.Max(alpha, 160)), _ToTextFlags(_TextAlign))
                ' Only the font created here is disposed; ButtonFont belongs to the caller or is
                ' the control's Font.
                If ownFont IsNot Nothing Then ownFont.Dispose()
            End If

            ' The focus rectangle is drawn only when the control has focus and the system is
            ' showing focus cues.
            If Me.Focused AndAlso Me.ShowFocusCues Then
                ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(New Rectangle(0, 0, Me.Width, Me.Height), -3, -3))
            End If
        Catch ex As Exception
            ' Errors during painting are reported rather than thrown.
            ReportError(ex, "DLAlphaButton.OnPaint")
        End Try
    End Sub

#End Region

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing Then
                ' The timers and the tooltip are owned by this control, so they are disposed with
                ' it. Finally makes sure the base disposal runs even if one of them throws.
                _AnimationTimer.Dispose()
                _LongPressTimer.Dispose()
                _ToolTip.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
