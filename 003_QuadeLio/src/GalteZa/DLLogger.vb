' Writes each message to whichever outputs the LogType bit flags select: the console, a database
' stored procedure, a text file, a late-bound external logger object and the in-memory MemoryLog
' list. It then raises LogWriteEvent and, if enabled, a ListViewItem event coloured by severity.
' Setting LogType is what creates and connects the external logger, so it has to happen before
' messages are expected there. The file output checks the file size once, on the first write, and
' renames an oversized file through RecycleLog. Each output's errors are caught and reported to
' the console, so one failing target does not stop the others.
Option Explicit On
Namespace GalteZa



Public Class DLLogger

    Public Event LogWriteEvent(LogMessage As String, LogSeverity As LogSeverity_Enum)
    Public Event LogWriteEvent_ListItem(LiMessage As ListViewItem)
    Dim ExternalLogger As Object ' Verint.SDK.Communications.Logger
    Private _Default_Severity As LogSeverity_Enum
    Private _LogType As LogDataType_Enum
    Private _RaiseListViewWriteEvent As Boolean
    Private bFirstFileInit As Boolean = True
    Private _LogToTableDBSettings As SQLLibConnectionSettings
    Private LogDBObject As SqlLib

    ''' <summary>
    ''' The lines written while LogType holds LogToScreen, oldest first, for a debug console to
    ''' show.
    ''' </summary>
    Public ReadOnly Property MemoryLog As New List(Of String)


    ' FILE SETTINGS
    Dim _logFilename As String
    Public Property logFilename As String
        Get
            Return _logFilename
        End Get
        Set(value As String)
            _logFilename = value
        End Set
    End Property

    ''' <summary>
    ''' The limit is in kilobytes, 10240 by default, and is compared with logFileSizeK only on the
    ''' first file write of this instance.
    ''' </summary>
    Dim _logfileMaxSizeK As Long = 10240
    Public Property logfileMaxSizeK As Long
        Get
            Return _logfileMaxSizeK
        End Get
        Set(value As Long)
            _logfileMaxSizeK = value
        End Set
    End Property

    ' DATABASE SETTINGS
    Public Property LogToTableDBSettings() As SQLLibConnectionSettings
        Get
            Return _LogToTableDBSettings
        End Get
        Set(ByVal Value As SQLLibConnectionSettings)
            _LogToTableDBSettings = Value
        End Set
    End Property


    ''' <summary>
    ''' Several names share a value, for example Error, Critical and LogSeverity_Critical are all 4.
    ''' A Select Case therefore matches on the number, whichever alias was passed. No member is 0,
    ''' which WriteToLog relies on to detect an omitted severity.
    ''' </summary>
    Public Enum LogSeverity_Enum
        LogSeverity_Error = 4
        LogSeverity_Warning = 3
        LogSeverity_Information = 2
        LogSeverity_Verbose = 1
        LogSeverity_Custom = 5
        LogSeverity_Critical = 4
        Critical = 4
        [Error] = 4
        Warning = 3
        Info = 2
        Success = 2
        Highlight = 5
        Debug = 1
        Verbose = 1
    End Enum

    ''' <summary>
    ''' The values are powers of two, so outputs combine with Or and are tested with And; e.g.
    ''' InitLog's external, console and file combination is 32 + 16 + 1 = 49.
    ''' </summary>
    Public Enum LogDataType_Enum
        LogNULL = 0
        LogToFile = 1
        LogToEventLog = 2
        LogToScreen = 4
        LogToDatabaseTable = 8
        LogToConsole = 16
        LogToExternalLogger = 32
    End Enum


    Public Property LogType As LogDataType_Enum
        Get

            Return _LogType
        End Get
        Set(ByVal Value As LogDataType_Enum)
            _LogType = Value
            Try
                ' The candidates are tried in order and trying stops at the first one that creates
                ' an object, since GetObjectFromLateBinding turns each failure into Nothing. An
                ' exception from Connect is swallowed here while ExternalLogger keeps the created
                ' object. Clearing the flag later leaves the object in place, but WriteToLog also
                ' checks the flag.
                If (_LogType And LogDataType_Enum.LogToExternalLogger) > 0 Then
                    ExternalLogger = GetObjectFromLateBinding("LoggerClient.LoggerClient")
                    If ExternalLogger Is Nothing Then ExternalLogger = GetObjectFromLateBinding("Verint.SDK.Logger")
                    If ExternalLogger Is Nothing Then ExternalLogger = GetObjectFromLateBinding("C:\Program Files\Verint\SDK\Bin\Verint.SDK.Logger.dll")
                    If ExternalLogger Is Nothing Then ExternalLogger = GetObjectFromLateBinding("c:\Program Files (x86)\Verint\SDK\Bin\Verint.SDK.Logger.dll")
                    If ExternalLogger Is Nothing Then
                        ExternalLogger = GetObjectFromLateBinding("Verint.SDK.Logger, Version=10.1.0.1, Culture=neutral, PublicKeyToken=fb8e42c1cd807a0b")
                    End If

                    If ExternalLogger IsNot Nothing Then
                        ExternalLogger.Connect("VerintSDK")

                    End If
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property Default_Severity As LogSeverity_Enum
        Get
            Return _Default_Severity
        End Get
        Set(ByVal Value As LogSeverity_Enum)
            _Default_Severity = Value
        End Set
    End Property

    Public Property RaiseListViewWriteEvent() As Boolean
        Get
            Return _RaiseListViewWriteEvent
        End Get
        Set(ByVal Value As Boolean)
            _RaiseListViewWriteEvent = Value
        End Set
    End Property

    ''' <summary>
    ''' New loggers default to Information until Default_Severity is changed; InitLog in the project
    ''' wrapper changes it to Verbose.
    ''' </summary>
    Public Sub New()
        Default_Severity = LogSeverity_Enum.LogSeverity_Information
    End Sub

    ''' <summary>
    ''' Severities 1 to 4 map to the same numbers, and Custom (5) or any other value maps to 5.
    ''' </summary>
    Private Function ConvertLogSeverityToDatabaseSeverity(ByVal LogSev As LogSeverity_Enum) As Integer
        Select Case LogSev
            Case LogSeverity_Enum.LogSeverity_Verbose
                Return 1
            Case LogSeverity_Enum.LogSeverity_Information
                Return 2
            Case LogSeverity_Enum.LogSeverity_Warning
                Return 3
            Case LogSeverity_Enum.LogSeverity_Error
                Return 4
            Case Else
                Return 5
        End Select
    End Function

    ''' <summary>
    ''' A light background gets saturated colours and a dark one gets lighter tints. Custom and any
    ''' unmatched value fall back to black on light and white on dark.
    ''' </summary>
    Public Function GetColorBySeverity(Severity As LogSeverity_Enum, Optional IsDarkBackground As Boolean = False) As Color
        If IsDarkBackground = False Then
            Select Case Severity
                Case LogSeverity_Enum.LogSeverity_Verbose
                    Return Color.FromArgb(0, 0, 255, 0)
                Case LogSeverity_Enum.LogSeverity_Information
                    Return Color.FromArgb(0, 0, 0, 255)
                Case LogSeverity_Enum.LogSeverity_Warning
                    Return Color.FromArgb(0, 100, 100, 0)
                Case LogSeverity_Enum.LogSeverity_Error
                    Return Color.FromArgb(0, 255, 0, 0)
                Case Else
                    Return Color.FromArgb(0, 0, 0, 0)
            End Select
        Else
            Select Case Severity
                Case LogSeverity_Enum.LogSeverity_Verbose
                    Return Color.FromArgb(0, 100, 255, 100)
                Case LogSeverity_Enum.LogSeverity_Information
                    Return Color.FromArgb(0, 100, 100, 255)
                Case LogSeverity_Enum.LogSeverity_Warning
                    Return Color.FromArgb(0, 255, 255, 100)
                Case LogSeverity_Enum.LogSeverity_Error
                    Return Color.FromArgb(0, 255, 100, 100)
                Case Else
                    Return Color.FromArgb(0, 255, 255, 255)
            End Select
        End If
    End Function

    ''' <summary>
    ''' CLng rounds the kilobyte count to the nearest whole number, so 1536 bytes give 1.5 and then
    ''' 2. A missing file or any other error returns 0, so a new log is never recycled.
    ''' </summary>
    Friend Function logFileSizeK() As Long
        Try
            Dim fInfo As New System.IO.FileInfo(logFilename)
            Dim numBytes As Long = fInfo.Length
            Dim dN As Long = CLng(numBytes / 1024)
            Return dN
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Uses the same "source.message" format as the project wrapper's ReportError, but always at
    ''' Error severity and only through WriteToLog.
    ''' </summary>
    Public Sub ReportError(ex As Exception, Optional sName As String = "", Optional includeMsgBox As Boolean = False)
        Dim sVal As String = ""

        If sName = "" Then sName = ex.Source
        If sName <> "" Then sVal = sVal + sName + "."

        sVal = sVal + ex.Message.ToString
        WriteToLog(sVal.ToString, LogSeverity_Enum.LogSeverity_Error, ex.Source)

        If includeMsgBox = True Then MsgBox(sVal, MsgBoxStyle.Critical)

    End Sub

    Public Sub WriteDebug(message As String, Optional messageSource As String = "", Optional severity As LogSeverity_Enum = LogSeverity_Enum.LogSeverity_Verbose)
    End Sub

    Public Sub RecycleLog()
        ' Every ".log" is removed and unpadded timestamp parts are appended, so 9:05:07.003 ends
        ' the name with "_….9.5.7.3" and the renamed file has no extension.
        Dim newFilename As String = Replace(logFilename, ".log", "") & "_" & Now.Year & "." & Now.Month & "." & Now.Day & "." & Now.Hour & "." & Now.Minute & "." & Now.Second & "." & Now.Millisecond
        Try

            ' The current file is renamed first, then a new file is started with a "[Log
            ' Recycled]" line. Any exception goes to ReportError, which writes back through
            ' WriteToLog.
            System.IO.File.Move(logFilename, newFilename)
            Using fLog As System.IO.StreamWriter = System.IO.File.AppendText(logFilename)
                fLog.WriteLine(Now.ToString + " [Log Recycled]")
                fLog.Flush()
            End Using
            WriteDebug("Log Recycled", severity:=LogSeverity_Enum.LogSeverity_Verbose)
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Public Sub WriteToLog(ByVal sText As String, Optional Severity As LogSeverity_Enum = Nothing, Optional MessageSource As String = "")
        ' An omitted enum argument is Nothing, which is 0 and matches no member, so it falls back
        ' to _Default_Severity; an explicit 0 does the same.
        If Severity = Nothing Then
            Severity = _Default_Severity
        End If

        Try
            ' Each output is tested on its own bit, in the order console, database, file, external
            ' logger, memory list and then the events.
            If (LogType And LogDataType_Enum.LogToConsole) > 0 Then
                Console.WriteLine(sText)
            End If

            ' Database errors are caught per message. _LogToDB tries to set up its connection
            ' again on every write while LogDBObject is Nothing.
            If (LogType And LogDataType_Enum.LogToDatabaseTable) > 0 Then
                Try
                    _LogToDB(sText, Severity, MessageSource)
                Catch ex As Exception
                    Console.WriteLine("ERROR! Could not write Database: " + ex.Message)
                End Try
            End If

            'FILE
            'THIS ISN'T DESIGNED FOR HUGE LOG POLLING -- YOU RUN THE RISK OF OVERWRITING AN OPEN / BUSY FILE!
            If (LogType And LogDataType_Enum.LogToFile) > 0 And logFilename IsNot Nothing Then
                Dim _filename As String = logFilename
                ' A bare file name is resolved against the startup folder and stored back into
                ' logFilename, so logFileSizeK and RecycleLog use the full path. A relative path
                ' that contains a separator is left as it is.
                If _filename.Contains(IO.Path.DirectorySeparatorChar) = False Then
                    _filename = IO.Path.Combine(Application.StartupPath, _filename)
                    logFilename = _filename
                End If

                Try

                    ' The check runs once per instance, so a file that grows past the limit during
                    ' a run is only recycled when a later instance first writes.
                    If bFirstFileInit = True Then
                        ' Cleared before the check, so an error that RecycleLog reports back
                        ' through WriteToLog does not start the check again.
                        bFirstFileInit = False
                        'Just started - make sure it's safe to write at the start of the program
                        If logFileSizeK() > logfileMaxSizeK Then
                            'Recycle log

                            RecycleLog()

                        End If
                    End If


                    ' The file is opened and closed for each message. Each line reads "timestamp
                    ' [n] text", where n is the numeric severity, for example "[4]" for Error.
                    Using fLog As System.IO.StreamWriter = System.IO.File.AppendText(_filename)

                        fLog.WriteLine(Now.ToString + " [" + CStr(Severity) + "] " + sText)
                        fLog.Flush()
                    End Using
                Catch ex As Exception
                    Console.WriteLine("ERROR! Could not write to file - " + _filename + ": " + ex.Message)
                End Try
            End If

            If (LogType And LogDataType_Enum.LogToExternalLogger) > 0 And ExternalLogger IsNot Nothing Then
                Try
                    Dim ESeverityID As Integer
                    With ExternalLogger
                        ' Severities 4 to 1 map to 3 to 0. Custom (5) matches no Case, so
                        ' ESeverityID stays at its default of 0.
                        Select Case Severity
                            Case LogSeverity_Enum.LogSeverity_Error
                                ESeverityID = 3
                            Case LogSeverity_Enum.LogSeverity_Warning
                                ESeverityID = 2
                            Case LogSeverity_Enum.LogSeverity_Information
                                ESeverityID = 1
                            Case LogSeverity_Enum.LogSeverity_Verbose
                                ESeverityID = 0
                        End Select
                        'call the subroutine that actually writes to the log
                        .Print(2, ESeverityID, sText)
                    End With
                Catch ex As Exception
                    Console.WriteLine("ERROR! Could not write to External Logger: " + ex.Message)
                End Try
            End If

            If (LogType And LogDataType_Enum.LogToScreen) > 0 Then
                ' The lock is taken on the list itself, so concurrent writers do not interleave
                ' Add calls; readers that lock the same list see a consistent snapshot.
                SyncLock MemoryLog
                    MemoryLog.Add(Now.ToString + " [" + CStr(Severity) + "] " + sText)
                End SyncLock
            End If

            'RAISE EVENT FIRST
            Try
                ' LogWriteEvent is raised for every message whatever LogType holds, even LogNULL.
                ' An exception from the raise is caught and written to the console.
                RaiseEvent LogWriteEvent(sText, Severity)
            Catch ex As Exception
                Console.WriteLine("ERROR! Could raise event: " + ex.Message)
            End Try

            'RAISE LV EVENT
            If _RaiseListViewWriteEvent = True Then
                Dim li As New ListViewItem
                li.Text = sText
                ' The list item always uses the light-background palette.
                li.ForeColor = GetColorBySeverity(Severity)
                RaiseEvent LogWriteEvent_ListItem(li)
                li = Nothing
            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' CreateObject takes a ProgID string. Any failure yields Nothing so the LogType setter can
    ''' move on to its next candidate.
    ''' </summary>
    Private Function GetObjectFromLateBinding(DLL As String) As Object
        Dim o As Object = Nothing
        Try
            o = CreateObject(DLL)
        Catch ex As Exception
        End Try
        Return o
    End Function

    Private Sub _LogToDB(ByVal sText As String, Optional Severity As LogSeverity_Enum = Nothing, Optional MessageSource As String = "")
        ' The database object is created lazily on first use and kept only if the connection
        ' reports online and usp_write_to_log exists. Otherwise it is dropped, and the next write
        ' tries again.
        If LogDBObject Is Nothing Then
            LogDBObject = New SqlLib
            LogDBObject.Settings = _LogToTableDBSettings
            If LogDBObject.ValidateConnectionStatus = SqlLib.Connection_Status_Enum.Connection_Status_Online = True Then
                If LogDBObject.ObjectExists("usp_write_to_log") = False Then
                    LogDBObject = Nothing
                End If
            Else
                LogDBObject = Nothing
            End If
        End If

        If LogDBObject IsNot Nothing Then
            If MessageSource = "" Then MessageSource = "Application"
            ' Single quotes in the message and source are doubled inside the quoted literals, so
            ' O'Neil is sent as 'O''Neil'. An empty source is sent as "Application".
            Dim SQL As String = "usp_write_to_log " +
                         "@message='" + Replace(sText, "'", "''") + "', " +
                         "@severity=" + CStr(ConvertLogSeverityToDatabaseSeverity(Severity)) + ", " +
                         "@source='" + Replace(MessageSource, "'", "''") + "'"
            LogDBObject.ExecuteCommand(SQL, False)
        End If
    End Sub

End Class
End Namespace
