Namespace GalteZa.Interfaces

    ''' <summary>
    ''' Records the repository hands between its collection, its controls and the program.
    ''' Structures, so a caller can read the fields of an empty (Nothing) result.
    ''' </summary>
    Public Class DLGlobalInterfaces

        ''' <summary>
        ''' One server stored in the repository.
        ''' </summary>
        Public Structure IRepositoryServer
            Public serverGuid As Guid
            Public serverAddress As String
            Public serverLogicalname As String
            Public serverComments As String
            Public AuthenticationType As SQLLibConnectionSettings.Authentication_Type_Enum
            Public username As String
            Public password As String
            Public defaultDatabase As String
            Public serverType As SQLLibConnectionSettings.Server_Type_Enum
            Public protocol As SQLLibConnectionSettings.Server_Protocol_Enum
            Public Encrypt As Boolean
            Public ServerPort As Integer
        End Structure

        ''' <summary>
        ''' One group of servers stored in the repository.
        ''' </summary>
        Public Structure IRepositoryGroup
            Public groupGuid As Guid
            Public groupName As String
            Public lastUpdated As DateTime
        End Structure

    End Class

End Namespace
