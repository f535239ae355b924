' Stand-in for the MRG.Controls.UI LoadingCircle control: only the members that the Back end
' designers and code call. Written from those callers; it draws spokes and spins them on a timer.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace MRG.Controls.UI

    ''' <summary>
    ''' A busy indicator: spokes between InnerCircleRadius and OuterCircleRadius around the centre,
    ''' one of them dark and the others fading, stepping round every RotationSpeed milliseconds
    ''' while Active.
    ''' </summary>
    Public Class LoadingCircle
        Inherits System.Windows.Forms.Control

        Public Enum StylePresets
            Custom = 0
        End Enum

        Private Const NumberOfSpokes As Integer = 12
        Private WithEvents _Timer As New Timer()
        Private _Position As Integer
        Private _InnerCircleRadius As Integer = 8
        Private _OuterCircleRadius As Integer = 10
        Private _SpokeThickness As Integer = 4
        Private _Active As Boolean

        Public Property StylePreset As StylePresets = StylePresets.Custom

        Public Sub New()
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
            _Timer.Interval = 100
        End Sub

        Public Property InnerCircleRadius As Integer
            Get
                Return _InnerCircleRadius
            End Get
            Set(value As Integer)
                _InnerCircleRadius = value
                Me.Invalidate()
            End Set
        End Property

        Public Property OuterCircleRadius As Integer
            Get
                Return _OuterCircleRadius
            End Get
            Set(value As Integer)
                _OuterCircleRadius = value
                Me.Invalidate()
            End Set
        End Property

        Public Property SpokeThickness As Integer
            Get
                Return _SpokeThickness
            End Get
            Set(value As Integer)
                _SpokeThickness = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Milliseconds between two steps of the rotation.
        ''' </summary>
        Public Property RotationSpeed As Integer
            Get
                Return _Timer.Interval
            End Get
            Set(value As Integer)
                If value > 0 Then _Timer.Interval = value
            End Set
        End Property

        ''' <summary>
        ''' True spins the circle; False stops it where it is.
        ''' </summary>
        Public Property Active As Boolean
            Get
                Return _Active
            End Get
            Set(value As Boolean)
                _Active = value
                _Timer.Enabled = value
                Me.Invalidate()
            End Set
        End Property

        Private Sub _Timer_Tick(sender As Object, e As EventArgs) Handles _Timer.Tick
            _Position = (_Position + 1) Mod NumberOfSpokes
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Dim centre As New PointF(Me.Width / 2.0F, Me.Height / 2.0F)
            For i As Integer = 0 To NumberOfSpokes - 1
                ' The spoke at _Position is darkest; the ones behind it fade out.
                Dim age As Integer = (_Position - i + NumberOfSpokes) Mod NumberOfSpokes
                Dim alpha As Integer = 255 - age * (200 \ NumberOfSpokes)
                Dim angle As Double = i * 2 * Math.PI / NumberOfSpokes
                Dim p1 As New PointF(CSng(centre.X + _InnerCircleRadius * Math.Cos(angle)), CSng(centre.Y + _InnerCircleRadius * Math.Sin(angle)))
                Dim p2 As New PointF(CSng(centre.X + _OuterCircleRadius * Math.Cos(angle)), CSng(centre.Y + _OuterCircleRadius * Math.Sin(angle)))
                Using pen As New Pen(Color.FromArgb(alpha, Me.ForeColor), _SpokeThickness)
                    pen.StartCap = LineCap.Round
                    pen.EndCap = LineCap.Round
                    e.Graphics.DrawLine(pen, p1, p2)
                End Using
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _Timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
