' Stand-in for the ARControlsWrapper library (GradientPanelWrapper): only the members that the
' Back end designers set. Written from those callers; it paints a gradient with a caption.
Imports System.Drawing
Imports System.Windows.Forms

Namespace ARControlsWrapper

    ''' <summary>
    ''' A gradient panel painted with the opacity Alpha (0-255) and with Caption written in its
    ''' top-left corner.
    ''' </summary>
    Public Class GradientPanelWrapper
        Inherits Ascend.Windows.Forms.GradientPanel

        Private _Alpha As Integer = 255
        Private _Caption As String = ""

        Public Property Alpha As Integer
            Get
                Return _Alpha
            End Get
            Set(value As Integer)
                _Alpha = Math.Max(0, Math.Min(255, value))
                Me.Invalidate()
            End Set
        End Property

        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = value
                Me.Invalidate()
            End Set
        End Property

        Protected Overrides ReadOnly Property PaintAlpha As Integer
            Get
                Return _Alpha
            End Get
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not String.IsNullOrEmpty(_Caption) Then
                TextRenderer.DrawText(e.Graphics, _Caption, Me.Font, New Point(4, 2), Me.ForeColor)
            End If
        End Sub
    End Class

End Namespace
