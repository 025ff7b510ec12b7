' Finishes a two-group comparison whose sums and raw values were gathered earlier into shared
' fields, then runs every statistic and plot that needs both samples. Each group is first turned
' into a mean, a trimmed value array, an entry-order copy, a sorted array and a median with
' confidence limits. Result records get their defaults next, and the method stops if either group
' is empty. Otherwise the sorted arrays feed, in order, a two-row matrix, variance and
' distribution tests, moment series, the two-sample test, normality tests, optional bootstrap
' limits, histograms, probability plots and a box plot.
Namespace Charting
    Partial Friend NotInheritable Class BoxPlotBuilder2

        Private Sub RunBoxPlotAnalysis()

            Dim i, j As Integer

            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _labels(88))
            If _groupOneStats.N > 0 Then
                ' Mean holds the running sum until this line; for example, a sum of 30 with N = 6
                ' gives 5. Running the method again without new sums would divide a second time.
                _groupOneStats.Mean = _groupOneStats.Mean / _groupOneStats.N
                ' Arrays are used from index 1 to N, so this sets the upper bound to N and drops
                ' any slots past the last value.
                ReDim Preserve _groupOneValues(CInt(_groupOneStats.N))
                ReDim Preserve _groupOneLabels(CInt(_groupOneStats.N))
                ' The clone is taken before sorting, so it keeps entry order; it later supplies
                ' the Y values of the box plot rows.
                _groupOneRanks = _groupOneValues.Clone
                RankUtilities.SortValues2(CInt(_groupOneStats.N), _groupOneValues)
                ' The quantile is read from the sorted array, so it depends on the sort just
                ' above.
                _groupOneStats.Median = Percentiles2.ComputeQuantileDirect(1, 0.5, CInt(_groupOneStats.N), _groupOneValues)
                ' Actually get median confidence limits if you wanted to
                MathHelper2.ComputeMedianLimits((_groupOneStats.N), 0.5, _alpha, _medianLowerRank, _medianUpperRank, _medianLowerTail)
                ' The ranks index the sorted array only when both are positive; otherwise both
                ' limits get the same fixed value.
                If _medianLowerRank > 0 And _medianUpperRank > 0 Then
                    _groupOneStats.LCLMedian = _groupOneValues(CInt(_medianLowerRank))
                    _groupOneStats.UCLMedian = _groupOneValues(CInt(_medianUpperRank))
                Else
                    _groupOneStats.LCLMedian = -1.7E+308
                    _groupOneStats.UCLMedian = -1.7E+308
                End If
            End If
            If _groupTwoStats.N > 0 Then
                _groupTwoStats.Mean = _groupTwoStats.Mean / _groupTwoStats.N
                ReDim Preserve _groupTwoValues(CInt(_groupTwoStats.N))
                ReDim Preserve _groupTwoLabels(CInt(_groupTwoStats.N))
                _groupTwoRanks = _groupTwoValues.Clone
                RankUtilities.SortValues2(CInt(_groupTwoStats.N), _groupTwoValues)
                _groupTwoStats.Median = Percentiles2.ComputeQuantileDirect(1, 0.5, CInt(_groupTwoStats.N), _groupTwoValues)
                ' Actually get median confidence limits if you wanted to
                MathHelper2.ComputeMedianLimits((_groupTwoStats.N), 0.5, _alpha, _medianLowerRank, _medianUpperRank, _medianLowerTail)
                If _medianLowerRank > 0 And _medianUpperRank > 0 Then
                    _groupTwoStats.LCLMedian = _groupTwoValues(CInt(_medianLowerRank))
                    _groupTwoStats.UCLMedian = _groupTwoValues(CInt(_medianUpperRank))
                Else
                    _groupTwoStats.LCLMedian = -1.7E+308
                    _groupTwoStats.UCLMedian = -1.7E+308
                End If
            End If
            ' Both groups take the same alpha from _alpha.
            _groupOneStats.Alpha = _alpha : _groupTwoStats.Alpha = _alpha
            ' The Equal, Unequal and Z variants all take _median as the hypothesised value and
            ' _valueOne as alpha, not _alpha.
            _tTestResult.Equal.HypoValue = _median : _tTestResult.Equal.Alpha = _valueOne : _tTestResult.Unequal.HypoValue = _median : _tTestResult.Unequal.Alpha = _valueOne : _tTestResult.Z.HypoValue = _median : _tTestResult.Z.Alpha = _valueOne
            ' SqrtB1ZScore = 0 and B2prob = 1 are neutral defaults. They are set before the early exit, so
            ' they stay in place when a group is empty.
            MomentsCalculator.InitializeMoments(_normalityOne) : MomentsCalculator.InitializeMoments(_normalityTwo) : _normalityOne.MaxMoments = 4 : _normalityTwo.MaxMoments = 4 : _normalityOne.SqrtB1ZScore = 0 : _normalityOne.B2prob = 1 : _normalityTwo.SqrtB1ZScore = 0 : _normalityTwo.B2prob = 1
            BootstrapLimits.InitializeMannWhitney(_mannWhitneyResult)
            BootstrapLimits.InitializeEqualVariance(_equalVariance)
            ' Everything after this needs both samples, so one empty group ends the method with
            ' only the defaults above filled in.
            If _groupOneStats.N <= 0 Or _groupTwoStats.N <= 0 Then
                Exit Sub
            End If
            _mannWhitneyResult.VarName(1) = _breakLineOne
            _mannWhitneyResult.VarName(2) = _breakLineTwo
            ' The larger count sets the matrix width; for example, N1 = 8 and N2 = 12 give a (2,
            ' 12) matrix in which row 1 uses columns 1 to 8 and leaves 9 to 12 unset.
            If _groupOneStats.N < _groupTwoStats.N Then
                _sampleSize = CInt(_groupTwoStats.N)
            Else
                _sampleSize = CInt(_groupOneStats.N)
            End If
            ' Entries 1 and 2 hold each group's count; the tests below use them to know how much
            ' of each matrix row is filled.
            ReDim _rankOrder(2)
            _rankOrder(1) = CInt(_groupOneStats.N)
            _rankOrder(2) = CInt(_groupTwoStats.N)
            ReDim _matrixValues(2, _sampleSize)
            ' With both arrays sorted, entry 1 and entry N are the ends of each group; the smaller
            ' first entry goes to _testStatistic and the larger last entry to _criticalValue.
            If _groupOneValues(1) < _groupTwoValues(1) Then
                _testStatistic = _groupOneValues(1)
            Else
                _testStatistic = _groupTwoValues(1)
            End If
            If _groupOneValues(_rankOrder(1)) > _groupTwoValues(_rankOrder(2)) Then
                _criticalValue = _groupOneValues(_rankOrder(1))
            Else
                _criticalValue = _groupTwoValues(_rankOrder(2))
            End If
            For _totalCount = 1 To _rankOrder(1)
                _matrixValues(1, _totalCount) = _groupOneValues(_totalCount)
            Next _totalCount
            For _totalCount = 1 To _rankOrder(2)
                _matrixValues(2, _totalCount) = _groupTwoValues(_totalCount)
            Next _totalCount
            ' _columnCount acts as an on/off flag; nonzero runs the T2 statistics against the
            ' hypothesised value.
            If _columnCount Then BootstrapLimits.ComputeT2Statistics(_chartSettings, _groupOneStats.N, _groupTwoStats.N, _tTestResult.Equal.HypoValue, _groupOneValues, _groupTwoValues, _panel)
            _equalVariance.Alpha = _valueOne
            BootstrapLimits.EqualVarianceTest(2, _matrixValues, _rankOrder, _equalVariance)
            ' On a single-line If, both the Diff0 assignment and the Kolmogorov-Smirnov call run
            ' only when the condition is true.
            If _decimalPlaces Or _stepCount Then _mannWhitneyResult.Diff0 = _median : BootstrapLimits.KolmogorovSmirnovTest(1, 2, _matrixValues, _rankOrder, _mannWhitneyResult)
            ' The mean passed here must already be divided by N; each call fills a scatter array
            ' whose element 2 is read below as the sum of squares.
            BootstrapLimits.ComputeSeriesTerms(_groupOneStats.N, _groupOneValues, _groupOneStats.Mean, _normalityOne.MaxMoments, _scatterX, _valuesOne, _panel)
            AppHelpers.Tick()
            BootstrapLimits.ComputeSeriesTerms(_groupTwoStats.N, _groupTwoValues, _groupTwoStats.Mean, _normalityTwo.MaxMoments, _scatterY, _valuesTwo, _panel)
            AppHelpers.Tick()
            ' These reads must come after the ComputeSeriesTerms calls and before
            ' ComputeTwoSampleTest, which uses both group records.
            _groupOneStats.SumSquares = _scatterX(2)
            _groupTwoStats.SumSquares = _scatterY(2)
            BootstrapLimits.ComputeTwoSampleTest(_groupOneStats, _groupTwoStats, _tTestResult, _pageCount, _alpha, _scaleFactorOne, _scaleFactorTwo)
            MomentsCalculator.ComputeNormalityTests(_groupOneStats.N, _scatterX, _valuesOne, _normalityOne)
            MomentsCalculator.ComputeNormalityTests(_groupTwoStats.N, _scatterY, _valuesTwo, _normalityTwo)

            ' Bootstrap limits get each group's record and a 1-based copy of its sorted values,
            ' sized to that group's count.
            If _boxPlotSeries(0).Bootstrap.Active Then
                _boxPlotSeries(0).Sample1 = _groupOneStats
                With _boxPlotSeries(0)
                    ReDim .Observations1(CInt(_groupOneStats.N))
                End With
                For _columnIndex = 1 To CInt(_groupOneStats.N)
                    _boxPlotSeries(0).Observations1(_columnIndex) = _groupOneValues(_columnIndex)
                Next _columnIndex
                _boxPlotSeries(0).Sample2 = _groupTwoStats
                With _boxPlotSeries(0)
                    ReDim .Observations2(CInt(_groupTwoStats.N))
                End With
                For _columnIndex = 1 To CInt(_groupTwoStats.N)
                    _boxPlotSeries(0).Observations2(_columnIndex) = _groupTwoValues(_columnIndex)
                Next _columnIndex
                BootstrapLimits.ComputeTwoSampleLimitsV2(_boxPlotSeries(0), _panel)
            End If
            ' Zero is written here before _minColumn is passed to every plotting call below.
            _minColumn = 0

            If _sampleIndexB Then
                ' One histogram per group, each using that group's count from _rankOrder and its
                ' sorted values.
                PlotDialogs.ShowHistogram("", _columns(24).Values(0), _columns(25).Values(0), _columns(24).ValueCount, _minColumn, _seriesNames, _rankOrder(1), _groupOneValues, StringTable2.GetText(39110), _outputLineOne, _panel)
                AppHelpers.Tick()
                PlotDialogs.ShowHistogram("", _columns(24).Values(0), _columns(25).Values(0), _columns(24).ValueCount, _minColumn, _seriesNames, _rankOrder(2), _groupTwoValues, StringTable2.GetText(39110), _outputLineTwo, _panel)
                AppHelpers.Tick()

            End If
            If _rowOffset Then
                PrepareProbabilityPlot()
                AppHelpers.Tick()
                _rowCellOneCopy = _rowCellOne
                PlotDialogs.ShowProbabilityPlot(_columns(28), _columns(29), _rowIndex, _minColumn, _seriesNames, _rankOrder(1), _groupOneValues, _outputLineOne, _panel, 1, 0)
                AppHelpers.Tick()
                ' Either branch copies _rowCellTwo and draws group two's probability plot with the
                ' same arguments.
                If _rowCellTwo.VarNo > 0 Then
                    _rowCellTwoCopy = _rowCellTwo
                    PlotDialogs.ShowProbabilityPlot(_columns(28), _columns(29), _rowIndex, _minColumn, _seriesNames, _rankOrder(2), _groupTwoValues, _outputLineTwo, _panel, 1, 0)
                Else
                    _rowCellTwoCopy = _rowCellTwo
                    PlotDialogs.ShowProbabilityPlot(_columns(28), _columns(29), _rowIndex, _minColumn, _seriesNames, _rankOrder(2), _groupTwoValues, _outputLineTwo, _panel, 1, 0)
                End If
                AppHelpers.Tick()
            End If
            If _totalRowsTwo Then
                If _groupOneStats.N > 0 And _groupTwoStats.N > 0 Then
                    With _boxPlotInput
                        .SPL.GraphicsInitType = BRAVATRO.Enums._GraphicsInitType.Lines
                        ' One row for each value of both groups; for example, 8 + 12 gives rows 1
                        ' to 20 in XYData.
                        .SPL.NumRows = CInt(_groupOneStats.N + _groupTwoStats.N)
                        .SPL.Formtype = BRAVATRO.Enums._FormType.BoxPlotFrm1
                        .SPL.EditInteractive = _columns(36).Values(0)
                        .SPL.VariableLabels = _rowIndex
                        .SPL.NumGroups = 2
                        .SPL.NumGrp1s = 2
                        .SPL.NumGrp2s = 1
                        ReDim .SPL.GroupName(2)
                        ReDim .SPL.Grp1Name(2)
                        ReDim .SPL.Grp2Name(2)
                        ' With no break variables, fixed text labels the axes and the output line
                        ' names label the groups; otherwise the Y label is the factor variable's
                        ' display name and the break line names label the groups.
                        If _breakParams.NumVars = 0 Then
                            .SPL.Labels.Y = StringTable2.GetText(721873) : .SPL.Labels.X = StringTable2.GetText(527551) : .SPL.GroupName(1) = _outputLineOne : .SPL.GroupName(2) = _outputLineTwo : .SPL.Grp1Name(1) = _outputLineOne : .SPL.Grp1Name(2) = _outputLineTwo
                        Else
                            .SPL.Labels.Y = StorageHelper.GetVariableDisplayName(_factorsAll(_factorIndexOne), _rowIndex, 0) : .SPL.Labels.X = StringTable2.GetText(26418) : .SPL.GroupName(1) = _breakLineOne : .SPL.GroupName(2) = _breakLineTwo : .SPL.Grp1Name(1) = _breakLineOne : .SPL.Grp1Name(2) = _breakLineTwo
                        End If
                        ' The title joins the Y label, a fixed text and the X label.
                        .SPL.Labels.YVar = .SPL.Labels.Y : .SPL.Labels.XVar = .SPL.Labels.X : .SPL.Labels.T = .SPL.Labels.Y + StringTable2.GetText(512479) + .SPL.Labels.X
                        .SPL.OutMsg = StringTable2.GetText(804565)
                        ReDim .XYData(.SPL.NumRows)
                        ' i keeps counting across both loops, so group one fills rows 1 to N1 and
                        ' group two fills N1 + 1 to N1 + N2.
                        i = 0
                        For j = 1 To CInt(_groupOneStats.N)
                            i += 1 : With .XYData(i) : .Group = 1 : .Grp1 = 1 : .Grp2 = 1 : .F = 1 : .W = 1 : .Text = _groupOneLabels(j) : .Y = _groupOneRanks(j) : .X = _groupOneValues(j) : End With
                        Next j
                        For j = 1 To CInt(_groupTwoStats.N)
                            i += 1 : With .XYData(i) : .Group = 2 : .Grp1 = 2 : .Grp2 = 1 : .F = 1 : .W = 1 : .Text = _groupTwoLabels(j) : .Y = _groupTwoRanks(j) : .X = _groupTwoValues(j) : End With
                        Next j
                        ' The filled input is passed to the box plot module, which draws the chart
                        ' with _columns(35).
                        Call BoxPlotModule.ProcessBoxPlotInput(_columns(35), _boxPlotInput, _minColumn, _seriesNames, _panel)
                    End With
                    AppHelpers.Tick()
                End If
            End If
        End Sub

    End Class
End Namespace
