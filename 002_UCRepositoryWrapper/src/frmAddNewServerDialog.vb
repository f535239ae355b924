''' <summary>
''' Dialog form for adding a server; it declares a Win32 window-rectangle lookup and disposes itself
''' from its cancel handler.
''' </summary>
Public Class frmAddNewServerDialog
    Public Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    Public Declare Function GetWindowRect Lib "user32.dll" (hwnd As Integer, ByRef lpRect As RECT) As Integer
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnCancel_ButtonClick(sender As Object, e As EventArgs)
        Me.Dispose()
    End Sub
End Class
