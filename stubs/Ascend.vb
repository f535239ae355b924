' Stand-in for the Ascend .NET controls library (Ascend, Ascend.Windows.Forms): only the types and
' members that the Back end designers and code call. Written from those callers; it paints plainly.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace Ascend

    ''' <summary>
    ''' The colour of a control's border.
    ''' </summary>
    Public Class BorderColor
        Public Property Color As Color

        Public Sub New(ByVal color As Color)
            Me.Color = color
        End Sub
    End Class

    ''' <summary>
    ''' The width, in pixels, of a control's border.
    ''' </summary>
    Public Class Border
        Public Property Width As Short

        Public Sub New(ByVal width As Short)
            Me.Width = width
        End Sub
    End Class

    ''' <summary>
    ''' The radius of each corner of a rounded rectangle. One value sets all four corners.
    ''' </summary>
    Public Class CornerRadius
        Public Property TopLeft As Integer
        Public Property TopRight As Integer
        Public Property BottomLeft As Integer
        Public Property BottomRight As Integer

        Public Sub New(ByVal all As Integer)
            Me.New(all, all, all, all)
        End Sub

        Public Sub New(ByVal topLeft As Integer, ByVal topRight As Integer, ByVal bottomLeft As Integer, ByVal bottomRight As Integer)
            Me.TopLeft = topLeft
            Me.TopRight = topRight
            Me.BottomLeft = bottomLeft
            Me.BottomRight = bottomRight
        End Sub

        ''' <summary>
        ''' The outline of rect with these corners. A radius is limited to half the shorter side.
        ''' </summary>
        Public Function GetPath(ByVal rect As Rectangle) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim maxR As Integer = Math.Max(0, Math.Min(rect.Width, rect.Height) \ 2)
            Dim tl As Integer = Math.Min(TopLeft, maxR)
            Dim tr As Integer = Math.Min(TopRight, maxR)
            Dim bl As Integer = Math.Min(BottomLeft, maxR)
            Dim br As Integer = Math.Min(BottomRight, maxR)
            If tl > 0 Then
                path.AddArc(rect.Left, rect.Top, tl * 2, tl * 2, 180, 90)
            Else
                path.AddLine(rect.Left, rect.Top, rect.Left, rect.Top)
            End If
            If tr > 0 Then
                path.AddArc(rect.Right - tr * 2, rect.Top, tr * 2, tr * 2, 270, 90)
            Else
                path.AddLine(rect.Right, rect.Top, rect.Right, rect.Top)
            End If
            If br > 0 Then
                path.AddArc(rect.Right - br * 2, rect.Bottom - br * 2, br * 2, br * 2, 0, 90)
            Else
                path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Bottom)
            End If
            If bl > 0 Then
                path.AddArc(rect.Left, rect.Bottom - bl * 2, bl * 2, bl * 2, 90, 90)
            Else
                path.AddLine(rect.Left, rect.Bottom, rect.Left, rect.Bottom)
            End If
            path.CloseFigure()
            Return path
        End Function
    End Class

End Namespace

Namespace Ascend.Windows.Forms

    ''' <summary>
    ''' How a gradient surface is finished: Normal is the plain gradient, Light and Medium add a
    ''' white gloss over the upper half, Medium the stronger one.
    ''' </summary>
    Public Enum RenderMode
        Normal = 0
        Light = 1
        Medium = 2
    End Enum

    ''' <summary>
    ''' A panel that paints a linear gradient from GradientHighColor to GradientLowColor.
    ''' </summary>
    Public Class GradientPanel
        Inherits System.Windows.Forms.Panel

        Private _GradientHighColor As Color = Color.White
        Private _GradientLowColor As Color = Color.Silver
        Private _GradientMode As LinearGradientMode = LinearGradientMode.Vertical
        Private _RenderMode As RenderMode = RenderMode.Normal
        Private _CornerRadius As CornerRadius = New CornerRadius(0)

        Public Sub New()
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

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

        Public Property RenderMode As RenderMode
            Get
                Return _RenderMode
            End Get
            Set(value As RenderMode)
                _RenderMode = value
                Me.Invalidate()
            End Set
        End Property

        Public Property CornerRadius As CornerRadius
            Get
                Return _CornerRadius
            End Get
            Set(value As CornerRadius)
                If value Is Nothing Then value = New CornerRadius(0)
                _CornerRadius = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The alpha (0-255) the gradient colours are painted with.
        ''' </summary>
        Protected Overridable ReadOnly Property PaintAlpha As Integer
            Get
                Return 255
            End Get
        End Property

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            MyBase.OnPaintBackground(e)
            Dim rect As Rectangle = Me.ClientRectangle
            If rect.Width <= 0 OrElse rect.Height <= 0 Then Exit Sub
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Dim alpha As Integer = Math.Max(0, Math.Min(255, PaintAlpha))
            Dim hi As Color = Color.FromArgb(alpha * _GradientHighColor.A \ 255, _GradientHighColor)
            Dim lo As Color = Color.FromArgb(alpha * _GradientLowColor.A \ 255, _GradientLowColor)
            Using path As GraphicsPath = _CornerRadius.GetPath(New Rectangle(0, 0, rect.Width - 1, rect.Height - 1))
                Using br As New LinearGradientBrush(rect, hi, lo, _GradientMode)
                    e.Graphics.FillPath(br, path)
                End Using
                PaintGloss(e.Graphics, rect, _RenderMode, alpha)
            End Using
        End Sub

        ''' <summary>
        ''' Paints the white gloss of the Light and Medium render modes over the upper half of rect.
        ''' </summary>
        Public Shared Sub PaintGloss(g As Graphics, rect As Rectangle, mode As RenderMode, Optional alpha As Integer = 255)
            Dim glossAlpha As Integer
            Select Case mode
                Case RenderMode.Light
                    glossAlpha = 40
                Case RenderMode.Medium
                    glossAlpha = 80
                Case Else
                    Exit Sub
            End Select
            glossAlpha = glossAlpha * alpha \ 255
            Dim upper As New Rectangle(rect.Left, rect.Top, rect.Width, Math.Max(1, rect.Height \ 2))
            Using br As New LinearGradientBrush(upper, Color.FromArgb(glossAlpha, Color.White), Color.FromArgb(glossAlpha \ 4, Color.White), LinearGradientMode.Vertical)
                g.FillRectangle(br, upper)
            End Using
        End Sub
    End Class

End Namespace
