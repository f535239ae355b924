''' <summary>
''' A user control that creates or renames a repository group. On load it fills the name box from
''' the group found by ExistingGroupGuid or ExistingGroupname. Saving passes the text and
''' ExistingGroupGuid to RepositoryCollection.groupSave and disposes the parent form when that
''' succeeds. Enter saves, while Escape or Cancel closes the form without saving.
''' </summary>
Public Class ucRepositoryAddGroup
    Public Property RepositoryCollection As GalteZa.DLRepositoryCollection
    Public Property ExistingGroupGuid As Guid
    Public Property ExistingGroupname As String

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If txtGroupName.Text = "New Group" Then txtGroupName.SelectAll()
    End Sub

    Private Sub btnSaveAndClose_ButtonClick(sender As Object, e As System.EventArgs) Handles btnSaveAndClose.ButtonClick
        groupSave()
    End Sub

    ''' <summary>
    ''' displayWarnings suppresses only the missing-repository message. A failed save is still
    ''' reported either way.
    ''' </summary>
    Public Sub groupSave(Optional displayWarnings As Boolean = True)
        Try
            If RepositoryCollection IsNot Nothing Then
                'If this save succeeds then close the form
                Dim actionSuccess As Boolean
                actionSuccess = RepositoryCollection.groupSave(txtGroupName.Text, ExistingGroupGuid)
                If actionSuccess = True Then
                    Me.ParentForm.Dispose()
                Else
                    MsgBox("Could not save group", MsgBoxStyle.Critical)
                End If
            Else
                If displayWarnings = True Then MsgBox("Could not connect to Repository", MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Sub

    Public Sub LoadAndFillGroupDetails()
        ' And and Or evaluate both sides. A group is loaded only when a collection is set and a
        ' guid or a name was supplied.
        If RepositoryCollection IsNot Nothing And (ExistingGroupGuid <> Guid.Empty Or ExistingGroupname IsNot Nothing) Then
            '== First try to find the group by searching criteria set at start
            Dim rGroup As GalteZa.Interfaces.DLGlobalInterfaces.IRepositoryGroup = RepositoryCollection.groupLoad(ExistingGroupGuid, ExistingGroupname)

            txtGroupName.Text = rGroup.groupName
            ' The loaded group's guid is stored so that a later save targets that group.
            ExistingGroupGuid = rGroup.groupGuid
        End If
    End Sub

    Private Sub btnCancel_ButtonClick(sender As Object, e As System.EventArgs) Handles btnCancel.ButtonClick
        Me.ParentForm.Dispose()
    End Sub

    Private Sub ucRepositoryAddGroup_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        LoadAndFillGroupDetails()
    End Sub

    Private Sub txtGroupName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGroupName.KeyDown
        If e.KeyCode = Keys.Return Then
            groupSave()
        End If

        If e.KeyCode = Keys.Escape Then
            Me.ParentForm.Dispose()
        End If

    End Sub
End Class
