Public Class VelveMex
    Inherits UCRepositoryWrapper.DLAlphaButton
End Class
