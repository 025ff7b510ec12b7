' Computes three sets of confidence limits for the odds ratio ad/bc of a 2x2 table. Woolf limits
' add 0.5 to every cell. Uncorrected limits use the raw counts. Iterative limits start from the
' Woolf bounds and refine each bound with Newton steps on the oddsRatio held in a shared
' IterationState. ScoreEvaluator.UpdateExpectedCells refreshes that state before each step.
Namespace Charting
Partial Module ReportWriter3
	
	''' <summary>
	''' The four cell counts and zValue are only read. The three limit structures are written
	''' through ByRef.
	''' </summary>
	Public Sub ComputeOddsRatioLimits(ByRef cellA As Double, ByRef cellB As Double, ByRef cellC As Double, ByRef cellD As Double, ByRef zValue As Double, ByRef woolfLimits As EquivalenceTests.ConLimType, ByRef iterativeLimits As EquivalenceTests.ConLimType, ByRef uncorrectedLimits As EquivalenceTests.ConLimType)
		Dim adjA, rawA, adjB, rawB, adjC, rawC, adjD, rawD As Double
		Dim iteration As Integer
		Dim logAdjusted, logRaw As Double
		Dim maxIterations As Integer
		Dim state As AnalysisTypes.IterationState
		Dim adjustedRatio, rawRatio, tolerance, adjustedSe, rawSe As Double
		' Squared once because each iteration's residual compares against z².
		Dim zSquared As Double = zValue * zValue

		' Adding 0.5 keeps the logs and reciprocals finite when a cell is zero. For example,
		' 10,20,30,40 becomes 10.5,20.5,30.5,40.5, giving a ratio of (10.5/20.5)/(30.5/40.5) ≈
		' 0.680.
		adjA = cellA + 0.5
		adjB = cellB + 0.5
		adjC = cellC + 0.5
		adjD = cellD + 0.5
		adjustedRatio = (adjA / adjB) / (adjC / adjD)
		logAdjusted = System.Math.Log(adjustedRatio)
		adjustedSe = System.Math.Sqrt((1 / adjA) + (1 / adjB) + (1 / adjC) + (1 / adjD))
		woolfLimits.Upper = System.Math.Exp(logAdjusted + (zValue * adjustedSe))
		woolfLimits.Lower = System.Math.Exp(logAdjusted - (zValue * adjustedSe))
		' The Woolf bounds seed the iterative search. If neither loop ever moves, these are also
		' the reported iterative limits.
		iterativeLimits.Upper = woolfLimits.Upper
		iterativeLimits.Lower = woolfLimits.Lower
		woolfLimits.Value = adjustedRatio
		iterativeLimits.Value = adjustedRatio

		' The raw log-ratio and standard error are undefined when any cell is zero, so this branch
		' needs every cell to be positive.
		If cellA > 0 And cellB > 0 And cellC > 0 And cellD > 0 Then
			rawA = cellA
			rawB = cellB
			rawC = cellC
			rawD = cellD
			rawRatio = (rawA / rawB) / (rawC / rawD)
			logRaw = System.Math.Log(rawRatio)
			rawSe = System.Math.Sqrt((1 / rawA) + (1 / rawB) + (1 / rawC) + (1 / rawD))
			uncorrectedLimits.Upper = System.Math.Exp(logRaw + (zValue * rawSe))
			uncorrectedLimits.Lower = System.Math.Exp(logRaw - (zValue * rawSe))
			uncorrectedLimits.Value = rawRatio
		Else
			' All zeros marks the uncorrected limits as not computable.
			uncorrectedLimits.Upper = 0
			uncorrectedLimits.Lower = 0
			uncorrectedLimits.Value = 0
		End If

		' Row, column and grand totals stay fixed across both searches. They are read alongside
		' the expected cells.
		state.RowTotal1 = cellA + cellB
		state.ColumnTotal1 = cellC + cellA
		state.RowTotal2 = cellC + cellD
		state.ColumnTotal2 = cellD + cellB
		state.GrandTotal = cellB + cellC + cellA + cellD
		' The search stops after 100 steps or when |residual| < 1e-7, whichever comes first.
		maxIterations = 100
		tolerance = 0.0000001
		state.OddsRatio = woolfLimits.Lower

		For iteration = 1 To maxIterations
			Call ScoreEvaluator.UpdateExpectedCells(state)

			' When any expected cell is not positive, this iteration changes nothing, and the next
			' one repeats with the same oddsRatio.
			If state.ExpectedA > 0 And state.ExpectedB > 0 And state.ExpectedC > 0 And state.ExpectedD > 0 Then
				state.SumInverse = ((1 / state.ExpectedA) + (1 / state.ExpectedC) + (1 / state.ExpectedB) + (1 / state.ExpectedD))
				' The lower bound solves (1/EA+1/EB+1/EC+1/ED)·(a−EA−0.5)² = z². The −0.5 is the
				' continuity correction on this side.
				state.Residual = (state.SumInverse * ((cellA - state.ExpectedA - 0.5) ^ 2)) - zSquared

				If System.Math.Abs(state.Residual) < tolerance Then
					Exit For
				End If

				' This is the derivative factor of EA with respect to the odds ratio. It is built
				' from SqrtDiscriminant and LinearTerm as left by UpdateExpectedCells.
				state.Factor = 1 / (2 * ((state.OddsRatio - 1) ^ 2))
				state.Factor = state.Factor * _
				(state.SqrtDiscriminant - _
				state.GrandTotal - _
				(state.OddsRatio - 1) / state.SqrtDiscriminant * (state.LinearTerm * (state.RowTotal1 + state.ColumnTotal1) - 2 * state.RowTotal1 * state.ColumnTotal1 * (state.OddsRatio + state.OddsRatio - 1)))
				state.InverseSquareSum = ((1 / state.ExpectedC) ^ 2) + ((1 / state.ExpectedB) ^ 2) - ((1 / state.ExpectedA) ^ 2) - ((1 / state.ExpectedD) ^ 2)
				state.Derivative = state.Factor * (((cellA - state.ExpectedA - 0.5) ^ 2) * state.InverseSquareSum - 2 * state.SumInverse * (cellA - state.ExpectedA - 0.5))
				state.OddsRatio = state.OddsRatio - (state.Residual / state.Derivative)

				' A Newton step that overshoots to a nonpositive value restarts at one tenth of
				' the Woolf lower bound.
				If state.OddsRatio <= 0 Then
					state.OddsRatio = iterativeLimits.Lower * 0.1
				End If
			End If
		Next iteration

		' After convergence or 100 steps, the last oddsRatio becomes the lower limit.
		iterativeLimits.Lower = state.OddsRatio
		If state.OddsRatio <> 1 Then
			Call ScoreEvaluator.UpdateExpectedCells(state)
		End If
		' The upper search starts fresh from the Woolf upper bound, reusing the same state.
		state.OddsRatio = woolfLimits.Upper

		For iteration = 1 To maxIterations
			Call ScoreEvaluator.UpdateExpectedCells(state)

			If state.ExpectedA > 0 And state.ExpectedB > 0 And state.ExpectedC > 0 And state.ExpectedD > 0 Then
				state.SumInverse = ((1 / state.ExpectedA) + (1 / state.ExpectedC) + (1 / state.ExpectedB) + (1 / state.ExpectedD))
				' The upper bound uses +0.5 in place of −0.5, mirroring the lower-bound equation.
				state.Residual = (state.SumInverse * ((cellA - state.ExpectedA + 0.5) ^ 2)) - zSquared

				If System.Math.Abs(state.Residual) < tolerance Then
					Exit For
				End If

				state.Factor = 1 / (2 * ((state.OddsRatio - 1) ^ 2))
				state.Factor = state.Factor * _
					  (state.SqrtDiscriminant - _
					  state.GrandTotal - _
					  (state.OddsRatio - 1) / state.SqrtDiscriminant * (state.LinearTerm * (state.RowTotal1 + state.ColumnTotal1) - 2 * state.RowTotal1 * state.ColumnTotal1 * (state.OddsRatio + state.OddsRatio - 1)))
				state.InverseSquareSum = ((1 / state.ExpectedC) ^ 2) + ((1 / state.ExpectedB) ^ 2) - ((1 / state.ExpectedA) ^ 2) - ((1 / state.ExpectedD) ^ 2)
				state.Derivative = state.Factor * (((cellA - state.ExpectedA + 0.5) ^ 2) * state.InverseSquareSum - 2 * state.SumInverse * (cellA - state.ExpectedA + 0.5))
				state.OddsRatio = state.OddsRatio - (state.Residual / state.Derivative)

				' Overshooting to a nonpositive value here restarts at 1.1 times the Woolf upper
				' bound.
				If state.OddsRatio <= 0 Then
					state.OddsRatio = iterativeLimits.Upper * 1.1
				End If
			End If
		Next iteration

		' The final oddsRatio is kept as the upper limit even if the tolerance was never reached.
		iterativeLimits.Upper = state.OddsRatio
	End Sub
	
End Module
End Namespace
