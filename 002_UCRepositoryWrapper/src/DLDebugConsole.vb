Imports UCRepositoryWrapper.GalteZa

''' <summary>
''' Shows the lines written to a DLLogger: the ones it already holds when LoggerObject is set, then
''' each new one as it is written. Hide raises AskToGoInvisible so the host can hide the console;
''' a double-click anywhere on it raises DoubleClick.
''' </summary>
Public Class DLDebugConsole

#Region "Declarations"

    Public Event AskToGoInvisible()

    Private _LoggerObject As DLLogger

    Private Delegate Sub _AddLineDelegate(ByVal sLine As String)

#End Region

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#Region "Properties"

    ''' <summary>
    ''' The logger whose lines are shown. Setting it shows the lines it holds and follows the new
    ''' ones; setting Nothing stops following.
    ''' </summary>
    Public Property LoggerObject As DLLogger
        Get
            Return _LoggerObject
        End Get
        Set(value As DLLogger)
            Try
                If _LoggerObject IsNot Nothing Then
                    RemoveHandler _LoggerObject.LogWriteEvent, AddressOf _Logger_LogWriteEvent
                End If
                _LoggerObject = value
                Me.lstLog.Items.Clear()
                If _LoggerObject IsNot Nothing Then
                    SyncLock _LoggerObject.MemoryLog
                        Me.lstLog.Items.AddRange(_LoggerObject.MemoryLog.ToArray())
                        AddHandler _LoggerObject.LogWriteEvent, AddressOf _Logger_LogWriteEvent
                    End SyncLock
                    Me.lstLog.TopIndex = Math.Max(0, Me.lstLog.Items.Count - 1)
                End If
            Catch ex As Exception
                ReportError(ex, "DLDebugConsole.LoggerObject")
            End Try
        End Set
    End Property

#End Region

#Region "Lines"

    ''' <summary>
    ''' Adds a line at the end and scrolls to it. Lines written on another thread are passed to
    ''' the control's thread.
    ''' </summary>
    Private Sub _AddLine(ByVal sLine As String)
        Try
            If Me.IsDisposed Then Exit Sub
            If Me.InvokeRequired Then
                Me.BeginInvoke(New _AddLineDelegate(AddressOf _AddLine), sLine)
                Exit Sub
            End If
            Me.lstLog.Items.Add(sLine)
            Me.lstLog.TopIndex = Math.Max(0, Me.lstLog.Items.Count - 1)
        Catch ex As Exception
            ' Reporting here would write to the logger and come back to this console.
            Console.WriteLine("DLDebugConsole: " & ex.Message)
        End Try
    End Sub

    Private Sub _Logger_LogWriteEvent(LogMessage As String, LogSeverity As DLLogger.LogSeverity_Enum)
        ' The same form as the logger's MemoryLog lines.
        _AddLine(Now.ToString & " [" & CStr(LogSeverity) & "] " & LogMessage)
    End Sub

#End Region

#Region "UI"

    Private Sub lnkClear_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkClear.LinkClicked
        Me.lstLog.Items.Clear()
    End Sub

    Private Sub lnkHide_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkHide.LinkClicked
        RaiseEvent AskToGoInvisible()
    End Sub

    ''' <summary> Double-clicks on the child controls count as double-clicks on the console </summary>
    Private Sub Child_DoubleClick(sender As Object, e As EventArgs) Handles lstLog.DoubleClick, pTop.DoubleClick, lblTitle.DoubleClick
        Me.OnDoubleClick(e)
    End Sub

#End Region

End Class
