''' <summary>
''' A user control that shows SQL server details read through a GalteZa.SqlLib instance, which is
''' created in the constructor and exposed as a property so it can be replaced before Load. setData
''' fills the labels, and it runs on Load and on each refresh click. When the connection check does
''' not report online, only the address and a failure message are shown. Exceptions go to
''' ReportError.
''' </summary>
Public Class ucServerInfo

    Public Property sqlControl As GalteZa.SqlLib
    Public Property logicalServerName() As String
        Get
            Return Me.txtServerLogicalName.Caption
        End Get
        Set(ByVal value As String)
            Me.txtServerLogicalName.Caption = value
        End Set
    End Property

    Public Sub setData()
        Try
            ' Disabling refresh and showing the wait cursor first keeps a second refresh from
            ' starting mid-query; the success and error paths re-enable it.
            btnRefresh.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            If Not (sqlControl Is Nothing) Then
                With sqlControl
                    Me.lblServerAddress.Text = .Settings.Server_Address

                    If .ValidateConnectionStatus = GalteZa.SqlLib.Connection_Status_Enum.Connection_Status_Online Then

                        Dim dt As DataTable
                        Dim dbCount As Integer
                        Me.lblSQLVersion.Text = .SQLServerVersionString
                        Me.lblRunningOS.Text = .getOSInfo

                        dbCount = .getNumberOfCPU
                        ' A count of zero or less is shown as "N/A".
                        If (dbCount > 0) Then Me.lblNumOfCPU.Text = dbCount.ToString Else Me.lblNumOfCPU.Text = "N/A"
                        dt = .GetMemoryInfo

                        If Not (dt Is Nothing) Then
                            ' Only the first row is read. For example, 16384 MB total and 3072 MB
                            ' free gives "16gb total, 3gb free".
                            Me.lblMemoryTotal.Text = Math.Round(dt.Rows(0).Item("OS_physical_memory_in_mb") / 1024, 1) & "gb total, " & Math.Round(dt.Rows(0).Item("OS_free_physical_memory_in_mb") / 1024, 2) & "gb free"
                        Else
                            Me.lblMemoryTotal.Text = "N/A"
                        End If

                        Me.lblLocalTime.Text = .GetServerTime
                        Me.lblGMT.Text = .GetServerGMT
                        Me.lblActiveDatabases.Text = .GetDatabasesList(True, False).Rows.Count - 1

                        dt = .getSqlServiceRunningTime
                        If Not (dt Is Nothing) Then
                            Me.lblSQLServiceUptime.Text = dt.Rows(0).Item("running_days") & " day/s"
                        Else
                            Me.lblSQLServiceUptime.Text = "N/A"
                        End If

                    Else
                        Me.lblSQLVersion.Text = "Could not connect"
                    End If
                End With
                btnRefresh.Enabled = True
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            ' Re-enabled here so the user can retry after a failed refresh.
            btnRefresh.Enabled = True
        End Try
        ' Outside the Try, so the cursor is reset whether or not an exception occurred.
        Me.Cursor = Cursors.Default
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        sqlControl = New GalteZa.SqlLib

    End Sub

    Private Sub ucServerInfo_Load(sender As Object, e As EventArgs) Handles Me.Load
        setData()
    End Sub

    Private Sub DlAlphaButton1_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnRefresh.ButtonClick
        setData()
    End Sub

End Class
