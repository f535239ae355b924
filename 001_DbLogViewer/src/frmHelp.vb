Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Shows the help page shipped with the program (Help\index.html in the startup folder) as plain
''' text. The WebBrowser control has no engine under Mono, so the page's HTML is reduced to its
''' text in a read-only RichTextBox.
''' </summary>
Public Class frmHelp

    ''' <summary>
    ''' The help page, relative to Application.StartupPath.
    ''' </summary>
    Private Const HelpFileName As String = "Help\index.html"

    Private Sub frmHelp_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sHelpFile As String = Path.Combine(Application.StartupPath, HelpFileName.Replace("\"c, Path.DirectorySeparatorChar))

        Try
            If File.Exists(sHelpFile) Then
                Me.rtbHelp.Text = HtmlToText(File.ReadAllText(sHelpFile))
            Else
                Me.rtbHelp.Text = "The help file " & sHelpFile & " was not found."
                MyLogger.WriteToLog("Help file not found: " & sHelpFile, GalteZa.DLLogger.LogSeverity_Enum.Warning, "frmHelp")
            End If
        Catch ex As Exception
            Me.rtbHelp.Text = "The help file " & sHelpFile & " could not be read."
            ReportError(ex, "frmHelp_Load", GalteZa.DLLogger.LogSeverity_Enum.Error, False, sHelpFile)
        End Try
    End Sub

    ''' <summary>
    ''' The text of an HTML page: head, scripts and styles dropped, block ends and line breaks
    ''' made into new lines, list items bulleted, tags removed, entities decoded, runs of blanks
    ''' and blank lines collapsed.
    ''' </summary>
    Private Function HtmlToText(sHtml As String) As String
        Dim sText As String = sHtml

        sText = Regex.Replace(sText, "<(head|script|style)[^>]*>.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        sText = Regex.Replace(sText, "<!--.*?-->", "", RegexOptions.Singleline)
        sText = Regex.Replace(sText, "\s+", " ")
        sText = Regex.Replace(sText, "<li[^>]*>", vbLf & "  - ", RegexOptions.IgnoreCase)
        sText = Regex.Replace(sText, "<br\s*/?>", vbLf, RegexOptions.IgnoreCase)
        sText = Regex.Replace(sText, "</?(p|div|h[1-6]|ul|ol|table|tr|pre|blockquote)(\s[^>]*)?>", vbLf & vbLf, RegexOptions.IgnoreCase)
        sText = Regex.Replace(sText, "</t[dh]\s*>", vbTab, RegexOptions.IgnoreCase)
        sText = Regex.Replace(sText, "<[^>]*>", "")
        sText = System.Net.WebUtility.HtmlDecode(sText)
        sText = Regex.Replace(sText, "[ \t]*\n[ \t]*", vbLf)
        sText = Regex.Replace(sText, "\n{3,}", vbLf & vbLf)

        Return sText.Trim
    End Function

End Class
