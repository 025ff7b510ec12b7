' Reads one numeric column row by row, keeps the non-missing values of rows that pass the row
' condition, and derives their mean, median and mode from a sorted copy. It then codes the kept
' values into categories 1 and 2 in two ways: against a cut value (above or below it) and against
' the preceding value (up or down). A configurable rule decides how ties are coded. Both routines
' share _currentItem, and ComputeExtendedStats reads the Seq and RunCount left by AnalyzeColumn,
' so it must run afterwards.
Namespace Charting
    Partial Friend NotInheritable Class DescriptiveStats

        Private Sub AnalyzeColumn(ByVal iVar As Integer)
            Dim i As Integer
            Dim ct As Integer
            Dim tr As Integer
            Dim z As Double

            With _currentItem
                .TrueHalf = 0
                .SampleMean = 0.0
                .SampleSize = 0
                ' Runs is 1-based with index 0 unused, and it is sized so every row could fit; the
                ' ReDim after the loop trims it to the kept count.
                .Runs = New Double(.N) {}
                _cellReference.InternalType = BRAVATRO.Enums._InternalType.Numeric

                .NumVars = 2
                ReDim .Break(.NumVars)

                'Fill the runs array
                For i = 1 To .N
                    If i Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(i))
                    End If
                    ' SampleSize counts every row that passes the condition, including missing
                    ' ones, while TrueHalf counts only the stored values and so ends as the
                    ' divisor for the mean.
                    If ConditionChecker.TryAdvance(i) Then
                        .SampleSize = .SampleSize + 1
                        _cellReference.Row = i
                        _cellValue = ExportHelpers.GetRowValue(_cellReference)
                        If Not _cellReference.IsMissing Then
                            .TrueHalf = .TrueHalf + 1
                            .SampleMean = .SampleMean + _cellValue
                            .Runs(.TrueHalf) = _cellValue
                        End If
                    End If
                Next i
                ReDim Preserve .Runs(.TrueHalf)
                AppHelpers.Tick()

                If .TrueHalf > 0 Then
                    Dim cases(.TrueHalf) As Double
                    ' The sort works on a clone so that Runs keeps row order, which the cut and
                    ' up/down coding below rely on.
                    cases = .Runs.Clone()

                    RankUtilities.SortValues2(.TrueHalf, cases)

                    ' SampleMean held the running sum until this point.
                    .SampleMean = .SampleMean / .TrueHalf
                    .CutOrMedian = Percentiles2.ComputeQuantileDirect(1, 0.5, .TrueHalf, cases)


                    'Obtain the Mode
                    z = -1.7E+308
                    ' Equal values sit next to each other after sorting, so ct counts the current
                    ' stretch of equal values. Because the test is >=, a later stretch wins a tie:
                    ' for 1,2,2,3,3 the mode becomes 3.
                    For i = 1 To .TrueHalf
                        If cases(i) <> z Then
                            ct = 1
                            z = cases(i)
                        Else
                            ct = ct + 1
                        End If
                        If ct >= tr Then
                            tr = ct
                            .ModeValue = z
                        End If
                    Next i


                    ' Each kept value can receive at most one bin code, so TrueHalf entries are
                    ' enough; the array is trimmed once codes are assigned.
                    .ChooseCutBins = New Integer(.TrueHalf) {}

                    Select Case .CutStyle
                        Case ProbabilityCalculator.StatisticKind.Mean
                            .CutValue = .SampleMean
                            .Text = FormatHelpers.FormatNumber(.SampleMean, _labelText)
                        Case ProbabilityCalculator.StatisticKind.Median
                            .CutValue = .CutOrMedian
                            .Text = FormatHelpers.FormatNumber(.CutOrMedian, _labelText)
                        Case ProbabilityCalculator.StatisticKind.Mode
                            .CutValue = .ModeValue
                            .Text = FormatHelpers.FormatNumber(.ModeValue, _labelText)
                        Case ProbabilityCalculator.StatisticKind.Custom
                            .CutValue = .CustomCut
                            .Text = CStr(.CustomCut)
                    End Select

                    .CutTies = 0
                    .CutSkipped = 0
                    .CutCount = 0
                    ' Codes follow row order, with 1 for above the cut and 2 for below. For
                    ' example, 5,3,4 with a cut of 4 under Previous gives 1,2,2, so Break(1)=1 and
                    ' Break(2)=2.
                    For i = 1 To .TrueHalf
                        If .Runs(i) > .CutValue Then
                            .CutCount += 1
                            .Break(1) += 1
                            .ChooseCutBins(.CutCount) = 1
                        ElseIf .Runs(i) < .CutValue Then
                            .CutCount += 1
                            .Break(2) += 1
                            .ChooseCutBins(.CutCount) = 2
                        ElseIf .Runs(i) = .CutValue Then
                            .CutTies += 1
                            Select Case .CutEqualBin
                                Case ProbabilityCalculator.Alignment.First
                                    .CutCount += 1
                                    .Break(1) += 1
                                    .ChooseCutBins(.CutCount) = 1
                                Case ProbabilityCalculator.Alignment.Second
                                    .CutCount += 1
                                    .Break(2) += 1
                                    .ChooseCutBins(.CutCount) = 2
                                Case ProbabilityCalculator.Alignment.Previous
                                    If .CutCount > 0 Then
                                        .CutCount += 1
                                        ' A tie copies the most recently assigned bin. A tie that
                                        ' comes before any assignment is counted as skipped.
                                        .ChooseCutBins(.CutCount) = .ChooseCutBins(.CutCount - 1)
                                        .Break(.ChooseCutBins(.CutCount)) += 1
                                    Else
                                        .CutSkipped += 1
                                    End If
                                Case ProbabilityCalculator.Alignment.Ignore
                                    .CutSkipped += 1
                            End Select
                        End If
                    Next i
                    ' ChooseCutBins keeps 1-based codes 1..CutCount, and skipped ties leave no
                    ' entry.
                    ReDim Preserve .ChooseCutBins(.CutCount)

                    '-----
                    ReDim .Seq(.TrueHalf - 1)
                    .RunTies = 0
                    .RunSkipped = 0
                    ' RunCount starts at 1 for the first value, and Seq(k) holds the k-th
                    ' direction code, so RunCount-1 codes exist at the end.
                    .RunCount = 1
                    For i = 2 To .TrueHalf
                        ' For 1,3,2,2 under Previous, the codes become Seq(1)=1, Seq(2)=2 and
                        ' Seq(3)=2, with RunCount=4.
                        If .Runs(i) > .Runs(i - 1) Then
                            .RunCount += 1
                            .Seq(.RunCount - 1) = 1
                        ElseIf .Runs(i) < .Runs(i - 1) Then
                            .RunCount += 1
                            .Seq(.RunCount - 1) = 2
                        ElseIf .Runs(i) = .Runs(i - 1) Then
                            .RunTies += 1
                            Select Case .TiedRuns
                                Case ProbabilityCalculator.Alignment.First
                                    .RunCount += 1
                                    .Seq(.RunCount - 1) = 1
                                Case ProbabilityCalculator.Alignment.Second
                                    .RunCount += 1
                                    .Seq(.RunCount - 1) = 2
                                Case ProbabilityCalculator.Alignment.Previous
                                    ' RunCount > 1 means an earlier direction exists to copy.
                                    If .RunCount > 1 Then
                                        .RunCount += 1
                                        .Seq(.RunCount - 1) = .Seq(.RunCount - 2)
                                    Else
                                        .RunSkipped += 1
                                    End If
                                Case ProbabilityCalculator.Alignment.Ignore
                                    .RunSkipped += 1
                            End Select
                        End If
                    Next i
                    ' With a single kept value no codes are added, and Seq keeps only its unused
                    ' index 0.
                    ReDim Preserve .Seq(.RunCount - 1)

                Else
                    ' Reached when no row passed the condition with a non-missing value, so no
                    ' statistics or codes are built.
                    _errorMessage = StringTable2.GetText(1174989) & FormatHelpers.FormatVariableName(ReportSettings.ColumnLabels(iVar), False) & StringTable2.GetText(1175028)
                End If


            End With


        End Sub

        Private Sub ComputeExtendedStats()
            With _currentItem
                ' Expected runs up and down is (2n-1)/3, where n counts the values kept in the
                ' sequence. For RunCount=10 this gives 19/3 ≈ 6.33.
                If .RunCount > 0 Then
                    .Scale = 1.0
                    .Differences = .RunCount - 1
                    .ExpectedRuns = (2 * .RunCount - 1) / 3.0
                    ' Passes the number of direction codes, the two categories and Seq, together
                    ' with the item's run fields, to BuildRunsTable.
                    ProbabilityCalculator.BuildRunsTable(.RunCount - 1, .NumVars, .Seq, .RunTotal, .RunLengths, .RunStarts, .LongestRun, .RunGroups, .RunTable, .RunCounts)
                End If
            End With
        End Sub

    End Class
End Namespace
