''' <summary>
''' Window hosting a ucServerInfo for one repository server. The control reads the server when it
''' loads, so its sqlControl and logicalServerName are set before Show.
''' </summary>
Public Class frmRepositoryServerInfo

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

End Class
