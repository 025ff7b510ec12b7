Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

#Region " Calculations "

    Private Sub ComputeRankStatistics()


        'If we want tied groups, we need to gather all of the data first,
        '   then we sort it and do the second pass to find the tied groups.

        'Initialize the notes textbox
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messageTexts(15))

        'Initialize variables
        IntOption14 = _size + 1
        ' Column 0 of each row counts the distinct values seen for that grouping column, and
        ' columns 1 to 4 hold those values, so at most four are recorded.
        ReDim Matrix01(_size, 4)
        IntOption13 = _slotCount
        ReDim _rowScores(_lastRow)
        ReDim _dependentValues(_lastRow) 'data value
        ReDim _slotMeans(_slotCount)
        ReDim _slotMinimums(_slotCount) 'minimum
        ReDim _slotMaximums(_slotCount) 'maximum
        For IntOption103 = 1 To _slotCount
            ' Start at the extremes so the first real value always replaces them.
            _slotMinimums(IntOption103) = 1.7E+308
            _slotMaximums(IntOption103) = -1.7E+308
        Next IntOption103
        _rowCount = 0
        IntOption12 = _slotCount - 1
        ReDim ObjectArray02(_maxVarNumber)
        ReDim _rowNumbers(_lastRow) 'row number
        _rowCount = 0
        IntOption11 = 0
        _missingRowCount = 0
        For IntOption75 = _firstRow To _lastRow
            If IntOption75 Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(1174727) & IntOption75)
            End If

            ' Only rows with IntOption33 = 0 feed the sums. Rows with 1 and a missing
            ' ValueArray(_slotCount) are kept as missing, and any other outcome drops the row.
            If ConditionChecker.TryAdvance(IntOption75) Then
                Call ExportHelpers.ApplyRowValues(IntOption75, _slotCount, ValueArray, ObjectArray02, IntOption33)
                If IntOption33 = 0 Then
                    _rowCount = _rowCount + 1
                    _rowNumbers(_rowCount) = IntOption75
                    _dependentValues(_rowCount) = CDbl(ObjectArray02(_dependentVar))
                    For IntOption103 = 1 To _size
                        RealOption06 = CDbl(ObjectArray02(IntArray12(IntOption103)))
                        If Matrix01(IntOption103, 0) = 0 Then
                            Matrix01(IntOption103, 1) = RealOption06
                            Matrix01(IntOption103, 0) = 1
                        ElseIf Matrix01(IntOption103, 0) < 4 Then
                            IntOption10 = CInt(Matrix01(IntOption103, 0))
                            IntOption09 = 0
                            For IntOption104 = 1 To IntOption10
                                If RealOption06 = Matrix01(IntOption103, IntOption104) Then
                                    IntOption09 = 1
                                    Exit For
                                End If
                            Next IntOption104
                            If IntOption09 = 0 Then
                                Matrix01(IntOption103, 0) = 1.0 + Matrix01(IntOption103, 0)
                                Matrix01(IntOption103, CInt(Matrix01(IntOption103, 0))) = RealOption06
                            End If
                        End If
                    Next IntOption103
                    _rowScores(_rowCount) = 0.0
                    ' The score covers columns 1 to _slotCount - 1 only, while the sums below
                    ' cover all _slotCount columns.
                    For IntOption103 = 1 To IntOption12
                        _rowScores(_rowCount) = _rowScores(_rowCount) + ObjectArray02(_slotVarNumbers(IntOption103)) * SeriesArray16(IntOption103)
                    Next IntOption103
                    ' Slot 0 counts the rows used, and it becomes the divisor for the means.
                    _slotMeans(0) = _slotMeans(0) + 1.0
                    For IntOption103 = 1 To _slotCount
                        RealOption09 = CDbl(ObjectArray02(_slotVarNumbers(IntOption103)))
                        _slotMeans(IntOption103) = _slotMeans(IntOption103) + RealOption09
                        If RealOption09 < _slotMinimums(IntOption103) Then _slotMinimums(IntOption103) = RealOption09
                        If RealOption09 > _slotMaximums(IntOption103) Then _slotMaximums(IntOption103) = RealOption09
                    Next IntOption103
                ElseIf IntOption33 = 1 AndAlso ValueArray(_slotCount).IsMissing Then
                    'x-value is not numeric, so we assume it is missing.
                    'If we have a missing value in x, then we have missing in y by default.
                    _rowCount = _rowCount + 1
                    _missingRowCount = _missingRowCount + 1
                    ' Missing rows get the lowest possible score, and the tie search starts after
                    ' the first _missingRowCount sorted positions on the assumption that the sort puts
                    ' them there.
                    _dependentValues(_rowCount) = -1.7E+308
                    _rowNumbers(_rowCount) = IntOption75
                    _rowScores(_rowCount) = -1.7E+308
                End If
            End If
        Next IntOption75

        AppHelpers.Tick()
        'Determine if there are enough observations to continue.
        If (_rowCount - _missingRowCount) < _slotCount Then
            'Not enough observations in each group so terminate.
            _errorMessage = _messageTexts(28)
            Exit Sub
        End If

        'Calculate the column means
        For IntOption103 = 1 To IntOption13
            ' Guard against dividing by a zero row count.
            If _slotMeans(0) > 0 Then _slotMeans(IntOption103) = _slotMeans(IntOption103) / _slotMeans(0)
        Next IntOption103

        'Sort data values
        ReDim _sortOrder(_rowCount)
        ' Trim to the rows actually collected so the sort sees no unused trailing entries.
        ReDim Preserve _rowScores(_rowCount)
        Call RankUtilities.SortIndices2(_rowCount, _rowScores, _sortOrder)

        'Initialize temporary variables
        _tieGroupCount = 0
        ' Every tied group has at least two members, so there are at most n/2 groups. For example,
        ' 5 rows gives CInt(2.5) = 2 under banker's rounding, which still leaves room for groups 1
        ' and 2.
        ReDim _tieSums(CInt(_rowCount / 2.0)) 'sum of values
        ReDim _tieSumSquares(CInt(_rowCount / 2.0)) 'sum of squared values
        ReDim _tieSizes(CInt(_rowCount / 2.0)) 'number of elements
        ' This is the score of the first non-missing row in sorted order.
        _previousScore = _rowScores(_sortOrder(_missingRowCount + 1))
        _tieState = -1
        'Find tied values

        For IntOption34 = _missingRowCount + 2 To _rowCount
            If IntOption34 Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(1174764) & IntOption34)
            End If

            IntOption75 = _sortOrder(IntOption34)
            If _rowScores(IntOption75) = _previousScore Then
                'This value is the same as the last value.
                'Add 1 to the count of values that are the same and update the sums appropriately.
                If _tieState = -1 Then
                    'This is the first time this group was duplicated, so update the group information
                    'I have to add 1 here because you don't add the first observed of a group to the current group
                    'until you find the second observation otherwise you would get a bunch of groups with 1 observation
                    _tieGroupCount = _tieGroupCount + 1
                    _tieSizes(_tieGroupCount) = 1
                    ' The first member of a group is only added when its second member is found,
                    ' and it is read from the previous sorted position.
                    RealOption04 = _dependentValues(_sortOrder(IntOption34 - 1))
                    _tieSums(_tieGroupCount) = RealOption04
                    _tieSumSquares(_tieGroupCount) = RealOption04 * RealOption04
                End If
                ' Mark the group as open so that further equal scores join it instead of starting
                ' a new one.
                _tieState = 0
                'Update the counters and sums
                _tieSizes(_tieGroupCount) = _tieSizes(_tieGroupCount) + 1
                _tieSums(_tieGroupCount) = _tieSums(_tieGroupCount) + _dependentValues(IntOption75)
                _tieSumSquares(_tieGroupCount) = _tieSumSquares(_tieGroupCount) + _dependentValues(IntOption75) * _dependentValues(IntOption75)
            Else
                'This is a new group, so update the variables as appropriate.
                _previousScore = _rowScores(IntOption75)
                _tieState = -1
            End If

        Next IntOption34

        'Calculate the tie correction adjustment
        _pureErrorSS = 0.0
        _pureErrorDf = 0.0
        If _tieGroupCount > 0 Then
            For _tieGroup = 1 To _tieGroupCount
                ' Accumulate the group size minus 1 for each tied group.
                _pureErrorDf = _pureErrorDf + _tieSizes(_tieGroup) - 1.0
                ' The sum of squares minus the sum squared over the count gives the squared
                ' deviation within the group. For example, the values 2 and 4 give 20 - 6/2*6 = 2.
                RealOption49 = _tieSumSquares(_tieGroup) - _tieSums(_tieGroup) / _tieSizes(_tieGroup) * _tieSums(_tieGroup)
                _pureErrorSS = _pureErrorSS + RealOption49
            Next _tieGroup
        End If

        'Deallocate the arrays that are no longer needed
        _tieSizes = Nothing
        _tieSums = Nothing
        _tieSumSquares = Nothing
        _sortOrder = Nothing
        _rowScores = Nothing

    End Sub

#End Region

End Class
End Namespace
