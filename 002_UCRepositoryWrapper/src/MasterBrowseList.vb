' Enumerates workstations and servers visible on the network through the Windows NetServerEnum
' API, and probes TCP ports on a given host. GetMasterBrowseList copies the API's native buffer of
' SERVER_INFO_101 records into managed MACHINE values, freeing the domain string and the buffer
' along the way. CheckServerPort resolves a host, connects, and captures any bytes the server has
' already sent. Both methods report failures through ReportError, which writes to the shared
' logger, or to the console when the logger is Nothing.
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports ARControlsWrapper


Public Class MasterBrowseList
#Region "private vars"
    ''' <summary>
    ''' Starts as a fresh logger; the constructor replaces it only when given a non-null one, but
    ''' the property setter may set Nothing, which sends messages to the console instead.
    ''' </summary>
    Private MyLogger As New GalteZa.DLLogger
#End Region
#Region "properties"
    Public Property LoggerObject() As GalteZa.DLLogger
        Get
            LoggerObject = MyLogger
        End Get
        Set(value As GalteZa.DLLogger)
            MyLogger = value
        End Set
    End Property


#End Region
#Region "Types"

    Public Enum MACHINEPLATFORM As Integer
        DOS = 300
        OS2 = 400
        NT_2K_XP = 500
        OSF = 600
        VMS = 700
    End Enum

    ''' <summary>
    ''' The values equal the SV_TYPE_ bits below, so a MACHINE.TypeBits can be tested directly with
    ''' And, e.g. TypeBits And Server.
    ''' </summary>
    Public Enum MACHINETYPE As Integer
        Workstation = &H1
        Server = &H2
        SQLServer = &H4
        DomainController = &H8
        BackupDomainController = &H10
        TimeSource = &H20
        AppleFileProtocolServer = &H40
        NovellServer = &H80
        DomainMember = &H100
        PrintServer = &H200
        DialinServer = &H400
        UnixOrXenix = &H800
        NT_2K_XP = &H1000
        WinForWorkgroups = &H2000
        ServerFilePrintForNetware = &H4000
        ServerNT = &H8000
        PotentialBrowser = &H10000
        BackupBrowser = &H20000
        MasterBrowser = &H40000
        DomainMaster = &H80000
        ServerOSF = &H100000
        ServerVMS = &H200000
        Windows95OrHigher = &H400000
        DFSRoot = &H800000
        ClusterNode = &H1000000
        TerminalServer = &H2000000
        ClusterVirtualServer = &H4000000
    End Enum

    ''' <summary>
    ''' TestedPort and Status are not set by GetMasterBrowseList, so entries it returns carry 0 in
    ''' both.
    ''' </summary>
    Public Structure MACHINE
        Public Platform As MACHINEPLATFORM
        Public Name As String
        Public VersionMajor As Integer
        Public VersionMinor As Integer
        Public TypeBits As MACHINETYPE
        Public Comment As String
        Public TestedPort As Integer
        Public Status As Integer
    End Structure
