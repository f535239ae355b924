''' <summary>
''' Window hosting a ucRepositoryAddGroup. The control closes the window itself after a save,
''' Cancel or Escape.
''' </summary>
Public Class frmRepositoryAddGroupHost

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

End Class
