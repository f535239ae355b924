Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Xml

Namespace GalteZa
    ''' <summary>
    ''' Checks for a newer version of the program and downloads it.
    ''' xmlHttpPath names the version XML: an http(s) URL, a file:// URL or a plain file path.
    ''' Its format:
    ''' <code>
    ''' &lt;version&gt;
    '''   &lt;latest&gt;1.2.3.4&lt;/latest&gt;
    '''   &lt;download&gt;url-or-path of the new version's installer&lt;/download&gt;
    ''' &lt;/version&gt;
    ''' </code>
    ''' latest is a System.Version string. A relative download path is taken relative to the XML.
    ''' DownloadNewVersion copies the download into the temp folder (LocalFile) and raises
    ''' DownloadProgress and DownloadCompleted on the thread that called it (the UI thread when
    ''' called from a form).
    ''' </summary>
    Public Class DLUpdater

#Region "Events"

        ''' <summary>
        ''' Percentage of the download done, 0 to 100.
        ''' </summary>
        Public Event DownloadProgress(prDone As Integer)
        Public Event DownloadCompleted(isSuccess As Boolean)

#End Region

#Region "Properties"

        Private _CurrentVersion As Version
        Private _LatestVersion As Version = Nothing
        Private _DownloadUri As Uri = Nothing
        Private _LocalFile As String = ""
        ''' <summary>
        ''' The highest percentage raised in this download. Mono's WebClient can post its progress
        ''' out of order; the bar should not step back.
        ''' </summary>
        Private _ProgressDone As Integer = 0
        Private WithEvents wcDownload As WebClient = Nothing

        ''' <summary>
        ''' Where the version XML is read from (URL, file:// URL or file path).
        ''' </summary>
        Public Property xmlHttpPath As String = ""

        ''' <summary>
        ''' True when LoadUpgradeXML found a latest version above the current one.
        ''' </summary>
        Public ReadOnly Property IsUpdateRequired As Boolean
            Get
                If _LatestVersion Is Nothing Then Return False
                Return _LatestVersion > _CurrentVersion
            End Get
        End Property

        ''' <summary>
        ''' The downloaded file, in the temp folder; set when DownloadNewVersion starts.
        ''' </summary>
        Public ReadOnly Property LocalFile As String
            Get
                Return _LocalFile
            End Get
        End Property

#End Region

        ''' <summary>
        ''' currentVersion is the running program's version, e.g. Application.ProductVersion.
        ''' Text after "+" or "-" (build metadata) is ignored; a version that cannot be read counts
        ''' as 0.0.
        ''' </summary>
        Public Sub New(currentVersion As String)
            _CurrentVersion = ParseVersion(currentVersion)
            If _CurrentVersion Is Nothing Then _CurrentVersion = New Version(0, 0)
        End Sub

        ''' <summary>
        ''' Loads the version XML at xmlHttpPath. False when it cannot be loaded or lacks a readable
        ''' latest version or a download; the reason is logged.
        ''' </summary>
        Public Function LoadUpgradeXML() As Boolean
            _LatestVersion = Nothing
            _DownloadUri = Nothing

            Try
                Dim xDoc As New XmlDocument
                ' XmlDocument.Load takes a URL or a file path.
                xDoc.Load(xmlHttpPath)

                Dim xLatest As XmlNode = xDoc.SelectSingleNode("/version/latest")
                Dim xDownload As XmlNode = xDoc.SelectSingleNode("/version/download")
                If xLatest Is Nothing OrElse xDownload Is Nothing OrElse xDownload.InnerText.Trim = "" Then
                    WriteDebug("Version XML " & xmlHttpPath & " has no latest or download element", "DLUpdater", DLLogger.LogSeverity_Enum.Warning)
                    Return False
                End If

                Dim vLatest As Version = ParseVersion(xLatest.InnerText)
                If vLatest Is Nothing Then
                    WriteDebug("Version XML " & xmlHttpPath & " has no valid latest version: " & xLatest.InnerText, "DLUpdater", DLLogger.LogSeverity_Enum.Warning)
                    Return False
                End If

                _DownloadUri = New Uri(New Uri(xDoc.BaseURI), xDownload.InnerText.Trim)
                _LatestVersion = vLatest
                Return True

            Catch ex As Exception
                ReportError(ex, "LoadUpgradeXML", DLLogger.LogSeverity_Enum.Warning, False, xmlHttpPath)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Starts downloading the new version named by the last LoadUpgradeXML into the temp
        ''' folder. DownloadProgress follows the download; DownloadCompleted(False) is raised when
        ''' it fails or cannot start.
        ''' </summary>
        Public Sub DownloadNewVersion()
            Try
                If _DownloadUri Is Nothing Then
                    Throw New InvalidOperationException("No download known; LoadUpgradeXML has not succeeded")
                End If

                Dim sFileName As String = Path.GetFileName(_DownloadUri.LocalPath)
                If sFileName = "" Then sFileName = "Update.exe"
                Dim sFolder As String = Path.Combine(Path.GetTempPath(), "DLUpdater")
                Directory.CreateDirectory(sFolder)
                _LocalFile = Path.Combine(sFolder, sFileName)

                _ProgressDone = 0
                wcDownload = New WebClient
                ' The events of an async WebClient call come on the SynchronizationContext of
                ' this thread.
                wcDownload.DownloadFileAsync(_DownloadUri, _LocalFile)

            Catch ex As Exception
                ReportError(ex, "DownloadNewVersion", DLLogger.LogSeverity_Enum.Error, False, If(_DownloadUri Is Nothing, Nothing, _DownloadUri.ToString))
                RaiseEvent DownloadCompleted(False)
            End Try
        End Sub

        Private Sub wcDownload_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles wcDownload.DownloadProgressChanged
            Dim iDone As Integer = Math.Min(100, e.ProgressPercentage)
            If iDone > _ProgressDone Then
                _ProgressDone = iDone
                RaiseEvent DownloadProgress(iDone)
            End If
        End Sub

        Private Sub wcDownload_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs) Handles wcDownload.DownloadFileCompleted
            Dim bSuccess As Boolean = (e.Error Is Nothing AndAlso Not e.Cancelled)

            Try
                If e.Error IsNot Nothing Then
                    ReportError(e.Error, "DownloadNewVersion", DLLogger.LogSeverity_Enum.Error, False, _DownloadUri.ToString)
                Else
                    If _ProgressDone < 100 Then
                        _ProgressDone = 100
                        RaiseEvent DownloadProgress(100)
                    End If
                    WriteDebug("Downloaded " & _DownloadUri.ToString & " to " & _LocalFile, "DLUpdater", DLLogger.LogSeverity_Enum.Info)
                End If
                wcDownload.Dispose()
                wcDownload = Nothing
            Catch ex As Exception
                ReportError(ex, "DownloadFileCompleted")
            End Try

            RaiseEvent DownloadCompleted(bSuccess)
        End Sub

        ''' <summary>
        ''' Reads "1.2.3.4", ignoring build metadata after "+" or "-"; Nothing when not a version.
        ''' Missing parts count as 0, so "1.0.0" equals "1.0.0.0".
        ''' </summary>
        Private Function ParseVersion(sVersion As String) As Version
            Dim vResult As Version = Nothing
            If sVersion Is Nothing Then Return Nothing
            Dim sPlain As String = sVersion.Trim.Split("+"c, "-"c)(0)
            If Version.TryParse(sPlain, vResult) Then Return New Version(vResult.Major, vResult.Minor, Math.Max(0, vResult.Build), Math.Max(0, vResult.Revision))
            Return Nothing
        End Function

    End Class
End Namespace
