' Fits a beta distribution, scaled to the interval between LowerLimit and UpperLimit, to the
' current group's times, and turns the results into chart series. FitMaximumLikelihood first takes
' moment estimates and then runs a bisection search on the score to get maximum-likelihood shapes.
' It then derives standard errors, confidence limits, reliabilities and percentiles for both sets
' of estimates. ComputeAdjustedRanks reads the maximum-likelihood shapes back from the same group
' record, so it must run after the fit. settings.CurrentGroup selects the group record, and the
' row arrays are read from index 1.
Namespace Charting
Partial Module WeibullCalculations
	''' <summary>
	''' Gives the moments of a beta distribution stretched over [A, B1] with shapes P and Q. When B1
	''' does not exceed A, nothing is written and earlier values stay. Example: A=0, B1=10, P=2, Q=3
	''' gives a mean of 4, a mode of 10/3 and a variance of 600/150=4.
	''' </summary>
	Sub ComputeBetaMoments(ByRef parms As StatisticalRecords.WeibullParmsType)
		Dim offset, range As Double
		Dim p As Double = parms.P.Value
		Dim q As Double = parms.Q.Value
		offset = parms.A
		range = parms.B1 - parms.A
		If range > 0 Then
			parms.Mean = offset + p * range / (p + q)
			' The mode formula holds only when both shapes exceed 1; otherwise a fixed large
			' negative constant is stored instead.
			If (p > 1) And (q > 1) Then
				parms.Mode = offset + (p - 1) * range / (p + q - 2)
			Else
				parms.Mode = -1.7E+308
			End If
			parms.Variance = p * q * range * range / ((p + q) * (p + q) * (p + q + 1))
			' The median has no closed form, so it comes from the inverse incomplete beta at 0.5
			' and is then rescaled to the interval.
			parms.median = offset + MathHelper2.InverseIncompleteBeta(0.5, p, q) * range
		End If
	End Sub
	''' <summary>
	''' zz2 and zzv collect count-weighted sums of log((t-LowerLimit)/width) and
	''' log((UpperLimit-t)/width). Every time must therefore lie strictly inside the limits, or a
	''' logarithm fails.
	''' </summary>
	Function FitMaximumLikelihood(ByRef settings As StatisticalRecords.ChartSettings, ByRef rows() As StatisticalRecords.WeibullRowType) As Double
		Dim lowLimit, highLimit, x1, x2, zzt As Double
		Dim y1, y2 As Double
		Dim zz1, zz2 As Double
		Dim meanLog1, meanLog2 As Double
		Dim j As Integer
		Dim L1, L2, L3 As Double
		Dim M4, zzm, zzv, s1, s2, s3, zValue As Double
		Dim tol As Double = settings.ConvergenceTolerance
		Dim Iterations As Integer = settings.MaxIterations
		Dim group As Integer = settings.CurrentGroup
		Dim n As Integer
		Dim TtlCount As Double
		n = settings.Groups(group).N
		TtlCount = settings.Groups(group).SumFailedCount
		lowLimit = settings.LowerLimit
		highLimit = settings.UpperLimit
		zzm = highLimit - lowLimit
		' Subtracting log|width| from each log term gives the logs of the standardised distances
		' without dividing first.
		zz1 = System.Math.Log(System.Math.Abs(zzm))
		zz2 = 0
		zzv = 0
		L1 = 0
		For j = 1 To n
			With rows(j)
				zzt = .Time
				L1 = L1 + (zzt - lowLimit) / zzm * .Count
				zz2 = zz2 + (System.Math.Log(zzt - lowLimit) - zz1) * .Count
				zzv = zzv + (System.Math.Log(highLimit - zzt) - zz1) * .Count
			End With
		Next
		meanLog1 = zz2 / TtlCount
		meanLog2 = zzv / TtlCount
		L1 = L1 / TtlCount
		L3 = 0
		For j = 1 To n
			With rows(j)
				zzt = (.Time - lowLimit) / zzm
				L3 = L3 + (zzt - L1) * (zzt - L1) * .Count
			End With
		Next
		' This is the count-weighted sample variance of the standardised times, so TtlCount must
		' exceed 1.
		L3 = L3 / (TtlCount - 1)
		With settings.Groups(group)
			' These three steps are the method-of-moments estimates P = m(m(1-m)/v-1) and Q =
			' (1-m)(m(1-m)/v-1). For example, m=0.4 and v=0.04 give a first Q of 2, then P=2 and
			' Q=3. They are kept in wPP, and Q seeds the search.
			.wPP.Q.Value = (L1 * (1 - L1) ^ 2 + L3 * (L1 - 2)) / L3
			.wPP.P.Value = (L1 * (.wPP.Q.Value + 2) - 1) / (1 - L1) + 1
			.wPP.Q.Value = .wPP.Q.Value + 1
			L3 = .wPP.Q.Value
		End With
		' The score is evaluated at a trial Q, and L2 is read afterwards as the matching P. The
		' score's sign decides whether to look upward or downward for a bracketing point.
		L1 = BetaScoreFunction(L3, meanLog1, meanLog2, L2)
		If (L1 < 0) Then
			x2 = L3
			y2 = L1
			x1 = x2
			' Q is stepped up by 10 until the score turns positive. If that never happens within
			' MaxIterations, the bisection is skipped and the starting Q is kept.
			For j = 1 To Iterations
				x1 = x1 + 10
				y1 = BetaScoreFunction(x1, meanLog1, meanLog2, L2)
				If (y1 > 0) Then Exit For
			Next
			If (y1 < 0) Then GoTo L5059
		Else
			x1 = L3
			y1 = L1
			x2 = x1
			' Q is halved until the score turns negative, which gives the other end of the
			' bracket.
			For j = 1 To Iterations
				x2 = x2 / 2
				y2 = BetaScoreFunction(x2, meanLog1, meanLog2, L2)
				If (y2 < 0) Then Exit For
			Next
			If (y2 > 0) Then GoTo L5059
		End If
		' Bisection keeps x1 on the positive side and x2 on the negative side. It stops when they
		' are closer than ConvergenceTolerance, after Iterations steps, or when an exact zero collapses both ends
		' onto L3.
		For j = 1 To Iterations
			L3 = (x1 + x2) / 2
			L1 = BetaScoreFunction(L3, meanLog1, meanLog2, L2)
			If (L1 < 0) Then
				x2 = L3
				y2 = L1
			ElseIf L1 > 0 Then
				x1 = L3
				y1 = L1
			Else
				x1 = L3
				x2 = L3
			End If
			If (System.Math.Abs(x1 - x2) < tol) Then Exit For
		Next
