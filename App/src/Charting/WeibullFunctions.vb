Imports System.Math

Namespace Charting
Partial Module WeibullFunctions
	'Get mean, median, variance, mode for group type
	Public Sub ComputeMomentsByFamily(ByRef DistType As Integer, ByRef W As StatisticalRecords.WeibullParmsType)
		' DistType 1 reads Shape as log-location and Scale as log-spread, and DistType 2 uses
		' base-10 powers of Shape. Anything else is normal, with Shape as the mean and Scale as
		' the standard deviation.
		Dim Threshold As Double, Scale As Double, Shape As Double

		Threshold = W.Threshold.Value
		Scale = W.Scale.Value
		Shape = W.Shape.Value
		Select Case DistType
			Case 1
				'lognormal
				W.Mean = Threshold + Exp(Shape + ((Scale * Scale) / 2))
				' Example: Shape 0, Scale 1 and threshold 0 give mean 1.649, median 1 and mode
				' 0.368.
				W.Median = Threshold + Exp(Shape)
				W.Mode = Threshold + Exp(Shape - (Scale * Scale))
				W.Variance = (Exp((2 * Shape) + (Scale * Scale)) * (Exp(Scale * Scale) - 1))
			Case 2
				W.Mean = Threshold + 10 ^ (Shape + ((Scale * Scale * 2.30258509299405) / 2))
				W.Median = Threshold + 10 ^ (Shape)
				W.Mode = Threshold + 10 ^ (Shape - 2.30258509299405 * Scale * Scale)
				W.Variance = (W.Mean - Threshold) * (W.Mean - Threshold) * (10 ^ (2.30258509299405 * Scale * Scale) - 1)
			Case Else
				W.Mean = Threshold + Shape
				W.Median = Threshold + Shape
				W.Mode = Threshold + Shape
				W.Variance = Scale * Scale
		End Select
	End Sub


	''' <summary>
	''' Gives the reliability at X and its bounds from the two-parameter covariance in W.F2Int, with
	''' ZValue as the normal multiplier. The lower bound goes to LowerBoundSurv2, the fifth
	''' argument, after the upper one.
	''' </summary>
	Public Sub ComputeReliabilityBounds(ByRef X As Double, ByRef ZValue As Double, ByRef W As StatisticalRecords.WeibullParmsType, ByRef UpperBoundSurv2 As Double, ByRef LowerBoundSurv2 As Double, ByRef SurvivalValue As Double)


		Dim vtx As Double, VarF As Double
		Dim L1 As Double, L2 As Double
		Dim Beta As Double, Eta As Double


		vtx = X - W.Threshold.Value
		' Times at or below the threshold, and a non-positive scale, report reliability 1 with
		' both bounds 1.
		If vtx > 0 Then
			Eta = W.Scale.Value
			Beta = W.Shape.Value
			If Eta > 0 Then
				'Eta > 0
				Dim Theta As Double
				' Theta is the log of the cumulative hazard, beta*ln(x/eta). At x = eta it is 0
				' and the reliability is exp(-1) = 0.368.
				Theta = Beta * (Log(vtx) - Log(Eta))
				' Delta-method variance of Theta. Its derivatives are -beta/eta for eta and
				' Theta/beta for beta, which give these three terms once beta^2 is factored out.
				VarF = W.F2Int(1, 1) / (Eta ^ 2) + ((Theta * Theta * W.F2Int(2, 2)) / (Beta ^ 4))
				VarF = VarF - (2 * Theta / (Beta * Beta * Eta) * W.F2Int(1, 2))
				VarF = Beta ^ 2 * VarF
				' Bounds are built on the log-hazard scale, so they stay inside (0, 1). The larger
				' hazard gives the lower reliability.
				L1 = Exp(Theta + ZValue * Sqrt(Abs(VarF)))
				LowerBoundSurv2 = Exp(-L1)
				L2 = Exp(Theta - ZValue * Sqrt(Abs(VarF)))
				UpperBoundSurv2 = Exp(-L2)
				SurvivalValue = Exp(-Exp(Theta))
			Else
				'Eta <= 0
				LowerBoundSurv2 = 1
				UpperBoundSurv2 = 1
				SurvivalValue = 1
			End If
		Else
			'X <= threshold parameter
			LowerBoundSurv2 = 1
			UpperBoundSurv2 = 1
			SurvivalValue = 1
		End If
	End Sub


	''' <summary>
	''' Returns the negative Weibull log-likelihood of the shown group for a minimizer. That is the
	''' sum over failures of ln(beta) - beta*ln(eta) + (beta-1)*ln(t-threshold), minus the sum over
	''' all rows of count*((t-threshold)/eta)^beta.
	''' </summary>
	Public Function ComputeLogLikelihood(ByRef Weib As StatisticalRecords.ChartSettings, ByRef Data() As StatisticalRecords.WeibullRowType) As Double
		'----Get loglikelihood
		Dim G As Integer, W1 As StatisticalRecords.WeibullGroupType
		G = Weib.CurrentGroup
		W1 = Weib.Groups(G)
		' An invalid shape or scale, or any row at or below the threshold, returns the -1.7E+308
		' sentinel instead of a likelihood.
		If W1.wMLE.Shape.Value <= 0 Then
			Return -1.7E+308
		End If
		If W1.wMLE.Scale.Value <= 0 Then
			Return -1.7E+308
		End If

		Dim CountTotal As Double, SumFail As Double
		Dim Tfail As Double, VarT As Double, Variance As Double
		Dim R As Integer, Threshold As Double
		Dim Eta As Double, Beta As Double
		Dim TempSum As Double
		CountTotal = 0
		Variance = 0
		SumFail = 0
		Threshold = W1.wMLE.Threshold.Value
		Eta = W1.wMLE.Scale.Value
		Beta = W1.wMLE.Shape.Value
		For R = 1 To Weib.Groups(G).N
			VarT = Data(R).Time - Threshold
			TempSum = VarT / Eta
			If VarT <= 0 Then
				Return -1.7E+308
			Else
				' Variance here is the cumulative-hazard sum, taken over failed and censored rows
				' alike.
				Variance = Variance + Data(R).Count * TempSum ^ Beta
			End If
			If Data(R).Censor = 1 Then
				CountTotal = CountTotal + Data(R).Count
				SumFail = SumFail + Data(R).Count * Log(VarT)
			End If
		Next R
		'Return negative of loglike because minimization subroutine does a minimization not the maximization
		Tfail = -(-Variance + CountTotal * (Log(Beta) - (Beta * Log(Eta))) + (Beta - 1) * SumFail)

		' Example: one failure at t = 2 with threshold 0, eta = 1 and beta = 1 gives -2 + 1*(0 -
		' 0) + 0 = -2, returned as 2.
		Return Tfail
	End Function


	''' <summary>
	''' Rank regression on the failure rows with Johnson's adjusted ranks at the current wPP
	''' threshold. Each failure's Y is ln(time - threshold) and its X is InverseCdf of its plotting
	''' position.
	''' </summary>
	Public Sub FitRankRegression(ByRef Weib As StatisticalRecords.ChartSettings, ByRef Data() As StatisticalRecords.WeibullRowType)
		Dim G As Integer, TValue As Integer, VarM As Double
		Dim R As Integer, Rank As Double
		Dim Y As Double, Theta As Double
		Dim EstEta As Double
		Dim PlotVar As Double, PlotY As Double, SumCount As Double
		Dim SumX As Double, SumY As Double, SumYY As Double
		Dim SumXX As Double, Corr As Double
		Dim N As Integer, X As Double, TempX As Double, TempY As Double

		G = Weib.CurrentGroup
		N = Weib.Groups(G).N
		SumCount = Weib.Groups(G).SumTotalCount
		SumX = 0
		SumY = 0
		Rank = 0
		PlotVar = 0
		TValue = 0
		' Nxy counts every failure row, also those not above the threshold, which are left out of
		' the means.
		Weib.Groups(G).Nxy = 0
		For R = 1 To N
			If Data(R).Censor = 1 Then
				Weib.Groups(G).Nxy = Weib.Groups(G).Nxy + 1
				X = Data(R).Time - Weib.Groups(G).wPP.Threshold.Value
				If X > 0 Then
					Data(R).Y = Log(X)
					If R < N Then
						' A censored row tied with this failure is counted as already removed
						' before the failure's rank increment. TValue stops it being counted again
						' on its own turn.
						If Data(R).Time = Data(R + 1).Time And Data(R + 1).Censor = 0 Then
							PlotVar = PlotVar + Data(R + 1).Count
							TValue = 1
						End If
					End If
					' Increment = (total + 1 - previous rank) / (1 + units remaining). Example: 10
					' units with one censored first give (11 - 0) / (11 - 1) = 1.1.
					Theta = (SumCount + 1 - Rank) / (1 + SumCount - PlotVar)
					VarM = VarM + Data(R).Count
					Rank = Rank + Theta * Data(R).Count
					PlotY = ComputePlottingPosition(Weib.PlottingPositionType, Rank, SumCount)

					Data(R).X = MathHelper2.InverseCdf(PlotY)
					SumX = SumX + Data(R).X * Data(R).Count
					SumY = SumY + Data(R).Y * Data(R).Count
					PlotVar = PlotVar + Data(R).Count
				End If
			Else
				If TValue = 0 Then
					PlotVar = PlotVar + Data(R).Count
				Else
					TValue = 0
				End If
			End If
		Next R

		If VarM > 0 Then
			TempX = SumX / VarM
			TempY = SumY / VarM
		End If

		Dim SumSqY As Double

		SumSqY = 0
		SumYY = 0
		SumXX = 0
		For R = 1 To N
			' In this loop SumYY holds the cross products, SumSqY the squared X deviations and
			' SumXX the squared Y deviations.
			If Data(R).Censor = 1 Then
				X = Data(R).X - TempX
				Y = Data(R).Y - TempY
				SumYY = SumYY + X * Y * Data(R).Count
				SumSqY = SumSqY + X * X * Data(R).Count
				SumXX = SumXX + Y * Y * Data(R).Count
			End If
		Next R

		With Weib.Groups(G)
			'--Shape
			If Weib.RegressXOnY = 0 Then
				If SumYY <> 0 Then
					.wPP.Shape.Value = SumSqY / SumYY
				End If
				If .wPP.Shape.Value <> 0 Then
					'Lots of roundoff error may occur here. If beta<1, the roundoff is prevelent with 2 parm weibull
					'if x is close to zero
					EstEta = TempY - 1 / .wPP.Shape.Value * TempX
					'--Scale
					.wPP.Scale.Value = Exp(EstEta)
					If SumSqY > 0 And SumXX > 0 Then Corr = SumYY * SumYY / SumSqY / SumXX
				End If
			Else
				If SumXX > 0 Then
					.wPP.Shape.Value = SumYY / SumXX
					' The intercept of X on ln(time) is -shape*ln(eta), so scale =
					' exp(-intercept/shape).
					EstEta = TempX - .wPP.Shape.Value * TempY
					'--Scale
					.wPP.Scale.Value = Exp(-EstEta / .wPP.Shape.Value)
					If SumSqY > 0 And SumXX > 0 Then Corr = SumYY * SumYY / SumSqY / SumXX
				End If
			End If
		End With
	End Sub


	''' <summary>
	''' Sorts rows by time so a censored row tied with a failure comes after it. Clones are written
	''' back in that order, and SortRow records each new index.
	''' </summary>
	Public Sub SortRowsByTime(ByRef N As Integer, ByRef Data() As StatisticalRecords.WeibullRowType)
		'--This subroutine sorts data based on the time value only

		Dim TimeArray() As Double, Temp1Data() As StatisticalRecords.WeibullRowType
		Dim R As Integer, SortArray() As Integer, SortRow As Integer, TimeDiff As Double, DiffTime As Double

		ReDim TimeArray(N)
		ReDim SortArray(1)
		ReDim Temp1Data(N)
		For R = 1 To N
			Temp1Data(R) = CType(Data(R).Clone, StatisticalRecords.WeibullRowType)
			TimeArray(R) = Data(R).Time
		Next R
		RankUtilities.SortIndices2(N, TimeArray, SortArray)
		TimeDiff = TimeArray(SortArray(N)) - TimeArray(SortArray(1))
		For R = 2 To N
			DiffTime = TimeArray(SortArray(R)) - TimeArray(SortArray(R - 1))
			If (DiffTime > 0) Then
				If DiffTime < TimeDiff Then
					TimeDiff = DiffTime
				End If
			End If
		Next R
		' Censored rows are shifted by half the smallest positive gap, so they never pass the next
		' distinct time. Example: times 10, 12, 15 give a shift of 1, so a censored 12 sorts as
		' 13. Equal times use 0.001.
		TimeDiff = TimeDiff / 2
		If TimeDiff = 0 Then
			TimeDiff = (0.001)
		End If
		'--Add TimeDiff to all censored rows (failures are not touched)
		For R = 1 To N
			TimeArray(R) = Data(R).Time
			If Data(R).Censor = 0 Then
				TimeArray(R) = TimeArray(R) + TimeDiff
			End If
		Next R

		RankUtilities.SortIndices2(N, TimeArray, SortArray)
		For R = 1 To N
			SortRow = SortArray(R)
			Data(R) = CType(Temp1Data(SortRow).Clone, StatisticalRecords.WeibullRowType)
			Data(R).SortRow = R
		Next R
		Array.Clear(Temp1Data, 0, Temp1Data.Length)
		Array.Clear(TimeArray, 0, TimeArray.Length)
	End Sub


	''' <summary>
	''' Plotting position for a possibly fractional rank. Example for rank 1 of 10: case 0 gives
	''' 0.067, case 2 gives 0.091, case 3 gives 0.061, and others give 0.05. A non-positive total
	''' gives 0.
	''' </summary>
	Public Function ComputePlottingPosition(ByRef PlotType As Integer, ByRef GroupRank As Double, ByRef GroupTotalCount As Double) As Double
		'--Function to plot probabilities on y axis

		Dim Temp As Double

		If GroupTotalCount <= 0 Then
			Temp = 0
		Else

			Select Case PlotType
				Case 0
					Temp = (GroupRank - 0.3) / (GroupTotalCount + 0.4)
				Case 1 'Median rank
					Temp = MedianRank(0.5, GroupRank, GroupTotalCount)
				Case 2 'Mean rank
					Temp = GroupRank / (GroupTotalCount + 1)
				Case 3
					Temp = (GroupRank - 0.375) / (GroupTotalCount + 0.25)
				Case Else
					Temp = (GroupRank - 0.5) / GroupTotalCount
			End Select

		End If
		Return Temp
	End Function

	''' <summary>
	''' Least-squares polynomial of Y on X, stored in Polynomial.Coefficients, skipping rows where either value
	''' is the -1.7E+308 sentinel. On every early exit Coefficients has just been ReDim'd, so callers read
	''' zeros.
	''' </summary>
	Public Sub FitPolynomialLeastSquares(ByRef Polynomial As StatisticalRecords.PolynomialData, ByRef VarX() As Double, ByRef VarY() As Double)
		'This subroutine is used to find the coefficients of a least squares polynomial
		'of order = PolyOrder

		Dim PolyOrder As Integer, NumPts As Integer, NumFits As Integer, NumCoeff As Integer
		Dim I As Integer, J As Integer, K As Integer, KLast As Integer, Start As Integer, Diag As Integer
		Dim Addr As Integer, Addr2 As Integer, PivotAddr As Integer, ColDiag As Integer, RowDiag As Integer, LastAddr As Integer
		Dim X As Double, Ratio As Double
		Dim A() As Double, Work() As Double, C() As Double, Means() As Double

		Dim Indx As Integer

		Indx = 0

		PolyOrder = Polynomial.PolyOrder
		NumFits = Polynomial.NumFits

		ReDim C(PolyOrder)
		ReDim Polynomial.Coefficients(PolyOrder)

		If PolyOrder > NumFits - 1 Then
			'---Number of coeff must be lower than number of data points in order to get right stats
			Indx = -1
			Exit Sub
		End If

		NumCoeff = PolyOrder + 1
		' Size of the packed upper triangle over X^1..X^PolyOrder and Y; order 2 gives 3*2/2 + 3 =
		' 6.
		NumPts = CInt(NumCoeff * (NumCoeff - 1) / 2 + NumCoeff)
		ReDim A(NumPts)
		ReDim Means(NumCoeff)
		ReDim Work(NumPts)
		Dim Factor As Double, Value As Double, Delta As Double
		Dim Array1(NumCoeff) As Double
		Array1(0) = 1
		NumPts = 0
		For J = 1 To NumFits
			If VarX(J) <> -1.7E+308 And VarY(J) <> -1.7E+308 Then
				NumPts = NumPts + 1
				X = VarX(J)
				For I = 1 To PolyOrder
					Array1(I) = Array1(I - 1) * X
				Next I
				Array1(NumCoeff) = VarY(J)
				'------update the running means and the sums of cross products
				For I = 1 To NumCoeff
					Value = Array1(I)
					If NumPts > 1 Then
						Delta = (Value - Means(I)) / NumPts
						Factor = (NumPts - 1) * Delta
						For K = I To NumCoeff
							PlotCalculations.GetPackedIndex(K, I, Addr)
							A(Addr) = A(Addr) + Factor * (Array1(K) - Means(K))
						Next K
					Else
						Delta = (Value - Means(I)) / NumPts
					End If
					Means(I) = Means(I) + Delta
				Next I
			End If
		Next J
		If NumPts < PolyOrder Then
			'---Number of coeff must be lower than number of data points in order to get right stats
			Indx = -1
			Exit Sub
		End If
		Diag = NumCoeff
		PlotCalculations.GetPackedIndex(NumCoeff, Diag, LastAddr)
		For I = 1 To NumCoeff
			Diag = I
			PlotCalculations.GetPackedIndex(I, Diag, Addr)
			' Each diagonal is a centered sum of squares, so a power of X, or Y, with no spread
			' ends the fit.
			If A(Addr) < ReportSettings.Tolerance Then
				'------A diagonal element of the coefficient matrix is singular, no solution
				Indx = -1
				Exit Sub
			End If
		Next I
		For I = 0 To LastAddr
			Work(I) = A(I)
		Next I

		'------Reduce the symetric matrix, stored in upper
		'------triangular form by columns
		For K = 2 To NumCoeff
			KLast = K - 1
			For J = 1 To KLast
				Diag = J
				PlotCalculations.GetPackedIndex(J, Diag, ColDiag)
				If Work(ColDiag) <= ReportSettings.Tolerance Then
					Work(ColDiag) = 0
					Ratio = 0
				Else
					PlotCalculations.GetPackedIndex(K, J, PivotAddr)
					Ratio = Work(PivotAddr) / Work(ColDiag)
				End If
				For I = K To NumCoeff
					PlotCalculations.GetPackedIndex(I, K, Addr)
					PlotCalculations.GetPackedIndex(I, J, Addr2)
					Work(Addr) = Work(Addr) - Work(Addr2) * Ratio
				Next I
			Next J
		Next K

		'------Back substitution for the coefficients
		For I = PolyOrder To 1 Step -1
			Diag = I
			PlotCalculations.GetPackedIndex(I, Diag, RowDiag)
			C(I) = 0
			If Work(RowDiag) <= ReportSettings.Tolerance Then
				Work(RowDiag) = 0
			Else
				PlotCalculations.GetPackedIndex(NumCoeff, I, Addr)
				C(I) = Work(Addr) / Work(RowDiag)
				If I <> PolyOrder Then
					Start = I + 1
					For K = Start To PolyOrder
						PlotCalculations.GetPackedIndex(K, I, Addr)
						C(I) = C(I) - C(K) * Work(Addr) / Work(RowDiag)
					Next K
				End If
			End If
		Next I

		'------calculate last constant ao
		C(0) = Means(NumCoeff)
		' The fit used centered sums, so a0 = mean(Y) - sum(mean(X^i)*c_i). Tiny coefficients are
		' zeroed first.
		For I = 1 To PolyOrder
			If Abs(C(I)) < ReportSettings.Tolerance Then
				C(I) = 0
			End If
			C(0) = C(0) - Means(I) * C(I)
			Polynomial.Coefficients(I) = C(I)
		Next I

		Polynomial.Coefficients(0) = C(0)


		Array.Clear(A, 0, A.Length)
		Array.Clear(Means, 0, Means.Length)
		Array.Clear(Work, 0, Work.Length)
		Array.Clear(Array1, 0, Array1.Length)
		Array.Clear(C, 0, C.Length)
	End Sub


	''' <summary>
	''' Newton-Raphson on the shape equation with scale profiled out, on time minus the wMLE
	''' threshold, so every time must stay above that threshold for the logs. It runs until the
	''' relative change is at most ConvergenceTolerance or MaxIterations steps are used, then sets scale and returns
	''' the negative log-likelihood from ComputeLogLikelihood.
	''' </summary>
	Public Function FitMaximumLikelihood(ByRef G1 As StatisticalRecords.ChartSettings, ByRef Data() As StatisticalRecords.WeibullRowType) As Double
		'----Newton Raphson algorithm for determining parms estimates
		' Calculate weibull parms using maximum likelihood
		'G1=weibull parms
		'Data=data values

		Dim N As Integer   'This is number of unique observations
		Dim G As Integer
		Dim CritVar As Double
		Dim T As Integer
		Dim FirstDeriv As Double, Convergence As Double
		Dim SumYYC As Double, SumYC As Double, SumC As Double, SumDC As Double
		Dim Yx As Double, VarX As Double, Eta2 As Double
		Dim CX As Double, C() As Double, IC() As Integer
		Dim X As Integer, LogY As Double
		Dim Times() As Double

		CritVar = G1.ConvergenceTolerance
		T = G1.MaxIterations
		G = G1.CurrentGroup
		N = G1.Groups(G).N

		ReDim Times(N), C(N), IC(N)

		For X = 1 To N
			Times(X) = Data(X).Time - G1.Groups(G).wMLE.Threshold.Value
			C(X) = Data(X).Count
			IC(X) = Data(X).Censor
		Next X


		'--Start with a shape parameter (beta=2) Then use equations for scale and shape
		'--to refine parameters. see appendix D in Nelson's Applied life data analysis
		'--Get shape parameter
		G1.Groups(G).wMLE.Shape.Value = 2
		Convergence = 100
		Dim Loops As Integer = 0
		Do While Convergence > CritVar And Loops < T
			'---Calculate first and second derivitive of log-likelihood function with respect to
			'-- the shape parameter, then update the shape parameter.
			Loops = Loops + 1
			SumC = 0
			SumYC = 0
			SumYYC = 0
			SumDC = 0
			For X = 1 To N
				LogY = Log(Times(X))
				' ln(t)*beta above 400 means t^beta above e^400, and its square would pass the
				' largest double. Scale and shape are set to 0 and 1.0E+70 is returned.
				If (LogY * G1.Groups(G).wMLE.Shape.Value) > 400 Then
					'--Extreme values may occur if guess on shape parameter is too large
					G1.Groups(G).wMLE.Scale.Value = 0
					G1.Groups(G).wMLE.Shape.Value = 0
					'--Set shape value to zero for a rank regression
					G1.Groups(G).wMLE.Shape.Value = 0
					Return 1.0E+70
				End If
				'---CX is the common term between all sums below that cause a overflow
				CX = C(X) * Times(X) ^ (G1.Groups(G).wMLE.Shape.Value)
				SumC = SumC + CX
				SumYC = SumYC + LogY * CX
				SumYYC = SumYYC + LogY * LogY * CX
				If IC(X) = 1 Then
					SumDC = SumDC + LogY * C(X)
				End If
			Next X
			With G1.Groups(G)
				' Shape equation: sum(c t^b ln t)/sum(c t^b) - 1/b - sum over failures(c ln t)/r =
				' 0, where r is the failed count.
				FirstDeriv = SumYC / SumC - 1 / .wMLE.Shape.Value
				If .SumFailedCount > 0 Then
					FirstDeriv = FirstDeriv - (SumDC / .SumFailedCount)
				End If
				Yx = SumYC / SumC
				VarX = Yx * Yx
				' Derivative of that equation: the weighted variance of ln t plus 1/b^2. It is
				' always positive, so the Newton step is defined.
				VarX = SumYYC / SumC - VarX + 1 / (.wMLE.Shape.Value * .wMLE.Shape.Value)
				Eta2 = .wMLE.Shape.Value
				'--New estimate of shape parameter
				.wMLE.Shape.Value = .wMLE.Shape.Value - FirstDeriv / VarX
				' Shape is floored at 1e-8 so 1/shape and the relative change stay finite.
				If .wMLE.Shape.Value <= 0 Then
					.wMLE.Shape.Value = 0.00000001
				End If
				Convergence = Abs((.wMLE.Shape.Value - Eta2) / Eta2)
			End With
		Loop
		SumDC = 0
		SumC = 0
		SumYC = 0
		SumYYC = 0
		For X = 1 To N
			CX = Times(X) ^ (G1.Groups(G).wMLE.Shape.Value)
			LogY = Log(Times(X))
			SumC = SumC + CX * C(X)
			SumYC = SumYC + LogY * CX * C(X)
			SumYYC = SumYYC + C(X) * LogY * LogY * CX
			SumDC = SumDC + C(X) * (Times(X) ^ G1.Groups(G).wMLE.Shape.Value)
		Next X
		With G1.Groups(G)
			'--Get scale parameter
			If .SumFailedCount > 0 Then .wMLE.Scale.Value = SumDC / .SumFailedCount
			' A scale above 1e100 zeroes both parameters, which is the signal to rank regression.
			If .wMLE.Scale.Value > 1.0E+100 Then
				.wMLE.Scale.Value = 0
				.wMLE.Shape.Value = 0 'Shape value set to zero to tell rank regression that max likelihood failed
			Else
				.wMLE.Scale.Value = (.wMLE.Scale.Value) ^ (1 / .wMLE.Shape.Value)
			End If
			'--Get log-likelihood
			.LogLikelihood = ComputeLogLikelihood(G1, Data)
			Return .LogLikelihood
		End With
	End Function

	''' <summary>
	''' Observed information of the wMLE fit for the shown group, with its inverse stored as the
	''' (eta, beta) covariance in F2Int. Then come bounds on shape, scale, threshold, reliability at
	''' TickValues and percentiles at PercentileLevels. Nothing changes if eta or beta is not
	''' positive.
	''' </summary>
	Public Sub ComputeConfidenceLimits(ByRef G1 As StatisticalRecords.ChartSettings, ByRef Data() As StatisticalRecords.WeibullRowType)
		'----Get covariance matrix
		'  Calculate the fisher information matrix of a weibull
		'  based on the data. Note F2Int(1,1)=Eta variance, F2Int(1,2)=Eta,Beta covariance
		'   F2Int(2,2)=Beta variance

		Dim Z As Double, X As Double, Y As Double, E As Double
		Dim Eta As Double, Beta As Double, ThresholdVar As Double
		Dim Threshold As Double, Low As Double, Upper As Double
		Dim T1 As Double, KD As Double, IsdFail As Double
		Dim SumF11 As Double, SumF22 As Double, SumF33 As Double, SumF12 As Double, SumF13 As Double, SumF23 As Double
		Dim SumF133 As Double, SumF233 As Double
		Dim R As Integer
		Dim F22 As Double, F33 As Double, F23 As Double
		Dim CommonTerm As Double, SumR As Double, Gamma As Double, PDF As Double
		Dim T6 As Double, VarLogT As Double

		'----Get confidence bounds
		'--Convert from the two-tail significance level to the one-tail
		Z = 1 - G1.ConfidenceAlpha / 2
		' ConfidenceAlpha is the two-sided significance level; 0.05 gives 0.975.
		ThresholdVar = MathHelper2.NormalQuantile(Z) ' ThresholdVar is now value of the standardized normal variable
		Eta = G1.Groups(G1.CurrentGroup).wMLE.Scale.Value
		Beta = G1.Groups(G1.CurrentGroup).wMLE.Shape.Value
		Threshold = G1.Groups(G1.CurrentGroup).wMLE.Threshold.Value
		If (Eta <= 0 Or Beta <= 0) Then
			Exit Sub
		End If

		F22 = 0
		F33 = 0
		F23 = 0

		' F22, F33 and F23 are second derivatives of the log-likelihood in eta, in beta, and in
		' both. Failures add terms that censored rows lack.
		For R = 1 To G1.Groups(G1.CurrentGroup).N ' cycle through the group data starts here
			X = Data(R).Time - Threshold
			PDF = Beta / Eta ^ 2
			CommonTerm = (X / Eta) ^ Beta
			Gamma = Log(X / Eta)
			SumR = CommonTerm * Gamma * Gamma
			If Data(R).Censor = 1 Then
				F22 = F22 + Data(R).Count * (PDF - CommonTerm * PDF * (Beta + 1))
				F33 = F33 + Data(R).Count * (-1 / Beta ^ 2 - SumR)
				F23 = F23 + Data(R).Count * (-1 / Eta + (CommonTerm / Eta) * (Beta * Gamma + 1))
			Else
				F22 = F22 + Data(R).Count * (-CommonTerm * PDF * (Beta + 1))
				F33 = F33 + Data(R).Count * (-SumR)
				F23 = F23 + Data(R).Count * ((CommonTerm / Eta) * (Beta * Gamma + 1))
			End If
		Next R
		T1 = F22 * F33 - F23 ^ 2
		' Covariance is the inverse of the negative second-derivative matrix: for
		' [[F22,F23],[F23,F33]] with determinant T1 it is [[-F33,F23],[F23,-F22]]/T1. With T1 = 0
		' the previous F2Int is kept.
		If T1 <> 0 Then
			G1.Groups(G1.CurrentGroup).wMLE.F2Int(1, 1) = -F33 / T1
			G1.Groups(G1.CurrentGroup).wMLE.F2Int(1, 2) = F23 / T1
			G1.Groups(G1.CurrentGroup).wMLE.F2Int(2, 1) = F23 / T1
			G1.Groups(G1.CurrentGroup).wMLE.F2Int(2, 2) = -F22 / T1
			G1.Groups(G1.CurrentGroup).wMLE.Shape.SE = Sqrt(Abs(G1.Groups(G1.CurrentGroup).wMLE.F2Int(2, 2)))
			G1.Groups(G1.CurrentGroup).wMLE.Scale.SE = Sqrt(Abs(G1.Groups(G1.CurrentGroup).wMLE.F2Int(1, 1)))
		End If
		' Log-scale bounds stay positive. Example: beta = 2, SE 0.5 and multiplier 2 give exp(0.5)
		' = 1.649 and bounds 1.213 to 3.297.
		T6 = Exp(ThresholdVar * Sqrt(G1.Groups(G1.CurrentGroup).wMLE.F2Int(2, 2)) / Beta)
		G1.Groups(G1.CurrentGroup).wMLE.Shape.Lower = Beta / T6
		G1.Groups(G1.CurrentGroup).wMLE.Shape.Upper = Beta * T6
		Dim T7Scale As Double = Exp(ThresholdVar * Sqrt(G1.Groups(G1.CurrentGroup).wMLE.F2Int(1, 1)) / Eta)
		G1.Groups(G1.CurrentGroup).wMLE.Scale.Lower = Eta / T7Scale
		G1.Groups(G1.CurrentGroup).wMLE.Scale.Upper = Eta * T7Scale
		' Three-parameter information in the order shape, eta^beta (KD), threshold, inverted in
		' place. Element (3,3) then holds the threshold variance.
		If G1.ThresholdMode = 2 Then   '3 parameters
			KD = Eta ^ Beta
			SumF11 = 0
			SumF22 = 0
			SumF33 = 0
			SumF12 = 0
			SumF13 = 0
			SumF23 = 0
			SumF133 = 0
			SumF233 = 0
			IsdFail = 0
			For R = 1 To G1.Groups(G1.CurrentGroup).N
				X = Data(R).Time - Threshold
				Y = Log(X)
				SumF11 = SumF11 + Data(R).Count * ((X ^ Beta) * Y * Y)
				SumF22 = SumF22 + Data(R).Count * X ^ Beta
				SumF33 = SumF33 + Data(R).Count * X ^ (Beta - 2)
				SumF12 = SumF12 + Data(R).Count * ((X ^ Beta) * Y)
				SumF13 = SumF13 + Data(R).Count * X ^ (Beta - 1)
				SumF23 = SumF23 + Data(R).Count * (Y * X ^ (Beta - 1))
				If Data(R).Censor = 1 Then
					SumF133 = SumF133 + Data(R).Count * X ^ (-2)
					SumF233 = SumF233 + Data(R).Count * (1 / X)
					IsdFail = IsdFail + Data(R).Count
				End If
			Next R
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(1, 1) = (IsdFail / (Beta * Beta) + SumF11 / KD)
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(2, 2) = (2 / (KD * KD * KD) * SumF22 - IsdFail / (KD * KD))
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(3, 3) = (Beta - 1) * SumF133 + ((Beta * Beta - Beta) / KD * SumF33)
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(1, 2) = (-SumF12 / (KD * KD))
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(1, 3) = (SumF233 - SumF13 / KD - Beta * SumF23 / KD)
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(2, 3) = (Beta * SumF13 / KD / KD)
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(3, 2) = G1.Groups(G1.CurrentGroup).wMLE.F3Int(2, 3)
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(3, 1) = G1.Groups(G1.CurrentGroup).wMLE.F3Int(1, 3)
			G1.Groups(G1.CurrentGroup).wMLE.F3Int(2, 1) = G1.Groups(G1.CurrentGroup).wMLE.F3Int(1, 2)

			MatrixPrinter.InvertGaussJordan(G1.Groups(G1.CurrentGroup).wMLE.F3Int, 3, T1, ReportSettings.Tolerance)
			G1.Groups(G1.CurrentGroup).wMLE.Threshold.SE = Sqrt(Abs(G1.Groups(G1.CurrentGroup).wMLE.F3Int(3, 3)))
			' Threshold bounds are symmetric, not log-scale, so they can fall below zero.
			E = ThresholdVar * G1.Groups(G1.CurrentGroup).wMLE.Threshold.SE
			G1.Groups(G1.CurrentGroup).wMLE.Threshold.Lower = Threshold - E
			G1.Groups(G1.CurrentGroup).wMLE.Threshold.Upper = Threshold + E
		End If
		With G1.Groups(G1.CurrentGroup)

			'--Calculate bounds on Rt and Ft given time
			ReDim .wMLE.Reliability(G1.ReliabilityCount)
			For R = 1 To G1.ReliabilityCount
				'---Calculate the confidence interval on Rt
				ComputeReliabilityBounds(G1.TickValues(R), ThresholdVar, .wMLE, .wMLE.Reliability(R).Upper, .wMLE.Reliability(R).Lower, .wMLE.Reliability(R).Value)
			Next R
			'--Calculate bounds at given percentiles, bounds calculations follow Nelson-Applied Life Data Analysis
			ReDim .wMLE.Percentile(G1.PercentileCount)
			For R = 1 To G1.PercentileCount
				' Percentile t_p = threshold + eta*(-ln(1-p))^(1/beta). Example: p = 0.5, eta =
				' 100 and beta = 1 give 69.3 above the threshold.
				.wMLE.Percentile(R).Value = (Eta * (-Log(1 - G1.PercentileLevels(R))) ^ (1 / Beta)) + Threshold
				Y = MathHelper2.InverseCdf(G1.PercentileLevels(R))
				'--Gamma here is actually the extreme value distribution
				Gamma = Log(Eta) + (Y / Beta)
				' Same delta-method variance as in ComputeReliabilityBounds, with Y in place of
				' Theta. Bounds are taken on ln(t - threshold) and the threshold is added back, so
				' they stay above it.
				VarLogT = .wMLE.F2Int(1, 1) / Eta ^ 2 + (Y * Y * .wMLE.F2Int(2, 2) / Beta ^ 4)
				VarLogT = VarLogT - (2 * Y / (Beta * Beta * Eta) * .wMLE.F2Int(1, 2))
				Low = Gamma - ThresholdVar * Sqrt(Abs(VarLogT))
				Upper = Gamma + ThresholdVar * Sqrt(Abs(VarLogT))
				.wMLE.Percentile(R).Lower = Exp(Low) + Threshold
				.wMLE.Percentile(R).Upper = Exp(Upper) + Threshold
			Next R
		End With
	End Sub


	Public Sub FitThresholdSearch(ByRef Weib As StatisticalRecords.ChartSettings, ByRef Data() As StatisticalRecords.WeibullRowType)
		'---------For this subroutine an estimate of the threshold parameter
		'---------is required. The threshold is searched by bisection between
		'---------just below the smallest time and 6 sigmas below it,
		'---------so as to not get a log of a negative number.
		'---------At each trial threshold the rank regression is done and a
		'---------quadratic is fitted to the plotting points; the sign of its
		'---------quadratic term decides which half of the interval is kept.

		Dim UpperIntervalEstimate As Double, LowerIntervalEstimate As Double
		Dim MovePoint As Double, ThresholdIncrement As Double
		Dim LowD As Double, HighD As Double, ConvParm As Double
		Dim Count As Integer, MaxSteps As Integer, ReadyToExit As Integer
		Dim Stage As Integer, S As Integer, R As Integer
		Dim Poly As StatisticalRecords.PolynomialData
		Dim X() As Double, Y() As Double

		' Other than with ThresholdMode 2, only a rank regression at the current threshold is run.
		If Weib.ThresholdMode <> 2 Then
			FitRankRegression(Weib, Data)
			Exit Sub
		End If

		With Weib.Groups(Weib.CurrentGroup)
			Poly.PolyOrder = 2
			' LowerIntervalEstimate is the end nearer TMin, the larger value;
			' UpperIntervalEstimate lies six failure-time sigmas lower.
			LowerIntervalEstimate = .TMin * 0.99999
			UpperIntervalEstimate = .TMin - (6 * .SigmaFailedTime)
			MovePoint = LowerIntervalEstimate
			Stage = 1
			Do
				.wPP.Threshold.Value = MovePoint
				FitRankRegression(Weib, Data)

				ReDim X(.Nxy), Y(.Nxy)
				Poly.NumFits = .Nxy
				S = 0
				For R = 1 To .N
					If Data(R).Censor = 1 Then
						S = S + 1
						X(S) = Data(R).X
						Y(S) = Data(R).Y
					End If
				Next R
				FitPolynomialLeastSquares(Poly, X, Y)

				Select Case Stage
					Case 1
						'-Calculate D value at the lower end
						LowD = Poly.Coefficients(2)
						MovePoint = UpperIntervalEstimate
						Stage = 2
					Case 2
						HighD = Poly.Coefficients(2)
						' Bisection runs only when the quadratic term is positive at the TMin end
						' and negative at the far end. Otherwise the threshold is set just under
						' TMin, fitted once more, and Case Else exits.
						If (LowD > 0 And HighD < 0) Then
							MaxSteps = Weib.MaxBisectionSteps
							Count = 0
							ConvParm = Abs(HighD) + Abs(LowD)
							Count = Count + 1
							'--Find the midpoint
							MovePoint = (LowerIntervalEstimate + UpperIntervalEstimate) / 2
							Stage = 3
						Else
							'--Set threshold parm to something that will prevent log of negative number.
							MovePoint = .TMin * 0.99999
							Stage = 4
						End If
					Case 3
						' A zero term, which is also what a failed polynomial fit leaves, counts
						' as positive and moves the TMin end.
						If Poly.Coefficients(2) < 0 Then
							HighD = Poly.Coefficients(2)
							UpperIntervalEstimate = MovePoint
						Else
							LowD = Poly.Coefficients(2)
							LowerIntervalEstimate = MovePoint
						End If
						'---test if convergence condition is met
						If ConvParm > 0 Then
							' Stops when the interval in SigmaFailedTime units is below ThresholdTolerance,
							' or after MaxBisectionSteps midpoints. wPP then holds the fit at the last
							' midpoint.
							ThresholdIncrement = (LowerIntervalEstimate - UpperIntervalEstimate) / .SigmaFailedTime
							If ThresholdIncrement < Weib.ThresholdTolerance Then
								ReadyToExit = 1
							Else
								ReadyToExit = 0
							End If
						Else
							ReadyToExit = 1
						End If
						If Count < MaxSteps And ReadyToExit = 0 Then
							Count = Count + 1
							'--Find the midpoint
							MovePoint = (LowerIntervalEstimate + UpperIntervalEstimate) / 2
						Else
							Exit Sub
						End If
					Case Else
						Exit Sub
				End Select
			Loop
		End With
	End Sub


	''' <summary>
	''' Collects the rows of group CurrentGroup from the first RowCount rows of Data, in Data's
	''' order. For each failure row it gives Kaplan-Meier survival with plain (1), log-log (2) and
	''' arcsine (3) bounds, and Nelson-Aalen hazard with the survival from it (4).
	''' </summary>
	Public Sub ComputeGroupStatistics(ByRef Weib As StatisticalRecords.ChartSettings, ByRef Data() As StatisticalRecords.WeibullRowType, ByRef Group() As StatisticalRecords.WeibullRowType)
		'Calculate empirical survivor and cumulative hazard with confidence limits
		'Data=original data
		'Group=sorted data
		'Weib=parameters

		Dim NumRows As Integer, GroupNum As Integer, M As Integer, I As Integer, N As Integer
		Dim NumCensorRows As Integer, NumFailRows As Integer
		Dim ArcValue As Double, LowerSurvBound2 As Double, UpperSurvBound2 As Double
		Dim H As Double, Ft As Double, Variance As Double, TValue As Double, WeibFac As Double
		Dim VarFail As Double, CumHazard As Double, HL As Double
		Dim Count As Double, SumFailCount As Double, SumFailTime As Double
		Dim SumCensorCount As Double, SumCensorTime As Double
		Dim FailMean As Double, CensorMean As Double, SigmaFail As Double
		Dim TMin As Double, TMax As Double, TMinCensor As Double, TMaxCensor As Double
		Dim TMinFail As Double, TMaxFail As Double
		Dim ZValue As Double, ZArg As Double

		NumRows = Weib.RowCount
		GroupNum = Weib.CurrentGroup
		N = 0
		SumFailCount = 0
		SumFailTime = 0
		Count = 0
		TMin = 1.7E+308
		TMax = -1.7E+308
		TMinCensor = 1.7E+308
		TMaxCensor = -1.7E+308
		TMinFail = 1.7E+308
		TMaxFail = -1.7E+308
		NumFailRows = 0
		NumCensorRows = 0
		Weib.HazardMax = -1.7E+308
		Weib.HazardMin = -1.7E+308
		Weib.HazardBoundMax = -1.7E+308
		Weib.HazardBoundMin = -1.7E+308
		' MinTime and MaxTime start over only while TimeRangeStarted is 0. After that they keep the smallest
		' and largest time over every group passed in.
		If Weib.TimeRangeStarted = 0 Then
			Weib.TimeRangeStarted = 1
			Weib.MinTime = 1.7E+308
			Weib.MaxTime = -1.7E+308
		End If
		'--Initialize the arrays, then collect the rows of this group
		ArrayHelper2.DimWeibullTable(NumRows, Group)
		For M = 1 To NumRows
			If Data(M).GroupNum = GroupNum Then
				N = N + 1
				If Weib.MinTime > Data(M).Time Then
					Weib.MinTime = Data(M).Time
				End If
				If Weib.MaxTime < Data(M).Time Then
					Weib.MaxTime = Data(M).Time
				End If
				If TMin > Data(M).Time Then
					TMin = Data(M).Time
				End If
				If TMax < Data(M).Time Then
					TMax = Data(M).Time
				End If
				Group(N) = CType(Data(M).Clone, StatisticalRecords.WeibullRowType)
				' Rank is the unit count of earlier rows, so ReverseRank = total - Rank is the
				' number still at risk.
				Group(N).Rank = Count
				Count = Count + Data(M).Count
				If Data(M).Censor <> 0 Then
					If TMinFail > Data(M).Time Then
						TMinFail = Data(M).Time
					End If
					If TMaxFail < Data(M).Time Then
						TMaxFail = Data(M).Time
					End If
					NumFailRows = NumFailRows + 1
					SumFailCount = SumFailCount + Data(M).Count
					SumFailTime = SumFailTime + Data(M).Count * Data(M).Time
				Else
					NumCensorRows = NumCensorRows + 1
					If TMinCensor > Data(M).Time Then
						TMinCensor = Data(M).Time
					End If
					If TMaxCensor < Data(M).Time Then
						TMaxCensor = Data(M).Time
					End If
					SumCensorCount = SumCensorCount + Data(M).Count
					SumCensorTime = SumCensorTime + Data(M).Count * Data(M).Time
				End If
			End If
		Next M
		If SumFailCount > 0 Then
			FailMean = SumFailTime / SumFailCount
		End If
		If SumCensorCount > 0 Then
			CensorMean = SumCensorTime / SumCensorCount
		End If
		Variance = 0
		H = 1
		VarFail = 0
		CumHazard = 0
		HL = 0
		ZArg = 1 - Weib.ConfidenceAlpha / 2
		ZValue = MathHelper2.NormalQuantile(ZArg)
		For M = 1 To N
			With Group(M)
				.ReverseRank = Count - .Rank
				If .Censor <> 0 Then
					H = H * (1 - .Count / .ReverseRank)
					TValue = .Time - FailMean
					Variance = Variance + (TValue * TValue) * .Count
					' Rows where none remain at risk, or where all at risk fail, get the -1.7E+308
					' sentinel in every interval. H still drops, to 0 in the second case.
					If .ReverseRank <> 0 And .ReverseRank - .Count <> 0 Then
						'--Calculate bounds of survival
						VarFail = VarFail + .Count / (.ReverseRank * (.ReverseRank - .Count))
						' Greenwood variance. Example: 10 at risk with 1 failure give H = 0.9, a
						' term of 1/(10*9) = 0.0111 and SE = 0.9*0.105 = 0.095.
						Ft = Sqrt(Abs(VarFail))
						.SurvivalCL(1).SE = H * Ft
						.SurvivalCL(1).Value = H
						.SurvivalCL(1).Lower = H - ZValue * .SurvivalCL(1).SE
						If .SurvivalCL(1).Lower <= 0 Then
							'--Lower bound of survival can not be less than zero
							.SurvivalCL(1).Lower = 0
						End If
						.SurvivalCL(1).Upper = H + ZValue * .SurvivalCL(1).SE
						If .SurvivalCL(1).Upper > 1 Then
							'--upper bound of survival can not be gt one
							.SurvivalCL(1).Upper = 1.0
						End If
						'---Now calculate all the other confidence interval methods
						.SurvivalCL(2).Value = .SurvivalCL(1).Value
						.SurvivalCL(3).Value = .SurvivalCL(1).Value
						If H > 0 Then
							' Since ln H < 0, WeibFac is at most 1, so H^(1/WeibFac) is the lower
							' bound and H^WeibFac the upper.
							WeibFac = Exp(ZValue * Ft / Log(H))
							If WeibFac <> 0 Then
								.SurvivalCL(2).Lower = .SurvivalCL(2).Value ^ (1 / WeibFac)
							Else
								.SurvivalCL(2).Lower = .SurvivalCL(2).Value ^ (999)
							End If
							.SurvivalCL(2).Upper = .SurvivalCL(2).Value ^ WeibFac
						End If
						'---Arc sin CI
						ZArg = Sqrt(Abs(H))
						ArcValue = MathHelper.ArcSin(ZArg)
						If H < 1 AndAlso H >= 0 Then
							' Arcsine bounds on arcsin(sqrt(H)) are clipped to 0 and
							' 1.570796326794895, where sin^2 reaches 1, then mapped back with
							' sin^2.
							LowerSurvBound2 = ArcValue - (ZValue / 2) * Ft * Sqrt(H / (1 - H))
							UpperSurvBound2 = ArcValue + (ZValue / 2) * Ft * Sqrt(H / (1 - H))
							If LowerSurvBound2 > 0 Then
								.SurvivalCL(3).Lower = LowerSurvBound2
							Else
								.SurvivalCL(3).Lower = 0
							End If
							If UpperSurvBound2 < 1.570796326794895 Then
								.SurvivalCL(3).Upper = UpperSurvBound2
							Else
								.SurvivalCL(3).Upper = 1.570796326794895
							End If
							.SurvivalCL(3).Lower = Sin(.SurvivalCL(3).Lower) ^ 2

							.SurvivalCL(3).Upper = Sin(.SurvivalCL(3).Upper) ^ 2
						End If

						'--Cumulative hazard and its bounds
						CumHazard = CumHazard + .Count / .ReverseRank
						If .ReverseRank > 1 Then
							' The Nelson-Aalen variance term is added only when more than one unit
							' is at risk. Bounds are log-scale, Lambda*exp(±z*SE/Lambda), so they
							' stay positive.
							HL = HL + ((.ReverseRank - .Count) * .Count) / ((.ReverseRank - 1) * .ReverseRank ^ 2)
						End If
						.Hazard(4).Value = CumHazard
						.Hazard(4).SE = Sqrt(Abs(HL))
						.Hazard(4).Lower = CumHazard * Exp(-ZValue * .Hazard(4).SE / CumHazard)
						.Hazard(4).Upper = CumHazard * Exp(ZValue * .Hazard(4).SE / CumHazard)
						.SurvivalCL(4).Value = Exp(-.Hazard(4).Value)
						.SurvivalCL(4).Lower = Exp(-.Hazard(4).Upper)
						.SurvivalCL(4).Upper = Exp(-.Hazard(4).Lower)

						.Hazard(1).Value = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(1).Value)
						' The lower survival bound feeds the upper hazard bound and the other way
						' round.
						.Hazard(1).Upper = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(1).Lower)
						.Hazard(1).Lower = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(1).Upper)

						.Hazard(2).Value = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(2).Value)
						.Hazard(2).Upper = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(2).Lower)
						.Hazard(2).Lower = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(2).Upper)

						.Hazard(3).Value = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(3).Value)
						.Hazard(3).Upper = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(3).Lower)
						.Hazard(3).Lower = KaplanMeierAnalysis.HazardFromSurvival(.SurvivalCL(3).Upper)
						For I = 1 To 4
							' Find max confidence limits for each CI at a given time.
							MathHelper.UpdateLimits(.Hazard(I).Value, Weib.HazardMin, Weib.HazardMax)
							MathHelper.UpdateLimits(.Hazard(I).Lower, Weib.HazardBoundMin, Weib.HazardBoundMax)
							MathHelper.UpdateLimits(.Hazard(I).Upper, Weib.HazardBoundMin, Weib.HazardBoundMax)
						Next I
					Else
						For I = 1 To 4
							.Hazard(I).Value = -1.7E+308
							.Hazard(I).Lower = -1.7E+308
							.Hazard(I).Upper = -1.7E+308
							.SurvivalCL(I).Value = -1.7E+308
							.SurvivalCL(I).Lower = -1.7E+308
							.SurvivalCL(I).Upper = -1.7E+308
						Next I
					End If
				End If
				' Every row, censored or not, is copied back to Data at its SortRow.
				Data(.SortRow) = CType(.Clone, StatisticalRecords.WeibullRowType)
			End With
		Next M
		' Count-weighted sample standard deviation of failure times with n - 1. It stays 0 for
		' fewer than two failed units.
		If SumFailCount > 1 Then
			SigmaFail = Sqrt(Variance / (SumFailCount - 1))
		End If
		' With no rows in the group, Group and the group statistics are left as they were.
		If N > 0 Then
			'Save failure statistics
			ReDim Preserve Group(N)
			Weib.Groups(GroupNum).N = N
			Weib.Groups(GroupNum).SumFailedCount = SumFailCount
			Weib.Groups(GroupNum).SumTotalCount = Count
			Weib.Groups(GroupNum).SumFailedTime = SumFailTime
			Weib.Groups(GroupNum).SigmaFailedTime = SigmaFail
			Weib.Groups(GroupNum).MeanFailedTime = FailMean
			Weib.Groups(GroupNum).TMin = TMin
			Weib.Groups(GroupNum).TMax = TMax
			Weib.Groups(GroupNum).TMaxCensor = TMaxCensor
			Weib.Groups(GroupNum).TMaxFail = TMaxFail
			Weib.Groups(GroupNum).TMinCensor = TMinCensor
			Weib.Groups(GroupNum).TMinFail = TMinFail
			Weib.Groups(GroupNum).SumCensorCount = SumCensorCount
			Weib.Groups(GroupNum).SumCensorTime = SumCensorTime
			Weib.Groups(GroupNum).MeanCensorTime = CensorMean
			Weib.Groups(GroupNum).NumRowsCensor = NumCensorRows
			Weib.Groups(GroupNum).NumRowsFail = NumFailRows
			Weib.Groups(GroupNum).NumRowsTotal = NumFailRows + NumCensorRows
			If Weib.Groups(GroupNum).SumCensorCount = 0 Then
				Weib.Groups(GroupNum).CensorType = StringTable2.GetText(513502)
			ElseIf (Weib.Groups(GroupNum).TMinCensor = Weib.Groups(GroupNum).TMaxCensor And Weib.Groups(GroupNum).TMinCensor >= Weib.Groups(GroupNum).TMaxFail) Then
				Weib.Groups(GroupNum).CensorType = StringTable2.GetText(166492)
			Else
				Weib.Groups(GroupNum).CensorType = StringTable2.GetText(333610)
			End If
		End If
	End Sub

	''' <summary>
	''' Nothing changes when shape is not positive.
	''' </summary>
	Public Sub ComputeWeibullMoments(ByRef W As StatisticalRecords.WeibullParmsType)
		Dim Shape As Double, Scale As Double
		Dim TTemp As Double, Threshold As Double
		Dim G2 As Double, G1 As Double

		Shape = W.Shape.Value 'This is Beta
		Scale = W.Scale.Value 'This is Eta
		Threshold = W.Threshold.Value
		'---mean of group is eta*gamma(1+1/beta)+L
		If Shape > 0 Then
			TTemp = 1 + 1 / (Shape)
			G1 = MathHelper.LogGamma(TTemp)
			' Example: beta = 1 gives threshold + eta.
			W.Mean = Threshold + Scale * Exp(G1)
			'---Calculate group variance
			TTemp = 1 + 2 / (Shape) 'calculate second moment
			G2 = MathHelper.LogGamma(TTemp)
			' G1 and G2 are log-gammas: eta^2 * (Gamma(1+2/beta) - Gamma(1+1/beta)^2); beta = 1
			' gives eta^2.
			W.Variance = Scale * Scale * (Exp(G2) - Exp(2 * G1))
			'---Find mode which if the first derivitive of the pdf with respect to x and set equal to zero
			If Shape > 1 Then
				' Example: beta = 2 and eta = 1 give 0.707 above the threshold. For beta <= 1 the
				' density peaks at the threshold.
				W.Mode = Scale * ((Shape - 1) / Shape) ^ (1 / Shape) + Threshold
			Else : W.Mode = Threshold
			End If
			' Example: beta = 1 and eta = 100 give 69.3 above the threshold.
			W.Median = Threshold + Scale * (Log(2)) ^ (1 / Shape)
		End If
	End Sub

End Module
End Namespace
