Option Compare Text

Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Namespace GalteZa.Common
''' <summary>
''' Class holding common functions used throughout other projects
''' </summary>
Public Class DLCommonFunctions
    ''' <summary>
    ''' An instance keeps state between calls: the settings, the cancel flag, the last delimiters,
    ''' the truncation flag and the tree-search results. The file-wide Option Compare Text makes =
    ''' and &lt;&gt; on strings ignore case. .NET methods such as Contains, IndexOf and Replace stay
    ''' case-sensitive.
    ''' </summary>
    Private MyLogger As New DLLogger
    ''' <summary>
    ''' Get/set a logger object to send any messages to
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LoggerObject() As DLLogger
        Get
            Return MyLogger
        End Get
        Set(ByVal value As DLLogger)
            MyLogger = value
        End Set
    End Property

    Private Sub WriteDebug(ByVal sText As String, Optional ByVal Sev As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.LogSeverity_Verbose, Optional ByVal FunctionName As String = "")

    End Sub

    ''' <summary>
    ''' Set by stringToDataTableCancel, polled inside the parse loops, and cleared when a parse
    ''' ends.
    ''' </summary>
    Private bstringToDataTableCancel As Boolean = False

    ''' <summary>
    ''' ProgressChanged event
    ''' </summary>
    ''' <param name="progText"></param>
    ''' <param name="prComplete"></param>
    ''' <remarks></remarks>
    Public Event ProgressChanged(ByVal progText As String, ByVal prComplete As Integer)

#Region "Array Functions"
    ''' <summary>
    ''' Define a data structure to be used when sorting TreeViews
    ''' </summary>
    ''' <remarks></remarks>

    Public Structure HierarchyArray
        ''' <summary>
        ''' ParentID 0 marks a root; no parent lookup is made for it.
        ''' </summary>
        Dim ID As Integer
        Dim ParentID As Integer
        Dim Level As Integer
    End Structure

    Private Function IDInList(ByVal WhatID As Integer, ByVal MyList() As DLCommonFunctions.HierarchyArray) As Boolean
        Dim I As Integer = Nothing
        Dim bFromList As Boolean = False
        ' Unfilled NewList slots also hold ID 0. ID 0 therefore never counts as present, and an
        ' entry with ID 0 is added each time it is reached.
        If WhatID = 0 Then
            Return False
        End If

        For I = 0 To MyList.Length - 1
            If MyList(I).ID = WhatID Then
                bFromList = True
                Exit For
            End If
        Next

        Return bFromList

    End Function

    ''' <summary>
    ''' Sort an array of hierarchical structure
    ''' </summary>
    ''' <param name="OriginalList"></param>
    ''' <param name="NewList"></param>
    ''' <param name="Level"></param>
    ''' <param name="NewListIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SortArrayByHierarchy(ByVal OriginalList() As DLCommonFunctions.HierarchyArray, _
                                  ByRef NewList() As DLCommonFunctions.HierarchyArray, _
                                  Optional ByRef Level As Integer = 0, _
                                  Optional ByRef NewListIndex As Integer = 0, _
                                  Optional ByRef LookForID As Integer = 0) As Boolean

        Dim i As Integer = Nothing
        Dim RecursiveReturn As Boolean = False
        Dim OrigIndex As Integer = -1
        Try
            ' A parent chain that loops back on itself would recurse without end. The throw is
            ' caught below, so the nested call returns False.
            If Level > 255 Then
                Throw New Exception("Nested level passed " & CStr(Level))
            End If
            ' A LookForID missing from OriginalList leaves OrigIndex at -1, so the whole list is
            ' walked again one level deeper.
            If LookForID > 0 Then
                For i = 0 To OriginalList.Length - 1
                    If OriginalList(i).ID = LookForID Then
                        OrigIndex = i
                        Exit For
                    End If
                Next
            End If

            For i = 0 To OriginalList.Length - 1
                If OrigIndex = -1 Or OrigIndex = i Then
                    ' The parent is placed before its child by recursing first. Level is the
                    ' recursion depth at which an entry is first added, not its depth from the
                    ' root. For C under B under A, listed as C, B, A, the result is A(2), B(1),
                    ' C(0).
                    If OriginalList(i).ParentID <> 0 Then
                        RecursiveReturn = SortArrayByHierarchy(OriginalList, NewList, Level + 1, NewListIndex, OriginalList(i).ParentID) 'scan for parent
                    End If
                    If IDInList(OriginalList(i).ID, NewList) = False Then
                        ' NewList is never resized, so the caller must size it for every entry.
                        ' Writing past its end is caught and reported, and the call returns False.
                        NewList(NewListIndex) = OriginalList(i)
                        NewList(NewListIndex).Level = Level
                        NewListIndex = NewListIndex + 1
                    End If
                End If
            Next

            ' Nested results are not consulted. Every call that finishes its loop returns True.
            RecursiveReturn = True
            Return RecursiveReturn

        Catch ex As Exception
            ReportError(ex, "SortArrayByHierarchy", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            RecursiveReturn = False
            Return RecursiveReturn
        End Try

    End Function
#End Region

#Region "TreeView Functions"
    ''<Summary>
    '' Remove a treeview node with a specific name
    ''</Summary>
    Public Function treeViewRemoveByName(ByVal TV As TreeView, ByVal sNodeName As String) As Boolean
        Dim RetVal As Boolean = True
        Dim tvn As TreeNode
        Dim tvn_List() As TreeNode
        Try
            tvn_List = TV.Nodes.Find(sNodeName, True)
            For Each tvn In tvn_List
                TV.Nodes.Remove(tvn)
            Next
        Catch ex As Exception
            ReportError(ex, "treeViewRemoveByName", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            RetVal = False

        End Try
        Return RetVal

    End Function

    ''' <summary>
    ''' treeViewFindAll accumulates results here across its recursive calls. The same list instance
    ''' is returned to every caller and cleared by the next top-level search.
    ''' </summary>
    Private TNC As List(Of TreeNode)

    <Obsolete("Use DLTreeViewExtender which has a better version of this function")> _
    Public Function treeViewFindAll(ByVal TV As TreeView,
                                    ByVal FindString As String,
                                    ByVal bWildCard As Boolean,
                                    ByVal bSearchInName As Boolean,
                                    ByVal bSearchInText As Boolean,
                                    ByVal bSearchInTag As Boolean,
                                    Optional ByVal internalRoot As TreeNode = Nothing,
                                    Optional ByVal highLightResults As Boolean = False) As List(Of TreeNode)


        Dim nc As TreeNodeCollection
        Dim HighlightColour As Color = Color.LightGreen

        If highLightResults And HighlightColour = Color.Black Then
            HighlightColour = Color.Yellow
        End If


        ' A call without internalRoot starts a new search. Item(0) needs the tree to have at least
        ' one root node.
        If internalRoot Is Nothing Then ' If it's the first method call, then this is where we start.
            TNC.Clear()
            internalRoot = TV.Nodes.Item(0)
            nc = TV.Nodes
        Else
            nc = internalRoot.Nodes
        End If

        Try
            For Each tvn In nc
                ' = ignores case under Option Compare Text, while Contains is case-sensitive. A
                ' node matching on name, text and tag is added once per match.
                If bSearchInName And tvn.Name IsNot Nothing Then
                    If bWildCard Then
                        If tvn.Name.Contains(FindString) Then
                            WriteDebug("Adding " & tvn.fullpath)
                            TNC.Add(tvn)
                            If highLightResults Then
                                tvn.BackColor = HighlightColour
                            End If
                        End If
                    ElseIf tvn.Name = FindString Then
                        TNC.Add(tvn)
                        If highLightResults Then
                            tvn.BackColor = HighlightColour
                        End If
                    End If
                End If

                If bSearchInText And tvn.Text IsNot Nothing Then
                    If bWildCard Then
                        If tvn.Text.Contains(FindString) Then
                            TNC.Add(tvn)
                            If highLightResults Then
                                tvn.BackColor = HighlightColour
                            End If
                        End If
                    ElseIf tvn.Text = FindString Then
                        TNC.Add(tvn)
                    End If
                End If

                ' Tag is Object, so Contains is resolved at run time and needs a Tag whose type
                ' has such a member.
                If bSearchInTag And tvn.Tag IsNot Nothing Then
                    If bWildCard Then
                        If tvn.Tag.Contains(FindString) Then
                            TNC.Add(tvn)
                            If highLightResults Then
                                tvn.BackColor = HighlightColour
                            End If
                        End If
                    ElseIf tvn.Tag = FindString Then
                        TNC.Add(tvn)
                        If highLightResults Then
                            tvn.BackColor = HighlightColour
                        End If
                    End If
                End If

                'nested? search the sub-nodes
                If tvn.GetNodeCount(True) > 0 Then
                    treeViewFindAll(TV, FindString, bWildCard, bSearchInName, bSearchInText, bSearchInTag, tvn, highLightResults)
                End If
            Next
        Catch ex As Exception
            ReportError(ex, "treeViewFindAll." & internalRoot.Text, DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)

            ' Throw ex restarts the exception's stack trace here.
            Throw ex
        End Try
        Return TNC
    End Function
#End Region

#Region "String Functions"
    ''<Summary>
    '' Return a char freqeuncy Table for input string
    ''</Summary>
    Public Function stringCreateCharRankTable(ByVal st As String) As SortedDictionary(Of Char, Integer)
        Dim CurrentChar As Char = Nothing
        Dim dictionaty As New SortedDictionary(Of Char, Integer)
        ' Keys come out sorted by character: "abca" gives a=2, b=1, c=1.
        For I As Long = 0 To st.Count - 1
            CurrentChar = st.Substring(I, 1)
            If dictionaty.ContainsKey(CurrentChar) = False Then
                dictionaty.Add(CurrentChar, 1)
            Else
                dictionaty(CurrentChar) += 1
            End If
        Next

        Return dictionaty
    End Function
    ''<Summary>
    '' Return a number detailing the number of occurance of a findstring inside a string
    ''</Summary>
    Public Function StringOccurance(ByVal st As String, ByVal findSt As String) As Integer
        ' Counts non-overlapping matches: "aaaa" with "aa" gives 2. An empty findSt never moves
        ' StartPos forward, so the loop would not end.
        Dim StartPos As Integer = 0
        Dim RetVal As Integer = 0

        Try
            Do While StartPos >= 0
                StartPos = st.IndexOf(findSt, StartPos)
                If StartPos >= 0 Then
                    RetVal += 1
                    StartPos = StartPos + findSt.Length
                End If
            Loop

        Catch ex As Exception
            ReportError(ex, "StringOccurance", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return RetVal
    End Function

    ''<Summary>
    '' Converts a given string to its equivalent char statement
    '' i.e. 'you' = ' CHAR(121)+CHAR(111)+ CHAR(117) '
    '' SQL workaround for when you need to include a string in the where section of an obfuscated statement
    ''</Summary>
    Public Function ConvertStringToCharAsciiCodes(ByVal st As String) As String
        Dim CharCode As Integer = Nothing
        Dim RetVal As String = ""

        Try
            For CharPos As Integer = 0 To st.Length - 1
                ' Encoding.Default is the ANSI code page. Only the first byte of each character's
                ' encoding is used. Example: "AB" gives CHAR(65)+CHAR(66).
                CharCode = Encoding.Default.GetBytes(CType(st, Char()), CharPos, 1)(0)
                RetVal = RetVal & "CHAR(" & CharCode & ")"
                If CharPos < st.Length - 1 Then
                    RetVal = RetVal & "+"
                End If
            Next
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)

        End Try

        Return RetVal

    End Function
    ''<Summary>
    '' Convert a string to legal Character Escape sequences
    '' i.e. 123<line feed>321 becomes 123\n321
    '' See https://msdn.microsoft.com/en-us/library/h21280bw.aspx?f=255&MSPPError=-2147217396
    ''</Summary>
    Public Function ConvertStringToValidEscapeSequences(ByVal st As String) As String
        Dim RetVal As String = ""
        Try
            RetVal = st
            If RetVal IsNot Nothing Then
                ' CRLF is replaced before CR, so a pair becomes a single \n. A lone CR becomes \r,
                ' and a lone LF is left as is.
                RetVal = RetVal.Replace(vbCrLf, "\n")
                RetVal = RetVal.Replace(vbTab, "\t")
                RetVal = RetVal.Replace(vbBack, "\b")
                RetVal = RetVal.Replace(vbCr, "\r")

            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)

        End Try

        Return RetVal

    End Function

    Public Function HexToString(ByVal HexString As String) As String
        Dim RetVal As String = ""
        Dim SI As String, II As Integer
        Dim StringLen As Integer
        Try
            ' Every lower-case "0x" and every dash is removed, so "0x4142" and "41-42" both give
            ' "AB". An odd digit count fails on the last digit, and the characters decoded so far
            ' are returned.
            SI = HexString.Replace("0x", "")
            SI = SI.Replace("-", "")
            If isValidHexString(SI) Then
                StringLen = SI.Length
                For II = 0 To StringLen - 1 Step 2
                    ' Chr maps values above 127 through the current ANSI code page.
                    RetVal = RetVal & Chr(Convert.ToByte(SI.Substring(II, 2), 16))
                Next
            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)

        End Try
        Return RetVal
    End Function

    Public Function isValidHexString(ByVal hexString As String) As Boolean
        Dim RetVal As Boolean = False
        Try
            ' \Z also accepts one trailing newline. An empty string fails because at least one
            ' digit is required.
            RetVal = Regex.IsMatch(hexString, "\A\b[0-9a-fA-F]+\b\Z")

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return RetVal
    End Function

    Public Function StringToHex(ByVal str As String, Optional ByVal addZeroXPerfix As Boolean = False) As String
        Dim RetVal As String = ""
        Try
            ' ASCII encoding turns each non-ASCII character into "?" (0x3F). Example: "AB" gives
            ' "4142", or "0x4142" with the prefix.
            Dim myBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(str)

            RetVal = System.BitConverter.ToString(myBytes).Replace("-", "")

            If addZeroXPerfix Then
                RetVal = "0x" & RetVal
            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)

        End Try

        Return RetVal

    End Function
    ''<Summary>
    '' Return the row/col Size to break a string into rows
    '' If a prognosis fails, then zero is returned.
    '' In order to succeed, we need a string with >= 1 line seperator char and at least 1 column
    '' to guess the right column size
    ''</Summary>
    Public Function stringGuessRowFixedSize(ByVal st As String, ByVal rcd As RowFieldDelimiters) As Integer

        ' Returns the most frequent count of field delimiters per line, which is one less than the
        ' column count: lines with 3, 3 and 2 commas give 3. Only the first character of the row
        ' delimiter splits lines. Only the first 10000 characters are sampled. On a tie, the count
        ' enumerated first is kept.
        Dim NumColumns As New Dictionary(Of Integer, Integer)
        Dim OccuranceCount As Integer = 0
        Dim RetVal As Integer = 0

        If Len(st) > 10000 Then
            st = Left(st, 10000)
        End If
        For Each Line As String In st.Split(CType(rcd.Row, Char))
            OccuranceCount = StringOccurance(Line, rcd.Field)
            If NumColumns.ContainsKey(OccuranceCount) = False Then
                NumColumns.Add(OccuranceCount, 0)
            End If
            NumColumns(OccuranceCount) += 1

        Next
        OccuranceCount = 0
        For Each kvp As KeyValuePair(Of Integer, Integer) In NumColumns
            If kvp.Value > OccuranceCount Then
                RetVal = kvp.Key
                OccuranceCount = kvp.Value
            End If
        Next


        Return RetVal
    End Function


    Private Function maxStringLengthForDataType(ByVal dataType As Type) As Integer
        ' Widths are the text lengths of each type's maximum value: Int16 5, Int32 10, Int64 19.
        ' Double and DateTime widths follow the current culture's formatting. Unlisted types,
        ' String included, give -1.
        Dim RetVal As Integer = -1
        If dataType Is GetType(Guid) Then
            RetVal = 36
        ElseIf dataType Is GetType(Boolean) Then
            RetVal = Boolean.FalseString.Length
        ElseIf dataType Is GetType(Int16) Then
            Dim someValue As Int16 = Int16.MaxValue
            RetVal = someValue.ToString.Length
        ElseIf dataType Is GetType(Int32) Then
            RetVal = Int32.MaxValue.ToString.Length
        ElseIf dataType Is GetType(Int64) Then
            RetVal = Int64.MaxValue.ToString.Length
        ElseIf dataType Is GetType(Double) Then
            RetVal = Double.MaxValue.ToString.Length
        ElseIf dataType Is GetType(DateTime) Then
            RetVal = DateTime.MaxValue.ToString.Length
        End If

        Return RetVal
    End Function


    ''<Summary>
    '' Try to guess the row fields delimiters
    ''</Summary>
    Public Function stringGuessRowFieldDelimiters(ByVal st As String) As RowFieldDelimiters
        'define the common delimiters I will use:
        Dim colDelimitersArray() As String = {vbTab, Chr(1), ",", ";", "|", _
                                              "&&", "&", _
                                              "   ", _
                                              "  ", _
                                              " ", _
                                              Chr(255), _
                                              Chr(0)}

        'define the common row delimiters: : As the probability of a \n in the input string is much higher than \r\n we might
        'need to loop more than once to cater for this. 
        'Example: The scanned string contains 20 \r\n and 50 \n. Both sequences are acceptable as a row delimiter. So instead of
        'going for the most common one, we'll go with both.
        Dim rowDelimitersArray() As String = {vbCrLf, vbCr, vbLf, "\N"}

        ' The first delimiter in array order that reaches the threshold wins, so tab beats comma,
        ' and longer space runs are tried before shorter ones. Only one row delimiter is chosen,
        ' and CRLF is tried before CR and LF. The threshold is occurrences per 100 characters.
        ' Field delimiters need 1.0, then 0.5, 0.25 and 0.125. Row delimiters need 0.4, halving
        ' down to 0.0125. In a 10000-character sample that means 100 down to 13 field delimiters,
        ' and 40 down to 2 row delimiters.
        Dim RetVal As New RowFieldDelimiters
        Dim OccurranceCount As Integer = 0
        Dim PercentOccurances As Single = 0.4 'start with 0.4%
        Dim PercentColumns As Single = 1.0 'start with 1%

        If Len(st) > 10000 Then
            st = Left(st, 10000)
        End If
        WriteDebug("Started Analyzing Delimiters", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "stringGuessRowFieldDelimiters")

        ' A set override skips detection, because the loop below runs only while Field is Nothing.
        If OverrideColumnDelimiter Then
            RetVal.Field = OverrideColumnDelimiterString
            WriteDebug("Overriding automatic column detection with specified string: " & OverrideColumnDelimiterString)
        End If

        Do While RetVal.Field Is Nothing And PercentColumns > 0.1
            For Each delim As String In colDelimitersArray
                OccurranceCount = StringOccurance(st, delim)
                If OccurranceCount > 0 Then
                    If (OccurranceCount * 100) / st.Count >= PercentColumns Then
                        RetVal.Field = delim
                        Exit For
                    End If
                End If
            Next
            PercentColumns = PercentColumns / 2
        Loop 'do till we find the ideal stringfield stringsplit

        Do Until RetVal.Row IsNot Nothing Or PercentOccurances <= 0.01 'do till we find the row
            For Each delim As String In rowDelimitersArray
                OccurranceCount = StringOccurance(st, delim)
                If OccurranceCount > 0 Then
                    If (OccurranceCount * 100) / st.Count >= PercentOccurances Then
                        RetVal.Row = delim
                        Exit For
                    End If
                End If
            Next
            PercentOccurances = PercentOccurances / 2
        Loop

        If RetVal.Field IsNot Nothing And RetVal.Row IsNot Nothing Then
            WriteDebug("Delimiters: " & StringToHex(RetVal.Field.ToString, True) & ", " & StringToHex(RetVal.Row.ToString, True), DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "stringGuessRowFieldDelimiters")
        Else
            WriteDebug("Could not find valid delimiters in string", DLLogger.LogSeverity_Enum.LogSeverity_Warning, "stringGuessRowFieldDelimiters")
        End If

        ' Stored for ApplyInputStringLimit, which reads the row delimiter from here.
        _CurrentDelimiters = RetVal
        Return RetVal
    End Function


    ''<Summary>
    '' Check whether the inputstring is a numeric
    ''</Summary>
    Public Function myIsNumeric(ByVal st As String) As Boolean
        Dim RetVal As Boolean = False

        ' Passing a String where a Char is expected uses its first character, so the value must
        ' start with a digit: "-5" and ".5" are rejected. And does not short-circuit, so all three
        ' tests run.
        If IsNumeric(st) And Char.IsNumber(st) And (st.Contains(",") = False Or EliminateCommaSeparatorInNumbers) Then
            RetVal = True
        End If

        Return RetVal
    End Function

    ''<Summary>
    '' Check whether the inputstring is a boolean. This can only be designated by 1 or 0, but must NOT be zero-padded
    ''</Summary>
    Public Function myIsBoolean(ByVal st As String, Optional ByVal RelyOnTrueFalseString As Boolean = True, Optional ByVal RelyOn10 As Boolean = False) As Boolean
        Dim RetVal As Boolean = False

        ' RetVal receives TryParse's success flag, not the parsed value, so "false" also returns
        ' True. Only true/false text counts unless RelyOn10 is passed. guessDataType leaves it
        ' off, so "1" and "0" are typed as numbers.
        If RelyOnTrueFalseString Then
            RetVal = Boolean.TryParse(st, RetVal)
        End If

        If RelyOn10 Then
            If st = "1" Or st = "0" Then
                RetVal = True
            End If
        End If

        Return RetVal
    End Function

    Public Function MyIsDate(ByVal dt As String) As Boolean
        Dim RetVal As Boolean = False
        ' IsDate follows the current culture's date formats.
        If IsDate(dt) = True And dt.Contains(",") = False Then 'numbers with commas are shown as valid "DATES" by datatableload. I found this bug during scanning and analyzing of datatypes
            RetVal = True
        End If

        Return RetVal

    End Function

    Public Function guessDataType(ByVal inSt As String) As System.Type
        Dim RetVal As System.Type = System.Type.GetType("System.String")

        Try
            ' Checks run in this order: Boolean, number, date, Guid. Anything else stays String.
            If myIsBoolean(inSt, True) Then
                RetVal = System.Type.GetType("System.Boolean")
            ElseIf myIsNumeric(inSt) Or EliminateCommaSeparatorInNumbers And IsNumeric(Replace(inSt, ",", "")) Then
                If inSt.Contains(".") Then
                    RetVal = System.Type.GetType("System.Double")
                Else
                    ' 2147483647 is Int32.MaxValue. A whole number outside the Int64 range makes
                    ' CLng throw, and the catch leaves the result as String.
                    If CLng(Replace(inSt, ",", "")) <= 2147483647 Then
                        RetVal = System.Type.GetType("System.Int32")
                    Else
                        RetVal = System.Type.GetType("System.Int64")
                    End If
                End If
            ElseIf MyIsDate(inSt) Then
                RetVal = System.Type.GetType("System.DateTime")
            ElseIf IsGuid(inSt) Then
                RetVal = System.Type.GetType("System.Guid")
            End If

        Catch ex As Exception
            ReportError(ex, "guessDataType", DLLogger.LogSeverity_Enum.LogSeverity_Warning, False, Nothing)
        End Try

        Return RetVal
    End Function

    Private IsGuidR As Regex

    Public Function IsGuid(ByVal stGuid As String, Optional ByVal useRegExMethod As Boolean = True) As Boolean
        Dim RetVal As Boolean = False

        If useRegExMethod = False Then
            Try
                ' Accepts every format the Guid constructor parses. Any exception counts as not a
                ' Guid.
                Dim g As Guid = New Guid(stGuid)
                RetVal = True
            Catch ex As Exception
                RetVal = False
            End Try
        Else
            Try
                ' The compiled regex is built once per instance, on first use. Each brace is
                ' optional on its own, and a parenthesised form does not match.
                If IsGuidR Is Nothing Then
                    IsGuidR = New Regex("^(\{){0,1}[0-9a-fA-F]{8}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{12}(\}){0,1}$", RegexOptions.Compiled)
                End If

                RetVal = IsGuidR.IsMatch(stGuid)

            Catch ex As Exception
                ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            End Try

        End If
        Return RetVal

    End Function

    ''<Summary>
    '' Check if the given string is a quoted identifier and if so, remove it.
    '' Quote identifies are wrapped inside "..." characters amd cater for those who input commas and want to group them.
    '' I.e. "John Smith", "My Drawer" would otherwise count to 4 fields instead of 2
    ''</Summary>

    Public Function EliminateQuotedIdentifier(ByVal inString As String, _
                                              Optional ByVal QuotedIdentifierLeft As String = """", _
                                              Optional ByVal QuotedIdentifierRight As String = """")

        ' No return type is declared, so the result is Object. Only one outer pair is removed:
        ' "John Smith" in quotes gives John Smith. A lone qualifier character gives Mid a negative
        ' length; the exception is caught and the input returned unchanged.
        Dim RetVal As String = inString

        Try
            If RetVal IsNot Nothing Then
                If Left(RetVal, Len(QuotedIdentifierLeft)) = QuotedIdentifierLeft And _
                    Right(RetVal, Len(QuotedIdentifierRight)) = QuotedIdentifierRight Then
                    RetVal = Mid(RetVal, Len(QuotedIdentifierLeft) + 1, Len(RetVal) - Len(QuotedIdentifierLeft) - Len(QuotedIdentifierRight))
                End If
            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)

        End Try

        Return RetVal

    End Function

    ''<Summary>
    '' Given a string, and a TextQualifier, build a string same size with bit-mask determining
    '' which parts should be ignored when parsing (they are wrapped inside " " characters
    ''</Summary>

    Private Function buildTextQualifiersIgnoreRanges(ByVal inSt As String, _
                                                     ByVal textQualifier As String) As String
        ' The mask has one character per input position, except the last textQualifier.Length
        ' positions. The toggle happens before writing, so an opening qualifier is marked 1 and a
        ' closing one 0. Example: a,"b,c",d gives 00111100.
        Dim RetVal As String = ""
        Dim q As Boolean = False
        For I As Integer = 1 To inSt.Length - textQualifier.Length
            If Mid(inSt, I, textQualifier.Length) = textQualifier Then
                q = Not q
            End If

            If q Then
                RetVal = RetVal & "1"
            Else
                RetVal = RetVal & "0"
            End If
        Next

        Return RetVal
    End Function

    ''<Summary>
    '' Apply input string limit if required
    ''</Summary>
    Private Function ApplyInputStringLimit(ByVal st As String, Optional ByVal bExtendToNextEndOfLine As Boolean = True)
        ' No return type is declared, so the result is Object. The limit is compared with the
        ' character count. IndexOf finds the first row delimiter at or after the limit, then
        ' LastIndexOf searches back from there. A result of 0 falls back to the plain limit.
        ' IsDataTruncated only changes when a limit is set.
        Dim RetVal As Long = LimitInputSizeBytes
        If RetVal > 0 Then
            If st.Length > RetVal Then
                If bExtendToNextEndOfLine And RetVal < Int32.MaxValue Then 'check to avoid possible overflow error
                    RetVal = st.IndexOf(_CurrentDelimiters.Row, CType(RetVal, Integer)) 'next end of line delimiter
                    If bExtendToNextEndOfLine Then
                        RetVal = st.LastIndexOf(_CurrentDelimiters.Row, CType(RetVal, Integer)) 'last end of line delimiter
                    End If
                    If RetVal = 0 Then
                        RetVal = LimitInputSizeBytes
                    Else
                        WriteDebug("String limitation has been extended to fit the last line. New extended size is " & RetVal.ToString)
                    End If
                End If

                WriteDebug("String size has been truncated from " & st.Length.ToString & " to " & RetVal.ToString & " (bytes)")
                _IsDataTruncated = True
                Return Left(st, CType(RetVal, Integer))
            Else
                _IsDataTruncated = False
                Return st
            End If
        Else
            Return st
        End If
    End Function
    ''<Summary>
    '' Cancel a hungup string to datatable
    ''</Summary>
    Public Sub stringToDataTableCancel()
        ' A running stringToDataTable sees this only at its next polling point.
        bstringToDataTableCancel = True
        WriteDebug("Cancel Request sent!", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
    End Sub

    ''<Summary>
    '' Convert an XML string to a datatable
    ''</Summary>
    Private Function xmlStringToDatatable(ByVal xmlString As String, Optional ByVal wrapWithXMLTags As Boolean = False) As DataTable
        Dim RetDT As New DataTable
        Dim DS As New DataSet
        Dim I As Integer


        Dim reader As New System.IO.StringReader(Trim(xmlString))

        Try
            DS.ReadXml(reader)
        Catch ex As Exception
            ' The multiple-roots case is recognised by message text and retried once inside a
            ' single <xml> root. The retry has no handler of its own, so its failure propagates
            ' out of this method.
            If ex.Message.Contains("There are multiple root elements") Then
                If Left(LTrim(xmlString), 5) <> "<xml>" Then
                    xmlString = "<xml>" & xmlString & "</xml>"
                End If

                Dim bfReader As New System.IO.StringReader(xmlString)
                DS.ReadXml(bfReader)
            Else
                ReportError(ex, "xmlStringToDatatable", DLLogger.LogSeverity_Enum.LogSeverity_Warning, False, Nothing)
            End If
        End Try


        'At this stage, XML might be a dataset with many tables or rows in it. we need to convert it to a single datatable
        'It will work for 1 level deep Lists. Anything in between i.e. a child definition with subnodes etc. will probably fall apart
        Dim maxRows As Integer = 0
        Dim maxID As Integer = 0
        ' The table with the most rows wins, and a tie keeps the earlier one. With no tables, an
        ' empty DataTable is returned, never Nothing.
        For I = 0 To DS.Tables.Count - 1
            If DS.Tables(I).Rows.Count > maxRows Then
                maxID = I
                maxRows = DS.Tables(I).Rows.Count
            End If
        Next

        WriteDebug("XML with most records at table " & maxID.ToString & " containing " & maxRows.ToString & " row/s")
        If DS.Tables.Count > 0 Then
            Return DS.Tables(maxID)
        End If

        Return RetDT

    End Function
    ''<Summary>
    '' Convert a datatable to a CSV seperated by fields and rows
    ''</Summary>
    Private Function dataTableToCSV(ByVal dt As DataTable, ByVal delims As RowFieldDelimiters) As String
        Dim csvString As String = ""
        Dim x As Integer
        Dim y As Integer
        Dim obj As Object
        ' x - Count < -1 holds for every column but the last, which gets the row delimiter
        ' instead. With 3 columns, field delimiters follow columns 0 and 1 and a row delimiter
        ' follows column 2. Values are written with ToString and are not quoted or escaped.
        For x = 0 To dt.Columns.Count - 1
            csvString = csvString + dt.Columns.Item(x).ColumnName + If(x - dt.Columns.Count < -1, _
                                                                delims.Field, _
                                                                If(x - dt.Columns.Count = -1, delims.Row, ""))
        Next
        For Each obj In dt.Rows
            For y = 0 To dt.Columns.Count - 1
                csvString = csvString + obj(y).ToString + If(y - dt.Columns.Count < -1, _
                                                            delims.Field, _
                                                            If(y - dt.Columns.Count = -1, delims.Row, ""))
            Next

        Next
        Return csvString

    End Function

    ''<Summary>
    '' Given a filed name, strip all characters that are not legal in a ms Sql server object name
    ''</Summary>
    Private Function stripCharsFromString(ByVal theString As String, ByVal charlist As List(Of String)) As String
        Dim RetVal As String = theString
        Try
            If RetVal IsNot Nothing Then
                RetVal = RetVal.Trim
                For Each st As String In charlist
                    RetVal = RetVal.Replace(st, "_")
                Next
                'now remove double underscores
                For I As Integer = 0 To 5
                    ' Each pass halves every run of underscores, so six passes collapse runs of up
                    ' to 64 into one.
                    RetVal = RetVal.Replace("__", "_")
                Next
            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return RetVal

    End Function
    ''<Summary>
    '' Give a probability that the String is an XML source
    ''</Summary>
    Private Function xmlProbability(ByVal st As String) As Single
        'calculate poly-points for any XML or HTML put <, > and </> and \r\n
        Dim RetVal As Single = 0.0
        Try
            Dim symH As Long
            Dim symT As Long
            Dim symE As Long
            Dim newLine As Long
            Dim d As Single
            Dim thisRetval As Single

            If Len(st) > 10000 Then
                st = Left(st, 10000)
            End If

            ' Contains is case-sensitive here.
            If st.Contains("<?xml version=""1.0""") Then
                RetVal = 0.8
            End If

            ' With more than three CRLFs, the average of the <, > and /> counts per CRLF is used.
            ' The result is 1.0 when that average plus the 0.8 header weight exceeds 1.0, and the
            ' plain average otherwise. With three or fewer CRLFs the result stays 0.8 or 0.
            ' Example: 10 CRLFs with 20 <, 20 > and 5 /> give (2+2+0.5)/3 = 1.5, capped to 1.0.
            symH = StringOccurance(st, "<")
            symT = StringOccurance(st, ">")
            symE = StringOccurance(st, "/>")
            newLine = StringOccurance(st, vbCrLf)

            If newLine > 3 Then
                d = ((symH / newLine) + (symT / newLine) + (symE / newLine)) / 3
                thisRetval = d + RetVal
                If thisRetval > 1.0 Then
                    RetVal = 1.0
                Else
                    RetVal = d
                End If
            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try
        Return RetVal
    End Function
    ''<Summary>
    '' Convert an xml string to flat text. No need to loop all columns to detect datatypes as the xmlSerializer does that
    ''</Summary>
    Private Function xmlStringToFlatText(ByVal xmlString As String) As String
        Dim RetDT As DataTable
        Dim RetString As String = ""

        ' The XML becomes tab and CRLF text, which are the first candidates in the delimiter
        ' lists. An empty result, such as a table with no columns, falls back to the original
        ' text.
        RetDT = xmlStringToDatatable(xmlString, False)
        If RetDT IsNot Nothing Then
            Dim delims As RowFieldDelimiters
            delims = New RowFieldDelimiters
            delims.Field = vbTab
            delims.Row = vbCrLf
            RetString = dataTableToCSV(RetDT, delims)

        End If

        If RetString = "" Then 'parse failed
            WriteDebug("Failed to parse XML data, reverting to original data", DLLogger.LogSeverity_Enum.LogSeverity_Warning)
            RetString = xmlString
        End If

        Return RetString

    End Function

    ''<Summary>
    ''Import a string to a datatable
    ''</Summary>
    Public Function stringToDataTable(ByVal st As String, Optional ByVal TrimWrappingWhiteSpaces As Boolean = True) As DataTable
        Dim RetVal As DataTable = Nothing
        Dim RetvalRow As DataRow = Nothing
        Dim SI As Integer = 0
        Dim EI As Integer = 0
        Dim DI As Integer = 0
        ' Read once. After the first row bHasHeaders is cleared, so later rows are stored as data.
        Dim bHasHeaders As Boolean = headersIncluded
        Dim col As Integer = 0
        Dim rowEndOffset As Integer
        Dim currentRow As Integer = 0
        Dim firstRowLine As String = Nothing
        Dim colValue As String = Nothing
        Dim tempDT As New DataTable
        Dim tentativeDataType As New structDataTypes
        Dim textQualifiersArray As String = ""
        Dim SubstringPos As Integer
        Dim lenField As Integer
        Dim rowCount As Integer = 0
        Dim isRowNull As Boolean = False
        Dim delims As New RowFieldDelimiters
        Dim isearchPosRow As Integer
        Dim fixedColNumberIterator As Integer
        Dim nextSearchPosition As Integer
        Dim charlist As New List(Of String)
        charlist.Add(" ")
        charlist.Add(vbCrLf)
        charlist.Add("""")
        charlist.Add("'")
        charlist.Add("*")
        charlist.Add("!")
        charlist.Add("@")
        charlist.Add("#")
        charlist.Add(":")
        charlist.Add("(")
        charlist.Add(")")
        charlist.Add("[")
        charlist.Add("]")
        charlist.Add("/*")
        charlist.Add("*/")
        charlist.Add("--")
        charlist.Add(",")
        charlist.Add(".")
        charlist.Add("?")



        Dim bDataTypes As New List(Of structDataTypes)

        Dim currentDataField As New structDataTypes
        WriteDebug("Started, String length: " & st.Length.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "stringToDataTable")

        LastImportRunStatus = LastImportRunStatusEnum.Init

        ' The steps run in this order: trim, XML detection, delimiter guess, appending a row
        ' delimiter, then the size limit. ApplyInputStringLimit reads _CurrentDelimiters.Row,
        ' which only the delimiter guess sets.
        If TrimWrappingWhiteSpaces Then
            st = TrimStringWhiteSpaces(st, True, True)
        End If

        If AutomaticallyDetectXMLString Then 'Check if data is pure XML loaded from a serialized string
            Dim PolyPoints As Single = xmlProbability(st)
            ' Only a score above 0.8 counts, which needs more than three CRLF line breaks, so
            ' short inputs are never treated as XML.
            If PolyPoints > 0.8 Then
                WriteDebug("XML String detected (p=" & CStr(PolyPoints) & ")")
                IsXMLString = True
            Else
                WriteDebug("I don't think this is an XML source. (p=" & CStr(PolyPoints) & ")")
                IsXMLString = False
            End If
        End If

        If IsXMLString Then 'String IS an XML!
            WriteDebug("Converting XML String to flat string for further analysis")
            st = xmlStringToFlatText(st)
        End If


        'Determine what type of delimiters I expect to encounter
        delims = stringGuessRowFieldDelimiters(st)

        'add CRLF to the end of the string if it isnt there
        If st IsNot Nothing Then
            ' Ending the input with a row delimiter lets the last row's end be found by the same
            ' IndexOf search as every other row.
            If Right(st, Len(delims.Row)) <> delims.Row Then
                st = st + delims.Row
            End If
        End If


        'Apply string limit if required
        RaiseEvent ProgressChanged("Applying String Limit", 10)
        st = ApplyInputStringLimit(st)

        'Check for invalid row/field delimiters
        If delims.Row Is Nothing Or delims.Row = "" Then
            delims.Row = vbCrLf
        End If
        If delims.Field Is Nothing Or delims.Field = "" Then
            delims.Field = vbTab
        End If

        delims.TextQualifier = TextQualifier

        ' Both delimiters were defaulted just above, so this only returns Nothing when
        ' UseTextQualifier is set without a TextQualifier.
        If delims.Field Is Nothing Or delims.Row Is Nothing Or (UseTextQualifier And delims.TextQualifier Is Nothing) Then
            Return Nothing
        End If

        'we got fixed number of columns
        If FixedColNumberEnabled And FixedColNumberAutoCalculate Then
            'Guess the number of columns
            fixedColNumberValue = stringGuessRowFixedSize(st, delims)
            WriteDebug("Auto-Fixed column number set to: " & fixedColNumberValue.ToString)
        End If

        Try


            isearchPosRow = 0
            If UseTextQualifier Then
                textQualifiersArray = buildTextQualifiersIgnoreRanges(st, TextQualifier)
            End If


            'Call the progress change event handler to inform of this progress change
            RaiseEvent ProgressChanged("Starting to parse", 20)

            WriteDebug("Parse: Started", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "stringToDataTable")
            RetVal = New DataTable

            Do While SI <= Len(st) And EI <= Len(st)
                col = 0
                ' Parsing advances by field delimiter. The row delimiter only bounds the current
                ' row through DI.
                EI = st.IndexOf(delims.Field, SI) '   'Find end index of the col (row delim)

                ' A field delimiter at a '1' mask position lies inside a qualified run. The search
                ' restarts from the next '0' position.
                If UseTextQualifier Then 'Check if EI is within a text qualifier. If so, ignore it
                    If EI > 0 Then
                        If textQualifiersArray.Substring(EI, 1) = "1" Then
                            SubstringPos = textQualifiersArray.IndexOf("0", EI)
                            If SubstringPos > 0 Then
                                EI = st.IndexOf(delims.Field, SubstringPos)
                            Else
                                EI = -1
                            End If
                        End If
                    End If
                End If

                ' col was just reset, so parsing ends as soon as no field delimiter remains at or
                ' after SI. Trailing text without one is not read as a row.
                If EI = -1 And col = 0 Then
                    Exit Do
                End If


                DI = st.IndexOf(delims.Row, EI) 'Find the end position of the row
                ' In fixed-column mode DI moves to the fixedColNumberValue-th field delimiter,
                ' counting EI as the first. It then takes the earlier of the next field delimiter
                ' and the next row delimiter after that point, when both exist.
                If FixedColNumberEnabled Then
                    DI = st.IndexOf(delims.Field, EI)
                    For fixedColNumberIterator = 1 To fixedColNumberValue - 1
                        DI = st.IndexOf(delims.Field, DI + 1)
                    Next
                    nextSearchPosition = st.IndexOf(delims.Field, DI + 1)
                    Dim nextLineBreak = st.IndexOf(delims.Row, DI + 1)
                    If nextLineBreak > nextSearchPosition Then
                        DI = nextSearchPosition
                    Else
                        DI = nextLineBreak
                    End If
                End If


                If UseTextQualifier Then
                    ' No row delimiter after EI makes this the last row, running to the end of the
                    ' string.
                    If (DI < EI) Then
                        DI = Len(st)
                    End If
                Else
                    If DI < EI Then
                        DI = Len(st)
                    End If
                End If

                firstRowLine = st.Substring(SI, DI - SI)
                rowEndOffset = SI

                RetvalRow = Nothing

                Do While SI <= DI
                    If EI < DI Then
                        colValue = st.Substring(SI, EI - SI)
                    Else
                        colValue = st.Substring(SI, DI - SI)
                    End If
                    'if col value = "null" then it's a null string value
                    If Trim(colValue) = "" Or ((colValue = "NULL" And treatNullStringAsNull)) Then
                        colValue = Nothing
                    Else 'we must eliminate the quotation marks!
                        If EliminateQuotedIdentifiers Then
                            colValue = EliminateQuotedIdentifier(colValue)
                        End If
                    End If
                    ' With treatEmptyStringAsNull off, both blanks and NULL markers end up as "".
                    If Not treatEmptyStringAsNull Then 'should we replace empty with Nothing?
                        If colValue Is Nothing Then 'if not, set it to a zero lengh string
                            colValue = ""
                        End If
                    End If

                    ' Only the first row defines the columns. Later rows store at most rowCount
                    ' cells, and extra cells are dropped.
                    If currentRow = 0 Then 'we are analyzing the first row! is it a header row? if so, treat columns accordingly
                        If bHasHeaders Then
                            Try
                                If removeSpecialCharsFromFieldName Then
                                    'check first column for a logical field name for our database table
                                    colValue = stripCharsFromString(colValue, charlist)
                                End If
                                ' A blank header cell gives Columns.Add an empty name, and
                                ' DataTable assigns a default ColumnN name.
                                RetVal.Columns.Add(Trim(colValue))
                            Catch ex As Exception
                                ' Duplicate header names are recognised by the exception message
                                ' text. The retry runs with headersIncluded off, which is switched
                                ' back on for later imports. It reparses st as already trimmed,
                                ' converted and terminated here.
                                If ex.Message.Contains("already belong") Then
                                    WriteDebug(colValue & " appears more than once, Re-running stringToDatatable without headers", DLLogger.LogSeverity_Enum.LogSeverity_Warning, "stringToDataTable")
                                    headersIncluded = False
                                    Dim bfDT As DataTable = stringToDataTable(st, True)
                                    headersIncluded = True
                                    Return bfDT
                                Else
                                    Throw ex
                                End If

                            End Try
                        Else 'it's not a header row, then create a dummy column names
                            RetVal.Columns.Add("field" & CStr(col))
                        End If
                        rowCount = rowCount + 1
                        ' Each column's guess starts as Boolean with length 1, the narrowest
                        ' option, and is widened below.
                        tentativeDataType.DataType = System.Type.GetType("System.Boolean")
                        tentativeDataType.DataLength = "1"
                        bDataTypes.Add(tentativeDataType)
                    End If
                    If bHasHeaders = False And col < rowCount Then

                        If RetvalRow Is Nothing Then
                            RetvalRow = RetVal.NewRow
                        End If
                        If colValue IsNot Nothing Then
                            colValue = Trim(colValue)
                        End If
                        If colValue IsNot Nothing Then
                            currentDataField = bDataTypes(col)
                            ' Columns start as Boolean and are only ever widened. Boolean gives
                            ' way to any other type, Int32 to Int64, and Int32 or Int64 to Double.
                            ' A later non-matching value in a Guid or DateTime column, or a
                            ' true/false, date or Guid value in a column of another type, turns
                            ' the column into String. Once a column is String, only its length
                            ' grows. Example: "1", "2", "3000000000", "x" give Int32, Int32, Int64,
                            ' then String(19), where 19 is the text width of Int64.MaxValue.
                            If currentDataField.DataType <> System.Type.GetType("System.String") Then
                                tentativeDataType.DataType = guessDataType(colValue)
                                If (tentativeDataType.DataType Is System.Type.GetType("System.Int32") _
                                    Or tentativeDataType.DataType Is System.Type.GetType("System.Int64") _
                                    Or tentativeDataType.DataType Is System.Type.GetType("System.Double")) _
                                    And EliminateCommaSeparatorInNumbers Then
                                    colValue = colValue.Replace(",", "")
                                End If

                                If tentativeDataType.DataType Is System.Type.GetType("System.String") Then
                                    ' String has no width in maxStringLengthForDataType (-1), so
                                    ' the width comes from the column's previous type, and is at
                                    ' least the value's own length.
                                    Dim maxLen As Integer = maxStringLengthForDataType(tentativeDataType.DataType)
                                    Dim m As Integer = Me.maxStringLengthForDataType(currentDataField.DataType)
                                    If m > maxLen Then
                                        maxLen = m
                                    End If
                                    tentativeDataType.DataLength = maxLen
                                    If tentativeDataType.DataLength < colValue.Length Then
                                        tentativeDataType.DataLength = colValue.Length
                                    End If
                                    bDataTypes(col) = tentativeDataType

                                ElseIf tentativeDataType.DataType IsNot System.Type.GetType("System.Boolean") And currentDataField.DataType Is System.Type.GetType("System.Boolean") Then 'An integer or datetime etc. found after a boolean
                                    bDataTypes(col) = tentativeDataType
                                ElseIf tentativeDataType.DataType Is System.Type.GetType("System.Int64") And currentDataField.DataType Is System.Type.GetType("System.Int32") Then 'An Int64 found after an Int32
                                    bDataTypes(col) = tentativeDataType
                                ElseIf (tentativeDataType.DataType Is System.Type.GetType("System.DateTime")) And bDataTypes(col).DataType Is tentativeDataType.DataType Then
                                    bDataTypes(col) = tentativeDataType
                                ElseIf (tentativeDataType.DataType Is System.Type.GetType("System.Guid")) And bDataTypes(col).DataType Is tentativeDataType.DataType Then
                                    bDataTypes(col) = tentativeDataType
                                ElseIf (tentativeDataType.DataType Is System.Type.GetType("System.Double") And (bDataTypes(col).DataType Is System.Type.GetType("System.Int32") Or bDataTypes(col).DataType Is System.Type.GetType("System.Int64"))) Then
                                    bDataTypes(col) = tentativeDataType
                                ElseIf (bDataTypes(col).DataType Is System.Type.GetType("System.Guid") And tentativeDataType.DataType IsNot System.Type.GetType("System.Guid")) Then
                                    tentativeDataType.DataType = System.Type.GetType("System.String")
                                    tentativeDataType.DataLength = maxStringLengthForDataType(bDataTypes(col).DataType)
                                    If tentativeDataType.DataLength < colValue.Length Then
                                        tentativeDataType.DataLength = colValue.Length
                                    End If
                                    bDataTypes(col) = tentativeDataType
                                ElseIf (bDataTypes(col).DataType Is System.Type.GetType("System.DateTime") And tentativeDataType.DataType IsNot System.Type.GetType("System.DateTime")) Then
                                    tentativeDataType.DataType = System.Type.GetType("System.String")
                                    tentativeDataType.DataLength = maxStringLengthForDataType(bDataTypes(col).DataType)
                                    If tentativeDataType.DataLength < colValue.Length Then
                                        tentativeDataType.DataLength = colValue.Length
                                    End If
                                    bDataTypes(col) = tentativeDataType
                                ElseIf (tentativeDataType.DataType Is System.Type.GetType("System.Boolean") Or tentativeDataType.DataType Is System.Type.GetType("System.DateTime") Or tentativeDataType.DataType Is System.Type.GetType("System.Guid")) And bDataTypes(col).DataType IsNot tentativeDataType.DataType Then
                                    tentativeDataType.DataType = System.Type.GetType("System.String")
                                    tentativeDataType.DataLength = maxStringLengthForDataType(bDataTypes(col).DataType)
                                    If tentativeDataType.DataLength < colValue.Length Then
                                        tentativeDataType.DataLength = colValue.Length
                                    End If

                                    bDataTypes(col) = tentativeDataType
                                End If
                            Else 'String datatype, check for length
                                tentativeDataType.DataType = System.Type.GetType("System.String")
                                If colValue.Length > bDataTypes(col).DataLength Then
                                    tentativeDataType.DataLength = colValue.Length
                                Else
                                    tentativeDataType.DataLength = (bDataTypes(col)).DataLength
                                End If

                                bDataTypes(col) = tentativeDataType

                            End If

                        End If
                        RetvalRow.Item(col) = colValue

                    End If
                    SI = EI + delims.Field.Length
                    If SI <= Len(st) And EI <= Len(st) Then
                        ' A run of adjacent field delimiters moves EI onto the last delimiter of
                        ' the run.
                        If IgnoreSerialDelimiterAppearance Then
                            lenField = st.IndexOf(delims.Field, SI)
                            If lenField - delims.Field.Length = EI Then
                                Do While lenField - delims.Field.Length = EI
                                    EI = lenField
                                    lenField = st.IndexOf(delims.Field, lenField + delims.Field.Length)
                                Loop
                            Else
                                EI = st.IndexOf(delims.Field, SI)
                            End If
                        Else
                            EI = st.IndexOf(delims.Field, SI)
                        End If

                        If UseTextQualifier Then 'Check if EI is within a text qualifier. If so, ignore it
                            If EI > 0 Then
                                If textQualifiersArray.Substring(EI, 1) = "1" Then
                                    SubstringPos = textQualifiersArray.IndexOf("0", EI)
                                    If SubstringPos > 0 Then
                                        EI = st.IndexOf(delims.Field, SubstringPos)
                                    Else
                                        EI = -1
                                    End If
                                End If
                            End If
                        End If

                        ' With no further field delimiter, the row's last cell is bounded by DI
                        ' instead.
                        If EI = -1 Then
                            EI = st.Count
                        End If
                        col = col + 1
                    End If

                    ' Clears the flag and ends only the current row's cell loop.
                    If bstringToDataTableCancel = True Then
                        bstringToDataTableCancel = False
                        WriteDebug("Cancel Request completed", DLLogger.LogSeverity_Enum.LogSeverity_Information)
                        Exit Do
                    End If
                Loop
                If RetvalRow IsNot Nothing Then
                    RetVal.Rows.Add(RetvalRow)

                End If
                currentRow = currentRow + 1
                bHasHeaders = False
                ' Row.Count is the delimiter length, so SI lands on the first character of the
                ' next row.
                SI = DI + delims.Row.Count

                ' DoEvents lets UI messages run on this thread every 100 rows. That is the only
                ' point at which a handler can call stringToDataTableCancel during the parse. A
                ' log line is written every 1000 rows.
                If currentRow Mod 100 = 0 Then
                    If currentRow Mod 1000 = 0 Then
                        WriteDebug(currentRow.ToString & " Row/s Done", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "stringToDataTable")
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End If
                If bstringToDataTableCancel = True Then
                    WriteDebug("Cancel Request completed", DLLogger.LogSeverity_Enum.LogSeverity_Information)
                    Exit Do
                End If
            Loop

            RaiseEvent ProgressChanged("Optimizing Datatypes", 80)
            WriteDebug("Optimizing and setting best DataTypes", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "stringToDataTable")
            'create the optimized datatable
            tempDT = RetVal.Clone
            'set the datatypes:
            With tempDT
                ' Clone copies the schema without rows. A column's DataType can only be changed
                ' while the table holds no data, so types are set on the empty clone and the rows
                ' are imported afterwards.
                For dtCol As Integer = 0 To .Columns.Count - 1
                    Try
                        .Columns.Item(dtCol).DataType = bDataTypes(dtCol).DataType
                    Catch ex As Exception
                        ReportError(ex, "Warning", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
                        LastImportRunStatus = LastImportRunStatusEnum.PartialSucess
                    End Try
                    If bDataTypes(dtCol).DataType Is System.Type.GetType("System.String") Then
                        ' DataLength is applied as MaxLength for String columns only.
                        .Columns.Item(dtCol).MaxLength = (bDataTypes(dtCol)).DataLength
                    End If
                    WriteDebug(.Columns(dtCol).ColumnName & ": " & (bDataTypes(dtCol)).DataType.ToString & " (" & .Columns(dtCol).MaxLength & ")")
                Next

            End With

            WriteDebug("Populating DT with fixed-size columns", DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
            For Each rw In RetVal.Rows
                ' ImportRow converts each cell into the typed column. A value that does not
                ' convert raises an exception; the outer Catch marks the run Fail and rethrows.
                tempDT.ImportRow(CType(rw, DataRow))
                If bstringToDataTableCancel = True Then
                    bstringToDataTableCancel = False
                    WriteDebug("Cancel Request completed", DLLogger.LogSeverity_Enum.LogSeverity_Information)
                    LastImportRunStatus = LastImportRunStatusEnum.PartialSucess
                    Exit For
                End If
            Next
            ' Status stays Init unless a column type could not be set or the import was cancelled.
            ' An empty result counts as Fail.
            If LastImportRunStatus = LastImportRunStatusEnum.Init Then
                If tempDT.Rows.Count > 0 Then
                    LastImportRunStatus = LastImportRunStatusEnum.Success
                Else
                    LastImportRunStatus = LastImportRunStatusEnum.Fail
                End If
            End If
        Catch ex As Exception
            Dim myMessage As String = "Headers=" & bHasHeaders & ", row=" & CStr(currentRow) & " col=" & CStr(col) & " value=" & colValue
            If col < tempDT.Columns.Count Then
                myMessage = myMessage & " dataType=" & tempDT.Columns(col).DataType.ToString & " dataLen=" & CStr(tempDT.Columns(col).MaxLength)
            End If
            ReportError(ex, "stringToDataTable", DLLogger.LogSeverity_Enum.LogSeverity_Error, True, myMessage)
            LastImportRunStatus = LastImportRunStatusEnum.Fail
            Throw ex
        Finally
            ' Clears any cancel request so it cannot affect the next call.
            bstringToDataTableCancel = False
        End Try
        RaiseEvent ProgressChanged("Done", 100)
        WriteDebug("Parse: Ended", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "stringToDataTable")
        Return tempDT
    End Function

    ''<Summary>
    '' Given a DataTable, return an optimized datatable for datatypes and length
    ''</Summary>
    Public Function OptimizeDatatableDataTypes(ByVal dt As DataTable) As DataTable
        Dim RetVal As DataTable = Nothing
        Dim delims As RowFieldDelimiters
        Dim st As String
        delims = New RowFieldDelimiters
        delims.Field = vbTab
        delims.Row = vbCrLf
        ' The table is written as tab/CRLF text with a header line and reimported with this
        ' instance's settings. With headersIncluded off, the column names come back as a data row.
        st = dataTableToCSV(dt, delims)

        RetVal = stringToDataTable(st, True)

        Return RetVal
    End Function

    Public Function ClipboardToDataTable() As DataTable
        Dim RetVal As DataTable = Nothing
        Try
            _IsDataTruncated = False
            ' Clipboard access needs an STA thread. No text returns Nothing. Errors are shown in a
            ' message box and also return Nothing.
            If Clipboard.ContainsText Then
                WriteDebug("Reading Clipboard: Started", DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "ClipboardToDataTable")
                Dim bigString As String = Clipboard.GetText(TextDataFormat.UnicodeText)
                WriteDebug("Reading Clipboard: Ended, Size: " & bigString.Length, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "ClipboardToDataTable")

                RetVal = stringToDataTable(bigString, True)
            End If
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            MsgBox("Oops!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try

        Return RetVal

    End Function

    Public Function TrimStringWhiteSpaces(ByVal TheString As String, ByVal prefix As Boolean, ByVal suffix As Boolean) As String
        Try
            Dim currentChar As Integer

            Dim wspaceArr As New List(Of Char)

            ' vbNullChar is included, so the NUL padding fileToString can leave at the end is
            ' stripped too.
            With wspaceArr
                .Add(vbNullChar)
                .Add(vbTab)
                .Add(vbLf)
                .Add(vbVerticalTab)
                .Add(vbFormFeed)
                .Add(vbCr)
                .Add(" "c)
                .Add(Chr(255))
            End With


            currentChar = 0
            If prefix = True Then
                For currentChar = 0 To TheString.Length - 1
                    If wspaceArr.Exists(Function(CharInList) CharInList.ToString() = TheString.Substring(currentChar, 1)) = False Then
                        Exit For
                    Else
                        ' Stepping the index back after a removal keeps it on the next unchecked
                        ' character.
                        TheString = TheString.Remove(currentChar, 1)
                        currentChar = currentChar - 1
                    End If
                Next
            End If

            If suffix = True Then
                currentChar = TheString.Length - 1
                ' Stops before index 0, so the suffix pass never removes the first character.
                Do Until currentChar < 1
                    If wspaceArr.Exists(Function(CharInList) CharInList.ToString() = TheString.Substring(currentChar, 1)) = False Then
                        Exit Do
                    Else
                        TheString = TheString.Remove(currentChar, 1)
                        currentChar = currentChar + (-1)
                    End If
                Loop
            End If

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return TheString

    End Function


    Public Function FileToDataTable(ByVal Filename As String) As DataTable
        Dim RetVal As DataTable = Nothing
        Try
            WriteDebug("Reading File" & ": " & Filename, DLLogger.LogSeverity_Enum.LogSeverity_Verbose)
            Dim sString As String = fileToString(Filename)
            WriteDebug("Reading File: Ended, Size: " & sString.Length.ToString, DLLogger.LogSeverity_Enum.LogSeverity_Verbose, "fileToString")
            RetVal = stringToDataTable(sString, True)
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            MsgBox("Oops!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try

        Return RetVal
    End Function

    Public Function fileToString(ByVal fileName As String) As String

        Dim RetVal As String = Nothing
        Try
            Dim t As System.IO.StreamReader = New System.IO.StreamReader(fileName)
            If LimitInputSizeBytes > 0 Then
                Dim byteMsg() As Char, fileLength As Long
                ' FileLen counts bytes, but the buffer counts characters. Buffer slots the read
                ' leaves unfilled stay NUL. An empty file gives an empty array. Any error returns
                ' Nothing.
                fileLength = FileLen(fileName)
                If fileLength > LimitInputSizeBytes Then
                    fileLength = LimitInputSizeBytes
                End If
                ReDim byteMsg(fileLength - 1)
                t.Read(byteMsg, 0, byteMsg.Length)
                RetVal = New String(byteMsg)
            Else
                RetVal = t.ReadToEnd
            End If
            t.Close()
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
        End Try

        Return RetVal

    End Function

    Public Sub DoEvents()
        Try
            Application.DoEvents()
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Straight-line distance in pixels between two screen locations.
    ''' </summary>
    Public Shared Function LocationDistance(ByVal p1 As Point, ByVal p2 As Point) As Double
        Return Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
    End Function

    Public Function inArray(ByVal arr As String(), ByVal phrase As String) As Boolean
        For Each s As String In arr
            ' = ignores case under Option Compare Text, and a Nothing element equals "".
            If s = phrase Then
                Return True
            End If
        Next
        Return False

    End Function

    Public Function ParseCommandLineArgs(ByVal args() As String, ByVal inputArgument As String) As String
        Try
            Dim RetVal As String
            Dim tmpName As String
            Dim sVal As String = Nothing

            ' Matching is a case-insensitive prefix test, so a short name also matches longer
            ' arguments that start with it. The value starts one character after the name:
            ' "/file:abc" with "/file" gives "abc". The last match wins. Nothing means no match;
            ' "" means a match without a value.
            For Each tmpName In args
                If tmpName.ToLower.StartsWith(LCase(inputArgument)) Then
                    If tmpName.Length > inputArgument.Length + 1 Then
                        sVal = tmpName.Remove(0, inputArgument.Length + 1)
                    Else
                        sVal = ""
                    End If
                End If
            Next

            RetVal = sVal
            Return RetVal
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            Return Nothing

        End Try
    End Function

    Public Function ParseCommandLineValues(ByVal args() As String, ByVal inputArgument As String, Optional ByVal nameValueSeperator As String = ":", Optional ByVal caseSensitive As Boolean = False) As String
        Dim sTmp As String = Nothing
        Dim sVal As String = Nothing

        ' Values of all matching arguments are concatenated. Unless caseSensitive, each argument is lower-cased and
        ' every occurrence of the name removed. Then Len(nameValueSeperator) leading characters
        ' are dropped, whatever they are: "/Tag:Abc" and "/tag:Def" with "/tag" give "abcdef".
        For Each tmpName As String In args
            If tmpName.ToLower.StartsWith(LCase(inputArgument)) Then
                If tmpName.Length > inputArgument.Length + 1 Then
                    sTmp = If(caseSensitive, tmpName.Remove(0, inputArgument.Length), tmpName.ToLower.Replace(LCase(inputArgument), ""))

                    If sVal Is Nothing Then
                        sVal = ""
                    End If
                    sVal = sVal & Right(sTmp, Len(sTmp) - Len(nameValueSeperator))
                End If
            End If
        Next
        Return sVal

    End Function

    ''<Summary>
    '' Get a list of all services from the registry (including stopped ones)
    ''</Summary>
    Public Function getServicesListFromRegistry() As List(Of String)
        Dim R, RetVal As List(Of String)
        Dim RegKey As Microsoft.Win32.RegistryKey

        Try
            R = New List(Of String)

            ' The subkeys cover drivers as well as services, running or stopped. A missing key or
            ' any other error returns Nothing.
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services")

            Dim subkeys() As String = RegKey.GetSubKeyNames()
            Dim count As Integer
            For count = 0 To UBound(subkeys)
                R.Add(subkeys(count).ToString)
            Next

            RetVal = R
        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            RetVal = Nothing
        End Try

        Return RetVal

    End Function
    ''<Summary>
    '' Given a service name/object, return whether it is a SQL service or not
    ''</Summary>
    Private Function findSQLServiceText(ByVal lstItem As String) As Boolean
        Try
            ' Contains is case-sensitive, so only an upper-case "SQL" passes this pre-filter.
            If lstItem.Contains("SQL") Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''<Summary>
    '' Get a list of all local SQL Services either started or stopprd
    ''</Summary>
    Public Function getLocalSQLServices() As List(Of String)
        Dim RetVal, allServices, sqlServices As List(Of String)

        Try
            allServices = getServicesListFromRegistry()

            sqlServices = New List(Of String)

            For Each Sv As String In allServices.FindAll(AddressOf findSQLServiceText)
                If Sv = "MSSQLSERVER" Or Sv.Contains("MSSQL$") Then
                    sqlServices.Add(Sv)
                End If
            Next

            RetVal = sqlServices

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            RetVal = Nothing
        End Try

        Return RetVal
    End Function

    ''<Summary>
    '' Given a list of sql server services, return the corrosponding SQL instance name (applicable to local machine only)
    ''</Summary>
    Public Function getLocalSQLInstanceNames() As List(Of String)
        Dim RetVal, allServices, sqlInstanceNames As List(Of String)

        Try
            allServices = getLocalSQLServices()
            sqlInstanceNames = New List(Of String)
            For Each Sv As String In allServices
                If Sv.Contains("MSSQL$") Then
                    ' "MSSQL$SQLEXPRESS" becomes ".\SQLEXPRESS"; MSSQLSERVER maps to "." below.
                    sqlInstanceNames.Add(".\" & Replace(Sv, "MSSQL$", ""))
                End If
                If Sv = "MSSQLSERVER" Then
                    sqlInstanceNames.Add(".")
                End If
            Next

            RetVal = sqlInstanceNames

        Catch ex As Exception
            ReportError(ex, "", DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
            RetVal = Nothing
        End Try

        Return RetVal

    End Function


#End Region

#Region "PerformanceCounters"
    ''<Summary>
    '' Returns the CPU Usage percentage
    ''</Summary>
    Public Function GetCPUUsagePercent() As Integer
        Dim RetVal As Integer = Nothing
        Using Cpu As New System.Diagnostics.PerformanceCounter("Processor", "% Processor Time", "_Total")
            ' A rate counter's first NextValue returns 0, so a second sample one second later
            ' gives the value. The calling thread blocks for that second.
            Cpu.NextValue()
            Threading.Thread.Sleep(1000)       'Give the counter a moment to register
            RetVal = CInt(Cpu.NextValue())
        End Using
        Return RetVal
    End Function

#End Region


    ''' <summary>
    ''' A default value leaves every field Nothing. stringToDataTable substitutes tab or CRLF for an
    ''' empty delimiter. TextQualifier is only read when UseTextQualifier is set.
    ''' </summary>
    Public Structure RowFieldDelimiters
        Public Field As String  'likely to be vbtab. But sometimes (eg free-text) it might also be commas etc.
        Public Row As String    ' -- for computers - vbcrlf. for others \n only
        Public TextQualifier As String  'Generally there won't be a text qualifier. However, in some instances (using a print to file i.e. where null values are represented as a space),
        'then the qualifier is needed to ensure i dont split a non-alphanumeric field needlessly.
    End Structure

#Region "Properties"
    ''' <summary>
    ''' Get/set the last reported run status of "stringToDataTable"
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LastImportRunStatus() As LastImportRunStatusEnum
        Get
            Return _LastImportRunStatus
        End Get
        Set(ByVal value As LastImportRunStatusEnum)
            _LastImportRunStatus = value
        End Set
    End Property

    Private _LastImportRunStatus As LastImportRunStatusEnum
    ''' <summary>
    ''' Get/Set the maximum input size in bytes. Zero means no limit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LimitInputSizeBytes() As Long
        Get
            Return _LimitInputSizeBytes
        End Get
        Set(ByVal value As Long)
            _LimitInputSizeBytes = value
        End Set
    End Property
    Private _LimitInputSizeBytes As Long

    ''' <summary>
    ''' If a datatable is being placed in this class, would there be headers in it?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property headersIncluded() As Boolean
        Get
            Return _headersIncluded
        End Get
        Set(ByVal value As Boolean)
            _headersIncluded = value
        End Set
    End Property
    Private _headersIncluded As Boolean

    ''<Summary>
    '' Set the flag to treat a NULL string (valid from linked servers) as an actual NULL value reference
    ''</Summary>

    Public Property treatNullStringAsNull() As Boolean
        Get
            Return _treatNullStringAsNull
        End Get
        Set(ByVal value As Boolean)
            _treatNullStringAsNull = value
        End Set
    End Property
    Private _treatNullStringAsNull As Boolean

    ''<Summary>
    '' Set the flag to treat an empty string as an actual NULL value reference
    ''</Summary>

    Public Property treatEmptyStringAsNull() As Boolean
        Get
            Return _treatEmptyStringAsNull
        End Get
        Set(ByVal value As Boolean)
            _treatEmptyStringAsNull = value
        End Set
    End Property
    Private _treatEmptyStringAsNull As Boolean

    Public Property EliminateQuotedIdentifiers As Boolean
        Get
            Return _EliminateQuotedIdentifiers
        End Get
        Set(ByVal value As Boolean)
            _EliminateQuotedIdentifiers = value
        End Set
    End Property
    Private _EliminateQuotedIdentifiers As Boolean

    ''<Summary>
    '' Set boolean flag indicating if text will have quotes wrapping itt
    ''</Summary>

    Public Property UseTextQualifier As Boolean
        Get
            Return _UseTextQualifier
        End Get
        Set(ByVal value As Boolean)
            _UseTextQualifier = value
        End Set
    End Property
    Private _UseTextQualifier As Boolean

    ''<Summary>
    '' Get/Set the TextQualifier for the input string. Default is set to null
    ''</Summary>

    Public Property TextQualifier As String
        Get
            Return _TextQualifier
        End Get
        Set(ByVal value As String)
            _TextQualifier = value
        End Set
    End Property
    Private _TextQualifier As String

    ''<Summary>
    '' Will the string have the Thousand sepeartor in numbers? If so, they will need to be removed
    ''</Summary>

    Public Property EliminateCommaSeparatorInNumbers As Boolean
        Get
            Return _EliminateCommaSeparatorInNumbers
        End Get
        Set(ByVal value As Boolean)
            _EliminateCommaSeparatorInNumbers = value
        End Set
    End Property
    Private _EliminateCommaSeparatorInNumbers As Boolean
    ''<Summary>
    '' Will col delimiter string be overridden or automatically detected by stringtodatatable?
    ''</Summary>

    Public Property OverrideColumnDelimiter As Boolean
        Get
            Return _OverrideColumnDelimiter
        End Get
        Set(ByVal value As Boolean)
            _OverrideColumnDelimiter = value
        End Set
    End Property
    Private _OverrideColumnDelimiter As Boolean

    ''<Summary>
    '' The col delimiter string used when OverrideColumnDelimiter is set
    ''</Summary>

    Public Property OverrideColumnDelimiterString As String
        Get
            Return _OverrideColumnDelimiterString
        End Get
        Set(ByVal value As String)
            _OverrideColumnDelimiterString = value
        End Set
    End Property

    Private _OverrideColumnDelimiterString As String

    ''<Summary>
    '' Is the string loaded an XML string? Query property if IsXMLString is set.  
    '' In this case, no need to use Field delimiters etc
    ''</Summary>

    Public Property IsXMLString As Boolean
        Get
            Return _IsXMLString
        End Get
        Set(ByVal value As Boolean)
            _IsXMLString = value
        End Set
    End Property
    Private _IsXMLString As Boolean

    ''<Summary>
    '' If True, program will automatically  see if a string that was passed is an XML (by using a polycoeeficient formula
    '' to return the probability of the source being an XML one)
    ''</Summary>

    Public Property AutomaticallyDetectXMLString As Boolean
        Get
            Return _AutomaticallyDetectXMLString
        End Get
        Set(ByVal value As Boolean)
            _AutomaticallyDetectXMLString = value
        End Set
    End Property
    Private _AutomaticallyDetectXMLString As Boolean

    ''<Summary>
    '' If True, program will remove special field chars
    ''</Summary>
    Public Property removeSpecialCharsFromFieldName() As Boolean
        Get
            Return _removeSpecialCharsFromFieldName
        End Get
        Set(ByVal value As Boolean)
            _removeSpecialCharsFromFieldName = value
        End Set
    End Property
    Private _removeSpecialCharsFromFieldName As Boolean
    ''<Summary>
    '' True ==> treat the input string as a continuous number of columns
    ''When true, only DT field delimiter counts. This will cater for any padding spaces existing when selecting directly 
    ''from fields with a print to grid format
    ''</Summary>

    Public Property FixedColNumberEnabled As Boolean
        Get
            Return _FixedColNumberEnabled
        End Get
        Set(ByVal value As Boolean)
            _FixedColNumberEnabled = value
        End Set
    End Property
    Private _FixedColNumberEnabled As Boolean
    ''<Summary>
    '' Valid only if FixedColNumberEnabled = true. Calculate the column number automatically
    ''</Summary>

    Public Property FixedColNumberAutoCalculate As Boolean
        Get
            Return _FixedColNumberAutoCalculate
        End Get
        Set(ByVal value As Boolean)
            _FixedColNumberAutoCalculate = value
        End Set
    End Property
    Private _FixedColNumberAutoCalculate As Boolean
    ''<Summary>
    '' Valid only if FixedColNumberEnabled = true. Setting column number for padding spaces
    ''</Summary>

    Public Property fixedColNumberValue As Integer
        Get
            Return _fixedColNumberValue
        End Get
        Set(ByVal value As Integer)
            _fixedColNumberValue = value
        End Set
    End Property
    Private _fixedColNumberValue As Integer

    ''<Summary>
    '' Cater for possible GUIDs in datastrings. GUIDs can appear in the following formats:
    '' AB288AE9-AC87-11D5-B414-00B0D074394E (Unique Identifier)
    '' (AB288AE9-AC87-11D5-B414-00B0D074394E)
    '' {AB288AE9-AC87-11D5-B414-00B0D074394E} (Microsoft)
    '' ''''''''''''''' Turn on by default '''''''''''''''''
    ''</Summary>

    Public Property SupportUniqueIdentifierCasting As Boolean
        Get
            Return _SupportUniqueIdentifierCasting
        End Get
        Set(ByVal value As Boolean)
            _SupportUniqueIdentifierCasting = value
        End Set
    End Property
    Private _SupportUniqueIdentifierCasting As Boolean 'Recommended for records larger than 100 although if set will take longer to import

    ''<Summary>
    '' Ignore serial occurance of column delimiters
    ''</Summary>

    Public Property IgnoreSerialDelimiterAppearance As Boolean
        Get
            Return _IgnoreSerialDelimiterAppearance
        End Get
        Set(ByVal value As Boolean)
            _IgnoreSerialDelimiterAppearance = value
        End Set
    End Property
    Private _IgnoreSerialDelimiterAppearance As Boolean

    ''<Summary>
    '' Return the currently loaded values of CurrentDelimiters
    ''</Summary>
    Public ReadOnly Property CurrentDelimiters() As RowFieldDelimiters
        Get
            Return _CurrentDelimiters
        End Get

    End Property
    Private _CurrentDelimiters As RowFieldDelimiters

    ''<Summary>
    '' Has the string been truncated?
    ''</Summary>
    Public ReadOnly Property IsDataTruncated() As Boolean
        Get
            Return _IsDataTruncated
        End Get
    End Property
    Private _IsDataTruncated As Boolean

#End Region


    ''' <summary>
    ''' Lastimport run status as set by "stringToDataTable"
    ''' </summary>
    ''' <remarks>Strictly Use properties "LastImportRunStatus" to access this variable</remarks>
    Public Enum LastImportRunStatusEnum
        ''' <summary>
        ''' Init is set at the start of each stringToDataTable call and replaced before a normal
        ''' return.
        ''' </summary>
        Init
        Success
        Fail
        PartialSucess
    End Enum


#Region "Column Size Detection Types"
    ''' <summary>
    ''' DataLength only takes effect for String columns, as MaxLength.
    ''' </summary>
    Private Structure structDataTypes
        Public DataType As System.Type
        Public DataLength As Integer
        Public isModified As Boolean
    End Structure
#End Region

    ''' <summary>
    ''' Both constructors run this. TNC must exist before treeViewFindAll runs.
    ''' </summary>
    Public Sub New()

        LimitInputSizeBytes = 0
        headersIncluded = True
        treatNullStringAsNull = True
        treatEmptyStringAsNull = True
        EliminateQuotedIdentifiers = False
        UseTextQualifier = False
        TextQualifier = Nothing
        EliminateCommaSeparatorInNumbers = False
        OverrideColumnDelimiter = False
        OverrideColumnDelimiterString = ","
        IsXMLString = False
        AutomaticallyDetectXMLString = True
        removeSpecialCharsFromFieldName = True
        FixedColNumberEnabled = False
        FixedColNumberAutoCalculate = True
        ' Only used when FixedColNumberEnabled is set and FixedColNumberAutoCalculate is off.
        fixedColNumberValue = 10
        SupportUniqueIdentifierCasting = True
        IgnoreSerialDelimiterAppearance = False
        _IsDataTruncated = False
        _CurrentDelimiters = Nothing
        TNC = New List(Of TreeNode)


    End Sub

    Public Sub New(ByVal TheloggerObject As DLLogger)
        Me.New()
        MyLogger = TheloggerObject
    End Sub

End Class
End Namespace
