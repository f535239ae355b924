Imports Ascend
Imports Ascend.Tools
Imports UCRepositoryWrapper.GalteZa
Namespace GalteZa
#Region " Connection_Settings class definitions "
''' <summary>
''' Holds settings for a database connection so that multiple objects/classes can access them.
''' </summary>
  Public Class SQLLibConnectionSettings
    Implements ICloneable
    ''' <summary>
    ''' Indicates whether this object's values have been set and is thus different from the default
    ''' </summary>
    Public Property IsDirty As Boolean = True
    ''' <summary>
    ''' The IP Address or Name of the server providing database access
    ''' </summary>
    Public Property Server_Address As String
        Get
            Return _Server_Address
        End Get
        Set(value As String)
            ' Unlike most setters here, this marks the object dirty even when the value is
            ' unchanged.
            _Server_Address = value
            IsDirty = True
        End Set
    End Property
    Private _Server_Address As String
    ''' <summary>
    ''' The TCP port of the server; 0 means the driver's default port.
    ''' </summary>
    Public Property Server_Port As Integer
        Get
            Return _Server_Port
        End Get
        Set(value As Integer)
            _Server_Port = value
            IsDirty = True
        End Set
    End Property
    Private _Server_Port As Integer

    ''' <summary>
    ''' Describes the type of server we are connecting to; means math is done for you if not set manually after setting Server Type - only affects display when using control.
    ''' </summary>
    Public Property Server_Type As Server_Type_Enum
        Get
            Return _Server_Type
        End Get
        Set(value As Server_Type_Enum)
            _Server_Type = value
            IsDirty = True
        End Set
    End Property
    Public Enum Server_Type_Enum As Integer
      Server_Type_SQLServer = 1
      ''' <summary>
      ''' Members without an explicit value take the previous value plus one, so MySQL is 2 and
      ''' PostgreSQL is 3. Inserting a member here would shift both.
      ''' </summary>
      Server_Type_MySQL
      Server_Type_PostgreSQL
      Server_Type_MSAccess = 5
      Server_Type_SQLServer_OLAP = 11
      ''' <summary>
      ''' Declaration order does not matter for explicit values. Oracle is 4, even though it follows
      ''' values 5 and 11.
      ''' </summary>
      Server_Type_Oracle = 4
      Server_Type_MongoDB = 22
      Server_Type_NuoDB = 33
    End Enum
    Private _Server_Type As Server_Type_Enum
    ''' <summary>
    ''' Authentication Type provides the selectable values for Windows or SQL authentication
    ''' </summary>
    Public Enum Authentication_Type_Enum As Integer
      Authentication_Type_Windows = 1
      Authentication_Type_SQL = 2
      Trusted = 1
      SQL_Authentication = 2
    End Enum
    Public Enum Server_Protocol_Enum As Integer
      'See https://msdn.microsoft.com/en-us/library/ms131122.aspx for different definitions
      adProtocolDefault = 0
      adProtocolTCPIP = 1
      adProtocolNamedPipes = 2
      adProtocolSPXIPX = 3
      adProtocolBanyanVines = 4
      adProtocolMultiProtocol = 5
      adProtocolSharedMemory = 6
    End Enum

    Public Property Authentication_Type As Authentication_Type_Enum
      Get
        Return _Authentication_Type
      End Get
      Set(value As Authentication_Type_Enum)
        If _Authentication_Type <> value Then
          _Authentication_Type = value
          IsDirty = True
        End If
      End Set
    End Property
    ''' <summary>
    ''' Windows authentication is the default until SQL is chosen.
    ''' </summary>
    Private _Authentication_Type As Authentication_Type_Enum = Authentication_Type_Enum.Authentication_Type_Windows
    ''' <summary>
    ''' Username to use in the connection string when connecting to the database.
    ''' </summary>
    Public Property Username As String
      Get
        Return _Username
      End Get
      Set(value As String)
        ' VB string comparison treats Nothing and "" as equal. Assigning Nothing while the field
        ' holds "" leaves "" in place and does not set IsDirty.
        If _Username <> value Then
          _Username = value
          IsDirty = True
        End If
      End Set
    End Property
    Private _Username As String = ""
    ''' <summary>
    ''' Password to use in the connection string when connecting to the database.
    ''' </summary>
    Public Property Password As String
      Get
        Return _Password
      End Get
      Set(value As String)
        If _Password <> value Then
          _Password = value
          IsDirty = True
        End If
      End Set
    End Property
    Private _Password As String = ""
    ''' <summary>
    ''' Sets which protocols are used to connect to the database
    ''' </summary>
    Public Property Server_Protocol As Server_Protocol_Enum
      Get
        Return _Server_Protocol
      End Get
      Set(value As Server_Protocol_Enum)
        If _Server_Protocol <> value Then
          _Server_Protocol = value
          IsDirty = True
        End If
      End Set
    End Property
    ''' <summary>
    ''' This is left uninitialised, so it starts as 0, which is adProtocolDefault.
    ''' </summary>
    Private _Server_Protocol As Server_Protocol_Enum
    ''' <remarks>See https://www.connectionstrings.com/sql-server-native-client-11-0-oledb-provider/ for more info</remarks>
    Public Property Use_Mars As Boolean
      Get
        Return _Use_Mars
      End Get
      Set(value As Boolean)
        _Use_Mars = value
      End Set
    End Property
    Private _Use_Mars As Boolean = False
    Public Property useDAC As Boolean = False
    Public Property Encrypt As Boolean = False
    Public Property ConnectionTimeout As Integer
      Get
        Return _ConnectionTimeout
      End Get
      Set(value As Integer)
        If _ConnectionTimeout <> value Then
          _ConnectionTimeout = value
          IsDirty = True
        End If
      End Set
    End Property
    Private _ConnectionTimeout As Integer = 10
    Public Property QueryTimeout As Integer
      Get
        Return _QueryTimeout
      End Get
      Set(value As Integer)
        If value <> _QueryTimeout Then
          _QueryTimeout = value
          IsDirty = True
        End If
      End Set
    End Property
    Private _QueryTimeout As Integer = 60
    ''' <summary>
    ''' Default constructor that sets our initial values.
    ''' </summary>
    Public Sub New()
      ' This goes through the setter, which always sets IsDirty. A newly constructed object
      ' therefore reports dirty.
      Server_Type = Server_Type_Enum.Server_Type_SQLServer
    End Sub
    ''' <summary>
    ''' The database we will establish a connection to; we catalogue this way since one server can have mnay databases for one application.
    ''' </summary>
    Public Property Database As String
      Get
        Return _Database
      End Get
      Set(value As String)
        If value <> _Database Then
          _Database = value
          IsDirty = True
        End If
      End Set
    End Property
    Private _Database As String = "master"
    ''' <summary>
    ''' Indicates whether we will install a separate thread to handle the connection for stability and 
    ''' to offload procesing of the connection string from the UI thread, OR whether we will process normally
    ''' using the UI thread (which will pause until it is finished.)
    ''' </summary>
    Public Property AsyncConnection As Boolean
      Get
        Return _AsyncConnection
      End Get
      Set(value As Boolean)
        ' This setter always overwrites _Use_Mars with the same value, so set Use_Mars after
        ' AsyncConnection if the two must differ.
        _AsyncConnection = value
        'if asynch connection...then we set Use_Mars to true to allow multiple commands to be issued via ODBCClient 
        'Use_MARS=1 parameter needs to be passed to database via Connectionsetting object
        _Use_Mars = value
      End Set
    End Property
    ''' <summary>
    ''' The initialisers skip the setter, so a new object has AsyncConnection True but Use_Mars
    ''' False until AsyncConnection is assigned.
    ''' </summary>
    Private _AsyncConnection As Boolean = True
    ''' <summary>
    ''' This method was created so that I can easily change the settings controlled by this class for generic 
    ''' purposes. 
    ''' </summary>
    Public Sub SetAll(ServerType As Server_Type_Enum, ServerName As String, Authentication_Type As Authentication_Type_Enum, Username As String, Password As String, InitialDatabase As String)
      ' This writes the backing fields directly, so the per-property change checks are skipped and
      ' IsDirty is set once. Protocol, timeouts and the connection flags keep their current
      ' values.
      _Server_Type = ServerType
      _Server_Address = ServerName
      _Database = InitialDatabase
      _Authentication_Type = Authentication_Type
      _Username = Username
      _Password = Password
      IsDirty = True
    End Sub
    Public Function Clone() As Object Implements ICloneable.Clone
      ' MemberwiseClone is a shallow copy. Every field is a value type or an immutable String, so
      ' the copy can be changed without affecting this object. IsDirty is copied as it stands.
      Return Me.MemberwiseClone
    End Function
  End Class 'End of Connection_Settings classas

#End Region


End Namespace
