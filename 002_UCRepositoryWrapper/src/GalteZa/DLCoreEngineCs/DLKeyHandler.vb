Imports System.IO

Namespace GalteZa.DLCoreEngineCs
    ''' <summary>
    ''' Reads the licence key of a product from the folder keyPath. The key file is named after
    ''' the product: "&lt;Product&gt;.key", e.g. "DbLogViewer.key".
    ''' No key is made or shipped, and no key format is known to this library, so a key cannot
    ''' be verified: LoadKey always answers a DLRegData that is not valid, and InvalidKeyReason
    ''' tells why (no key file, the file could not be read, or it could not be verified).
    ''' What an invalid key does is decided by the caller.
    ''' </summary>
    Public Class DLKeyHandler

#Region "Properties"

        ''' <summary>
        ''' The caller's project wrapper; its logger receives the key handler's messages.
        ''' </summary>
        Public Property PW As GalteZa.Common.DLProjectWrapper

        Public Property Product As GalteZa.Common.DLProductInfo.ProductsEnum

        ''' <summary>
        ''' The folder that holds the key file.
        ''' </summary>
        Public Property keyPath As String = ""

        Private _InvalidKeyReason As String = ""

        ''' <summary>
        ''' Why the last LoadKey answered a key that is not valid; empty before LoadKey runs.
        ''' </summary>
        Public ReadOnly Property InvalidKeyReason As String
            Get
                Return _InvalidKeyReason
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Reads the key file of Product from keyPath. Never returns Nothing. The answer is not
        ''' valid when the file is missing, cannot be read (the reason then carries the system's
        ''' message, e.g. "Access to the path ... is denied."), or cannot be verified.
        ''' </summary>
        Public Function LoadKey() As DLRegData
            Dim rd As New DLRegData
            Dim sKeyFile As String = ""

            Try
                sKeyFile = Path.Combine(keyPath, Product.ToString & ".key")

                If Not File.Exists(sKeyFile) Then
                    _InvalidKeyReason = "No licence key found in " & sKeyFile
                Else
                    ' The file is read so that a file the user may not open is told apart from one
                    ' that cannot be verified.
                    File.ReadAllBytes(sKeyFile)
                    _InvalidKeyReason = "The licence key " & sKeyFile & " could not be verified"
                End If

            Catch ex As Exception
                _InvalidKeyReason = "The licence key " & sKeyFile & " could not be read: " & ex.Message
                ReportError(ex, "LoadKey")
            End Try

            rd.IsValid = False
            WriteToLog(_InvalidKeyReason, DLLogger.LogSeverity_Enum.Warning)
            Return rd
        End Function

#Region "Logging"

        Private Sub WriteToLog(sText As String, sev As DLLogger.LogSeverity_Enum)
            If PW IsNot Nothing AndAlso PW.myLogger IsNot Nothing Then
                PW.myLogger.WriteToLog(sText, sev, "DLKeyHandler")
            Else
                mdlMain.WriteDebug(sText, "DLKeyHandler", sev)
            End If
        End Sub

        Private Sub ReportError(ex As Exception, Optional sName As String = "")
            If PW IsNot Nothing Then
                PW.ReportError(ex, sName, DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            Else
                mdlMain.ReportError(ex, sName)
            End If
        End Sub

#End Region

    End Class
End Namespace
