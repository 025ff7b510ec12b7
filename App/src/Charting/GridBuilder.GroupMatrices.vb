' Builds group-wise summary matrices for a set of variables over data rows split into groups. One
' pass over the rows keeps usable rows, counts them per group and sums each variable, with index 0
' of each group dimension holding the pooled total; the sums become means and empty groups are
' removed. A second pass over rows with missing state 0 accumulates total cross-products,
' per-group and overall standard deviations, and between- and within-group cross-products, which
' end up copied into MatrixA and MatrixB.
Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    Private Sub ComputeGroupMatrices()
        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, SectionTitles(91))

        ' ReDim zeroes these arrays, so the sums below start at zero; index 0 holds the total over
        ' all groups and 1 to MaxIndex hold the groups.
        ReDim GroupCounts(MaxIndex)
        ReDim LookupTable(MaxIndex, _columnTotal)
        ReDim _scores(MaxIndex)
        ReDim _groupSums(MaxIndex)
        ReDim LookupB(MaxIndex, _columnTotal)
        _rowCount = ExportHelpers.GetLastDataRow()
        _firstRow = 1
        _lastRow = _rowCount
        ReDim _varValues(_totalVariables)
        _subjectCount = 0
        ' Sized for every data row and trimmed to the kept count after the loop.
        ReDim _subjects(_lastRow)
        For PivotIndex = _firstRow To _lastRow
            ' Every 1000 rows, a tick and a progress note keep the interface responsive.
            If PivotIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & PivotIndex)
            End If
            If ConditionChecker.TryAdvance(PivotIndex) Then
                ' The loop then reads _missingState, _actualGroup and _varValues, which this call
                ' is relied on to set for the row.
                ReadSubjectRow()
                ' Rows with a missing state of 1 or -1 are dropped. Other nonzero states are kept
                ' in _subjects but add nothing to the sums.
                If Math.Abs(_missingState) <> 1 Then
                    _subjectCount = _subjectCount + 1
                    _subjects(_subjectCount).ObsIndex = PivotIndex
                    _subjects(_subjectCount).MissingState = _missingState
                    _subjects(_subjectCount).GroupIndex = _actualGroup
                    If _missingState = 0 Then
                        GroupCounts(_actualGroup) = GroupCounts(_actualGroup) + 1
                        GroupCounts(0) = GroupCounts(0) + 1
                        For InnerStep = 1 To _columnTotal
                            _currentValue = CDbl(_varValues(_factors(InnerStep).Var.VarNo))
                            LookupTable(_actualGroup, InnerStep) = LookupTable(_actualGroup, InnerStep) + _currentValue
                            LookupTable(0, InnerStep) = LookupTable(0, InnerStep) + _currentValue
                        Next InnerStep
                    End If
                End If
            End If
        Next PivotIndex
        ' _subjectCount includes kept rows with other nonzero missing states, so it can pass this
        ' check even when fewer rows have complete values.
        If _subjectCount < MaxIndex Then
            _errorMessage = SectionTitles(31)
            Exit Sub
        End If
        ReDim Preserve _subjects(_subjectCount)
        For _rowIndex = 0 To MaxIndex
            If GroupCounts(_rowIndex) > 0 Then
                For InnerStep = 1 To _columnTotal
                    ' Turns sums into means; a group with no complete rows keeps its zero sums.
                    LookupTable(_rowIndex, InnerStep) = LookupTable(_rowIndex, InnerStep) / GroupCounts(_rowIndex)
                Next InnerStep
            End If
        Next _rowIndex
        ' Walks down from the top so each shift moves only groups already checked. For counts {4,
        ' 0, 6}, group 2 is removed, group 3 becomes group 2, MaxIndex drops from 3 to 2, and
        ' subjects in group 3 are renumbered to 2. Row 0 totals are not touched.
        For PivotIndex = MaxIndex To 1 Step -1
            If GroupCounts(PivotIndex) = 0 Then
                For InnerStep = PivotIndex + 1 To MaxIndex
                    _previousIndex = InnerStep - 1
                    ColumnLabels(_previousIndex) = ColumnLabels(InnerStep)
                    _groupInfo(1, _previousIndex) = _groupInfo(1, InnerStep)
                    GroupCounts(_previousIndex) = GroupCounts(InnerStep)
                    For _outerColIndex = 1 To _columnTotal
                        LookupTable(_previousIndex, _outerColIndex) = LookupTable(InnerStep, _outerColIndex)
                    Next _outerColIndex
                Next InnerStep
                For _subjectIndex = 1 To _subjectCount
                    If _subjects(_subjectIndex).GroupIndex > PivotIndex Then _subjects(_subjectIndex).GroupIndex = _subjects(_subjectIndex).GroupIndex - 1
                Next _subjectIndex
                MaxIndex = MaxIndex - 1
            End If
        Next PivotIndex
        ' Storage size comes from the position of the last variable pair.
        MatrixPrinter.ComputeBlockPosition(_columnTotal, (_columnTotal), _blockRows, _blockColumns)
        ReDim _deviations(_columnTotal)
        ReDim _groupDeviations(_columnTotal)
        ReDim Values(_blockRows, _blockColumns)
        ReDim Weights2(_blockRows, _blockColumns)
        ReDim Factors2(_blockRows, _blockColumns)
        For _subjectIndex = 1 To _subjectCount
            If _subjects(_subjectIndex).MissingState = 0 Then
                ' Reloads the stored row's values into _varValues, since only the last row read
                ' during the first pass is still there.
                ExportHelpers.ApplyRowValues(_subjects(_subjectIndex).ObsIndex, _targetIndex, _arguments, _varValues, _missingState)
                For _rowIndex = 1 To _columnTotal
                    _deviations(_rowIndex) = CDbl(_varValues(_factors(_rowIndex).Var.VarNo) - LookupTable(0, _rowIndex))
                    _groupDeviations(_rowIndex) = CDbl(_varValues(_factors(_rowIndex).Var.VarNo) - LookupTable(_subjects(_subjectIndex).GroupIndex, _rowIndex))
                Next _rowIndex
                ' Only pairs with the second index at or above the first are accumulated, giving
                ' total sums of squares and cross-products about the grand mean.
                For _rowIndex = 1 To _columnTotal
                    _residual = _deviations(_rowIndex)
                    For _innerIndex = _rowIndex To _columnTotal
                        MatrixPrinter.ComputeBlockPosition(_innerIndex, _rowIndex, UpdateRow, UpdateColumn)
                        Values(UpdateRow, UpdateColumn) = Values(UpdateRow, UpdateColumn) + _residual * _deviations(_innerIndex)
                    Next _innerIndex
                Next _rowIndex
                For InnerStep = 1 To _columnTotal
                    _rowAccumulator = _groupDeviations(InnerStep) * _groupDeviations(InnerStep)
                    ' Per-group squares use deviations from the group mean; row 0 uses deviations
                    ' from the grand mean.
                    LookupB(_subjects(_subjectIndex).GroupIndex, InnerStep) = LookupB(_subjects(_subjectIndex).GroupIndex, InnerStep) + _rowAccumulator
                    LookupB(0, InnerStep) = LookupB(0, InnerStep) + _deviations(InnerStep) * _deviations(InnerStep)
                Next InnerStep
            End If
        Next _subjectIndex
        For _rowIndex = 0 To MaxIndex
            _groupDf = GroupCounts(_rowIndex) - 1.0R
            ' Groups with one row get 0 rather than a division by zero. For a group of 4 with
            ' squared deviations summing to 12, the result is Math.Sqrt(12 / 3) = 2.
            If _groupDf > 0.0R Then
                For InnerStep = 1 To _columnTotal
                    LookupB(_rowIndex, InnerStep) = Math.Sqrt(LookupB(_rowIndex, InnerStep) / _groupDf)
                Next InnerStep
            Else
                For InnerStep = 1 To _columnTotal
                    LookupB(_rowIndex, InnerStep) = 0.0R
                Next InnerStep
            End If
        Next _rowIndex
        ' The last group is left out of _basisMatrix and enters only through _inverseCount.
        _activeRowCount = MaxIndex - 1
        _inverseCount = 1.0R / GroupCounts(MaxIndex)
        ReDim _basisMatrix(MaxIndex, _columnTotal)
        For _rowIndex = 1 To _activeRowCount
            For InnerStep = 1 To _columnTotal
                ' Each row is the group size times the group's mean offset from the grand mean, so
                ' these rows over all groups sum to zero.
                _basisMatrix(_rowIndex, InnerStep) = GroupCounts(_rowIndex) * (LookupTable(_rowIndex, InnerStep) - LookupTable(0, InnerStep))
            Next InnerStep
        Next _rowIndex
        ReDim _limitValues(_columnTotal)
        Offset = GroupCounts(0)
        ScaleA = _activeRowCount
        ScaleB = Offset - ScaleA - 1.0R
        For _rowIndex = 1 To _columnTotal
            MatrixPrinter.ComputeBlockPosition(_rowIndex, (_rowIndex), _rowIndex2, _columnIndex)
            _limitValues(_rowIndex) = Values(_rowIndex2, _columnIndex)
            For _outerColIndex = 1 To _columnTotal
                If _outerColIndex >= _rowIndex Then
                    NormB = 0.0R
                    ' Since the rows over all groups sum to zero, the last group's term equals the
                    ' summed rows of the others divided by its size, so NormB is the between-group
                    ' sum of cross-products for this pair.
                    For InnerStep = 1 To _activeRowCount
                        For PivotIndex = 1 To _activeRowCount
                            _weight = _inverseCount
                            If InnerStep = PivotIndex Then _weight = _weight + 1.0R / GroupCounts(InnerStep)
                            NormB = NormB + _basisMatrix(InnerStep, _rowIndex) * _basisMatrix(PivotIndex, _outerColIndex) * _weight
                        Next PivotIndex
                    Next InnerStep
                    MatrixPrinter.ComputeBlockPosition(_rowIndex, _outerColIndex, _cellRow, _cellColumn)
                    ' Total minus between leaves the within-group cross-product.
                    Weights2(_cellRow, _cellColumn) = Values(_cellRow, _cellColumn) - NormB
                    ' ScaleB is the complete-row count minus the group count; for 30 rows in 3
                    ' groups it is 27. If there are no more rows than groups, Factors2 stays zero.
                    If GroupCounts(0) > MaxIndex Then
                        Factors2(_cellRow, _cellColumn) = Weights2(_cellRow, _cellColumn) / ScaleB
                    End If
                End If
            Next _outerColIndex
        Next _rowIndex
        ReportSettings.Tolerance = ReportSettings.Tolerance
        ' MatrixA receives the total cross-products and MatrixB the within-group cross-products.
        ReDim MatrixA(_blockRows, _blockColumns)
        ReDim MatrixB(_blockRows, _blockColumns)
        For _rowIndex = 1 To _blockRows
            For InnerStep = 1 To _blockColumns
                MatrixA(_rowIndex, InnerStep) = Values(_rowIndex, InnerStep)
                MatrixB(_rowIndex, InnerStep) = Weights2(_rowIndex, InnerStep)
            Next InnerStep
        Next _rowIndex
    End Sub

End Class
End Namespace
