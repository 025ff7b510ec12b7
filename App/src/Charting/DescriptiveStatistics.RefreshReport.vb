' Summarises a collected sample: it turns the running total into a mean, sorts the samples, and
' takes the median and its confidence limits from the sorted values. It then resets the test-state
' structures and runs the moment, median and Wilcoxon tests, plus the bootstrap and Hotelling
' analyses when enabled, on the same array. Finally it shows the plots that are switched on.
' Samples are read from index 1 to N.
Namespace Charting
Partial Friend NotInheritable Class DescriptiveStatistics


#Region " Options "

#End Region

#Region " Storage "
#End Region

#Region " Calculation "

	Private Sub RefreshReport()

        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(80))

		HeaderText2 = ""
		ReportText = ""
		NotesText = ""
		PrefixText = ""

		If MeanState.N > 0 Then

			'Calculate the mean and median
			MeanState.Mean = MeanState.Mean / MeanState.N

			' Trims the array to upper bound N and keeps its values, so the sort and later calls
			' see only elements 1 to N.
			ReDim Preserve Samples(MeanState.N)

			Call RankUtilities.SortValues2(MeanState.N, Samples)
			MeanState.Median = Percentiles2.ComputeQuantileDirect(1, 0.5, MeanState.N, Samples)

			' The returned bounds are used below as indices into the sorted samples.
			Call MathHelper2.ComputeMedianLimits((MeanState.N), 0.5, Beta, LowerBound, UpperBound, LowerTail)
			If (LowerBound > 0) And (UpperBound > 0) Then
				MeanState.LCLMedian = Samples(CInt(LowerBound))
				MeanState.UCLMedian = Samples(CInt(UpperBound))
			Else
				' If either bound index is not positive, both limits are set to -1.7E+308 and the
				' array is not indexed.
				MeanState.LCLMedian = -1.7E+308
				MeanState.UCLMedian = -1.7E+308

			End If

		End If

		'Stuff the Mean and MeanType structures with values.
		MeanState.Alpha = SignificanceLevel

		' These resets run even when N is zero or negative, because they come before the early
		' return below.
		ConfidenceInterval.Tolerance = Tolerance
		ConfidenceInterval.SignificanceLevel = SignificanceLevel
		MomentsCalculator.InitNormTest(LillieforsTest)
		MomentsCalculator.InitNormTest(NormTestSecondary)
		MomentsCalculator.InitNormTest(MomentTest)
		RunTester.InitWilcoxon(WilcoxonState)
		WilcoxonState.HypoProb = HypothesizedProbability

		'If the sample size was entirely invalid Return
		If MeanState.N <= 0 Then
			Return
		End If

		'Calculate the moments.
		BootstrapLimits.ComputeSeriesTerms(MeanState.N, Samples, MeanState.Mean, MomentTest.MaxMoments, BufferC, DiffValues, Panel)
		AppHelpers.Tick()
		' Element 2 of the buffer filled by ComputeSeriesTerms is used as the sum of squares.
		MeanState.SumSquares = BufferC(2)
		BootstrapLimits.ComputeMeanStatistics(MeanState)

	'Calculate normality tests

		RunTester.ComputeMedianTest(MeanState, ConfidenceInterval, PlotCount, Beta, ChiSquare, PValue)
		MomentsCalculator.ComputeMomentTest(MeanState.N, BufferC, DiffValues, MomentTest)

		'Run the bootstrap analysis if it is active.
		If GroupInfos(0).Bootstrap.Active <> 0 Then
			' The bootstrap gets its own copy of the statistics and of the sorted samples 1 to N.
			GroupInfos(0).Descriptive_1 = MeanState
            ReDim GroupInfos(0).Observations1(GroupInfos(0).Descriptive_1.N)
            For CopyIndex = 1 To GroupInfos(0).Descriptive_1.N
                GroupInfos(0).Observations1(CopyIndex) = Samples(CopyIndex)
            Next CopyIndex

            Call BootstrapLimits.RunBootstrapAnalysisLegacy(GroupInfos(0), Panel)
        End If

		RunTester.RunWilcoxonTest(CInt(MeanState.N), Samples, Tolerance, WilcoxonState, Panel)
        If Rank1 Then
            Call HotellingT2Analysis.ComputeAnalysis(PlotSettings, MeanState.N, ConfidenceInterval.Tolerance, Samples, Panel)
		End If

		ResultCode = 0 'Reset the line number

        'Display the histogram.
        If Rank6 Then
            Dim title As String = ""
            Call PlotDialogs.ShowHistogram(title, ParameterRows(24).Values(0), ParameterRows(25).Values(0), ParameterRows(24).Position, ResultCode, Labels, CInt(MeanState.N), Samples, StringTable2.GetText(39110), ErrorMessage, Panel)
        End If

        'Display the probability plot.
        If Rank5 Then
            ' Parameter rows 28 and 29 supply the probability plot's settings.
            CellValueB = CellValue
            FirstColumn = 28
            Index6 = 29
            Call PlotDialogs.ShowProbabilityPlot(ParameterRows(FirstColumn), ParameterRows(Index6), GroupCount, ResultCode, Labels, MeanState.N, Samples, ErrorMessage, Panel, 1, 0)
        End If

        ' The scatter plot is built last, and only when ExportFlag is set.
        If ExportFlag Then
            Call BuildScatterPlot()
        End If

    End Sub

#End Region

End Class

End Namespace
