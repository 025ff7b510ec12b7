' Reads three variables per data row (two period values and a group code), keeps rows whose group
' code is 1 or 2, and turns them into per-group statistics and plot data held in class fields. The
' first pass over the rows stores each kept row in _dataPoints and adds running sums to Cells. It
' then checks the row counts and divides the sums into means. A second pass over the stored
' points, which needs those finished means, passes squared deviations and cross products to
' IntervalCalculator. Interval calls, equivalence limits and a final pass that fills Matrix
' follow, and each of these steps reads what the step before it wrote.
Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder8

        Private Sub ReadData()

            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(871885))

            ' Starting values outside any real double range, so the first real value compared
            ' against them replaces them; they are not updated in this method.
            PlotMakers(1).GrandMin = 1.0E+308
            PlotMakers(1).GrandMax = -1.0E+308

            ' Build the variable labels
            ReadingCount = 3
            MaxVarNo = 0
            ' Labels gets indices 0 to ReadingCount, and only 1 to 3 are filled, so Readings(1) to
            ' Readings(3) must already be set.
            ReDim Labels(ReadingCount)
            For SeriesCount = 1 To ReadingCount
                Labels(SeriesCount) = Trim(ExportHelpers.BuildLabel(0, 0, 0, Readings(SeriesCount).VarNo))
                If MaxVarNo < Readings(SeriesCount).VarNo Then
                    ' MaxVarNo ends up as the largest variable number, so Buffer can be indexed
                    ' directly by any reading's VarNo.
                    MaxVarNo = Readings(SeriesCount).VarNo
                End If
            Next

            DataSource = StorageHelper.GetVariableDisplayName(_factors(1), _variableLabels, 0) & StringTable2.GetText(37146)
            DataSource = DataSource & StorageHelper.GetVariableDisplayName(_factors(2), _variableLabels, 0)

            ' Buffer gets indices 0 to MaxVarNo, so Buffer(Readings(n).VarNo) is in range for all
            ' three readings.
            ReDim Buffer(MaxVarNo)
            ' A row adds at most one point, so Order can never exceed Repeat and _dataPoints
            ' cannot overflow.
            ReDim _dataPoints(Repeat)

            ' Read the rows and accumulate the group totals
            Order = 0
            For Stride = 1 To Repeat
                ' Progress is ticked and noted only on every tenth row, to keep the notes box
                ' short.
                If Stride Mod 10 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(Stride))
                End If

                ' Rows for which TryAdvance returns False are skipped entirely.
                If ConditionChecker.TryAdvance(Stride) Then
                    ExportHelpers.ApplyRowValues(Stride, ReadingCount, Readings, Buffer, MissingCount)
                    ' A row is used only when MissingCount is 0 after ApplyRowValues and all three
                    ' buffered values are numeric.
                    If MissingCount = 0 Then
                        If IsNumeric(Buffer(Readings(3).VarNo)) Then
                            If IsNumeric(Buffer(Readings(1).VarNo)) Then
                                If IsNumeric(Buffer(Readings(2).VarNo)) Then
                                    GroupCode = CDbl(Buffer(Readings(3).VarNo))
                                    ' Only group codes of exactly 1 or 2 are kept, so a code such
                                    ' as 3 or 1.5 drops the row.
                                    If GroupCode = 1 Or GroupCode = 2 Then
                                        Order = Order + 1
                                        With _dataPoints(Order)
                                            .Cells = CInt(GroupCode)
                                            .modelHeader = CDbl(Buffer(Readings(1).VarNo))
                                            .modelFooter = CDbl(Buffer(Readings(2).VarNo))
                                            .obsIndex = Stride

                                            If GroupCode = 1 Then
                                                ' Difference is half of footer minus header and
                                                ' Total is their sum: header 10 and footer 14 give
                                                ' Difference 2 and Total 24.
                                                .Difference = (.modelFooter - .modelHeader) / 2
                                                .Total = .modelHeader + .modelFooter
                                                ' Mean holds a running sum here and becomes a mean
                                                ' only after the division further down.
                                                Cells(1).Periods(1).Mean = Cells(1).Periods(1).Mean + .modelHeader
                                                Cells(1).Periods(2).Mean = Cells(1).Periods(2).Mean + .modelFooter
                                                Cells(1).Difference.Mean = Cells(1).Difference.Mean + .Difference
                                                ' The four counts in a group are raised together, so
                                                ' they always stay equal within that group.
                                                Cells(1).Difference.validRowsCount = Cells(1).Difference.validRowsCount + 1
                                                Cells(1).Total.Mean = Cells(1).Total.Mean + .Total
                                                Cells(1).Total.validRowsCount = Cells(1).Total.validRowsCount + 1
                                                Cells(1).Periods(1).validRowsCount = Cells(1).Periods(1).validRowsCount + 1
                                                Cells(1).Periods(2).validRowsCount = Cells(1).Periods(2).validRowsCount + 1
                                            Else
                                                ' The same arithmetic as group 1, but it adds into
                                                ' Cells(2).
                                                .Difference = (.modelFooter - .modelHeader) / 2
                                                .Total = .modelHeader + .modelFooter
                                                Cells(2).Periods(1).Mean = Cells(2).Periods(1).Mean + .modelHeader
                                                Cells(2).Periods(2).Mean = Cells(2).Periods(2).Mean + .modelFooter
                                                Cells(2).Difference.Mean = Cells(2).Difference.Mean + .Difference
                                                Cells(2).Difference.validRowsCount = Cells(2).Difference.validRowsCount + 1
                                                Cells(2).Total.Mean = Cells(2).Total.Mean + .Total
                                                Cells(2).Total.validRowsCount = Cells(2).Total.validRowsCount + 1
                                                Cells(2).Periods(1).validRowsCount = Cells(2).Periods(1).validRowsCount + 1
                                                Cells(2).Periods(2).validRowsCount = Cells(2).Periods(2).validRowsCount + 1
                                            End If
                                        End With
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Check that there are enough rows
            If Order < 4 Then
                ' When a check fails, Subtitle is set and the method returns, so no means,
                ' intervals or plot data are produced.
                Subtitle = StringTable2.GetText(871920)
                Exit Sub
            End If

            ' Each group needs at least two rows, so the divisions below never divide by zero;
            ' four rows split 3 and 1 pass the first check but fail here or in the next check.
            If Cells(1).Difference.validRowsCount < 2 Then
                Subtitle = StringTable2.GetText(872007)
                Exit Sub
            End If

            If Cells(2).Difference.validRowsCount < 2 Then
                Subtitle = StringTable2.GetText(872106)
                Exit Sub
            End If

            ' Compute the group means
            ReDim Counts(4)

            With Cells(1)
                .Periods(1).Mean = .Periods(1).Mean / .Periods(1).validRowsCount
                .Periods(2).Mean = .Periods(2).Mean / .Periods(2).validRowsCount
                .Difference.Mean = .Difference.Mean / .Difference.validRowsCount
                .Total.Mean = .Total.Mean / .Total.validRowsCount
                ' Shift ends as the larger group count and sizes the columns of Matrix; Counts(1)
                ' and Counts(3) take group 1's count to match Matrix rows 1 and 3.
                Shift = CInt(.Total.validRowsCount)
                Counts(1) = CInt(.Total.validRowsCount)
                Counts(3) = CInt(.Total.validRowsCount)
            End With

            With Cells(2)
                .Periods(1).Mean = .Periods(1).Mean / .Periods(1).validRowsCount
                .Periods(2).Mean = .Periods(2).Mean / .Periods(2).validRowsCount
                .Difference.Mean = .Difference.Mean / .Difference.validRowsCount
                .Total.Mean = .Total.Mean / .Total.validRowsCount
                ' For example, group sizes 5 and 7 give Shift 7.
                If .Total.validRowsCount > Shift Then
                    Shift = CInt(.Total.validRowsCount)
                End If
                ' Counts(2) and Counts(4) take group 2's count, matching Matrix rows 2 and 4.
                Counts(2) = CInt(.Total.validRowsCount)
                Counts(4) = CInt(.Total.validRowsCount)
            End With

            ' Accumulate the squared deviations
            For Stride = 1 To Order
                ' Deviations need the finished means, so this is a separate pass over the stored
                ' points rather than part of the reading loop.
                If Stride Mod 10 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(Stride))
                End If

                If _dataPoints(Stride).Cells = 1 Then
                    With Cells(1)
                        IntervalCalculator.AccumulateSquares(_dataPoints(Stride).Difference, .Difference.Mean, .Difference.SumSquares)
                        IntervalCalculator.AccumulateSquares(_dataPoints(Stride).Total, .Total.Mean, .Total.SumSquares)
                        IntervalCalculator.AccumulateSquares(_dataPoints(Stride).modelHeader, .Periods(1).Mean, .Periods(1).SumSquares)
                        IntervalCalculator.AccumulateSquares(_dataPoints(Stride).modelFooter, .Periods(2).Mean, .Periods(2).SumSquares)
                        ' The cross-product results are kept only in the Periods(1) fields of the
                        ' group.
                        IntervalCalculator.AccumulateCrossProducts(_dataPoints(Stride).modelHeader, _dataPoints(Stride).modelFooter, .Periods(1).Mean, .Periods(2).Mean, .Periods(1).CrossProduct, .Periods(1).CrossTermX, .Periods(1).CrossTermY)
                    End With
                Else
                    With Cells(2)
                        IntervalCalculator.AccumulateSquares(_dataPoints(Stride).Difference, .Difference.Mean, .Difference.SumSquares)
                        IntervalCalculator.AccumulateSquares(_dataPoints(Stride).Total, .Total.Mean, .Total.SumSquares)
                        IntervalCalculator.AccumulateSquares(_dataPoints(Stride).modelHeader, .Periods(1).Mean, .Periods(1).SumSquares)
                        IntervalCalculator.AccumulateSquares(_dataPoints(Stride).modelFooter, .Periods(2).Mean, .Periods(2).SumSquares)
                        IntervalCalculator.AccumulateCrossProducts(_dataPoints(Stride).modelHeader, _dataPoints(Stride).modelFooter, .Periods(1).Mean, .Periods(2).Mean, .Periods(1).CrossProduct, .Periods(1).CrossTermX, .Periods(1).CrossTermY)
                    End With
                End If
            Next

            ' Compute the group intervals
            IntervalCalculator.ComputeGroupInterval(MinY, Cells(1).Periods(1))
            IntervalCalculator.ComputeGroupInterval(MinY, Cells(1).Periods(2))
            IntervalCalculator.ComputeGroupInterval(MinY, Cells(2).Periods(1))
            IntervalCalculator.ComputeGroupInterval(MinY, Cells(2).Periods(2))
            ' All eight calls pass the same MinY, each with its own group statistic.
            IntervalCalculator.ComputeGroupInterval(MinY, Cells(1).Difference)
            IntervalCalculator.ComputeGroupInterval(MinY, Cells(2).Difference)
            IntervalCalculator.ComputeGroupInterval(MinY, Cells(1).Total)
            IntervalCalculator.ComputeGroupInterval(MinY, Cells(2).Total)

            ' Compute the contrast intervals
            IntervalCalculator.ComputeContrastInterval(1, MinY, StartRange, Cells(1).Difference, Cells(2).Difference)
            ' Contrasts 1 and 2 both use the Difference statistics and differ only in the code and
            ' the output they are given; contrast 3 uses Total.
            IntervalCalculator.ComputeContrastInterval(2, MinY, Bounds, Cells(1).Difference, Cells(2).Difference)
            IntervalCalculator.ComputeContrastInterval(3, MinY, DataRange, Cells(1).Total, Cells(2).Total)

            ' EndRange starts from StartRange's values and is then recomputed with 1 - Ratio * 2
            ' where the other calls pass MinY; Ratio 0.05 gives 0.9.
            EndRange = StartRange
            IntervalCalculator.ComputeContrastInterval(1, 1 - Ratio * 2, EndRange, Cells(1).Difference, Cells(2).Difference)

            ' Each of the two averages pairs period 1 of one group with period 2 of the other.
            ' They are computed inline here and again into AverageLow and AverageHigh just below.
            IntervalCalculator.FindRangeBounds(Tolerance, Ratio2, Slack, Ratio, StartRange.Ceiling, StartRange.Increment, (Cells(1).Periods(1).Mean + Cells(2).Periods(2).Mean) / 2, (Cells(1).Periods(2).Mean + Cells(2).Periods(1).Mean) / 2)

            ' Means of 10 and 12 give AverageLow 11.
            AverageLow = (Cells(1).Periods(1).Mean + Cells(2).Periods(2).Mean) / 2
            AverageHigh = (Cells(1).Periods(2).Mean + Cells(2).Periods(1).Mean) / 2

            ' With Index nonzero the inputs are percentages of AverageLow: AverageLow 50 and
            ' UpperLimitInput 120 give an upper limit of 60. Otherwise the inputs are used as
            ' given.
            If Index <> 0 Then
                UpperEquivalenceLimit = AverageLow * (UpperLimitInput / 100)
                LowerEquivalenceLimit = AverageLow * (LowerLimitInput / 100)
            Else
                UpperEquivalenceLimit = UpperLimitInput
                LowerEquivalenceLimit = LowerLimitInput
            End If

            ' Fill the plot data
            ReDim Matrix(4, Shift)
            Samples = 0
            Seed = 0
            For Stride = 1 To Order
                If Stride Mod 10 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(Stride))
                End If

                If _dataPoints(Stride).Cells = 1 Then
                    With Cells(1)
                        Samples = Samples + 1
                        ' Doubling undoes the halving in Difference, so the value is footer minus
                        ' header minus twice the limit: header 10, footer 14 and limit 1 give (2 -
                        ' 1) * 2 = 2.
                        Matrix(1, Samples) = (_dataPoints(Stride).Difference - UpperEquivalenceLimit) * 2
                        Matrix(3, Samples) = (_dataPoints(Stride).Difference - LowerEquivalenceLimit) * 2
                    End With
                Else
                    With Cells(2)
                        Seed = Seed + 1
                        ' Group 2 gets the same unshifted value, footer minus header, in both of
                        ' its rows.
                        Matrix(2, Seed) = _dataPoints(Stride).Difference * 2
                        Matrix(4, Seed) = _dataPoints(Stride).Difference * 2
                    End With
                End If
            Next

        End Sub

    End Class
End Namespace
