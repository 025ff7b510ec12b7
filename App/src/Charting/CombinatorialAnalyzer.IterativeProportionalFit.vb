' Fits expected cell counts to a set of margins by iterative proportional fitting and reports
' Pearson and likelihood-ratio chi-square for each fitted model. BuildTables runs a base model and
' then up to four more. UpdateNotesPanel runs each model: it parses the model's letter terms into
' _matrixIndex, sizes the work arrays, then calls IterativeProportionalFit and ComputeDivergence.
' All state is shared through class fields, such as _cellValues (observed), _baseValues2 (fitted),
' _levels and counters like Column, _rowIndex2 and _caseIndex. Each method overwrites these, so
' the call order matters. BuildTables finishes with rows of differences between successive models.
Namespace Charting
    Partial Friend NotInheritable Class CombinatorialAnalyzer

        Private Sub UpdateNotesPanel()
            ' The model text from Combined is shown in the notes panel before it is normalized and
            ' uppercased, so that its letters can map to factors below.
            StartWord = Combined
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(36) & StringTable2.GetText(50052) & StartWord)
            ' Margin capacity equals full table capacity here, and IterativeProportionalFit
            ' rejects any larger margin with code 2.
            _highIndex = _lowIndex
            MaxWordLength = 0
            FormatHelpers.Normalize(StartWord, StringTable2.GetText(50052))
            StartWord = UCase(StartWord)
            BuildLayout()
            ' _columnSpan values 1 and 2 become an error message, and the routine returns before
            ' any fitting.
            If _columnSpan = 1 Then
                _errorMessage = _messages(60) & StringTable2.GetText(50052) & LastChar & StringTable2.GetText(50052) & _messages(61)
            ElseIf _columnSpan = 2 Then
                _errorMessage = _messages(62) & StringTable2.GetText(50052) & Inputs(_rowIndex2) & StringTable2.GetText(50052) & _messages(63) & StringTable2.GetText(50052) & Inputs(Column)
            End If
            If Len(_errorMessage) > 0 Then Exit Sub

            ' Each term in Inputs is a string of letters, and a letter becomes a factor number as
            ' its code minus 64, so "AC" puts 1 and 3 in rows 1 and 2 of its column. Letters
            ' beyond InputSize are dropped, and rows left at 0 mark the end of the term.
            ReDim _matrixIndex(InputSize, MaxWordLength)
            For Column = 1 To MaxWordLength
                _maxIndex = Len(Inputs(Column))
                If _maxIndex > 0 Then
                    For _rowIndex2 = 1 To _maxIndex
                        _caseIndex = Asc(Mid(Inputs(Column), _rowIndex2, 1)) - 64
                        If _rowIndex2 <= InputSize Then
                            _matrixIndex(_rowIndex2, Column) = _caseIndex
                        End If
                    Next
                End If
            Next

            ' _indexValues holds all observed margins back to back, each at most _lowIndex cells,
            ' so 3 terms and 24 cells need 3 x 25 = 75 slots.
            _innerIndex = MaxWordLength * _lowIndex + MaxWordLength
            ReDim _indexValues(_innerIndex)
            ReDim _loadFactors(_highIndex)
            ReDim _passChanges(_maxPasses)
            ReDim _bandSizes(MaxWordLength)
            ReDim _selectorOrder(InputSize)
            ReDim _combinationSizes(InputSize)
            _fitErrorCode = 0
            _passesUsed = 0
            IterativeProportionalFit()
            ComputeDivergence()

            ' Results go to slot PendingCount, which BuildTables sets to 0 and reads back.
            PearsonStats(PendingCount) = _pearsonChiSquare
            LikelihoodRatioStats(PendingCount) = _likelihoodRatioChiSquare
            If StartWord > StringTable2.GetText(50052) Then
                Labels(PendingCount) = StartWord
            Else
                Labels(PendingCount) = _messages(54)
            End If
            Counts(PendingCount) = _cellWidths(_lastIndex)
        End Sub

        Private Sub ComputeDivergence()
            _likelihoodRatioChiSquare = 0
            _pearsonChiSquare = 0
            For Column = 1 To _lowIndex
                ' Pearson chi-square term (observed - expected)^2 / expected, summed over every
                ' cell with a positive expected count.
                If _baseValues2(Column) > 0 Then
                    _pearsonChiSquare += (_cellValues(Column) - _baseValues2(Column)) ^ 2 / _baseValues2(Column)
                    ' Cells with zero observed count add nothing to the likelihood ratio, so no
                    ' log of zero is taken.
                    If _cellValues(Column) > 0 Then
                        _likelihoodRatioChiSquare += _cellValues(Column) * Math.Log(_cellValues(Column) / _baseValues2(Column))
                    End If
                End If
            Next
            ' Example: observed 4 and expected 2 add 2 to Pearson and 4 x ln 2 (about 2.77) here,
            ' which doubles to about 5.55.
            _likelihoodRatioChiSquare *= 2
        End Sub

        Private Sub IterativeProportionalFit()
            ' Error codes: 4 for invalid sizes or counts, 2 when a table or margin outgrows its
            ' arrays, 1 for a malformed term, 3 when passes run out.
            If InputSize <= 0 Or _maxPasses <= 0 Then
                _fitErrorCode = 4
                Exit Sub
            End If

            AppHelpers.Tick()
            ' The full table size is the product of factor levels, so levels 2, 3 and 4 give 24
            ' cells, and that must fit within _lowIndex.
            _tableCellCount = 1
            For _rowIndex2 = 1 To InputSize
                If _levels(_rowIndex2) <= 0 Then
                    _fitErrorCode = 4
                    Exit Sub
                End If
                _tableCellCount = _tableCellCount * _levels(_rowIndex2)
            Next
            If _tableCellCount > _lowIndex Then
                _fitErrorCode = 2
                Exit Sub
            End If

            _loadScale = 0
            _expectedTotal = 0
            For Column = 1 To _tableCellCount
                If _cellValues(Column) < 0 Or _baseValues2(Column) < 0 Then
                    _fitErrorCode = 4
                    Exit Sub
                End If
                _loadScale += _cellValues(Column)
                _expectedTotal += _baseValues2(Column)
            Next
            If _expectedTotal = 0 Then
                _fitErrorCode = 4
                Exit Sub
            End If
            ' Fitted counts are rescaled to the observed total, so totals of 100 and 50 give a
            ' scale of 2, doubling every fitted cell.
            _loadScale /= _expectedTotal
            For Column = 1 To _tableCellCount
                _baseValues2(Column) = _loadScale * _baseValues2(Column)
            Next

            ' With no terms, the result is just the rescaled starting table, and no passes run.
            If MaxWordLength <= 0 OrElse _matrixIndex(1, 1) = 0 Then Exit Sub

            ' _dataOffset is the next free position in _indexValues, and each term's start is
            ' stored in _bandSizes.
            _dataOffset = 1
            For Column = 1 To MaxWordLength
                If _matrixIndex(1, Column) = 0 Then Exit For
                _tableCellCount = 1
                For _rowIndex2 = 1 To InputSize
                    _combinationSizes(_rowIndex2) = 0
                Next
                For _rowIndex2 = 1 To InputSize
                    _caseIndex = _matrixIndex(_rowIndex2, Column)
                    If _caseIndex = 0 Then Exit For
                    If Not (_caseIndex >= 0 And _caseIndex <= InputSize) Then
                        _fitErrorCode = 1
                        Exit Sub
                    End If
                    ' Factors already used in this term are marked -1, so a repeated letter gives
                    ' code 1. Because a 0 ends the term earlier, the range check only fails for
                    ' indices above InputSize or below zero.
                    If _combinationSizes(_caseIndex) <> 0 Then
                        _fitErrorCode = 1
                        Exit Sub
                    End If
                    _combinationSizes(_caseIndex) = -1
                    _tableCellCount = _tableCellCount * _levels(_caseIndex)
                Next
                If _tableCellCount > _highIndex Then
                    _fitErrorCode = 2
                    Exit Sub
                End If
                ' With levels 2 and 3, terms "A" and "AB" start at 1 and 3 with 2 and 6 cells,
                ' leaving _dataOffset at 9.
                _bandSizes(Column) = _dataOffset
                _dataOffset = _dataOffset + _tableCellCount
            Next

            ' Column stops at the first empty term or one past MaxWordLength, so _levelCount
            ' counts the leading non-empty terms.
            _levelCount = Column - 1
            If _dataOffset > _innerIndex + 1 Then
                _fitErrorCode = 2
                Exit Sub
            End If

            ' Observed margins are computed once, each into its own band of _indexValues; the
            ' passes recompute only fitted margins.
            For Column = 1 To _levelCount
                For _rowIndex2 = 1 To InputSize
                    _selectorOrder(_rowIndex2) = _matrixIndex(_rowIndex2, Column)
                Next
                AccumulateTotals(InputSize, _cellValues, _indexValues, _bandSizes(Column), _lowIndex, _innerIndex, _levels, _selectorOrder)
            Next

            AppHelpers.Tick()
            ' _caseIndex is reused as the pass counter. Each pass adjusts the fitted table to
            ' every term in turn, using _loadFactors from position 1 as scratch space for the
            ' fitted margin, compared against that term's observed band.
            For _caseIndex = 1 To _maxPasses
                _passChange = 0
                For Column = 1 To _levelCount
                    For _rowIndex2 = 1 To InputSize
                        _selectorOrder(_rowIndex2) = _matrixIndex(_rowIndex2, Column)
                    Next
                    AccumulateTotals(InputSize, _baseValues2, _loadFactors, 1, _lowIndex, _highIndex, _levels, _selectorOrder)
                    ComputeRatios(InputSize, _baseValues2, _loadFactors, _indexValues, _bandSizes(Column), _lowIndex, _highIndex, _innerIndex, _levels, _selectorOrder, _passChange)
                Next
                _passChanges(_caseIndex) = _passChange
                ' Stops at the first pass whose total change falls below _convergenceTolerance and records that
                ' pass number in _passesUsed.
                If _passChange < _convergenceTolerance Then
                    _passesUsed = _caseIndex
                    Exit Sub
                End If
            Next

            ' A single allowed pass that misses the tolerance still counts as one pass and sets no
            ' error code.
            If _maxPasses <= 1 Then
                _passesUsed = 1
                Exit Sub
            End If
            ' Code 3 means _maxPasses passes ran without the change dropping below _convergenceTolerance.
            _fitErrorCode = 3
            _passesUsed = _maxPasses
        End Sub

        Private Sub BuildTables()
            Phase = 1
            ' Besides the base model, at most four models are built.
            If InputSize <= 4 Then
                _factorCount = InputSize
            Else
                _factorCount = 4
            End If
            PendingCount = 0
            _lastRow = 0
            ' Indices run up to 10, and at most 5 model rows plus 4 difference rows (9 in all) are
            ' used.
            ReDim _labels(10)
            ReDim _rowValues(10)
            ReDim _secondaryValues(10)
            ReDim _levelIndices(10)

            For ColumnIndex = 0 To _factorCount
                ' Chr(ColumnIndex + 48) is the digit of ColumnIndex, so model 2 starts with "2".
                ' Model 0 replaces this text and builds the base model first.
                Combined = Chr(ColumnIndex + 48) & _messages(52)
                If ColumnIndex = 0 Then
                    Combined = StringTable2.GetText(50052)
                    PrepareBaseModel()
                    If Len(_errorMessage) > 0 Then Exit Sub
                    BuildLevelTable()
                Else
                    Calculate()
                    If Len(_errorMessage) > 0 Then Exit Sub
                End If
                _lastRow = _lastRow + 1
                UpdateNotesPanel()
                If Len(_errorMessage) > 0 Then Exit Sub
                ' UpdateNotesPanel stored its results in slot PendingCount, which is 0 here.
                _rowValues(_lastRow) = LikelihoodRatioStats(0)
                _secondaryValues(_lastRow) = PearsonStats(0)
                _levelIndices(_lastRow) = Counts(0)
                ' Chr(ColumnIndex + 49) numbers the model rows from 1.
                _labels(_lastRow) = Chr(ColumnIndex + 49) & _messages(64)
            Next

            ' Each difference row subtracts the next model's row from the current one. With
            ' InputSize 3, model rows 1 to 4 give difference rows 5 to 7 (1-2, 2-3 and 3-4), and
            ' the counts are differenced the same way.
            For ColumnIndex = 1 To _factorCount
                _lastRow = _lastRow + 1
                _rowValues(_lastRow) = _rowValues(ColumnIndex) - _rowValues(ColumnIndex + 1)
                _secondaryValues(_lastRow) = _secondaryValues(ColumnIndex) - _secondaryValues(ColumnIndex + 1)
                _levelIndices(_lastRow) = _levelIndices(ColumnIndex) - _levelIndices(ColumnIndex + 1)
                _labels(_lastRow) = Chr(ColumnIndex + 48) & _messages(65)
            Next
            _runCount = 1
        End Sub

    End Class
End Namespace
