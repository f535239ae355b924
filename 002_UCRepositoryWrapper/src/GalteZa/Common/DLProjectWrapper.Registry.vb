Namespace GalteZa.Common
    ''' <summary>
    ''' The registry part of the wrapper; DLRegistry lives in this library only.
    ''' </summary>
    Partial Public Class DLProjectWrapper

        Public Property Reg As DLRegistry

        ''' <summary>
        ''' Opens the product's registry key (HKCU\Software\GalteZa\ProductName), logging through
        ''' myLogger, and records where the program runs from.
        ''' </summary>
        Public Function InitReg(ProductName As String, ExecutablePath As String) As DLRegistry
            Reg = New DLRegistry With {.AppName = ProductName, .LoggerObject = myLogger}
            Reg.SetValue("ExecutablePath", ExecutablePath)
            Return Reg
        End Function

    End Class
End Namespace
