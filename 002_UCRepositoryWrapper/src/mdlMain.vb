Imports UCRepositoryWrapper.GalteZa

''' <summary>
''' The library's logger, registry and error reporting, shared by its controls and collections.
''' The program hands its own logger and registry in through the UCRepository and
''' frmRepositoryMain constructors.
''' </summary>
Friend Module mdlMain

    Friend MyLogger As New DLLogger
    Friend Reg As New DLRegistry

    ''' <summary>
    ''' Logs the error through MyLogger, and shows it when includeMsgBox is True.
    ''' </summary>
    Friend Sub ReportError(ex As Exception, Optional sName As String = "", Optional sev As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Error, Optional includeMsgBox As Boolean = False, Optional extraInfo As String = Nothing)
        Call New Common.DLProjectWrapper(MyLogger).ReportError(ex, sName, sev, includeMsgBox, extraInfo)
    End Sub

    Friend Sub WriteDebug(sText As String, Optional source As String = "", Optional sev As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
        MyLogger.WriteToLog(sText, sev, source)
    End Sub

End Module
