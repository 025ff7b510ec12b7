' Fits a seasonal ARIMA-style model to a series and builds in-sample fits, forecasts and
' prediction limits. ApplyDifferencing runs DifferenceOnce repeatedly to shorten CopiedSeries in
' place, and EstimateTrend fits a straight line to CopiedSeries, setting SeriesMean, Drift and
' Intercept. FitModel reads those three fields through RemoveTrend and again when restoring
' predictions. It copies the adjusted series into a padded work array and runs the residual pass.
' It then forecasts recursively, adds back the trend or mean, and builds limits and residuals. All
' state lives in shared class fields.
Imports System.Math

Namespace BRAVATRO
Partial Public NotInheritable Class ARIMA11

	Private Sub FitModel()
		' For example, orders 1, 1, 1, 1 with SeasonLength 12 give 1 + 12 + 1 + 12 = 26.
		ExpandedArOrder = ArOrder2 + SeasonalArOrder2 * SeasonLength + Differences + SeasonalDiffOrder * SeasonLength
		ExpandedMaOrder = MaOrder2 + SeasonalMaOrder2 * SeasonLength + Differences + SeasonalDiffOrder * SeasonLength
		ReDim ExpandedAr(ExpandedArOrder)
		ReDim ExpandedMa(ExpandedMaOrder)
		' ErrorVector is sized by leadCount and its index 1 is always written below, so leadCount
		' must be at least 1.
		Dim leadCount As Integer = Charting.MathHelper.Larger(ForecastCount, 1)
		PsiLeadCount = leadCount
		ReDim PsiWeights(PsiLeadCount)
		' The arrays sized above are passed in here, and ExpandedAr, ExpandedMa and PsiWeights are
		' read afterwards by the prediction and error-variance loops.
		Charting.ArimaModule.ComputeMaPolynomial(PsiLeadCount, ArOrder2, SeasonalArOrder2, Differences, SeasonalDiffOrder, SeasonLength, MaOrder2, SeasonalMaOrder2, ExpandedArOrder, ExpandedMaOrder, ArCoefficients2, SeasonalArCoefficients, MaCoefficients2, SeasonalMaCoefficients, PsiWeights, ExpandedAr, ExpandedMa)
		RemoveTrend()
		SeriesLength = ForecastEnd
		' The padding exceeds the expanded lag count, so lags reaching before the first data point
		' land in padding slots instead of going below zero.
		EdgePadding = ExpandedArOrder + ExpandedMaOrder + 4
		' Layout is EdgePadding + 1 leading slots, SeriesLength data points, then
		' EdgePadding + 2 trailing slots.
		WorkLength = EdgePadding + 1 + SeriesLength + EdgePadding + 2
		ReDim WorkingSeries(WorkLength)
		ReDim PassResiduals(WorkLength)
		ReDim BackwardResiduals(WorkLength)
		SeriesOffset = EdgePadding + 1

		For TimeIndex = 1 To SeriesLength
			If TimeIndex Mod 100 = 0 Then
				Charting.AppHelpers.Tick()
			End If
			ColumnIndex = TimeIndex + SeriesOffset
			' Detrended or demeaned values come from CopiedSeries as RemoveTrend left it;
			' otherwise raw LogValues are used.
			If RemoveMeanFlag = 1 Or RemoveTrendFlag = 1 Then
				WorkingSeries(ColumnIndex) = CopiedSeries(TimeIndex)
			Else
				WorkingSeries(ColumnIndex) = LogValues(TimeIndex)
			End If
		Next

		Charting.ArimaModule.ForwardBackwardPass(PassResiduals, WorkingSeries, BackwardResiduals, ExpandedAr, SeasonalArCoefficients, ExpandedMa, SeasonalMaCoefficients, 1, SeriesOffset, SeriesLength, WorkLength, EdgePadding, ExpandedArOrder, ExpandedMaOrder, 0, 0, ResidualSumOfSquares)
		' A value of -100 signals failure from the pass, and predictions and limits are then left
		' unbuilt.
		If ResidualSumOfSquares = -100 Then
			HandleFitFailure()
			Exit Sub
		End If

		LastPlotIndex = SeriesLength + ForecastCount
		ReDim Predictions(LastPlotIndex)
		For TimeIndex = 1 To LastPlotIndex
			ColumnIndex = TimeIndex + SeriesOffset
			For ColIndex = 1 To ExpandedArOrder
				LagCount = ColumnIndex - ColIndex
				' The test equals TimeIndex - ColIndex <= SeriesLength: observed lags read
				' WorkingSeries, later lags reuse earlier predictions. For example, SeriesLength
				' 10, TimeIndex 12 and ColIndex 1 use Predictions(11).
				If LagCount <= SeriesLength + SeriesOffset Then
					Predictions(TimeIndex) = Predictions(TimeIndex) + ExpandedAr(ColIndex) * WorkingSeries(LagCount)
				Else
					Predictions(TimeIndex) = Predictions(TimeIndex) + ExpandedAr(ColIndex) * Predictions(TimeIndex - ColIndex)
				End If
			Next
			For ColIndex = 1 To ExpandedMaOrder
				LagCount = ColumnIndex - ColIndex
				' Residuals past the data are unknown and add nothing, so MA terms drop out of
				' forecasts beyond ExpandedMaOrder leads.
				If LagCount <= SeriesLength + SeriesOffset Then
					Predictions(TimeIndex) = Predictions(TimeIndex) - ExpandedMa(ColIndex) * PassResiduals(LagCount)
				End If
			Next
		Next
		Charting.AppHelpers.Tick()

		' The recursion ran on the adjusted series, so the trend or mean is restored only
		' afterwards. For example, Intercept 2, Drift 0.1 and SeasonPositions 5 add 2.5.
		If RemoveTrendFlag = 1 Then
			For ColumnIndex = 1 To LastPlotIndex
				Predictions(ColumnIndex) = Predictions(ColumnIndex) + Intercept + Drift * SeasonPositions(ColumnIndex)
			Next
		ElseIf RemoveMeanFlag = 1 Then
			For ColumnIndex = 1 To LastPlotIndex
				Predictions(ColumnIndex) = Predictions(ColumnIndex) + SeriesMean
			Next
		End If

		ReDim UpperLimits(LastPlotIndex)
		ReDim LowerLimits(LastPlotIndex)
		ReDim ErrorVector(leadCount)
		ErrorVector(0) = 0
		ErrorVector(1) = ResidualVariance
		For ColumnIndex = 2 To leadCount
			' The running sum gives the error variance at each lead. For example, ResidualVariance 4
			' and PsiWeights(1) 0.5 give 4 at lead 1 and 4 + 1 = 5 at lead 2, then a square root of about 2.236.
			ErrorVector(ColumnIndex) = ErrorVector(ColumnIndex - 1) + ResidualVariance * PsiWeights(ColumnIndex - 1) * PsiWeights(ColumnIndex - 1)
		Next
		Charting.AppHelpers.Tick()
		For ColumnIndex = 1 To leadCount
			' Each variance becomes a standard error for its lead.
			ErrorVector(ColumnIndex) = Sqrt(ErrorVector(ColumnIndex))
		Next

		' For example, Alpha 0.05 gives 0.975 before conversion.
		LimitProbability = 1 - Alpha / 2
		' The standard normal quantile of 0.975 is about 1.96.
		LimitZ = Charting.MathHelper2.NormalQuantile(LimitProbability)
		ReDim FitResiduals(DataLength)
		ResidualMean = 0
		For TimeIndex = 1 To LastPlotIndex
			' In-sample points use the one-step error. Later points use lead TimeIndex -
			' SeriesLength, which reaches ForecastCount, so ErrorVector needs that many entries.
			If TimeIndex <= SeriesLength Then
				' UpperLimits gets the value plus the margin and LowerLimits the value minus it.
				UpperLimits(TimeIndex) = Predictions(TimeIndex) + LimitZ * ErrorVector(1)
				LowerLimits(TimeIndex) = Predictions(TimeIndex) - LimitZ * ErrorVector(1)
			Else
				UpperLimits(TimeIndex) = Predictions(TimeIndex) + LimitZ * ErrorVector(TimeIndex - SeriesLength)
				LowerLimits(TimeIndex) = Predictions(TimeIndex) - LimitZ * ErrorVector(TimeIndex - SeriesLength)
			End If
			If LogScaleFlag = 1 Then
				' Limits are formed in log units before raising to base 10, so on the original
				' scale they are not symmetric around the prediction.
				Predictions(TimeIndex) = 10 ^ Predictions(TimeIndex)
				LowerLimits(TimeIndex) = 10 ^ LowerLimits(TimeIndex)
				UpperLimits(TimeIndex) = 10 ^ UpperLimits(TimeIndex)
			End If
			' Residuals cover only the DataLength observed points, on the original scale when log
			' scale is on.
			If TimeIndex <= DataLength Then
				If LogScaleFlag = 1 Then
					FitResiduals(TimeIndex) = 10 ^ LogValues(TimeIndex) - Predictions(TimeIndex)
				Else
					FitResiduals(TimeIndex) = LogValues(TimeIndex) - Predictions(TimeIndex)
				End If
				ResidualMean += FitResiduals(TimeIndex)
			End If
		Next
		Charting.AppHelpers.Tick()
		If DataLength > 0 Then
			ResidualMean /= DataLength
		End If
		MissingCount = 1
	End Sub

	''' <summary>
	''' Fits a least-squares line to CopiedSeries against times 1, 2, 3 and so on. For example, 2,
	''' 4, 6 give SeriesMean 4, MeanTime 2, Drift 4 / 2 = 2 and Intercept 0.
	''' </summary>
	Private Sub EstimateTrend()
		MeanTime = 0
		SeriesSum = 0
		For ColumnIndex2 = 1 To ObservationCount
			SeriesValue = CopiedSeries(ColumnIndex2)
			TimeValue = ColumnIndex2
			MeanTime += TimeValue
			SeriesSum += SeriesValue
		Next
		Charting.AppHelpers.Tick()
		SeriesMean = SeriesSum / ObservationCount
		MeanTime /= ObservationCount
		CrossProductSum = 0
		TimeSumOfSquares = 0
		TotalSumOfSquares = 0
		For ColumnIndex2 = 1 To ObservationCount
			SeriesValue = CopiedSeries(ColumnIndex2) - SeriesMean
			TimeValue = ColumnIndex2 - MeanTime
			CrossProductSum += TimeValue * SeriesValue
			TimeSumOfSquares += TimeValue * TimeValue
			TotalSumOfSquares += SeriesValue * SeriesValue
		Next
		Drift = 0
		' A near-zero time spread, as with a single observation, leaves Drift at 0, so Intercept
		' equals the mean.
		If TimeSumOfSquares > 0.000000001 Then
			Drift = CrossProductSum / TimeSumOfSquares
		End If
		Intercept = SeriesMean - Drift * MeanTime
	End Sub

	Private Sub RemoveTrend()
		For ColumnIndex2 = 1 To ForecastEnd
			' RemoveTrendFlag takes precedence. With neither flag set, CopiedSeries is left as it was.
			If RemoveTrendFlag = 1 Then
				CopiedSeries(ColumnIndex2) = LogValues(ColumnIndex2) - (Intercept + Drift * SeasonPositions(ColumnIndex2))
			ElseIf RemoveMeanFlag = 1 Then
				CopiedSeries(ColumnIndex2) = LogValues(ColumnIndex2) - SeriesMean
			End If
		Next
	End Sub

	Private Sub ApplyDifferencing()
		DifferenceLag = 1
		' Each pass shortens ObservationCount by the current lag and stops at the first error.
		For DifferencePass = 1 To Differences
			DifferenceOnce()
			If Len(ErrorMessage) > 0 Then
				Exit Sub
			End If
		Next
		Charting.AppHelpers.Tick()
		DifferenceLag = SeasonLength
		' Seasonal passes use lag SeasonLength after all lag-1 passes.
		For DifferencePass = 1 To SeasonalDiffOrder
			DifferenceOnce()
			If Len(ErrorMessage) > 0 Then
				Exit Sub
			End If
		Next
	End Sub

	Private Sub DifferenceOnce()
		ObservationCount = ObservationCount - DifferenceLag
		' ObservationCount has already been reduced when this fails. The error is left in
		' ErrorMessage for ApplyDifferencing to check. For example, orders 1, 1, 1, 1 need at
		' least 4 remaining points.
		If ObservationCount < ArOrder2 + MaOrder2 + SeasonalArOrder2 + SeasonalMaOrder2 Then
			ErrorMessage = Charting.StringTable2.GetText(807484)
			Exit Sub
		End If
		For ColumnIndex2 = 1 To ObservationCount
			' Writing upward in place is safe because index ColumnIndex2 + DifferenceLag is read
			' before it is overwritten; e.g. 5, 7, 10 at lag 1 becomes 2, 3.
			CopiedSeries(ColumnIndex2) = CopiedSeries(ColumnIndex2 + DifferenceLag) - CopiedSeries(ColumnIndex2)
		Next
	End Sub
End Class
End Namespace