#Region "structures,APIs,constants"
    Private Const MAX_PREFERRED_LENGTH As Integer = -1
    Private Const NERR_SUCCESS As Long = 0
    Private Const ERROR_MORE_DATA As Long = 234
    Private Const SV_TYPE_WORKSTATION As Long = &H1L
    Private Const SV_TYPE_SERVER As Long = &H2L
    Private Const SV_TYPE_SQLSERVER As Long = &H4L
    Private Const SV_TYPE_DOMAIN_CTRL As Long = &H8L
    Private Const SV_TYPE_DOMAIN_BAKCTRL As Long = &H10L
    Private Const SV_TYPE_TIME_SOURCE As Long = &H20L
    Private Const SV_TYPE_AFP As Long = &H40L
    Private Const SV_TYPE_NOVELL As Long = &H80L
    Private Const SV_TYPE_DOMAIN_MEMBER As Long = &H100L
    Private Const SV_TYPE_PRINTQ_SERVER As Long = &H200L
    Private Const SV_TYPE_DIALIN_SERVER As Long = &H400L
    Private Const SV_TYPE_XENIX_SERVER As Long = &H800L
    Private Const SV_TYPE_SERVER_UNIX As Long = SV_TYPE_XENIX_SERVER
    Private Const SV_TYPE_NT As Long = &H1000L
    Private Const SV_TYPE_WFW As Long = &H2000L
    Private Const SV_TYPE_SERVER_MFPN As Long = &H4000L
    Private Const SV_TYPE_SERVER_NT As Long = &H8000L






    Private Const SV_TYPE_POTENTIAL_BROWSER As Long = &H10000L
    Private Const SV_TYPE_BACKUP_BROWSER As Long = &H20000L
    Private Const SV_TYPE_MASTER_BROWSER As Long = &H40000L
    Private Const SV_TYPE_DOMAIN_MASTER As Long = &H80000L






    Private Const SV_TYPE_SERVER_OSF As Long = &H100000L
    Private Const SV_TYPE_SERVER_VMS As Long = &H200000L


    Private Const SV_TYPE_WINDOWS As Long = &H400000L ' Windows95 and above
    Private Const SV_TYPE_DFS As Long = &H800000L ' Root of a DFS tree

    Private Const SV_TYPE_CLUSTER_NT As Long = &H1000000L


    Private Const SV_TYPE_TERMINALSERVER As Long = &H2000000L
    Private Const SV_TYPE_DCE As Long = &H10000000L
    Private Const SV_TYPE_ALTERNATE_XPORT As Long = &H20000000L


    Private Const SV_TYPE_LOCAL_LIST_ONLY As Long = &H40000000L
    Private Const SV_TYPE_DOMAIN_ENUM As Long = &H80000000
    Private Const SV_TYPE_ALL As Long = &HFFFFFFFF

    Private Const MAJOR_VERSION_MASK As Long = &HFL





    ''' <summary>
    ''' The field order must match the native record, because PtrToStructure reads it sequentially;
    ''' Name and Comment point to Unicode strings inside the API buffer and are only valid until
    ''' NetApiBufferFree.
    ''' </summary>
    Private Structure SERVER_INFO_101
        Public PlatformID As Integer
        Public Name As IntPtr
        Public VersionMajor As Integer
        Public VersionMinor As Integer
        Public Type As Integer
        Public Comment As IntPtr
    End Structure

    Private Declare Auto Function NetApiBufferFree Lib "netapi32.dll" (ByVal bufptr As IntPtr) As Integer

    Private Declare Auto Function NetServerEnum Lib "netapi32.dll" (ByVal nullptr As Integer,
            ByVal Level As Integer, ByRef BufPtr As IntPtr, ByVal BufMaxLen As Integer,
            ByRef EntriesRead As Integer, ByRef TotalEntries As Integer,
            ByVal ServerType As Integer, ByVal Domain As IntPtr,
            ByVal ResumeHandle As Integer) As Integer


#End Region

#End Region
    ''' <returns>a structure representing the BL machines</returns>
    Public Function GetMasterBrowseList() As MACHINE()
        ' A Nothing domain becomes a null domain pointer in the API call.
        Return GetMasterBrowseList(Nothing)
    End Function
    ''' <summary>
    ''' Retourne la liste des serveurs accessibles depuis cette machine. Peut-être restreint
    ''' à un domain particulier
    ''' </summary>
    Public Function GetMasterBrowseList(Domain As String) As MACHINE()
        ' Each MACHINE added is a boxed copy, so reusing MyMachine across iterations does not
        ' overwrite earlier entries.
        Dim arr As New System.Collections.ArrayList  'retun MACHINE()
        Dim pBuf As IntPtr, setReadCount As Integer, setTotalCount As Integer
        Dim server As SERVER_INFO_101,
            topserver As Integer, EnumDomainName As IntPtr
        Dim MyMachine As MACHINE
        Dim ret As Int32,
            ServerTypeOfInterest As Integer
        Dim ServerStructSize As Integer
        '   Get the size of the structure
        ServerStructSize = Marshal.SizeOf(server)

        ' Only the workstation and server bits are requested, giving a mask of 1 Or 2 = 3;
        ' machines matching either bit are returned.
        ServerTypeOfInterest = SV_TYPE_WORKSTATION _
             Or SV_TYPE_SERVER

        '   Ensure Domain is NULL if empty string is passed, then get the server list
        If Domain Is Nothing Or Domain = "" Then
            EnumDomainName = New IntPtr(0)
        Else
            EnumDomainName = Marshal.StringToBSTR(Domain & Chr(0))
        End If

        Try
        ' Level 101 selects the SERVER_INFO_101 layout; MAX_PREFERRED_LENGTH (-1) lets the API
        ' allocate a buffer large enough for all entries.
        ret = NetServerEnum(0, 101, pBuf, MAX_PREFERRED_LENGTH,
            setReadCount, setTotalCount, ServerTypeOfInterest,
            EnumDomainName, 0)
        Catch ex As Exception
            ' netapi32 exists on Windows only. Elsewhere the failure is reported and the list is
            ' empty.
            Marshal.FreeBSTR(EnumDomainName)
            ReportError(ex, "MBL.GetMasterBrowseList")
            Return New MACHINE() {}
        End Try

        ' The domain string is freed here, and in the Catch above, so it is released on both
        ' paths.
        Marshal.FreeBSTR(EnumDomainName)

        Try
            ' Any other return code, including ERROR_MORE_DATA (234), adds nothing and the caller
            ' receives an empty array.
            If ret = NERR_SUCCESS Then
                For topserver = 0 To setReadCount - 1
                    'Get the information into a structure from the 
                    'pointer passed back in pBuf....
                    Dim _server As New IntPtr(pBuf.ToInt64() + (ServerStructSize * topserver))
                    server = CType(Marshal.PtrToStructure(_server, GetType(SERVER_INFO_101)), SERVER_INFO_101)
                    'Fill a MACHINE structure with essential info....
                    With MyMachine
                        .Name = Marshal.PtrToStringUni(server.Name) 'use Unicode (Uni) for retriving string
                        .Comment = Marshal.PtrToStringUni(server.Comment)
                        .Platform = server.PlatformID
                        .TypeBits = server.Type
                        ' Only the low four bits of the major version are kept, e.g. &H1A And &HF
                        ' gives 10.
                        .VersionMajor = server.VersionMajor And MAJOR_VERSION_MASK
                        .VersionMinor = server.VersionMinor
                    End With
                    arr.Add(MyMachine)
                Next topserver
            End If
        Catch ex As Exception
            Throw ex
        Finally
            '   Free the buffer...
            NetApiBufferFree(pBuf)
        End Try
        ' The Finally block has already freed the native buffer; the strings were copied into
        ' managed values before that.
        Return arr.ToArray(GetType(MACHINE))
    End Function

    ''' <summary>
    ''' Drops every 0 and 255 byte and maps the rest one-to-one through Chr, so zero padding left in
    ''' a receive buffer never reaches the result.
    ''' </summary>
    Private Function ByteArrayToString(ByVal b() As Byte) As String
        Dim result As String = ""
        For i As Integer = 0 To b.Length - 1
            If b(i) > 0 And b(i) < 255 Then result &= Chr(b(i))
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns True as soon as the TCP connection succeeds; ReturnStream is filled only when data
    ''' is already waiting at that moment.
    ''' </summary>
    Public Function CheckServerPort(ByVal ServerAddr As String, _
                                    ByVal Port As Integer, Optional ByRef ReturnStream As String = "") As Boolean
        Dim serverIP As System.Net.IPAddress
        CheckServerPort = False
        Dim myTCP As New TcpClient()

        Try
            Dim ipHostInfo As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(ServerAddr)
            ' When resolution yields no addresses, the input is parsed as a literal IP; a
            ' resolution failure throws and ends in the Catch, returning False.
            If ipHostInfo.AddressList.Length = 0 Then
                serverIP = System.Net.IPAddress.Parse(ServerAddr)
            Else
                ' The last resolved address is the one used.
                serverIP = ipHostInfo.AddressList(ipHostInfo.AddressList.Length - 1)
            End If


            ' Both timeouts are in milliseconds.
            myTCP.SendTimeout = 2
            myTCP.ReceiveTimeout = 2
            myTCP.Connect(serverIP, Port)

            Dim stream As NetworkStream = myTCP.GetStream()

            If stream.CanRead And stream.DataAvailable Then
                'do we have data ?
                Dim tempBuf(1024) As Byte
                Dim rc As Integer  'stream.Read will block me
                ' The buffer holds 1025 bytes (indices 0 to 1024), so one Read can return up to
                ' 1025.
                rc = stream.Read(tempBuf, 0, tempBuf.Length)
                ' ReDim Preserve to rc keeps rc + 1 bytes; e.g. rc = 5 keeps indices 0 to 5, where
                ' index 5 is still zero and ByteArrayToString drops it.
                If rc < 1024 Then ReDim Preserve tempBuf(rc)
                ReturnStream = ByteArrayToString(tempBuf)
            End If
            myTCP.Close()
            myTCP = Nothing
            CheckServerPort = True
            Console.WriteLine("Server OK For: " & ServerAddr)

        Catch ex As Exception
            ReportError(ex, "MBL.CheckServerPort", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Warning)
            CheckServerPort = False
        Finally
            ' Runs on both success and failure; on success myTCP was already set to Nothing, so it
            ' is not closed twice.
            If myTCP IsNot Nothing Then myTCP.Close()
            myTCP = Nothing
        End Try
    End Function

    Private Sub _WriteToLog(msg As String, Optional severity As GalteZa.DLLogger.LogSeverity_Enum = GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Information)
        If MyLogger IsNot Nothing Then
            MyLogger.WriteToLog(msg, severity, "")
        Else
            Console.WriteLine(msg)
        End If
    End Sub
    Private Sub ReportError(ex As Exception, Optional MoreInfo As String = "",
                            Optional Severity As GalteZa.DLLogger.LogSeverity_Enum = GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error)
        ' Produces text such as "<timestamp> - <message> [source:DLSQLAuthDialog]
        ' MBL.CheckServerPort", logged at Error severity unless a caller passes another.
        _WriteToLog(Now & " - " & ex.Message & " [source:DLSQLAuthDialog] " & MoreInfo, Severity)

    End Sub
#Region "constructor"
    Public Sub New(loggerObject As GalteZa.DLLogger)
        If loggerObject IsNot Nothing Then
            MyLogger = loggerObject
        End If
    End Sub
#End Region
End Class
