Namespace GalteZa.Effects
Public Class Glassify


    'DwmExtendFrameIntoClientArea function as declared in the Dwmapi.dll file
    <System.Runtime.InteropServices.DllImport("dwmapi.dll")> Public Shared Function DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, _
ByRef pMarinset As MARGINS) As Integer
    End Function

    'The structure which holds the dimensions of the window needed to be extended.
    Public Structure MARGINS
        Public cxLeftWidth As Integer
        Public cxRightWidth As Integer
        Public cyTopHeight As Integer
        Public cyButtomheight As Integer
    End Structure

    'Function that calls on the DwmExtendFrameIntoClientArea function as declared in the Dwmapi.dll file to add the effect
    Private Sub ExtendIntoClientArea(ByVal Area As MARGINS, ByVal OwnerForm As Form)
        ' Failures, such as dwmapi.dll being absent, are swallowed and Result is ignored, so the
        ' form keeps its normal frame.
        Try
            Dim OwnerFormHandle As IntPtr = OwnerForm.Handle
            Dim Result As Integer = DwmExtendFrameIntoClientArea(OwnerFormHandle, Area)
        Catch ex As Exception
        End Try
    End Sub

    'The sub called in your main code to start the effect.
    Public Sub GlassifyWindow(ByVal Top As Integer, ByVal Left As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal OwnerForm As Form)
        ' Each value is a margin in pixels from that edge. Width feeds the right margin and Height
        ' the bottom one.
        Dim Area As New MARGINS
        Area.cyTopHeight = Top
        Area.cyButtomheight = Height
        Area.cxLeftWidth = Left
        Area.cxRightWidth = Width
        ExtendIntoClientArea(Area, OwnerForm)
    End Sub

End Class
End Namespace
