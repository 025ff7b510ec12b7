' Computes statistics for a two-group table of counts A1, A2 (group 1) and B1, B2 (group 2).
' ComputeTableStatistics fills an AnalysisInput in place: margins, proportions, cross-product
' ratio, pooled z test, likelihood-ratio G2, a t-based phie statistic, and confidence limits
' delegated to EffectEstimator.ComputeLimits. ComputeChiSquareTest gives a Pearson chi-square with
' decision text. ComputeOddsRatioLimits builds log-scale limits and then refines them with Newton
' steps over ScoreEvaluator.ComputeExpectedCells. The value -1.7E+308 marks results that could not
' be computed.
Namespace Charting
Partial Module ReportWriter3

	Public Sub ComputeTableStatistics(ByRef d As Statistics.AnalysisInput)

		' Two-sided critical value: Alpha 0.05 asks for the 0.975 quantile, about 1.96; Abs keeps
		' it positive.
		d.ZAlpha = Math.Abs(MathHelper2.NormalQuantile(1 - d.Options.Alpha / 2))

		' Total1/Total2 are the group sizes and TotalX1/TotalX2 the outcome totals, so P1 =
		' A1/Total1. Example: A1=10, A2=30, B1=5, B2=45 gives P1=0.25, P2=0.1.
		d.Total1 = d.A1 + d.A2
		d.Total2 = d.B1 + d.B2
		d.TotalX1 = d.A1 + d.B1
		d.TotalX2 = d.A2 + d.B2
		d.Total = d.Total1 + d.Total2
		d.P1 = d.A1 / d.Total1
		d.P2 = d.B1 / d.Total2

		' Cross-product ratio, left as the sentinel when a denominator factor is zero; the example
		' gives 10*45/(5*30) = 3.
		If (d.B1 <> 0) And (d.A2 <> 0) Then
			d.RelRisk = (d.A1 * d.B2) / (d.B1 * d.A2)
		Else
			d.RelRisk = -1.7E+308
		End If
		' Overall share of the first outcome, 15/90 in the example.
		d.PooledP = (d.A1 + d.B1) / (d.Total1 + d.Total2)

		Dim irow As Integer
		irow = 0
		' irow picks the kind of limit; rows 0 and 1 are filled on every call, the rest only when
		' m_SOF is nonzero.
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim0)
		irow = 1
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim1)

		'chi square statistics without continuity correction
		d.SEValue = System.Math.Sqrt(d.PooledP * (1 - d.PooledP) / d.Total1 + d.PooledP * (1 - d.PooledP) / d.Total2)

		' SEValue is zero when PooledP is 0 or 1; the z and p fields then keep their earlier
		' values. Example: SE = sqrt(0.1389*(1/40+1/50)) = 0.079, so z = 0.15/0.079 = 1.90.
		If (d.SEValue > 0) Then
			d.m_Chi_Sq.Lower = (d.P1 - d.P2) / d.SEValue
			d.m_Chi_Sq.Upper = d.m_Chi_Sq.Lower
			d.m_Chi_Sq.Both = d.m_Chi_Sq.Lower

			d.m_Hypo2.Lower = MathHelper2.NormalProbability(d.m_Chi_Sq.Lower)
			d.m_Hypo2.Upper = 1 - d.m_Hypo2.Lower
			d.m_Hypo2.Both = 2 * MathHelper2.NormalProbability(-Math.Abs(d.m_Chi_Sq.Lower))
		End If

		'calculation of LR
		If (d.A1 > 0 And d.A2 > 0 And d.B1 > 0 And d.B2 > 0) Then

			'denominator of likelihood ratio test
			d.LogLH = d.A1 * Math.Log(d.A1) + d.A2 * Math.Log(d.A2)
			' The log terms need every cell positive, which the enclosing test ensures; G2 =
			' 2*(sum cell*log cell + N log N - sum margin*log margin).
			d.LogLH = d.LogLH + d.B1 * Math.Log(d.B1) + d.B2 * Math.Log(d.B2)

			'numerator of likelihood ratio test
			d.LogLH = d.LogLH + d.Total * Math.Log(d.Total)
			d.LogLH = d.LogLH - d.Total1 * Math.Log(d.Total1) - d.Total2 * Math.Log(d.Total2)
			d.LogLH = d.LogLH - d.TotalX1 * Math.Log(d.TotalX1) - d.TotalX2 * Math.Log(d.TotalX2)

			'likelihood ratio test
			d.LogLH = d.LogLH + d.LogLH

			' Same call pattern as the chi-square probability in ComputeChiSquareTest, with
			' argument 1.
			d.Prob_G2 = 1 - MathHelper2.Evaluate(d.LogLH, 1)
		Else
			' Both outputs set to the sentinel when any cell is zero.
			d.Prob_G2 = -1.7E+308
			d.LogLH = -1.7E+308
		End If

		'calculation of swt
		d.swtVal = d.Total - 2

		'variables of phie test
		If (d.Total1 * d.A1 * d.B1 + d.Total2 * d.A2 * d.B2 > 0.0) Then
			' Numerator A1*B2 - A2*B1, scaled by sqrt(|((N-2)/N)/(Total1*A1*B1 + Total2*A2*B2)|);
			' when the guard fails, phie and PhieProb keep earlier values.
			d.phie = d.A1 * d.B2 - d.A2 * d.B1
			d.phie = d.phie * Math.Sqrt(
						Math.Abs(d.swtVal / d.Total _
								/ (d.Total1 * d.A1 * d.B1 _
								+ d.Total2 * d.A2 * d.B2)))
			'Probability level of phie
			d.PhieProb = 1 - 2 * (MathHelper2.TDistribution _
					(Math.Abs(d.phie), d.swtVal) - 0.5)
		End If

		' With m_SOF zero only ConLim0 and ConLim1 are refreshed.
		If (d.m_SOF = 0) Then
			Exit Sub
		End If

		irow = 2
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim2)
		irow = 9
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim9)
		irow = 3
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim3)
		irow = 103
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim103)
		irow = 203
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim203)
		irow = 5
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim5)
		irow = 6
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim6)
		irow = 19
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim19)
		irow = 119
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim119)
		irow = 219
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim219)
		irow = 20
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim20)
		irow = 120
		EffectEstimator.ComputeLimits(irow, d.A1, d.A2, d.B1, d.B2, d.ZAlpha, d.ConLim120)

	End Sub

	''' <summary>
	''' Cells arrive in the order A1, B1, A2, B2, and here Total1 = A1+B1 is the first row, unlike
	''' the grouping in ComputeTableStatistics.
	''' </summary>
	Public Sub ComputeChiSquareTest( _
		ByRef A1 As Double, _
		ByRef B1 As Double, _
		ByRef A2 As Double, _
		ByRef B2 As Double, _
		ByRef Prob As TestResultTypes.Chi2TestType)

		Dim P1 As Double
		Dim P2 As Double
		Dim Total As Double = A1 + B1 + A2 + B2
		Dim Total1 As Double = A1 + B1
		Dim Total2 As Double = A2 + B2

		' Needs both rows and both columns nonempty. Example A1=10, B1=30, A2=5, B2=45:
		' 90*300^2/(40*50*15*75) = 3.6; Value = 0.25-0.1 = 0.15. A ProbLevel at or below Alpha
		' selects text 710204.
		If (Total1 > 0) And (Total2 > 0) And (A1 + A2 > 0) And (B1 + B2 > 0) Then
			Prob.Chi2 = (A1 * B2 - B1 * A2) ^ 2
			Prob.Chi2 = Prob.Chi2 * Total / (Total1 * Total2 * (A1 + A2) * (B1 + B2))
			Prob.ProbLevel = 1 - MathHelper2.Evaluate(Prob.Chi2, 1)
			If (Prob.ProbLevel <= Prob.Alpha) Then
				Prob.Decision = StringTable2.GetText(710204)
			Else
				Prob.Decision = StringTable2.GetText(905743)
			End If
			P1 = A1 / Total1
			P2 = A2 / Total2
			Prob.Value = P1 - P2
		Else
			' Decision is left untouched on this path.
			Prob.Value = -1.7E+308
			Prob.Chi2 = -1.7E+308
			Prob.ProbLevel = -1.7E+308
		End If

	End Sub

	Public Sub ComputeOddsRatioLimits(ByRef A1 As Double, ByRef B1 As Double, ByRef A2 As Double, ByRef B2 As Double, ByRef TAlpha As Double, ByRef Conf1 As EquivalenceTests.ConLimType, ByRef Conf2 As EquivalenceTests.ConLimType)
		Dim i As Integer
		Dim O As Double
		Dim F As Double
		Dim a As Double
		Dim B As Double
		Dim RelRisk As Double
		Dim LogRelRisk As Double
		Dim SE As Double
		Dim MapVals As Network.IterationState
		Dim MaxIter As Integer
		Dim Eps As Double

		Dim TAlphaQuad As Double
		TAlphaQuad = TAlpha * TAlpha

		' Adding 0.5 to each cell keeps the log and the reciprocals finite with zero counts.
		' Example 10,30,5,45 gives (10.5/30.5)/(5.5/45.5) = 2.85.
		a = A1 + 0.5
		O = B1 + 0.5
		B = A2 + 0.5
		F = B2 + 0.5

		RelRisk = ((a / O) / (B / F))
		LogRelRisk = Math.Log(RelRisk)
		SE = Math.Sqrt(1 / a + 1 / O + 1 / B + 1 / F)
		Conf1.Upper = Math.Exp(LogRelRisk + TAlpha * SE)
		Conf1.Lower = Math.Exp(LogRelRisk - TAlpha * SE)

		Conf2.Upper = Conf1.Upper
		Conf2.Lower = Conf1.Lower

		Conf1.Value = RelRisk
		Conf2.Value = RelRisk

		' Margins that ComputeExpectedCells reads to fill the expected cells Wert0, Wert1, Wert2
		' and Wert for the ratio in Var0.
		MapVals.Total1 = A1 + B1
		MapVals.Col1 = A2 + A1
		MapVals.Total2 = A2 + B2
		MapVals.Col2 = B2 + B1
		MapVals.Total = B1 + A2 + A1 + B2

		MaxIter = 100
		Eps = 0.0000001
		' Newton search from the log-scale lower limit for the ratio where
		' W_d_Var*(A1-Wert0-0.5)^2 equals TAlpha squared; it stops once within Eps or after
		' MaxIter passes. A nonpositive expected cell skips the step, so Var0 stays put.
		MapVals.Var0 = Conf1.Lower
		For i = 1 To MaxIter
			ScoreEvaluator.ComputeExpectedCells(MapVals)
			If ((MapVals.Wert0 > 0) And (MapVals.Wert1 > 0) And (MapVals.Wert2 > 0) And (MapVals.Wert > 0)) Then
				MapVals.W_d_Var = (1 / MapVals.Wert0 + 1 / MapVals.Wert2 + 1 / MapVals.Wert1 + 1 / MapVals.Wert)
				MapVals.Zielwert21 = MapVals.W_d_Var * ((A1 - MapVals.Wert0 - 0.5) ^ 2) - TAlphaQuad
				If (Math.Abs(MapVals.Zielwert21) < Eps) Then
					Exit For
				Else
					MapVals.W_d_W = 1 / (2 * (MapVals.Var0 - 1) ^ 2)
					MapVals.W_d_W = MapVals.W_d_W * (MapVals.Wert21 _
							- MapVals.Total _
							- (MapVals.Var0 - 1) / MapVals.Wert21 _
							* (MapVals.Wert22 _
							* (MapVals.Total1 + MapVals.Col1) _
							- 2 * MapVals.Total1 _
							* MapVals.Col1 * (MapVals.Var0 + MapVals.Var0 - 1)))

					'      /* Danger of division by zero */
					MapVals.Wert23 = (1 / MapVals.Wert2) ^ 2 + (1 / MapVals.Wert1) ^ 2 - (1 / MapVals.Wert0) ^ 2 - (1 / MapVals.Wert) ^ 2
					MapVals.W_d_g = MapVals.W_d_W * ((A1 - MapVals.Wert0 - 0.5) ^ 2 * MapVals.Wert23 - 2 * MapVals.W_d_Var * (A1 - MapVals.Wert0 - 0.5))
					MapVals.Var0 = MapVals.Var0 - MapVals.Zielwert21 / MapVals.W_d_g
					' A step below zero restarts at a tenth of the starting limit, since
					' Conf2.Lower still holds Conf1.Lower here.
					If (MapVals.Var0 <= 0) Then
						MapVals.Var0 = (Conf2.Lower * 0.1)
					End If
				End If
			End If
		Next i
		Conf2.Lower = MapVals.Var0

		If MapVals.Var0 <> 1 Then
			ScoreEvaluator.ComputeExpectedCells(MapVals)
		End If

		' Same search for the upper limit, with +0.5 in the residual and restarts at 1.1 times the
		' starting upper limit.
		MapVals.Var0 = Conf1.Upper
		For i = 1 To MaxIter
			ScoreEvaluator.ComputeExpectedCells(MapVals)
			If ((MapVals.Wert0 > 0) And (MapVals.Wert1 > 0) And (MapVals.Wert2 > 0) And (MapVals.Wert > 0)) Then
				MapVals.W_d_Var = (1 / MapVals.Wert0 + 1 / MapVals.Wert2 + 1 / MapVals.Wert1 + 1 / MapVals.Wert)
				MapVals.Zielwert21 = MapVals.W_d_Var * ((A1 - MapVals.Wert0 + 0.5) ^ 2) - TAlphaQuad
				If (Math.Abs(MapVals.Zielwert21) < Eps) Then
					Exit For
				Else
					MapVals.W_d_W = 1 / (2 * (MapVals.Var0 - 1) ^ 2)
					MapVals.W_d_W = MapVals.W_d_W * (MapVals.Wert21 _
							- MapVals.Total _
							- (MapVals.Var0 - 1) / MapVals.Wert21 _
							* (MapVals.Wert22 _
							* (MapVals.Total1 + MapVals.Col1) _
							- 2 * MapVals.Total1 _
							* MapVals.Col1 * (MapVals.Var0 + MapVals.Var0 - 1)))

					'      /* Danger of division by zero */
					MapVals.Wert23 = (1 / MapVals.Wert2) ^ 2 + (1 / MapVals.Wert1) ^ 2 - (1 / MapVals.Wert0) ^ 2 - (1 / MapVals.Wert) ^ 2
					MapVals.W_d_g = MapVals.W_d_W * ((A1 - MapVals.Wert0 + 0.5) ^ 2 * MapVals.Wert23 - 2 * MapVals.W_d_Var * (A1 - MapVals.Wert0 + 0.5))
					MapVals.Var0 = MapVals.Var0 - MapVals.Zielwert21 / MapVals.W_d_g
					If (MapVals.Var0 <= 0) Then
						MapVals.Var0 = (Conf2.Upper * 1.1)
					End If
				End If
			End If
		Next i
		Conf2.Upper = MapVals.Var0
	End Sub

End Module
End Namespace
