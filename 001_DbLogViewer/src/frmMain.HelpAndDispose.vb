' Handles the main form's upgrade-download events, help links, debug console panel and repository
' window, and releases the form's resources on disposal. Download progress drives pbUpgrade, and
' completion offers to start the downloaded file. The repository form is held in fRepository and
' rebuilt only when it is absent or disposed, so repeated requests reuse one window.
Imports GalteZa.Common

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage

    ''' <summary>
    ''' Runs on success and failure alike, so the button and bar are reset first; End halts the
    ''' whole application right after starting the file, so the panel is hidden only when the update
    ''' is not run.
    ''' </summary>
    Private Sub ver_DownloadCompleted(isSuccess As Boolean) Handles ver.DownloadCompleted
        btnUpgrade.Enabled = True
        pbUpgrade.Value = 0
        If isSuccess AndAlso (MsgBox("Download completed. Run Update?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes) Then
            Process.Start(ver.LocalFile)
            End

        End If
        ' Reached when the download failed or the user declines to run the update.
        pUpgradeProgress.Visible = False

    End Sub

    Private Sub ver_DownloadProgress(prDone As Integer) Handles ver.DownloadProgress
        ' prDone is assigned as is, so it must lie within the bar's Minimum to Maximum range or
        ' the assignment throws.
        pbUpgrade.Value = prDone

    End Sub

    Private Sub lnkHomepage_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkHomepage.LinkClicked
        Process.Start(lnkHomepage.Text)
    End Sub


    Private Sub lnkExploreHistoryModify_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkExploreHistoryModify.LinkClicked
        TabControl1.SelectedTab = TabPage3
        txtConfig_DaysBackDefault.Focus()

    End Sub

    Private Sub DlDebugConsole1_AskToGoInvisible() Handles DlDebugConsole1.AskToGoInvisible
        PanelDebugConsole.Visible = False

    End Sub

    Private Sub _ChooseServerFromRepository()
        Dim bNewFormIsRequired As Boolean = False

        Try
            If fRepository Is Nothing Then
                bNewFormIsRequired = True
            Else
                If fRepository.IsDisposed Then
                    bNewFormIsRequired = True
                End If
            End If
            If bNewFormIsRequired Then
                'Load it
                fRepository = New UCRepository.frmRepositoryMain(MyLogger)
            End If
            With fRepository
                .SuspendLayout()
                .Show()
                ' A window more than 1000 away, as measured by LocationDistance, is moved onto the
                ' main form's location.
                If DLCommonFunctions.LocationDistance(.Location, Me.Location) > 1000 Then
                    .Location = Me.Location
                End If
                .ResumeLayout()
            End With

        Catch ex As Exception
            ' Errors are reported here rather than passed to the caller.
            ReportError(ex, "_ChooseServerFromRepository", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try

    End Sub

    Sub _debugDockUndock()
        PanelDebugConsole.Size = wbHtmlHelp.Size

    End Sub

    Private Sub DlDebugConsole1_DoubleClick(sender As Object, e As EventArgs) Handles DlDebugConsole1.DoubleClick
        _debugDockUndock()

    End Sub

    Private Sub TabPage4_Click(sender As Object, e As EventArgs) Handles TabPage4.Click
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Base disposal sits in Finally, so it still runs if clearing the fields throws.
        Try
            SqlConn = Nothing

            MyLogger = Nothing

            ListView1 = Nothing

            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
