' Routes a project's error and start-up messages through one shared DLLogger held in myLogger,
' which the constructor taking a logger sets. ReportError builds a "source.message" text, adds any
' extra info on a new line, writes it to the logger when one is set, and can also show it in a
' message box. InitLog configures that same logger for external, console and file output and
' writes a first "Started" line.
Imports QuadeLio.GalteZa

Namespace GalteZa.Common
Partial Public Class DLProjectWrapper

    Public Property myLogger As DLLogger

    Public Sub ReportError(ex As Exception, Optional sName As String = "", Optional overrideDefaultSeverity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Error, Optional includeMsgBox As Boolean = False, Optional extraInfo As String = Nothing)
        Dim sVal As String = ""

        ' When no name is given, the exception's Source is used instead, and if that is also empty
        ' the text has no prefix; e.g. Source "App" with Message "Boom" gives "App.Boom".
        If sName = "" Then sName = ex.Source
        If sName <> "" Then sVal = sVal + sName + "."

        sVal = sVal + ex.Message.ToString
        If extraInfo IsNot Nothing Then
            sVal = sVal + vbCrLf + extraInfo
        End If

        If myLogger IsNot Nothing Then
            myLogger.WriteToLog(sVal.ToString, overrideDefaultSeverity, ex.Source)
        End If

        If includeMsgBox = True Then MsgBox(sVal, MsgBoxStyle.Critical)

    End Sub

    Public Function InitLog(ProjectName As String) As DLLogger
        Try
            ' InitLog needs myLogger to be set first, for example through New(loggerObject); with
            ' Nothing the With block throws and the Catch rethrows it to the caller.
            With myLogger
                .LogType = DLLogger.LogDataType_Enum.LogToExternalLogger Or DLLogger.LogDataType_Enum.LogToConsole Or DLLogger.LogDataType_Enum.LogToFile
                ' Spaces are stripped from the project name, so "My Project" logs to
                ' "MyProject.log", which WriteToLog later places under the application's startup
                ' folder because it has no directory separator.
                .logFilename = Replace(ProjectName, " ", "") + ".log"
                .Default_Severity = DLLogger.LogSeverity_Enum.LogSeverity_Verbose
                .WriteToLog("Started")

            End With
            Return myLogger
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub WriteDebug(message As String, Optional messageSource As String = "", Optional severity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
    End Sub


    Public Sub New()
    End Sub

    Public Sub New(loggerObject As DLLogger)
        myLogger = loggerObject
    End Sub

End Class
End Namespace
