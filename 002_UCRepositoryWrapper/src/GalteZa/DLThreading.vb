Namespace GalteZa
''' <summary>
''' Methods and helpers for deailing with .NET Threading and background worker threads.
''' </summary>
''' <remarks>
''' DO NOT REF this directly in DW called code.
''' </remarks>
Public Class DLThreading
    Inherits System.Windows.Forms.Form
#Region "Properties"

    Private _hostForm As Form
    Private _boundListView As ListView
    Private _ActiveThreads() As Threading.Thread

    ''' <summary>The form that is hosting the worker threads.</summary>
    ''' <value>This form should almost always be used to specify a Invoke call to populate the listviewitems on segre gated threads</value>
    Property hostForm() As Form
        Get
            Return _hostForm
        End Get
        Set(value As Form)
            _hostForm = value
        End Set
    End Property

    ''' <summary>The listView that is being populated by the threads in the application</summary>
    ''' <value></value>
    Public Property boundListView() As ListView
        Get
            Return _boundListView
        End Get
        Set(value As ListView)
            _boundListView = value
        End Set
    End Property

    ''' <summary>A list of all the Active Threads (probably ideally passed per process, but somewhat useful for OnExit abort code)</summary>
    ''' <remarks>Not fully implemented.</remarks>
    Public Property ActiveThreads() As System.Threading.Thread()
        Get
            ActiveThreads = _ActiveThreads
        End Get
        Set(value As System.Threading.Thread())
            _ActiveThreads = value
        End Set
    End Property

    ''' <summary>The logger object passed in for debugging.  This allows logging put inside a thread from any thread instance</summary>
    ''' <value>This value must be passed in by the host application to an instance of the DLClass at init.</value>
    Public Property LoggerObject() As DLLogger
        Get
            LoggerObject = MyLogger
        End Get
        Set(value As DLLogger)
            MyLogger = value
        End Set
    End Property
    Dim MyLogger As New DLLogger
#End Region

    Public Sub New()
        MyLogger = LoggerObject
    End Sub

#Region "Subs"


    ''' <summary>
    ''' Builds the log line as "[SqlLib].[Name] &gt;text", or "[SqlLib] &gt;text" when FunctionName
    ''' is empty, and logs it at Verbose unless another severity is passed.
    ''' </summary>
    Private Sub WriteDebug(ByVal sText As String, Optional ByVal Sev As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Verbose, Optional ByVal FunctionName As String = "")
        Dim sMessageHead As String = "[SqlLib]"
        If FunctionName <> "" Then sMessageHead = sMessageHead & ".[" & FunctionName & "]"
        sMessageHead = sMessageHead & " >" & sText
        MyLogger.WriteToLog(sMessageHead, Sev, "")
    End Sub