' Re-evaluating at the final L3 makes L2 the P that matches the chosen Q, whichever path led here.
L5059:
		L1 = BetaScoreFunction(L3, meanLog1, meanLog2, L2)
		settings.Groups(group).wMLE.P.Value = L2
		settings.Groups(group).wMLE.Q.Value = L3
		settings.Groups(group).LogLikelihood = BetaLogLikelihood(L2, L3, zz2, zzv, TtlCount)
		' M4 is the determinant of the per-observation beta Fisher information built from trigamma
		' values. Dividing the inverse by TtlCount gives the covariance of P and Q. When M4 is not
		' positive it becomes 1 and is not scaled.
		s1 = MathHelper2.Trigamma(L2)
		s2 = MathHelper2.Trigamma(L3)
		s3 = MathHelper2.Trigamma(L2 + L3)
		With settings.Groups(group).wMLE
			M4 = s1 * s2 - s3 * (s1 + s2)
			If (M4 > 0) Then
				M4 = 1 / M4 / TtlCount
			Else
				M4 = 1
			End If
			.F2Int(1, 1) = (s2 - s3) * M4
			.F2Int(2, 2) = (s1 - s3) * M4
			.F2Int(1, 2) = s3 * M4
			.F2Int(2, 1) = .F2Int(1, 2)
			.P.SE = System.Math.Sqrt(System.Math.Abs(.F2Int(1, 1)))
			.Q.SE = System.Math.Sqrt(System.Math.Abs(.F2Int(2, 2)))
		End With
		With settings.Groups(group).wMLE
			M4 = settings.ConfidenceAlpha / 2
			' This is the two-sided normal quantile; a ConfidenceAlpha of 0.05 gives about 1.96.
			' Negative lower limits are clipped to 0, since the shapes are positive.
			zValue = System.Math.Abs(MathHelper2.NormalQuantile(M4))
			.P.Lower = .P.Value - zValue * .P.SE
			.P.Upper = .P.Value + zValue * .P.SE
			.Q.Lower = .Q.Value - zValue * .Q.SE
			.Q.Upper = .Q.Value + zValue * .Q.SE
			If .P.Lower <= 0 Then .P.Lower = 0
			If .Q.Lower <= 0 Then .Q.Lower = 0
			' Element 0 of these arrays stays unused because the loops start at 1.
			ReDim .Reliability(settings.ReliabilityCount)
			ReDim .Percentile(settings.PercentileCount)
			For j = 1 To settings.ReliabilityCount
				zzv = (settings.TickValues(j) - lowLimit) / zzm
				' Reliability is one minus the beta distribution function at each tick, with the
				' ticks standardised like the data.
				.Reliability(j).Value = 1 - MathHelper2.IncompleteBeta(zzv, .P.Value, .Q.Value)
			Next
			For j = 1 To settings.PercentileCount
				.Percentile(j).Value = zzm * MathHelper2.InverseIncompleteBeta(settings.PercentileLevels(j), .P.Value, .Q.Value) + lowLimit
			Next
		End With
		' The same outputs are produced from the moment estimates, so both fits can be charted.
		With settings.Groups(group)
			ReDim .wPP.Reliability(settings.ReliabilityCount)
			ReDim .wPP.Percentile(settings.PercentileCount)
			For j = 1 To settings.ReliabilityCount
				zzv = (settings.TickValues(j) - lowLimit) / zzm
				.wPP.Reliability(j).Value = 1 - MathHelper2.IncompleteBeta(zzv, .wPP.P.Value, .wPP.Q.Value)
			Next
			For j = 1 To settings.PercentileCount
				.wPP.Percentile(j).Value = zzm * MathHelper2.InverseIncompleteBeta(settings.PercentileLevels(j), .wPP.P.Value, .wPP.Q.Value) + lowLimit
			Next
		End With
	End Function
	''' <summary>
	''' Gives each row y = Time and an x from an adjusted-rank recurrence. Each step adds increment
	''' = (N+1-previous rank)/(1+N-priorCount), scaled by the row's count. The rank is then mapped
	''' through the inverse beta with the wMLE shapes.
	''' </summary>
	Sub ComputeAdjustedRanks(ByRef settings As StatisticalRecords.ChartSettings, ByRef rows() As StatisticalRecords.WeibullRowType)
		Dim priorCount As Double
		Dim tieFlag As Integer
		Dim increment As Double
		Dim group As Integer = settings.CurrentGroup
		Dim rowCount, j As Integer
		Dim adjustedRank, p, q As Double
		rowCount = settings.Groups(group).N
		Dim totalCount As Double = settings.Groups(group).SumTotalCount
		adjustedRank = 0
		priorCount = 0
		tieFlag = 0
		settings.Groups(group).Nxy = 0
		p = settings.Groups(group).wMLE.P.Value
		q = settings.Groups(group).wMLE.Q.Value
		For j = 1 To rowCount
			With rows(j)
				settings.Groups(group).Nxy = settings.Groups(group).Nxy + 1
				.Y = .Time
				If (j + 1) <= rowCount Then
					' A following failure at the same time is added to priorCount in advance, and
					' the last step of the loop skips it so it is not counted twice. Example: with
					' N=5 and two tied failures of count 1, the ranks are 1 and then
					' 1+(6-1)/(6-2)=2.25.
					If (.Time = rows(j + 1).Time) And (rows(j + 1).Censor = 0) Then
						priorCount = priorCount + rows(j + 1).Count
						tieFlag = 1
					End If
				End If
				increment = (totalCount + 1 - adjustedRank) / (1 + totalCount - priorCount)
				adjustedRank = adjustedRank + increment * .Count
				.X = MathHelper2.InverseIncompleteBeta(WeibullFunctions.ComputePlottingPosition(settings.PlottingPositionType, adjustedRank, totalCount), p, q)
				If Not ((j > 1) AndAlso (rows(j - 1).Time = .Time) AndAlso (.Censor = 0)) Then priorCount = priorCount + .Count
			End With
		Next
	End Sub
	''' <summary>
	''' Builds a step curve for one group that starts at time 0 with a value of 1 for survival or 0
	''' for hazard. At each row of the group with Censor = 1 it adds the old and then the new value
	''' at the same time, which draws a vertical jump. It scans up to settings.RowCount rows.
	''' </summary>
	Sub BuildCurvePlotData(ByVal kind As KMPlotHelpers.PlotKind, ByVal group As Integer, ByRef settings As StatisticalRecords.ChartSettings, ByRef rows() As StatisticalRecords.WeibullRowType, ByRef plotData As ChartStructures.LinePlotDataType)
		Dim lowerValue, upperValue, startTime, curveValue As Double
		Dim y As Integer
		If settings.RowCount < 1 Then Exit Sub
		With plotData
			.XMinMax.Min = settings.MinTime
			.XMinMax.Max = settings.MaxTime
			' Cuts the point array down to one element before AddDataPoint appends to it.
			ReDim Preserve .XYData(0)
		End With
		Select Case kind
			Case KMPlotHelpers.PlotKind.LegendCensorPercent
				curveValue = 1
				upperValue = 1
				lowerValue = 1
			Case KMPlotHelpers.PlotKind.LegendNumberCensor
				curveValue = 0
				upperValue = 0
				lowerValue = 0
		End Select
		startTime = 0
		KMPlotHelpers.AddDataPoint(startTime, curveValue, lowerValue, upperValue, 0, plotData)
		For y = 1 To settings.RowCount
			With rows(y)
				If (.GroupNum = group) AndAlso (.Censor = 1) Then
					KMPlotHelpers.AddDataPoint(.Time, curveValue, lowerValue, upperValue, 0, plotData)
					Select Case kind
						Case KMPlotHelpers.PlotKind.LegendCensorPercent
							curveValue = .SurvivalCL(settings.EstimateIndex).Value
							upperValue = .SurvivalCL(settings.EstimateIndex).Upper
							lowerValue = .SurvivalCL(settings.EstimateIndex).Lower
						Case KMPlotHelpers.PlotKind.LegendNumberCensor
							curveValue = .Hazard(settings.EstimateIndex).Value
							upperValue = .Hazard(settings.EstimateIndex).Upper
							lowerValue = .Hazard(settings.EstimateIndex).Lower
					End Select
					KMPlotHelpers.AddDataPoint(.Time, curveValue, lowerValue, upperValue, 0, plotData)
				End If
			End With
		Next
		' When the group's last censored time comes after its last failure, the final level is
		' extended to that time, but only once there are points beyond the start.
		If (settings.Groups(group).TMaxFail < settings.Groups(group).TMaxCensor) Then
			If plotData.NumDataPoints > 1 Then KMPlotHelpers.AddDataPoint(settings.Groups(group).TMaxCensor, curveValue, lowerValue, upperValue, 0, plotData)
		End If
		' Trims the array to the number of points actually added.
		ReDim Preserve plotData.XYData(plotData.NumDataPoints)
	End Sub
	''' <summary>
	''' Copies pointCount pairs from k = 1 for the given group, taking first index 0 as x and first
	''' index 2 as y.
	''' </summary>
	Sub BuildBoundPlotData(ByVal group As Integer, ByRef pointCount As Integer, ByRef settings As StatisticalRecords.ChartSettings, ByRef bounds(,,) As Double, ByRef plotData As ChartStructures.LinePlotDataType)
		If pointCount < 1 Then Exit Sub
		With plotData
			.XMinMax.Min = settings.MinTime
			.XMinMax.Max = settings.MaxTime
			ReDim Preserve .XYData(0)
		End With
		Dim k As Integer
		For k = 1 To pointCount
			KMPlotHelpers.AddDataPoint(bounds(0, group, k), bounds(2, group, k), plotData)
		Next
		ReDim Preserve plotData.XYData(plotData.NumDataPoints)
	End Sub
End Module
End Namespace
