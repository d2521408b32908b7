''' <summary>
''' Small conversion and string helpers: tri-state and Boolean conversions for values bound for a
''' database, plus a natural-order string comparison built on a regex splitter.
''' CompareStrings_Is_A_gt_B splits both keys with SplitUsingRegularExpression into parallel lists
''' of text runs and digit runs, then compares them pair by pair. SplitNumericSuffix separately
''' peels a trailing number off a single string, and no function keeps state between calls.
''' </summary>
Public Module GeneralWeltavelFunctions

    Public Function CTriState(ByVal roValue As Object) As String

        ' CStr turns Nothing into an empty string, so Nothing falls to Case Else, as does any text
        ' other than exactly "1" or "0"; a Boolean becomes "True" or "False" and also falls there.
        Select Case CStr(roValue)
            Case "1"
                Return "1"
            Case "0"
                Return "0"
            Case Else
                'No match: Don't put a value into the database
                Return ""
        End Select

    End Function

    Public Function CTriState(ByVal rstrValue As String) As ge_TriState

        ' Matching is on upper-cased text, so "true", "True" and "TRUE" all give eTrue.
        Select Case rstrValue.ToUpper
            Case "1", "TRUE"
                Return ge_TriState.eTrue
            Case "0", "FALSE"
                Return ge_TriState.eFalse
            Case Else
                'No match: Don't put a value into the database
                Return ge_TriState.eUndecided
        End Select

    End Function

    Public Function CBoolToInt(ByVal rblnValue As Boolean) As Integer

        If rblnValue Then
            Return 1
        Else
            Return 0
        End If

    End Function

    Public Function CompareStrings_Is_A_gt_B(ByVal strKeyA As String, ByVal strKeyB As String) As Boolean
        ' Do a string comparison but with intelligent integer comparison dependant on the actual text strings
        ' passed.
        ' i.e. "this11" > "this2"

        Dim strTextMatch As String = "[0-9]+"
        Dim lzMatchesA As Strings
        Dim lzNonMatchesA As Strings
        Dim lzMatchesB As Strings
        Dim lzNonMatchesB As Strings
        Dim lintLoop As Integer

        ' Example: "this11" gives text parts ["this", ""] and digit parts ["11", ""]; "this2"
        ' gives ["this", ""] and ["2", ""].
        SplitUsingRegularExpression(strKeyA, strTextMatch, lzNonMatchesA, lzMatchesA)
        SplitUsingRegularExpression(strKeyB, strTextMatch, lzNonMatchesB, lzMatchesB)

        ' Only the parts both keys have are compared; keys equal that far are not greater.
        For lintLoop = 0 To Math.Min(lzNonMatchesA.Count, lzNonMatchesB.Count) - 1
            If lzNonMatchesA(lintLoop) > lzNonMatchesB(lintLoop) Then
                Return True
            ElseIf lzNonMatchesA(lintLoop) < lzNonMatchesB(lintLoop) Then
                Return False
            Else
                ' When the text parts are equal, the digit runs decide by value: Val("11") = 11
                ' beats Val("2") = 2, so "this11" is greater, where a plain text compare would put
                ' "this2" first. Val("") is 0, so a missing run counts as zero.
                If Val(lzMatchesA(lintLoop)) > Val(lzMatchesB(lintLoop)) Then
                    Return True
                ElseIf Val(lzMatchesA(lintLoop)) < Val(lzMatchesB(lintLoop)) Then
                    Return False
                End If
            End If

        Next

        Return False
    End Function

    Public Sub SplitUsingRegularExpression(ByVal rstrTextToSplit As String, ByVal rstrRegularExpression As String, ByRef rzNonMatches As Strings, ByRef rzMatches As Strings)
        Dim lRegEx As System.Text.RegularExpressions.Regex
        Dim lMatches As System.Text.RegularExpressions.MatchCollection
        Dim lintLoop As Integer
        Dim lintStartPos As Integer

        rzNonMatches = New Strings
        rzMatches = New Strings


        lRegEx = New System.Text.RegularExpressions.Regex(rstrRegularExpression)
        lMatches = lRegEx.Matches(rstrTextToSplit)

        ' Both lists always end up the same length: text part i is the text before digit run i,
        ' and the digit list ends with "" so the trailing text has a partner. Example: "12ab"
        ' gives ["", "ab"] and ["12", ""]; "abc" gives ["abc"] and [""].
        If lMatches.Count = 0 Then
            rzNonMatches.Add(rstrTextToSplit)
            rzMatches.Add("")
        Else
            lintStartPos = 0

            For lintLoop = 0 To lMatches.Count - 1
                rzNonMatches.Add(rstrTextToSplit.Substring(lintStartPos, lMatches(lintLoop).Index - lintStartPos))
                rzMatches.Add(lMatches(lintLoop).Value)
                lintStartPos = lMatches(lintLoop).Index + lMatches(lintLoop).Length
            Next
            rzNonMatches.Add(rstrTextToSplit.Substring(lintStartPos))
            rzMatches.Add("")
        End If

    End Sub

    Public Sub SplitNumericSuffix(ByVal rstrString As String, ByRef rstrNonNumericPrefix As String, ByRef rdblNumericSuffix As Double)
        ' Given for example the String BPR10 this will return BPR as rstrNonNumericPrefix and 10 as rdblNumericSuffix
        Dim lintLoop As Integer

        If rstrString = "" Then
            rstrNonNumericPrefix = ""
            rdblNumericSuffix = -1
        Else
            ' Scans back from the last character to the first non-numeric one. For "BPR10", '0'
            ' and '1' are numeric and 'R' at position 3 is not, so the prefix is "BPR" and the
            ' suffix is CDbl("10") = 10. A string with no trailing digits gets -1; an all-digit
            ' string such as "42" gives prefix "" and 42.
            For lintLoop = rstrString.Length To 1 Step -1
                If Not IsNumeric(rstrString.Substring(lintLoop - 1, 1)) Then
                    rstrNonNumericPrefix = rstrString.Substring(0, lintLoop)
                    If rstrNonNumericPrefix = rstrString Then
                        rdblNumericSuffix = -1
                    Else
                        rdblNumericSuffix = CDbl(rstrString.Substring(lintLoop))
                    End If
                    Return
                End If
            Next lintLoop
            rstrNonNumericPrefix = ""
            rdblNumericSuffix = CDbl(rstrString)
        End If

    End Sub

End Module
