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
        IntOption66 = 0
        IntOption12 = _slotCount - 1
        ReDim ObjectArray02(_maxVarNumber)
        ReDim _rowNumbers(_lastRow) 'row number
        IntOption66 = 0
        IntOption11 = 0
        IntOption65 = 0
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
                    IntOption66 = IntOption66 + 1
                    _rowNumbers(IntOption66) = IntOption75
                    _dependentValues(IntOption66) = CDbl(ObjectArray02(_dependentVar))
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
                    _rowScores(IntOption66) = 0.0
                    ' The score covers columns 1 to _slotCount - 1 only, while the sums below
                    ' cover all _slotCount columns.
                    For IntOption103 = 1 To IntOption12
                        _rowScores(IntOption66) = _rowScores(IntOption66) + ObjectArray02(_slotVarNumbers(IntOption103)) * SeriesArray16(IntOption103)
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
                    IntOption66 = IntOption66 + 1
                    IntOption65 = IntOption65 + 1
                    ' Missing rows get the lowest possible score, and the tie search starts after
                    ' the first IntOption65 sorted positions on the assumption that the sort puts
                    ' them there.
                    _dependentValues(IntOption66) = -1.7E+308
                    _rowNumbers(IntOption66) = IntOption75
                    _rowScores(IntOption66) = -1.7E+308
                End If
            End If
        Next IntOption75

        AppHelpers.Tick()
        'Determine if there are enough observations to continue.
        If (IntOption66 - IntOption65) < _slotCount Then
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
        ReDim IntArray02(IntOption66)
        ' Trim to the rows actually collected so the sort sees no unused trailing entries.
        ReDim Preserve _rowScores(IntOption66)
        Call RankUtilities.SortIndices2(IntOption66, _rowScores, IntArray02)

        'Initialize temporary variables
        IntOption08 = 0
        ' Every tied group has at least two members, so there are at most n/2 groups. For example,
        ' 5 rows gives CInt(2.5) = 2 under banker's rounding, which still leaves room for groups 1
        ' and 2.
        ReDim SeriesArray05(CInt(IntOption66 / 2.0)) 'sum of values
        ReDim SeriesArray06(CInt(IntOption66 / 2.0)) 'sum of squared values
        ReDim IntArray05(CInt(IntOption66 / 2.0)) 'number of elements
        ' This is the score of the first non-missing row in sorted order.
        RealOption05 = _rowScores(IntArray02(IntOption65 + 1))
        IntOption07 = -1
        'Find tied values

        For IntOption34 = IntOption65 + 2 To IntOption66
            If IntOption34 Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(1174764) & IntOption34)
            End If

            IntOption75 = IntArray02(IntOption34)
            If _rowScores(IntOption75) = RealOption05 Then
                'This value is the same as the last value.
                'Add 1 to the count of values that are the same and update the sums appropriately.
                If IntOption07 = -1 Then
                    'This is the first time this group was duplicated, so update the group information
                    'I have to add 1 here because you don't add the first observed of a group to the current group
                    'until you find the second observation otherwise you would get a bunch of groups with 1 observation
                    IntOption08 = IntOption08 + 1
                    IntArray05(IntOption08) = 1
                    ' The first member of a group is only added when its second member is found,
                    ' and it is read from the previous sorted position.
                    RealOption04 = _dependentValues(IntArray02(IntOption34 - 1))
                    SeriesArray05(IntOption08) = RealOption04
                    SeriesArray06(IntOption08) = RealOption04 * RealOption04
                End If
                ' Mark the group as open so that further equal scores join it instead of starting
                ' a new one.
                IntOption07 = 0
                'Update the counters and sums
                IntArray05(IntOption08) = IntArray05(IntOption08) + 1
                SeriesArray05(IntOption08) = SeriesArray05(IntOption08) + _dependentValues(IntOption75)
                SeriesArray06(IntOption08) = SeriesArray06(IntOption08) + _dependentValues(IntOption75) * _dependentValues(IntOption75)
            Else
                'This is a new group, so update the variables as appropriate.
                RealOption05 = _rowScores(IntOption75)
                IntOption07 = -1
            End If

        Next IntOption34

        'Calculate the tie correction adjustment
        _pureErrorSS = 0.0
        _pureErrorDf = 0.0
        If IntOption08 > 0 Then
            For IntOption06 = 1 To IntOption08
                ' Accumulate the group size minus 1 for each tied group.
                _pureErrorDf = _pureErrorDf + IntArray05(IntOption06) - 1.0
                ' The sum of squares minus the sum squared over the count gives the squared
                ' deviation within the group. For example, the values 2 and 4 give 20 - 6/2*6 = 2.
                RealOption49 = SeriesArray06(IntOption06) - SeriesArray05(IntOption06) / IntArray05(IntOption06) * SeriesArray05(IntOption06)
                _pureErrorSS = _pureErrorSS + RealOption49
            Next IntOption06
        End If

        'Deallocate the arrays that are no longer needed
        IntArray05 = Nothing
        SeriesArray05 = Nothing
        SeriesArray06 = Nothing
        IntArray02 = Nothing
        _rowScores = Nothing

    End Sub

#End Region

End Class
End Namespace
