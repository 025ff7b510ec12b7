' Expands a model shorthand into an explicit list of letter terms, splits that list into Inputs,
' checks it, and then marks which Vocabulary entries fall inside some term. A shorthand of the
' digit k followed by _messages(52) becomes every ascending k-letter combination of the first
' InputSize letters, with the terms joined by "^". A failure ends the routine early and is
' reported through _errorMessage (too few inputs), _columnSpan = 1 (a letter out of range) or
' _columnSpan = 2 (one term covered by another). On success, Mask flags the covered entries plus
' slots 0 and _lastIndex, and _cellWidths(_lastIndex) holds _lowIndex - 1 less the widths of the
' covered entries.
Namespace Charting
Partial Friend NotInheritable Class CombinatorialAnalyzer
    Private Sub BuildLayout()

        ' BuildTables and BuildLayout2 name the model of all k-factor terms by the digit k
        ' (Chr(k + 48)) followed by _messages(52).
        If StartWord = "1" & _messages(52) Then 'model 1
            ' A k-factor model needs at least k inputs, so each branch rejects a smaller InputSize
            ' before it builds anything.
            If InputSize < 1 Then _errorMessage = _messages(56) : Exit Sub
            StartWord = ""
            For Column = 1 To InputSize
                ' Chr(Column + 64) maps 1 to "A", so InputSize 3 gives "A^B^C^".
                StartWord = StartWord & Chr(Column + 64) & "^"
            Next Column
        ElseIf StartWord = "2" & _messages(52) Then 'model2
            If InputSize < 2 Then _errorMessage = _messages(57) : Exit Sub
            StartWord = ""
            For Column = 1 To InputSize - 1
                For _rowIndex2 = Column + 1 To InputSize
                    ' Starting the inner index one past the outer one yields each pair once in
                    ' ascending order: InputSize 3 gives "AB^AC^BC^".
                    StartWord = StartWord & Chr(Column + 64) & Chr(_rowIndex2 + 64) & "^"
                Next _rowIndex2
            Next Column
        ElseIf StartWord = "3" & _messages(52) Then 'model 3
            If InputSize < 3 Then _errorMessage = _messages(58) : Exit Sub
            StartWord = ""
            For Column = 1 To InputSize - 2
                For _rowIndex2 = Column + 1 To InputSize - 1
                    For _caseIndex = _rowIndex2 + 1 To InputSize
                        StartWord = StartWord & Chr(Column + 64) & Chr(_rowIndex2 + 64) & Chr(_caseIndex + 64) & "^"
                    Next _caseIndex
                Next _rowIndex2
            Next Column
        ElseIf StartWord = "4" & _messages(52) Then 'model 4
            StartWord = ""
            If InputSize < 4 Then _errorMessage = _messages(59) : Exit Sub
            For Column = 1 To InputSize - 3
                For _rowIndex2 = Column + 1 To InputSize - 2
                    For _caseIndex = _rowIndex2 + 1 To InputSize - 1
                        For _levelIndex = _caseIndex + 1 To InputSize
                            StartWord = StartWord & Chr(Column + 64) & Chr(_rowIndex2 + 64) & Chr(_caseIndex + 64) & Chr(_levelIndex + 64) & "^"
                        Next _levelIndex
                    Next _caseIndex
                Next _rowIndex2
            Next Column
        End If

        ' Drops the trailing separator that the expansion loops leave, so the split below does not
        ' create an extra empty term.
        If Right(StartWord, 1) = "^" Then StartWord = Left(StartWord, Len(StartWord) - 1)
        _columnSpan = 0
        _maxIndex = Len(StartWord)
        _rowIndex2 = 0
        For Column = 2 To _maxIndex - 1
            If Mid(StartWord, Column, 1) = "^" Then _rowIndex2 = _rowIndex2 + 1
        Next Column
        ' The term count is the separator count plus one: "AB^AC^BC" has two separators and
        ' therefore three terms.
        MaxWordLength = _rowIndex2 + 1
        ReDim Inputs(0 To MaxWordLength)
        _rowIndex2 = 1
        _maxLetter = Chr(64 + InputSize)
        ' Walks the string and appends each letter to the current term, moving to the next slot of
        ' Inputs at each "^", so terms are stored from index 1 upward.
        For Column = 1 To _maxIndex
            LastChar = Mid(StartWord, Column, 1)

            If LastChar <> "^" Then
                If LastChar >= "A" And LastChar <= _maxLetter Then
                    Inputs(_rowIndex2) = Inputs(_rowIndex2) & LastChar
                Else
                    ' Any character outside "A" to the letter for InputSize stops the build with
                    ' code 1.
                    _columnSpan = 1
                    Exit Sub
                End If
            Else
                _rowIndex2 = _rowIndex2 + 1
            End If
        Next Column

        ' Characters are trimmed and sorted within each term only when RoundCount is nonzero, and
        ' the containment test below runs only under the same condition.
        If RoundCount <> 0 Then For Column = 1 To MaxWordLength : Inputs(Column) = Trim(Inputs(Column)) : RankUtilities.SortStringCharacters(Inputs(Column)) : Next Column
        If RoundCount <> 0 Then
            For Column = 1 To MaxWordLength
                ' Calls AppHelpers.Tick on every eighth outer pass of this quadratic check.
                If Column Mod 8 = 0 Then AppHelpers.Tick()
                For _rowIndex2 = 1 To MaxWordLength
                    If Column <> _rowIndex2 Then
                        _maxIndex = Len(Inputs(_rowIndex2))
                        _columnCursor = 0
                        For _caseIndex = 1 To _maxIndex
                            ' Counts how many letters of the other term also occur in the current
                            ' term.
                            If InStr(Inputs(Column), Mid(Inputs(_rowIndex2), _caseIndex, 1)) > 0 Then _columnCursor = _columnCursor + 1
                        Next _caseIndex
                        ' If every letter of one term is found in another term, it is treated as
                        ' covered and the routine exits with code 2: "AB" inside "ABC" triggers
                        ' this, and so does an exact duplicate.
                        If _columnCursor = _maxIndex Then _columnSpan = 2 : Exit Sub
                    End If
                Next _rowIndex2
            Next Column
        End If

        '''''determine shape of each elementary operation''''
        ReDim Mask(0 To _lastIndex)
        For Column = 1 To MaxWordLength
            For _rowIndex2 = 1 To VocabSize
                _maxIndex = Len(Vocabulary(_rowIndex2))
                _columnCursor = 0
                For _caseIndex = 1 To _maxIndex
                    ' Stops at the first letter of the entry that is missing from the term, so the
                    ' count reaches the entry's length only when the term contains the whole
                    ' entry.
                    If InStr(Inputs(Column), Mid(Vocabulary(_rowIndex2), _caseIndex, 1)) <= 0 Then Exit For
                    _columnCursor = _columnCursor + 1
                Next _caseIndex
                ' An entry covered by any term is flagged, and later terms never clear a flag.
                If _columnCursor = _maxIndex Then Mask(_rowIndex2) = 1
            Next _rowIndex2
        Next Column
        ' Starts from _lowIndex - 1 and subtracts the width of each flagged entry, leaving the
        ' remainder in the last slot.
        _cellWidths(_lastIndex) = _lowIndex - 1
        For _rowIndex2 = 1 To VocabSize
            If Mask(_rowIndex2) = 1 Then _cellWidths(_lastIndex) = _cellWidths(_lastIndex) - _cellWidths(_rowIndex2)
        Next _rowIndex2
        'get source and sink
        Mask(0) = 1
        ' Both end slots are flagged whatever the terms contain.
        Mask(_lastIndex) = 1
    End Sub

End Class
End Namespace
