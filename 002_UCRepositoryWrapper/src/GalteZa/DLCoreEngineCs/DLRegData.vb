Namespace GalteZa.DLCoreEngineCs
    ''' <summary>
    ''' The registration data answered by DLKeyHandler.LoadKey. A new instance is not valid, has
    ''' no licence type and no expiration date; only a verified key may change that.
    ''' </summary>
    Public Class DLRegData

        ''' <summary>
        ''' The kind of licence a key grants. None is the value of a key that is missing or could
        ''' not be verified.
        ''' </summary>
        Public Enum LicenseTypeEnum
            None = 0
            Beta = 1
        End Enum

#Region "Properties"

        Public Property IsValid As Boolean = False

        ''' <summary>
        ''' Free text about the registration; the program puts the reason of an invalid key here.
        ''' </summary>
        Public Property RegistrationComments As String = ""

        Public Property ExpirationDate As Date = Date.MinValue

        Public Property LicenseType As LicenseTypeEnum = LicenseTypeEnum.None

#End Region

    End Class
End Namespace
