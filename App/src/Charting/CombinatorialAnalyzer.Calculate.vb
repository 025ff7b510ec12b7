' Decomposes the logs of a cross-classified table's cell totals. Totals come either from stored
' values or from weighted data rows. Each full cell's log is spread into every pattern made by
' zeroing some of its level positions, then averaged and centred on entry 0.
' RankStatistics.GetCellIndex maps a level vector in _activeFlags or _flags to a slot in the
' shared arrays. Calculate fills _moments through ProcessRows or LoadBaseValues before reading it,
' and stops early with _errorMessage set.
Namespace Charting
Partial Friend NotInheritable Class CombinatorialAnalyzer


    Private Sub Calculate()

        'Log values, means and counts of factors and interactions
        ReDim _logValues(_cellCount)
        ReDim _means(_cellCount)
        ReDim _boundaryOrder(_cellCount)
        ReDim _counts(_cellCount)
        ReDim _moments(_cellCount)
        ReDim _baseValues(_cellCount)

        'Number of cells in the table
        _lowIndex = 1
        ' _lowIndex becomes the number of full cells, e.g. levels 2 and 3 give 6.
        For _index = 1 To InputSize
            _lowIndex = _lowIndex * _levels(_index)
        Next _index

        'Get the observed frequencies
        If _dataRowCount <> 0 Then
            ReDim _moments(_cellCount)
            LoadBaseValues()
        Else
            ProcessRows()
        End If

        'Get margins
        _lowIndex = 1
        For _index = 1 To InputSize
            _lowIndex = _lowIndex * _levels(_index)
            _activeFlags(_index) = 1
            _flags(_index) = 1
        Next _index

        ' These arrays are cleared only after LoadBaseValues has read them; moving this above the
        ' loading step would wipe the stored totals.
        ReDim _cellValues(_lowIndex)
        ReDim _baseValues2(_lowIndex)
        ReDim _cellMap(_cellCount)

        _offset = 0

        For Index = 1 To _lowIndex
            RankStatistics.GetCellIndex(Me.InputSize, Me._activeFlags, Me._interactionWeights, Me._groupIndex)
            ' Every full cell needs a positive total for its log; the first empty one aborts with
            ' a message built from its level labels in _cellValues2.
            If _moments(_groupIndex) > 0 Then
                _logValues(_groupIndex) = Math.Log(_moments(_groupIndex))
            Else
                'A cell with no observations is reported as an error
                _errorMessage = ""
                For _index = 1 To InputSize
                    _errorMessage = _errorMessage & _cellValues2(_index, _activeFlags(_index))
                Next _index
                _errorMessage = _messages(71) & _errorMessage & _messages(73)
                Exit Sub
            End If

            _cellValues(Index) = _moments(_groupIndex)
            If _moments(_groupIndex) > 0 Then
                ' _offset sums reciprocal totals, e.g. totals 4 and 8 add 0.375.
                _offset = _offset + 1.0# / _moments(_groupIndex)
            End If

            _baseValues2(Index) = 1.0#

            _cellMap(_groupIndex) = Index

            AdvanceCell()
        Next Index

        _combinationCount = 1
        For _index = 1 To InputSize
            _combinationCount = _combinationCount * _levels(_index)
            _activeFlags(_index) = 1
        Next _index
        For Column = 1 To _combinationCount

            RankStatistics.GetCellIndex(Me.InputSize, Me._activeFlags, Me._interactionWeights, Me._groupIndex)

            _logValue = _logValues(_groupIndex)
            _currentValue = _moments(_groupIndex)
            _bitLimit = _counts(_groupIndex)
            ' The loaders give each full cell a count of 0 or 1, so the average is the cell's own
            ' log either way.
            If _bitLimit > 0 Then
                _average = _logValue / _bitLimit
                _means(_groupIndex) = _average
                _boundaryOrder(_groupIndex) = 1
            Else
                _average = _logValue
                _means(_groupIndex) = _average
                _boundaryOrder(_groupIndex) = 1
            End If

            For _endRow = 1 To InputSize
                _flags(_endRow) = 0
            Next _endRow

            ' Each pass adds this cell's values into the slot for the current _flags pattern, then
            ' steps _flags like a binary counter whose set positions take the cell's levels: for
            ' levels (2,3) the patterns run (0,0), (0,3), (2,0), (2,3).
            For _rowIndex = 1 To VocabSize

                RankStatistics.GetCellIndex(Me.InputSize, _flags, Me._interactionWeights, Me._groupIndex)

                _means(_groupIndex) = _means(_groupIndex) + _average
                _boundaryOrder(_groupIndex) = _boundaryOrder(_groupIndex) + 1
                _logValues(_groupIndex) = _logValues(_groupIndex) + _logValue
                _moments(_groupIndex) = _moments(_groupIndex) + _currentValue
                _counts(_groupIndex) = _counts(_groupIndex) + _bitLimit
                For _endRow = InputSize To 1 Step -1
                    If _flags(_endRow) = 0 Then
                        _flags(_endRow) = _activeFlags(_endRow)
                        _groupCount = _endRow + 1
                        For _resetIndex = _groupCount To InputSize
                            _flags(_resetIndex) = 0
                        Next _resetIndex
                        ' Setting the loop variable to 0 ends the Step -1 loop once the rightmost
                        ' zero is filled.
                        _endRow = 0
                    End If
                Next _endRow
            Next _rowIndex

            'Move to the next cell of the table
            For _index = InputSize To 1 Step -1
                If _activeFlags(_index) < _levels(_index) Then
                    _activeFlags(_index) = _activeFlags(_index) + 1

                    For _dimensionCount = _index + 1 To InputSize
                        _activeFlags(_dimensionCount) = 1
                    Next _dimensionCount

                    _index = 0
                End If
            Next _index

        Next Column

        'Average constant
        If _boundaryOrder(0) > 0 Then
            _means(0) = _means(0) / _boundaryOrder(0)
        Else
            _errorMessage = _messages(53)
            Exit Sub
        End If

        For Column = 1 To _cellCount
            ' Slots with no contributions keep a zero count and are skipped, so no division by
            ' zero occurs.
            If _boundaryOrder(Column) > 0 Then
                _means(Column) = _means(Column) / _boundaryOrder(Column) - _means(0)
            End If
        Next Column

        _combinationCount = 1
        For _index = 1 To InputSize
            ' Counts level vectors in which each position may also be 0, e.g. levels 2 and 3 give
            ' 12.
            _combinationCount = _combinationCount * (_levels(_index) + 1)
            _activeFlags(_index) = 0
        Next _index

    End Sub

    Private Sub LoadBaseValues()

        For _index = 1 To InputSize
            _activeFlags(_index) = 1
            _flags(_index) = 1
        Next _index

        'Do for all cells
        For Index = 1 To _lowIndex

            RankStatistics.GetCellIndex(Me.InputSize, Me._activeFlags, Me._interactionWeights, Me._groupIndex)
            ' Both sources are indexed by the sequential cell number that Calculate stored, Phase
            ' 2 choosing _baseValues2.
            If Phase = 2 Then
                _moments(_groupIndex) = _baseValues2(Index)
            Else
                _moments(_groupIndex) = _cellValues(Index)
            End If
            ' Count 1 marks each full cell, as ProcessRows does for observed cells.
            _counts(_groupIndex) = 1
            AdvanceCell()
        Next Index

    End Sub

    Private Sub ProcessRows()

        For _caseIndex = 1 To _caseCount

            'Update progress every 1000 rows
            If _caseIndex Mod 1000 = 0 Then
                Call AppHelpers.Tick()
                Call RichTextHelper.AppendNote(Me._panel.RichTextBox_Notes, StringTable2.GetText(268331) & _caseIndex)
            End If

            If _includeFlags(_caseIndex) > 0 Then

                ExportHelpers.ApplyRowValues(_caseIndex, Me._designSize, Me._valueItems, Me._rawValues, Me._offsetIndex)

                For _index = 1 To InputSize
                    ' Each factor's raw value is turned into its level number, forming this row's
                    ' level vector.
                    _activeFlags(_index) = RankStatistics.FindValueIndex(_rawValues(_factors(_index).Var.VarNo), _levels(_index), _index, _factors(_index).Var.DataType, _cellValues2)
                Next _index

                'Get the cell number in the table
                RankStatistics.GetCellIndex(Me.InputSize, Me._activeFlags, Me._interactionWeights, Me._groupIndex)

                ' A positive _stepIndex picks a raw-value column as the row's weight; otherwise
                ' each row adds 1.
                If _stepIndex > 0 Then
                    _loadScale = Me._rawValues(_stepIndex)
                Else
                    _loadScale = 1
                End If
                _moments(_groupIndex) = _moments(_groupIndex) + _loadScale
                _counts(_groupIndex) = 1
            End If
        Next _caseIndex

        'Add constant to every cell in the table
        If _excludeNonPositive > 0.0# Then
            For _index = 1 To InputSize
                _activeFlags(_index) = 1
                _flags(_index) = 1
            Next _index
            For Index = 1 To _lowIndex
                RankStatistics.GetCellIndex(Me.InputSize, Me._activeFlags, Me._interactionWeights, Me._groupIndex)
                _moments(_groupIndex) = _moments(_groupIndex) + _excludeNonPositive
                AdvanceCell()
            Next Index
        End If
        ' Makes the next Calculate take the LoadBaseValues path.
        _dataRowCount = -1
    End Sub

End Class
End Namespace
