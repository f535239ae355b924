' Reads and writes named values under one registry key, built from a root hive, a key prefix and
' an app name, and lists that key's subkeys. SetValue and GetValue address the key by its full
' hive-qualified name through the shared Registry methods, while GetListOfChildren opens it
' relative to the chosen hive. When autoCreatePath is set, GetValue's first call on an instance
' writes an empty default value to create the key. Errors in GetValue go to the logger or the
' console and are kept in LastException, while SetValue only returns False.
Imports Microsoft.Win32

Namespace GalteZa
Public Class DLRegistry

    Dim MyLogger As DLLogger

    ''' <summary>
    ''' Set only by ReportError and never cleared, so it may hold an earlier failure after later
    ''' calls succeed.
    ''' </summary>
    Private _LastException As Exception


    ''' <summary>
    ''' Appended straight after the prefix; the default name has no trailing backslash, while
    ''' GenerateRandomAppName's does.
    ''' </summary>
    Public Property AppName As String = "Shared"
    Public Property Root As RegistryKey = Registry.CurrentUser

    Public ReadOnly Property LastException() As Exception
        Get
            Return _LastException
        End Get
    End Property

    Public Property LoggerObject As DLLogger
        Get
            Return MyLogger
        End Get
        Set(value As DLLogger)
            MyLogger = value
        End Set
    End Property

    ' set this to false if you are sure the key is present to improve performance
    Public Property autoCreatePath As Boolean = True

    Private _keyPrefix As String = "Software\GalteZa\"

    Public Property keyPrefix As String
        Get
            Return _keyPrefix
        End Get
        Set(value As String)
            _keyPrefix = value
            ' Ensures the prefix ends in a separator so prefix plus AppName forms a path, e.g.
            ' "Software\X" becomes "Software\X\".
            If Right(_keyPrefix, 1) <> "\" Then
                _keyPrefix = _keyPrefix + "\"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both branches record ex in _LastException; Severity only affects the logged or printed text.
    ''' </summary>
    Private Sub ReportError(ByVal ex As Exception, Optional MoreInfo As String = "", Optional Severity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Error)

        If Not (MyLogger Is Nothing) Then
            With MyLogger
                .WriteToLog(Now & " - " & ex.Message & " [source:SqlLib] " & MoreInfo, Severity, "")
            End With
        Else
            Console.WriteLine("{0} - {1} [source:SqlLib] {2} {3}", Now, ex.Message, MoreInfo, Severity.ToString)
        End If

        _LastException = ex

    End Sub

    Public Sub GenerateRandomAppName()
        AppName = Guid.NewGuid.ToString + "\"
    End Sub
    Public Function GetKeyName(Optional ByVal includeRoot As Boolean = True) As String
        Dim result As String = ""

        If includeRoot Then
            ' Registry.GetValue and SetValue need the full key name starting with the hive, e.g.
            ' "HKEY_CURRENT_USER\Software\GalteZa\Shared".
            result = _Root.ToString + "\" + _keyPrefix + AppName
        Else
            ' The hive-relative form that OpenSubKey needs, e.g. "Software\GalteZa\Shared".
            result = _keyPrefix + AppName
        End If

        Return result
    End Function

    ''' <summary>
    ''' Per instance, so each new DLRegistry repeats the key-creating write once.
    ''' </summary>
    Private _FirstLoad As Boolean = True

    ''' <summary>
    ''' Any exception is swallowed and reported only as False; nothing is logged and LastException
    ''' is left unchanged.
    ''' </summary>
    Public Function SetValue(ByVal valueName As String, ByVal value As Object, Optional ByVal objectType As Microsoft.Win32.RegistryValueKind = RegistryValueKind.String) As Boolean

        Try
            ' Mono refuses a number written as String, which Windows converts; convert it here.
            If objectType = RegistryValueKind.String Then value = CStr(value)
            Registry.SetValue(GetKeyName(True), valueName, value, objectType)

        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
    Public Function GetValue(ByVal valueName As String, Optional ByVal DefaultValue As Object = Nothing, Optional ByVal setDefaultValueIfEmpty As Boolean = False) As Object

        Dim objValue As Object = Nothing
        Try

            If (_FirstLoad = True) And (autoCreatePath = True) Then
                ' Registry.SetValue creates missing keys, so writing the unnamed value "" makes
                ' the key path exist before the read. The flag is cleared whether or not this
                ' write succeeded.
                SetValue("", "")
                _FirstLoad = False
            End If

            ' Gives Nothing when the value is absent.
            objValue = Registry.GetValue(GetKeyName(True), valueName, Nothing)

            If (setDefaultValueIfEmpty = True) And (objValue Is Nothing) Then
                ' Written directly rather than through SetValue, so a failure here reaches the
                ' Catch and ReportError.
                Registry.SetValue(GetKeyName(True), valueName, DefaultValue)
                objValue = DefaultValue
            End If

        Catch ex As Exception

            ReportError(ex)

        End Try

        Return objValue

    End Function

    Public Function GetListOfChildren() As List(Of String)

        Dim result As New List(Of String)
        Dim allKeys As RegistryKey

        ' The hives are compared by reference, and any other key falls back to LocalMachine.
        If Root Is Registry.CurrentUser Then
            allKeys = Registry.CurrentUser.OpenSubKey(GetKeyName(False))
        ElseIf Root Is Registry.LocalMachine Then
            allKeys = Registry.LocalMachine.OpenSubKey(GetKeyName(False))
        ElseIf Root Is Registry.ClassesRoot Then
            allKeys = Registry.ClassesRoot.OpenSubKey(GetKeyName(False))
        ElseIf Root Is Registry.CurrentConfig Then
            allKeys = Registry.CurrentConfig.OpenSubKey(GetKeyName(False))
        Else
            allKeys = Registry.LocalMachine.OpenSubKey(GetKeyName(False))
        End If

        ' A key not written yet has no children.
        If allKeys Is Nothing Then Return result
        Dim linkKeys() As String = allKeys.GetSubKeyNames
        ' Only the names are needed, so the key is closed before building the list.
        allKeys.Close()

        ' UBound of an empty array is -1, so a key without subkeys yields an empty list.
        For x As Integer = 0 To UBound(linkKeys)

            result.Add(linkKeys(x).ToString)

        Next

        Return result

    End Function


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Root As RegistryHive)
        MyBase.New()
        ' Hives not listed, such as Users, fall back to CurrentUser.
        Select Case Root
            Case RegistryHive.LocalMachine
                Me.Root = Registry.LocalMachine
            Case RegistryHive.ClassesRoot
                Me.Root = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                Me.Root = Registry.CurrentConfig
            Case Else
                Me.Root = Registry.CurrentUser
        End Select
    End Sub




End Class
End Namespace
