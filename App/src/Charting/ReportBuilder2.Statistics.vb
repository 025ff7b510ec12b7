' Checks predictor columns and gathers weighted statistics for a report, sharing state through the
' class fields. ComputeStatistics makes one pass over the sample rows, keeps those the condition
' checker accepts, and updates weighted means, minima, maxima and a triangular co-moment matrix.
' ValidateInputs maps each factor to a column order, rejects repeated variable numbers and
' compares the diagonal of that accumulated matrix with a tolerance, so it depends on
' ComputeStatistics having filled it. Failures come back through _resultCode or _failureReason.
' Storage slots in the matrix always come from MatrixPrinter.ComputeBlockPosition.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ReportBuilder2
#Region "Global Variables"

#End Region

	''' <summary>
	''' Stops at the first problem it finds, shows a message and leaves _resultCode at -1; a result
	''' code of 0 means every check passed.
	''' </summary>
	Private Sub ValidateInputs()

        _resultCode = 0
        _errorTitle = StringTable2.GetText(513502)
        _warningTitle = StringTable2.GetText(513502)

        '  Find the order of each predictor variable

		ReDim _varNumbers(LastGroupIndex)

		' Clears ColumnOrder first, because a 0 entry later means the variable number was not
		' found.
		For LoopIndex = 1 To ColumnCount2
            ColumnOrder(LoopIndex) = 0
			_varNumbers(LoopIndex) = _factors(LoopIndex).Var.VarNo
		Next LoopIndex

        For LoopIndex = 1 To ColumnCount2
            _currentVarNo = _varNumbers(LoopIndex)
            _innerIndex = 0

            ' Determine if Current Variable Number has already been included

            If (LoopIndex) > 1 Then
                For RowIndex = 1 To LoopIndex - 1
                    ' An earlier column already holds this variable number, so two factors sharing
                    ' a number are rejected here instead of being given a second order value.
                    If _factors(ColumnOrder(RowIndex)).Var.VarNo = _currentVarNo Then
                        _innerIndex = 1
                        ' Setting the loop variable past its limit ends the For loop early once a
                        ' match is found.
                        RowIndex = LoopIndex + 1
                    End If
                Next RowIndex
            End If

            ' If so stop with error (so Order value will only be assigned once)

            If _innerIndex = 1 Then
                MsgBox(Labels(5) & StringTable2.GetText(50052) & _
                      CStr(_currentVarNo) & StringTable2.GetText(50052) & _
                      Labels(14))
                _resultCode = -1
                Exit Sub
            End If

            ' This is the first occurrence of this variable number.
            ' Scan the list for it until it is found

            For RowIndex = 1 To ColumnCount2
                ' Takes the first factor whose variable number matches, so ColumnOrder stores the
                ' lowest matching factor index.
                If _currentVarNo = _factors(RowIndex).Var.VarNo Then
                    ColumnOrder(LoopIndex) = RowIndex
                    RowIndex = ColumnCount2 + 1
                End If
            Next RowIndex

            ' If Variable is not in list, stop with error

            If ColumnOrder(LoopIndex) = 0 Then

                MsgBox(Labels(5) & StringTable2.GetText(50052) & _
                      CStr(_currentVarNo) & StringTable2.GetText(50052) & _
                      Labels(14))
                _resultCode = -1
                Exit Sub

            End If
        Next LoopIndex

        AppHelpers.Tick()

        ' For each column, the diagonal entry holds that variable's accumulated weighted sum of
        ' squared deviations; a value under ReportSettings.Tolerance means the variable barely
        ' varies, and it is rejected.
        For LoopIndex = 1 To ColumnCount
            MatrixPrinter.ComputeBlockPosition(LoopIndex, LoopIndex, SampleIndex, ColumnNumber)
            If CorrelationMatrix(SampleIndex, ColumnNumber) < ReportSettings.Tolerance Then
                MsgBox(Labels(5) & StringTable2.GetText(50052) & _
                      CStr(_factors(LoopIndex).Var.VarNo) & StringTable2.GetText(50052) & _
                      Labels(8))
                _resultCode = -1
                Exit Sub
            End If
        Next LoopIndex

        AppHelpers.Tick()
        ' Both calls locate the last diagonal slot but receive the two outputs in opposite order,
        ' so the B and A range ends are swapped.
        MatrixPrinter.ComputeBlockPosition(ColumnCount, ColumnCount, _rangeEndB, _rangeEndA)
        AppHelpers.Tick()
        MatrixPrinter.ComputeBlockPosition(ColumnCount, ColumnCount, _blockEndA, _blockEndB)
	End Sub

	Private Sub ComputeStatistics()

        _hasPositiveWeight = 0
        _primaryNote = ""

        '  Allocate storage
        MatrixPrinter.ComputeBlockPosition(LastGroupIndex, (LastGroupIndex), _maxRowIndex, _maxLevel)

		' The slot of the last diagonal element, found just above, sets the bounds of the packed
		' matrix.
		ReDim CorrelationMatrix(_maxRowIndex, _maxLevel)
        ReDim Means(LastGroupIndex)
		ReDim _rowOrder(LastGroupIndex)
		ReDim Maxima(LastGroupIndex)
		ReDim Sizes(LastGroupIndex)
		SampleCount = 0
		_totalWeight = 0.0# ' Sum of weights
        ReDim _cellValues2(_lastCellIndex)
		ReDim _rowLabelIds(_sampleCount)
		_plotRowCount = 0
		_missingRowCount = 0

        '   Initialize Min and Max so true Min and Max will be obtained

        For LoopIndex = 1 To LastGroupIndex
            ' Maxima starts at the largest value and Sizes at the most negative, so the first
            ' sample replaces both; Maxima ends up holding each minimum and Sizes each maximum.
            Maxima(LoopIndex) = 1.7E+308
            Sizes(LoopIndex) = -1.7E+308
        Next LoopIndex

        For _rowIndex = 1 To _sampleCount

            ' Every 100 iterations, inform user of which iteration is being executed

            If _rowIndex Mod 100 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_rowIndex))
            End If

            ' Check conditions and record this item if it should be included
			If ConditionChecker.TryAdvance(_rowIndex) Then
                ' Every accepted row is recorded in _rowLabelIds, whatever its segment status.
                _plotRowCount = _plotRowCount + 1
                _rowLabelIds(_plotRowCount) = _rowIndex
                ExportHelpers.ApplyRowValues(_rowIndex, _dataColumnCount, _valueBuffer, _cellValues2, _segmentStatus)
			    If _segmentStatus = 0 Then
                    ' On a row with segment status 0, this counter is set to the number of
                    ' accepted rows so far.
                    _missingRowCount = _plotRowCount
                    If _weightColumn > 0 Then
                        _sampleWeight = CDbl(_cellValues2(_weightColumn))
                    Else
                        _sampleWeight = 1.0#
                    End If

                    SampleCount = SampleCount + 1
                    _totalWeight = _totalWeight + _sampleWeight

                    '                  Update the Y Variables

                    For LoopIndex = 1 To LastGroupIndex
                        _currentValue = CDbl(_cellValues2(_factors(LoopIndex).Var.VarNo))

                        ' Update Min & Max
                        If _currentValue < Maxima(LoopIndex) Then Maxima(LoopIndex) = _currentValue
                        If _currentValue > Sizes(LoopIndex) Then Sizes(LoopIndex) = _currentValue

                        ' Update Mean, variance, etc.

                        If SampleCount > 1 Then
                            ' Weighted one-pass update. With unit weights, x=2 then x=4: the first
                            ' sample sets the mean to 2; the second gives a total weight of 2, a
                            ' step of (4-2)/2=1, a delta of (2-1)*1=1 and adds 1*(4-2)=2, which is
                            ' the sum of squared deviations about the mean of 3.
                            _stepValue = _sampleWeight * (_currentValue - Means(LoopIndex)) / _totalWeight
                            _weightedDelta = (_totalWeight - _sampleWeight) * _stepValue
                            ' Only entries with inner index at or above LoopIndex are updated, and
                            ' Means for those indices still hold their old values, so the mean
                            ' update must stay after this loop.
                            For _innerIndex = LoopIndex To LastGroupIndex
                                MatrixPrinter.ComputeBlockPosition(_innerIndex, LoopIndex, RowIndexB, ColIndexA)
                                CorrelationMatrix(RowIndexB, ColIndexA) = CorrelationMatrix(RowIndexB, ColIndexA) + _weightedDelta * (_cellValues2(_factors(_innerIndex).Var.VarNo) - Means(_innerIndex))
                            Next _innerIndex
                        Else
                            _stepValue = _sampleWeight * (_currentValue - Means(LoopIndex)) / _totalWeight
                        End If

                        '  Save the means

                        Means(LoopIndex) = Means(LoopIndex) + _stepValue
                    Next LoopIndex
                Else
                    _hasMissingValue = 0

                    For LoopIndex = 1 To ColumnCount2
					    ' A value counts as missing if it is DBNull or equals the -1.7E+308
					    ' sentinel.
					    If IsDBNull(_cellValues2(_factors(LoopIndex).Var.VarNo)) OrElse _cellValues2(_factors(LoopIndex).Var.VarNo) = -1.7E+308 Then _hasMissingValue = -1
				    Next LoopIndex

                    If _hasMissingValue = 0 Then _missingRowCount = _missingRowCount + 1
                End If
            End If
		Next _rowIndex
        AppHelpers.Tick()

		_validCount = SampleCount
		' Without any accepted sample, or with a total weight that is not positive, no statistics
		' are usable, and _failureReason is set instead.
		If _validCount > 0 And _totalWeight > 0.0# Then
			_hasPositiveWeight = -1
			' _rowLabelIds is cut down to the final row count while keeping its existing entries.
			_plotRowCount = _missingRowCount
			ReDim Preserve _rowLabelIds(_plotRowCount)
		Else
			_failureReason = Labels(34)
            Exit Sub
		End If
	End Sub

End Class
End Namespace
