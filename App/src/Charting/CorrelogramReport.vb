' Reads one series from a panel's rows, fills its gaps and can take its logarithm, then runs a
' fixed sequence of fitting, correlation and report-writing steps that Run calls in order. The
' steps take no parameters. Every input, intermediate array and result passes through the class's
' private fields, so each step depends on what earlier ones left there. ComputeRanks runs first,
' setting SeriesLength, RankValues and InitialValues from the rows. When fewer than five values
' survive, it sets ErrorMessage and stops early. Throughout, the sentinel -1.7E+308 marks a
' missing value.
Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport
#Region "Variables"
	Private UpperLimit As Double
	Private LowerLimit As Double
	Private Forecast As Double
	Private LayerCount As Integer
	Private Title As String
	Private ColumnCount As Integer
	Private RowCount As Integer
	Private Label As String
	Private PlotX As Double
	Private ObservedValue As Double
	Private Index As Integer
	Private MaPValue As Double
	Private MaZRatio As Double
	Private Caption As String
	Private MaStandardError As Double
	Private MaEstimate As Double
	Private Stage As Integer
	Private Mode As Integer
	Private ArPValue As Double
	Private ArZRatio As Double
	Private Comment As String
	Private StandardError As Double
	Private Estimate As Double
	Private SegmentCount As Integer
	Private StartIndex As Integer
	Private EndIndex As Integer
	Private Ordinal As Integer
	Private Name As String
	Private Tag As String
	Private RSquaredPercent As Double
	Private ResidualSumOfSquares As Double
	Private Iteration As Integer
	Private SavedCoefficient As Double
	Private Rank As Integer
	Private Group As Integer
	Private ScaleFactor As Double
	Private Determinant As Double
	Private ConvergenceNote As String
	Private Code As String
	Private PreviousSumOfSquares As Double
	Private ReducedSize As Integer
	Private ConvergenceStep As Double
	Private IterationIndex As Integer
	Private Pass As Integer
	Private Cycle As Integer
	Private DiffLag As Integer
	Private SeriesSumOfSquares As Double
	Private TimeSumOfSquares As Double
	Private CrossProductSum As Double
	Private TimeTerm As Double
	Private SeriesTerm As Double
	Private SeriesSum As Double
	Private TimeMean As Double
	Private Sequence As Integer
	Private CriticalZ As Double
	Private CriticalProbability As Double
	Private ResidualVariance As Double
	Private SeriesMean As Double
	Private TrendSlope As Double
	Private TrendIntercept As Double
	Private [Step] As Integer
	Private Position2 As Integer
	Private ResultValue As Double
	Private Count As Integer
	Private Offset2 As Integer
	Private Flag As Integer
	Private BandWidth As Integer
	Private Cell As Integer
	Private Row As Integer
	Private ExpandedMaOrder As Integer
	Private ExpandedArOrder As Integer
	Private PValue As Double
	Private Delta As Double
	Private MatrixSize As Integer
	Private Bin As Integer
	Private Block As Integer
	Private Position As Integer
	Private BlockCount As Integer
	Private ConfidenceBound As Double
	Private LjungBoxTerm As Double
	Private Coefficient As Double
	Private Accumulator As Double
	Private Mean As Double
	Private LagZeroCovariance As Double
	Private MaxLag As Integer
	Private SampleSize As Double
	Private Marker As Integer
	Private Bucket As Integer
	Private Cursor As Integer
	Private Slice As Integer
	Private InnerIndex As Integer
	Private Trend As Double
	Private Slope As Double
	Private Tally As Integer
	Private Pending As Integer
	Private Mark As Integer
	Private LastIndex As Integer
	Private Minimum As Double
	Private Maximum As Double
	Private RunLength As Integer
	Private ObservationCount As Integer
	Private ErrorMessage As String
	Private StatusText As String
	Private Revision As Integer
	Private CellWidth As Integer
	Private Order As Integer
	''' <summary>
	''' Number of kept values in Samples; ComputeRanks fills its arrays from index 1, so slot 0
	''' stays unused and the values sit in slots 1 to SeriesLength.
	''' </summary>
	Private SeriesLength As Integer
	Private Occurrences As Integer
	Private Capacity As Integer
	Private Lag As Integer
	Private Degree As Integer
	Private Buffer As Integer
	Private Bandwidth2 As Integer
	Private Unit As String
	Private Header As String
	Private ValueIndex As Integer
	Private Anchor As Integer
	Private Reserve As Integer
	Private Quota As Integer
	Private Quorum As Integer
	Private Bound As Integer
	Private Rounds As Integer
	Private Shift As Integer
	Private Pivot As Integer
	Private Sweep As Integer
	Private Margin As Integer
	Private Beta As Double
	Private Gamma As Double
	Private Alpha As Double
	Private Axis As Integer
	Private ExtraCount As Integer
	Private Extent As Integer
	Private Stride As Integer
	Private SeasonalPeriod As Integer
	Private TieGroupSize As Integer
	Private RemoveTrend As Integer
	Private RemoveMean As Integer
	Private SeasonalMaOrder As Integer
	Private SeasonalDiffOrder As Integer
	Private SeasonalArOrder As Integer
	Private MaOrder As Integer
	Private DiffOrder As Integer
	Private ArOrder As Integer
	Private UseLog As Integer
	Private Document As PlotData.HeType
	Private Cells() As Object
	Private Sections() As PlotData.SectionListType
	Private MaterialPrint As MatrixPrinter.MatPrintType
	Private Factors() As StatisticalTypes.FactorType
	Private Values() As ValueModule.ValueType
	Private Rulers() As PlotData.RulerType
	Private _labels() As String
	Private Records() As Object
	''' <summary>
	''' Values in row order; a slot holding -1.7E+308 is a gap until the interpolation pass in
	''' ComputeRanks replaces it.
	''' </summary>
	Private Samples() As Double
	Private Indices() As Integer
	Private RankValues() As Double
	Private Forecasts() As Double
	Private Residuals() As Double
	Private ScratchA() As Double
	Private Predictions() As Double
	Private CurrentVector() As Double
	Private DiagonalRoots() As Double
	Private Lower() As Double
	Private RecordIds() As Double
	Private Errors() As Double
	Private InitialValues() As Double
	Private Deviations() As Double
	Private Knots() As Double
	Private Categories() As String
	Private ArCoefficients() As Double
	Private MaCoefficients() As Double
	Private SeasonalArCoefficients() As Double
	Private SeasonalMaCoefficients() As Double
	Private CorrelationMatrix(,) As Double
	Private Vector() As Double
	Private Covariance(,) As Double
	Private Correlations() As Double
	Private LjungBoxQ() As Double
	Private Grid(,) As Double
	Private Coefficients() As Double
	Private Multipliers() As Double
	Private Lambdas() As Double
	Private ExpandedMa() As Double
	Private UpperLimits() As Double
	Private LowerLimits() As Double
	Private ForecastStdErrors() As Double
	Private Totals() As Double
	Private Fractions() As Double
	Private Table(,) As Double
	Private Rates() As Double
	Private Counts() As Integer
	Private Keys() As String
	Private Titles() As String
	Private Indexes() As Integer
	Private Entries() As PlotData.VariableInfo
	Private Panel As BRAVATRO.PanelFrm
	Private ExpandedAr() As Double
	Private PsiWeights() As Double
	Private Begin As Integer
	Private Method As Integer
	Private [Variant] As Integer
	Private Precision As Integer
