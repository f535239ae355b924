''' <summary>
''' Tells the user that the beta (trial) licence has expired. The caller ends the program when
''' this dialog closes.
''' </summary>
Public Class frmTrialMessage

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