#End Region
#Region "Functions"

    ''' <summary>Kills ALL active threads.  (This is NOT RECOMMENDED!  Instead, call WaitForAllThreads at the end of each loop.</summary>
    ''' <returns>Returns true/false.  A return of all true doesn't mean that the threads are terminated</returns>
    ''' <remarks></remarks>
    Public Function KillAllActiveThreads() As Boolean
        Try
            If ActiveThreads IsNot Nothing Then
                For Each ActiveThread As System.Threading.Thread In ActiveThreads
                    ' Only named threads get a warning line, but every non-null entry is aborted
                    ' below.
                    If ActiveThread IsNot Nothing AndAlso ActiveThread.Name IsNot Nothing Then
                        Dim sMessage As String = "Aborting " & ActiveThread.Name
                        MyLogger.WriteToLog(sMessage, DLLogger.LogSeverity_Enum.LogSeverity_Warning, "")
                    End If
                    ' Abort only requests the stop, so a thread may still be running when this
                    ' returns.
                    If ActiveThread IsNot Nothing Then ActiveThread.Abort()
                Next
            End If
            KillAllActiveThreads = True
        Catch ex As Exception
            ReportError(ex, "KillAllActiveThreads", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
    End Function

    Public Function WaitForAllThreads(ByVal Threads As System.Threading.Thread(), Optional ByVal TerminateDoneThreads As Boolean = False) As Long
        Dim bMoreActive As Boolean = True
        Dim bThreadsDone() As Boolean
        Dim ThreadWaitLong As Long = 0
        ' Threads must not be Nothing; an empty array gives an empty flag array and the loop ends
        ' after one pass.
        ReDim bThreadsDone(0 To Threads.Count - 1)
        ' Shares the caller's array so KillAllActiveThreads can abort the threads being waited on
        ' here.
        ActiveThreads = Threads
        Do While bMoreActive
            bMoreActive = False
            For i = 0 To Threads.Count - 1
                If Threads(i) Is Nothing Then Continue For
                If Threads(i).ThreadState <> Threading.ThreadState.Stopped Then
                    bMoreActive = True
                    ' Prints on the first pass and then every 250 passes, about every 5 seconds at
                    ' the 20 ms sleep.
                    If ThreadWaitLong Mod 250 = 0 Then System.Console.WriteLine("Thread " & i & " (out of " & (Threads.Count - 1) & ") is still active)")
                Else
                    ' The flag makes sure each finished thread is logged only once.
                    If Not bThreadsDone(i) Then
                        bThreadsDone(i) = True
                        WriteDebug("Thread " & i.ToString & " Done")
                        ' Clears the slot in the caller's own array, so GetNextAvailableThread
                        ' sees it as never used.
                        If TerminateDoneThreads Then Threads(i) = Nothing
                    End If
                End If
            Next
            ThreadWaitLong += 1
            Call Threading.Thread.Sleep(20)
        Loop
        ' Counts passes including the last, so it is at least 1; for example, 50 means roughly 1
        ' second of waiting.
        Return ThreadWaitLong
    End Function

    ''' <summary>Returns the first thread number of a thread that corresponds to an empty thread.</summary>
    ''' <param name="Threads">The array of threads</param>
    ''' <param name="ReturnNegativeIfNoneFree">Determines what this function does if none of the threads is found to be free.  Default (false) means the first thread in the list is reused.</param>
    ''' <param name="preferNewOverReuse">Whether or not never-used threads are preferable to empty threads.  True = Re-use empty threads.</param>
    ''' <returns>Returns the index of the next available thread.  ReturnNegativeIfNoneFree=False = Never returns a negative value</returns>
    ''' <remarks></remarks>
    Public Function GetNextAvailableThread(ByVal Threads As System.Threading.Thread(), Optional ByVal ReturnNegativeIfNoneFree As Boolean = True, Optional ByVal preferNewOverReuse As Boolean = True) As Integer
        Dim bFoundNonEmptyThread As Boolean = False
        Dim i As Integer = 0
        Dim EarliestEmptyThread As Integer = -1

        ' Threads must hold at least one element. A Nothing slot wins at once; a stopped slot wins
        ' at once only when preferNewOverReuse is False.
        Do While Not bFoundNonEmptyThread
            If Threads(i) Is Nothing Then
                Return i
            ElseIf (Not Threads(i).IsAlive) And (Threads(i).ThreadState = Threading.ThreadState.Stopped) Then
                If Not (preferNewOverReuse) Then
                    bFoundNonEmptyThread = True
                    Return i
                Else
                    ' A later stopped slot overwrites an earlier one, so this ends up as the
                    ' highest stopped index seen.
                    EarliestEmptyThread = i
                End If
            End If
            i += 1
            If i >= Threads.Count Then
                If EarliestEmptyThread >= 0 Then Return EarliestEmptyThread
                If Not ReturnNegativeIfNoneFree Then
                    ' Rescans from the start with no sleep, so the call blocks until some slot
                    ' becomes free.
                    i = 0
                Else
                    Return -1
                End If
            End If
        Loop
        Return i
    End Function
#End Region

#Region "UI Updaters"

    ''' <summary>
    ''' Matches LVAddRemoveItem so it can be passed to hostForm.Invoke from a worker thread.
    ''' </summary>
    Public Delegate Sub LVAddRemoveItemDelegate(ByVal TheItem As ListViewItem, ByVal bIsAdd As Boolean)

    ''' <summary>A generic Delegated add / remove call that can be used to add/remove from the UI list from an Invoking calling thread to avoid a "Can not modify the UI from a non-UI thread" errors.</summary>
    ''' <param name="TheItem">The item being added or removed (do not worry about nulls.</param>
    ''' <param name="bIsAdd">Is it an add or remove?  Valid entries: 1/True for add, 0/false for remove.</param>
    ''' <remarks>As a best practice, always use hostForm IfNot Me.InvokeRequired Then me.listView.whatPart=whatReplacementValue else host.invoke(AddressOf UpdateUI, Me.listView, whatPart, whatReplacementValue)</remarks>
    Sub LVAddRemoveItem(ByVal TheItem As ListViewItem, ByVal bIsAdd As Boolean)
        If Me.boundListView Is Nothing Or TheItem Is Nothing Then
            Exit Sub
        End If
        ' Touches the control directly, so this must run on the UI thread.
        With Me.boundListView
            If bIsAdd Then
                .Items.Add(TheItem)
            Else
                .Items.Remove(TheItem)
            End If
            ' Lets pending messages run, which can re-enter other handlers before scrolling.
            Application.DoEvents()
            .TopItem = TheItem
            TheItem.EnsureVisible()
        End With
    End Sub

#End Region

End Class

End Namespace
