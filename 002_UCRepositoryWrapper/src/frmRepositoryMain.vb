Imports UCRepositoryWrapper.GalteZa

''' <summary>
''' The repository window: a UCRepository filling the form. It passes on the repository's
''' RepositoryItemSelected, closes on the repository's close button, and fills the tree when first
''' shown (offering the configuration when the repository cannot be reached).
''' </summary>
Public Class frmRepositoryMain

    Public Event RepositoryItemSelected As UCRepository.RepositoryItemSelectedEventHandler

    ''' <summary>
    ''' The library logs to the host's logger. Unless the host has already given the library its
    ''' registry (New UCRepository(logger, reg), as the program's /connect does), the library's
    ''' settings are kept under the host's product key, so the repository configured here is the
    ''' one /connect reads.
    ''' </summary>
    Public Sub New(logger As DLLogger)
        If logger IsNot Nothing Then mdlMain.MyLogger = logger
        If mdlMain.Reg.AppName = "Shared" Then mdlMain.Reg = New DLRegistry With {.AppName = Application.ProductName, .LoggerObject = mdlMain.MyLogger}

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Private Sub frmRepositoryMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Me.Refresh()
            Me.UcRepository1.FillTree(showConfigIfNotConnected:=True)
        Catch ex As Exception
            ReportError(ex, "frmRepositoryMain_Shown")
        End Try
    End Sub

    Private Sub UcRepository1_RepositoryItemSelected(ItemType As DLRepositoryCollection.RepositoryType_Enum, ServerDetails As Interfaces.DLGlobalInterfaces.IRepositoryServer, GroupDetails As Interfaces.DLGlobalInterfaces.IRepositoryGroup) Handles UcRepository1.RepositoryItemSelected
        RaiseEvent RepositoryItemSelected(ItemType, ServerDetails, GroupDetails)
    End Sub

    Private Sub UcRepository1_Closed() Handles UcRepository1.Closed
        Me.Close()
    End Sub

End Class
