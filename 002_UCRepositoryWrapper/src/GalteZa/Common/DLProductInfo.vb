Namespace GalteZa.Common
    ''' <summary>
    ''' The products of the library's maker, as named to the licence key handler.
    ''' </summary>
    Public Class DLProductInfo

        ''' <summary>
        ''' The product a key is read for. DLKeyHandler names the key file after it.
        ''' </summary>
        Public Enum ProductsEnum
            DbLogViewer = 1
        End Enum

    End Class
End Namespace