#End Region
	Private Sub ComputeRanks()
		' With fewer than five rows there can never be the five values required further down, so
		' it returns before any array is resized, leaving every field as it was.
		If Order < 5 Then
			Exit Sub
		End If
		ReDim Records(ReportSettings.SortColumnIndex)
		ReDim Samples(Order)
		' Indices gets ExtraCount slots beyond the rows, which are filled after the row loop with
		' row numbers that have no sample.
		ReDim Indices(Order + ExtraCount)
		LastIndex = 0
		Maximum = 1.7E+308
		Minimum = -1.7E+308
		Tally = 0
		Dim rowIndex As Integer
		Dim value As Double
		For rowIndex = 1 To Order
			' Rows for which TryAdvance returns False are skipped entirely, so they become neither
			' values nor gaps.
			If ConditionChecker.TryAdvance(rowIndex) Then
				ExportHelpers.ApplyRowValues(rowIndex, 1, Values, Records, Mark)
				value = CDbl(Records(ValueIndex))
				' A Mark of 1 from ApplyRowValues makes the row a gap, as does a value of zero or
				' below when UseLog is 1, since its logarithm would be undefined.
				If Mark = 1 Then
					value = -1.7E+308
				End If
				If UseLog = 1 AndAlso value <= 0 Then value = -1.7E+308
				If value = -1.7E+308 Then
					Tally = 1 + Method
					' With Method 2 a gap row is dropped and the series closes up around it; any
					' other Method keeps its place with the sentinel and sets Pending so the fill
					' pass runs.
					If Method <> 2 Then
						Pending = 1
						LastIndex = LastIndex + 1
						Indices(LastIndex) = rowIndex
						Samples(LastIndex) = -1.7E+308
					End If
				Else
					LastIndex = LastIndex + 1
					Indices(LastIndex) = rowIndex
					Samples(LastIndex) = value
					MathHelper.UpdateRange(value, Maximum, Minimum)
				End If
			End If
		Next
		SeriesLength = LastIndex
		' These trailing slots extend Indices only; Samples is not extended, so they carry no
		' value.
		For rowIndex = Order + 1 To (Order + ExtraCount)
			LastIndex = LastIndex + 1
			Indices(LastIndex) = rowIndex
		Next rowIndex
		AppHelpers.Tick()
		If Pending = 1 Then
			' Use straight line interpolation to find value at censor points
			For LastIndex = 1 To SeriesLength
				If Samples(LastIndex) = -1.7E+308 Then
					' Slope and Trend hold the nearest earlier and later values; when only one
					' side has a value, both end up equal to it, so the midpoint is that value.
					Select Case Method
						Case 0
							Slope = -1.7E+308
							Trend = -1.7E+308
							For InnerIndex = (LastIndex - 1) To 1 Step -1
								If Samples(InnerIndex) <> -1.7E+308 Then
									Slope = Samples(InnerIndex)
									Trend = Slope
									Exit For
								End If
							Next InnerIndex
							For InnerIndex = (LastIndex + 1) To SeriesLength
								If Samples(InnerIndex) <> -1.7E+308 Then
									If Slope = -1.7E+308 Then Slope = Samples(InnerIndex)
									Trend = Samples(InnerIndex)
									Exit For
								End If
							Next InnerIndex
							' Example: samples 4, gap, gap, 10 give 7 for the first gap (between 4
							' and 10), then 8.5 for the second, because the pass runs left to
							' right and an already filled slot no longer counts as a gap.
							If Samples(LastIndex) = -1.7E+308 Then Samples(LastIndex) = (Slope + Trend) / 2.0#
						' Any other Method carries the nearest earlier value forward, falling back
						' to the nearest later one for a leading gap; 4, gap, 10 gives 4.
						Case Else
							Slope = -1.7E+308
							Trend = -1.7E+308
							For InnerIndex = (LastIndex - 1) To 1 Step -1
								If Samples(InnerIndex) <> -1.7E+308 Then
									Slope = Samples(InnerIndex)
									Trend = Slope
									Exit For
								End If
							Next InnerIndex
							For InnerIndex = (LastIndex + 1) To SeriesLength
								If Samples(InnerIndex) <> -1.7E+308 Then
									If Slope = -1.7E+308 Then Slope = Samples(InnerIndex)
									Trend = Samples(InnerIndex)
									Exit For
								End If
							Next InnerIndex
							If Samples(LastIndex) = -1.7E+308 Then Samples(LastIndex) = Slope
					End Select
				End If
			Next LastIndex
		End If
		' Only positive samples are logged; when UseLog is 1, gaps were filled from positive
		' neighbours, so they are logged too.
		If UseLog = 1 Then
			For LastIndex = 1 To SeriesLength
				If Samples(LastIndex) > 0 Then Samples(LastIndex) = MathHelper.LogValue(Samples(LastIndex))
			Next
		End If
		' The starting Cursor and Slice set the first position written below; RankValues then
		' covers the kept values plus the ExtraCount extra slots.
		If SeasonalPeriod > 1 Then
			Slice = Stride - 1
			Cursor = Extent
		Else
			Cursor = Extent - 1
		End If
		ReDim RankValues(SeriesLength + ExtraCount)
		For LastIndex = 1 To (SeriesLength + ExtraCount)
			' Each run of TieGroupSize slots shares an integer part and steps by 1/TieGroupSize;
			' with TieGroupSize 4, SeasonalPeriod above 1 and Stride 1, Slice starts at 0 and
			' Cursor at Extent, giving Extent, Extent+0.25, Extent+0.5, Extent+0.75, then
			' Extent+1.
			If TieGroupSize > 1 Then
				Slice = Slice + 1
				If Slice > TieGroupSize Then
					Slice = 1
					Cursor = Cursor + 1
				End If
				RankValues(LastIndex) = Cursor + (Slice - 1) / TieGroupSize
			Else
				Cursor = Cursor + 1
				Bucket = Bucket + 1
				RankValues(LastIndex) = Cursor
			End If
		Next
		ObservationCount = SeriesLength
		AppHelpers.Tick()
		' ObservationCount counts kept values, including filled gaps but not rows dropped by method 2.
		' Below five, the message is set and InitialValues keeps its previous contents.
		If ObservationCount < 5 Then
			ErrorMessage = StringTable2.GetText(735278)
			Exit Sub
		End If
		' InitialValues receives the first ObservationCount samples with gaps already filled and
		' logs already taken, sized afresh so no value from a previous run remains.
		Marker = ObservationCount
		ReDim InitialValues(ObservationCount)
		For LastIndex = 1 To Marker
			InitialValues(LastIndex) = Samples(LastIndex)
		Next LastIndex
	End Sub

	''' <summary>
	''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
	''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
	''' their order (reading and set-up first).
	''' </summary>
	Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
		' Entries takes the same array reference as the caller's Records, so element changes made
		' through either are seen by both.
		Entries = Records
		Panel = Frm
		' Rulers is recreated with fifteen slots, 0 to 14, on every run, discarding any settings
		' from an earlier call.
		ReDim Rulers(14)
		LookupTables.RouteByCode(ProcIdNum, _labels)
		' The series is read, its trend found and differenced before the fit (Initialize); the
		' forecast step leaves the residuals whose correlations the table reports.
		ComputeRanks()
		ComputeRegression()
		RunIterations()
		Initialize()
		RunDeconvolution()
		ComputeCorrelations()
		WriteCorrelationTable()
		WriteReport()
		WriteSectionPages()
		WriteSummaryPage()
		ConfigureMatrix()
		BuildLayout()
		RoundSeries()
		' The charts come last: the series plot's pictures (RowCount) and then the correlogram's
		' (ColumnCount, which ApplyRulerSettings writes once BuildSummaryPlot has made them).
		BuildLinePoints()
		BuildLinePlot()
		BuildSummaryPlot()
		WritePictureSection()
		ApplyRulerSettings()
	End Sub
End Class
End Namespace
