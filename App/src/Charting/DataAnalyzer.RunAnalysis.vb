' Runs a clustering search over a range of group counts and then draws scatter plots of each
' variable pair, with points grouped by their assigned cluster. RunAnalysis sizes the shared
' arrays and calls ComputeStatistics2. For each group count from Limit to MinCases it then repeats
' BuildSegmentTable and Solve ItemsPerPage times, records each run's Total, and passes qualifying
' runs to CommitSlot. TransformValues and ComputeCentreDistance standardise one record and measure
' its distance to cluster TargetCluster, working through shared fields. PlotAllPairs sets the
' SkipCount/Cutoff fields before each call, so BuildScatterPlot reads the pair from class state
' rather than from parameters.
Namespace Charting
    Partial Friend NotInheritable Class DataAnalyzer

        Private Sub RunAnalysis()
            ' The loop below counts upward from Limit to MinCases, so it would run no iterations
            ' if MinCases stayed below Limit.
            If MinCases < Limit Then
                MathHelper.Swap(MinCases, Limit)
            End If

            ' Arrays sized by MinCases are indexed by group count, and those sized by
            ' VariableTotal are indexed by variable. ReDim bounds are inclusive, so the 1-based
            ' loops fit.
            ReDim Weights(MinCases)
            _recordCount = RecordLimit
            ReDim _values(VariableTotal)
            ReDim ClusterCentres(MinCases, VariableTotal)
            ReDim RemoveFactors(MinCases)
            ReDim AddFactors(MinCases)
            ReDim ClusterSizes(MinCases)
            ReDim ColumnMap(MinCases)
            ReDim SumValues(VariableTotal)
            ReDim ScaledValues(VariableTotal)
            ReDim ObservationCounts(VariableTotal)

            ' Determinant is the total number of runs: group counts in the range times the repeats
            ' for each. For example, Limit 2, MinCases 5 and ItemsPerPage 10 give 4 × 10 = 40. The
            ' run history arrays are capped at 30000 entries.
            Determinant = CDbl(MinCases - Limit + 1) * ItemsPerPage
            If Determinant > 30000 Then
                MissingCount = 30000
            Else
                MissingCount = CInt(Determinant)
            End If
            ReDim PartialSums(MissingCount)
            ReDim Ranks(MissingCount)

            ReDim Centroids(MinCases)
            ReDim RankPositions(MinCases)
            ReDim Frequencies(MinCases)
            ReDim SortedIndices(MinCases)

            ComputeStatistics2()
            ' Stops when ComputeStatistics2 leaves a message; Len of a Nothing string is 0, so an
            ' unset message counts as no error.
            If Len(_errorMessage) > 0 Then Exit Sub

            AppHelpers.Tick()
            BinCount = 0
            GroupTotal = 20
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(35))

            ' Intercept counts every run across all group counts and is never reset between them.
            Intercept = 0
            For NumClusters = Limit To MinCases
                AppHelpers.Tick()
                ' Publishes the current group count to the routines called in the run loop.
                InputPosition = NumClusters
                For SkippedCount = 1 To ItemsPerPage
                    Intercept += 1
                    AppHelpers.Tick()
                    TiesCount = 0
                    ' The same run is rebuilt and solved again while Solve leaves FactorCount at
                    ' 5. After the 50th attempt the whole analysis stops with an error message.
                    Do
                        BuildSegmentTable()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        AppHelpers.Tick()
                        Solve()
                        AppHelpers.Tick()
                        TiesCount += 1
                        If TiesCount >= 50 Then
                            _errorMessage = _messages(40)
                            Exit Sub
                        End If
                    Loop While FactorCount = 5 And TiesCount < 50

                    BinCount += 1
                    ' Expresses WithinSumSquares as a percentage of DegreesOfFreedom; for example,
                    ' 12 over 48 gives 25.
                    Total = 100 * WithinSumSquares / DegreesOfFreedom
                    ' Only the first MissingCount runs are kept: Ranks stores each run's group
                    ' count and PartialSums stores its Total.
                    If BinCount <= MissingCount Then
                        Ranks(BinCount) = NumClusters
                        PartialSums(BinCount) = Total
                    End If

                    ' The first repeat for a group count is always committed. Later repeats are
                    ' committed only when their Total is below Centroids(NumClusters).
                    If SkippedCount = 1 Then
                        CommitSlot()
                        AppHelpers.Tick()
                    ElseIf Total < Centroids(NumClusters) Then
                        CommitSlot()
                        AppHelpers.Tick()
                    End If
                    ' Set after every run, so MaxIterations is 1 for all runs except possibly the
                    ' first.
                    MaxIterations = 1
                Next
            Next
            ProbeCount = -1

        End Sub

        Private Sub TransformValues()
            ' Loads the current record's VariableTotal variables into DataRows and sets
            ' RecordFlag.
            ExportHelpers.ApplyRowValues(_records(CurrentRow).CurrentRow, VariableTotal, ValueItems, DataRows, RecordFlag)
            For SelectedIndex = 1 To VariableTotal
                Baseline = CDbl(DataRows(ValueItems(SelectedIndex).VarNo))
                ' The -1.7E+308 marker passes through unchanged and is skipped later. Other values
                ' are centred and scaled; for example, 14 with SumValues 10 and ScaledValues 2
                ' gives 2.
                If Baseline <> -1.7E+308 Then
                    _values(SelectedIndex) = (Baseline - SumValues(SelectedIndex)) / ScaledValues(SelectedIndex)
                Else
                    _values(SelectedIndex) = -1.7E+308
                End If
            Next
        End Sub

        Private Sub ComputeCentreDistance()
            MeanSquare = 0
            RecordCount = 0
            ' Only non-marker variables add to the squared distance. The sum is then scaled by
            ' VariableTotal/RecordCount, so records with gaps stay comparable. For example, 3 of 4
            ' present with a sum of 6 gives 6/3*4 = 8, and a root of about 2.83.
            For _innerIndex = 1 To VariableTotal
                If _values(_innerIndex) <> -1.7E+308 Then
                    RecordCount += 1
                    Threshold = _values(_innerIndex) - ClusterCentres(TargetCluster, _innerIndex)
                    MeanSquare += Threshold * Threshold
                End If
            Next
            If RecordCount > 0 Then
                MeanSquare = MeanSquare / RecordCount * VariableTotal
                MeanSquare = Math.Sqrt(MeanSquare)
            Else
                ' A record with every variable marked gets distance 0.
                MeanSquare = 0
            End If
        End Sub

        Private Sub PlotAllPairs()
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(46))
            ' Nothing is plotted when CounterMinimum is 0. ReportRow is seeded here because
            ' BuildScatterPlot exits when it is below 1.
            If CounterMinimum <> 0 Then
                CaseIndex = 1
                ReportRow = _recordCount
                If VariableTotal > 1 Then
                    ' Visits each unordered pair once, with SkipCount as Y and Cutoff as X; 3
                    ' variables give (1,2), (1,3) and (2,3).
                    For SkipCount = 1 To VariableTotal - 1
                        For Cutoff = SkipCount + 1 To VariableTotal
                            BuildScatterPlot()
                            AppHelpers.Tick()
                        Next
                    Next
                Else
                    ' A lone variable is plotted against itself.
                    SkipCount = 1
                    Cutoff = 1
                    BuildScatterPlot()
                    AppHelpers.Tick()
                End If
            End If
        End Sub

        Private Sub BuildScatterPlot()
            If ReportRow < 1 Then Exit Sub

            Dim SpIn As ChartStructures.SpInParmsType
            Dim Plot() As ChartStructures.PlotArrayType
            Dim i As Integer

            SpIn.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            SpIn.VariableLabels = LoopCounter
            SpIn.EditInteractive = CInt(SectionItems(46).Values(0))
            SpIn.Overlay = 0

            SpIn.NumGroups = PageNumber
            ReDim SpIn.GroupName(SpIn.NumGroups)
            For i = 1 To SpIn.NumGroups
                SpIn.GroupName(i) = StringTable2.GetText(147514) & i.ToString
            Next
            SpIn.Labels.XVar = CategoryNames(Cutoff)
            SpIn.Labels.YVar = CategoryNames(SkipCount)

            SpIn.Labels.T = StringTable2.GetText(808854) & SpIn.Labels.YVar & StringTable2.GetText(512479) & SpIn.Labels.XVar & StringTable2.GetText(975287)

            ' Point labels are switched on when either Dimension or ObservedRows is 1.
            If Dimension = 1 Or ObservedRows = 1 Then
                SpIn.DataLabelVar = 1
            Else
                SpIn.DataLabelVar = 0
            End If

            SpIn.Labels.X = SpIn.Labels.XVar
            SpIn.Labels.Y = SpIn.Labels.YVar
            SpIn.Labels.T1 = ""
            SpIn.Labels.T2 = ""
            SpIn.Labels.G = StringTable2.GetText(147562)

            SpIn.OutMsg = SpIn.Labels.T

            SpIn.Labels.XVarDataType = ExportHelpers.GetVarType(ValueItems(Cutoff).VarNo)
            SpIn.Labels.YVarDataType = ExportHelpers.GetVarType(ValueItems(SkipCount).VarNo)
            With SectionItems(45)
                SpIn.PlotSubType = .PlotSubType
                SpIn.ShowRadiusPct = .ShowRadiusPct
                SpIn.ShowAlpha = .ShowAlpha
                SpIn.ShowNoInt = .ShowNoInt
            End With

            ' Plot is sized for every row; NumRows is later cut to the number of points actually
            ' kept.
            SpIn.NumRows = ReportRow
            ReDim Plot(SpIn.NumRows)

            NegativeCount = 0

            ' Only the two plotted variables are listed, so ApplyRowValues loads just those into
            ' DataRows.
            ReDim SortedItems(2)
            SortedItems(1) = ValueItems(SkipCount)
            SortedItems(2) = ValueItems(Cutoff)

            ' A record is skipped when its stored flag is non-zero or when loading the pair sets
            ' RecordFlag. Kept points are packed from index 1.
            For PositiveCount = 1 To ReportRow
                If _records(PositiveCount).RecordFlag = 0 Then
                    ExportHelpers.ApplyRowValues(_records(PositiveCount).CurrentRow, 2, SortedItems, DataRows, RecordFlag)
                    If RecordFlag = 0 Then
                        NegativeCount += 1
                        With Plot(NegativeCount)
                            .Text = Format(_records(PositiveCount).CurrentRow, "")
                            ' With Dimension 1 the text is the row number, plus the label when
                            ' ObservedRows is 1. Otherwise the text is the label alone or blank.
                            If Dimension = 1 Then
                                If ObservedRows = 1 Then
                                    .Text = .Text & StringTable2.GetText(50052) & _records(PositiveCount).Label
                                End If
                            ElseIf ObservedRows = 1 Then
                                .Text = _records(PositiveCount).Label
                            Else
                                .Text = ""
                            End If
                            .W = 1
                            .F = 1
                            .X = CDbl(DataRows(ValueItems(Cutoff).VarNo))
                            .Y = CDbl(DataRows(ValueItems(SkipCount).VarNo))
                            ' Each point's group is its record's PrimaryCluster, which links the
                            ' point to a GroupName entry.
                            .Group = _records(PositiveCount).PrimaryCluster
                        End With
                    End If
                End If
            Next

            ' No chart is shown when every record was skipped.
            If NegativeCount > 0 Then
                SpIn.NumRows = NegativeCount
                ChartHelpers.ShowScatterPlot(SpIn, Plot, LineNumber, VariableNames, SectionItems(45).Values(0), _panel)
            End If
        End Sub

    End Class
End Namespace
