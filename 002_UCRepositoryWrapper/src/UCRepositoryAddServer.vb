Imports UCRepositoryWrapper.GalteZa
Imports UCRepositoryWrapper.GalteZa.Interfaces

''' <summary>
''' Set RepositoryCollection to your collection (see the Repository Collection, Subsystem and Datastore classes).
''' Set EditExistingServerName or EditExistingServerAddress
''' to the server being edited. If these values are not set, then the fields are populated with default data.
''' </summary>
Public Class UCRepositoryAddServer

    Public Property RepositoryCollection As DLRepositoryCollection
    Public Property EditExistingServerName As String = Nothing
    Public Property EditExistingServerAddress As String = Nothing
    Public Property serverGuid As Guid

    Public Property enforceInsert As Boolean = False

    Private AlignDescriptionToServerName As Boolean = False

    Private Sub btnCancel_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.ButtonClick

        ' Disposing the hosting form closes the dialog. This assumes the control sits on a form.
        Me.ParentForm.Dispose()

    End Sub

    Private Sub btnTestConnection_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnTestConnection.ButtonClick

        Dim connectionStatus As GalteZa.SqlLib.Connection_Status_Enum = DlsqlAuthDialog1.ConnectionValidate()

    End Sub

    Private Function validateData() As Boolean

        ' Both the logical name and the server address must be non-empty. An entry that fails this
        ' is never passed to ServerSave.
        If txtServerName.Text = "" Or DlsqlAuthDialog1.cboServerName.Text = "" Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub saveAndClose()

        ' VB's And evaluates both sides, so validateData runs even without a repository. A blank
        ' name or address also ends here and shows the repository message.
        If Not RepositoryCollection Is Nothing And validateData() Then

            Dim fSuccess As Boolean = RepositoryCollection.ServerSave(txtServerName.Text, DlsqlAuthDialog1.ConnectionSettings, txtServerComments.Text, serverGuid, enforceInsert)

            If fSuccess Then
                Me.ParentForm.Dispose()
            Else
                MsgBox("Could not save", MsgBoxStyle.Critical)
            End If

        Else
            MsgBox("Could not connect to Repository", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub btnSaveAndClose_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveAndClose.ButtonClick
        saveAndClose()

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub LoadAndFillServerDetails()
        'Overide with existing details if editing/loading existing server
        If Not RepositoryCollection Is Nothing And (Not EditExistingServerName Is Nothing Or Not EditExistingServerAddress Is Nothing) Then

            Dim existingRepositoryserver As DLGlobalInterfaces.IRepositoryServer = RepositoryCollection.serverLoad(Nothing, EditExistingServerAddress, EditExistingServerName)

            Me.DlWindowTitle1.Title = "Edit Server Properties"
            Me.txtServerName.Text = existingRepositoryserver.serverLogicalname
            Me.txtServerComments.Text = existingRepositoryserver.serverComments
            Me.DlsqlAuthDialog1.ConnectionSettings.Server_Address = existingRepositoryserver.serverAddress
            Me.DlsqlAuthDialog1.ConnectionSettings.Authentication_Type = existingRepositoryserver.AuthenticationType
            Me.DlsqlAuthDialog1.ConnectionSettings.Username = existingRepositoryserver.username
            Me.DlsqlAuthDialog1.ConnectionSettings.Password = existingRepositoryserver.password
            Me.DlsqlAuthDialog1.ConnectionSettings.Encrypt = existingRepositoryserver.Encrypt
            Me.DlsqlAuthDialog1.ConnectionSettings.Server_Type = existingRepositoryserver.serverType
            Me.DlsqlAuthDialog1.ConnectionSettings.Database = existingRepositoryserver.defaultDatabase
            ' When editing, this guid is passed to ServerSave. Otherwise it is whatever the caller
            ' set.
            Me.serverGuid = existingRepositoryserver.serverGuid
            ' This must come after all the settings assignments above, so the dialog's controls
            ' show the loaded values.
            Me.DlsqlAuthDialog1.ApplySettingsToUI()

            'Other parameters are defaulted.

        End If
    End Sub

    ''' <summary>
    ''' Escape and Alt+S only work while focus is on one of the controls listed here.
    ''' </summary>
    Private Sub GlobalKeyDownHandler(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, DlWindowTitle1.KeyDown, DlsqlAuthDialog1.KeyDown, txtServerName.KeyDown, btnTestConnection.KeyDown, txtServerComments.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.ParentForm.Dispose()
        End If

        If e.KeyCode = Keys.S And e.Alt = True Then
            saveAndClose()
        End If

    End Sub

    Private Sub UCRepositoryAddServer_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        'Overide with existing details if editing/loading existing server
        If Not RepositoryCollection Is Nothing And (Not EditExistingServerName Is Nothing Or Not EditExistingServerAddress Is Nothing) Then
            ' LoadAndFillServerDetails is public and repeats this check, so callers can also
            ' invoke it after Load.
            LoadAndFillServerDetails()

        End If
    End Sub


    Private Sub DlsqlAuthDialog1_Load(sender As Object, e As System.EventArgs) Handles DlsqlAuthDialog1.Load

    End Sub

    Private Sub DlsqlAuthDialog1_serverNameChanged(ByVal serverName As String) Handles DlsqlAuthDialog1.serverNameChanged
        'If the description is still the default value, update the LogicalName
        If txtServerName.Text = "NewServer0001" Then
            AlignDescriptionToServerName = True
        End If
        ' A logical name the user typed is kept: only typing sets Modified.
        If txtServerName.Modified Then AlignDescriptionToServerName = False
        'Check the server name we have been passed is not simply blank.
        If Not serverName = "" And AlignDescriptionToServerName Then
            txtServerName.Text = serverName
        End If

    End Sub
End Class
