' Numerical core of curve fitting for a chart. It converts X and Y values to and from fitted
' units, prepares observation arrays and their ranges, and factors and solves packed symmetric
' matrices. It also derives standard errors, correlations and summary statistics, parses a model
' formula into postfix codes, applies single operators of those codes to a value stack, and builds
' fitted values with prediction limits. The value -1.7E+308 marks a missing or undefined number
' throughout: the transforms and stack operators mostly test for it and pass it on instead of
' computing with it, and plot ranges skip it. CholeskyDecompose must factor a packed array before
' CholeskySolve uses it, and both statistics routines call them in that order. ComputePredictions
' reads the t value and variances that the statistics routines store, and ParseFormula emits
' operator codes 1 to 44, the range EvaluateOperator dispatches on.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Module CurveFitMath
	''' <summary>
	''' Solves A x = b in place in vector, where matrix holds the packed lower factor L of A left by
	''' CholeskyDecompose. Element (r,c) with c &lt;= r sits at r(r-1)/2 + c, so row r's diagonal is
	''' at r(r+1)/2. A forward pass solves L y = b, then a backward pass solves L^T x = y. A row
	''' whose mask entry is zero or less gets scale 0 instead of a reciprocal pivot, so its
	''' component comes out 0 and its zeroed diagonal is never divided by. factor returns the last
	''' scale used, and lastIndex must be the packed position of row count's diagonal.
	''' </summary>
	Public Sub CholeskySolve(ByRef count As Integer, ByRef lastIndex As Integer, ByRef factor As Double, ByRef mask() As Double, ByRef matrix() As Double, ByRef vector() As Double)
		'       ************************************************************************************
		'       SOLVE IS USED IN OBTAINING SAS-TYPE NLIN PARAMETER ESTIMATES.
		'       ************************************************************************************
		Dim row As Integer
		Dim prev As Integer
		Dim col As Integer
		Dim idx As Integer
		' Row 1's diagonal is packed at position 1, so the forward pass starts by dividing b(1) by
		' it.
		If (mask(1) > 0.0#) Then
			factor = (1.0# / matrix(1))
		Else
			factor = 0.0#
		End If
		vector(1) = (vector(1) * factor)
		If (count <> 1) Then
			' idx walks the packed rows in storage order. After row r-1 it sits on that row's
			' diagonal, so the inner loop steps through L(r,1) to L(r,r-1) and the step after it
			' lands on L(r,r). For count = 3, row 2 reads position 2 then diagonal 3, and row 3
			' reads 4 and 5 then diagonal 6.
			idx = 1
			For row = 2 To count
				prev = (row - 1)
				' Every 50th row calls AppHelpers.Tick, the same hook PrepareFitData calls during
				' its long loop to keep the application responsive.
				If ((row Mod 50) = 0) Then
					AppHelpers.Tick()
				End If
				For col = 1 To prev
					idx = (idx + 1)
					vector(row) = (vector(row) - (matrix(idx) * vector(col)))
				Next col
				idx = (idx + 1)
				If (mask(row) <= 0.0#) Then
					factor = 0.0#
				Else
					factor = (1.0# / matrix(idx))
				End If
				vector(row) = (vector(row) * factor)
			Next row
			AppHelpers.Tick()
		End If
		' The backward pass begins with the last unknown. y(count) was already divided by
		' L(count,count) in the forward pass and is divided again here, because the last row of
		' L^T holds only that pivot. With count = 1 both divisions use matrix(1).
		If (mask(count) <= 0.0#) Then
			factor = 0.0#
		Else
			factor = (1.0# / matrix(lastIndex))
		End If
		vector(count) = (vector(count) * factor)
		If (count <> 1) Then
			' Column-oriented back substitution: once x(row) is final, its term L(row,col) times
			' x(row) is removed from every earlier component. By the time the loop reaches row =
			' prev + 1, all later rows have been subtracted from vector(prev), so it can be
			' divided by its own pivot.
			For row = count To 2 Step -1
				prev = (row - 1)
				If ((row Mod 50) = 0) Then
					AppHelpers.Tick()
				End If
				' row(row-1) is always even, so CInt is exact. The result is both the packed
				' diagonal of row prev and the offset just before row's first entry, which is why
				' idx + col addresses L(row,col) and matrix(idx) is L(prev,prev).
				idx = CInt(((row * prev) / 2.0#))
				For col = 1 To prev
					vector(col) = (vector(col) - (vector(row) * matrix((idx + col))))
				Next col
				If (mask(prev) <= 0.0#) Then
					factor = 0.0#
				Else
					factor = (1.0# / matrix(idx))
				End If
				vector(prev) = (vector(prev) * factor)
			Next row
		End If
	End Sub

	''' <summary>
	''' Fills entry P_V(index) of funcData with the fitted value at xValue and, when computeLimits
	''' is 1, its lower and upper prediction limits. The model is evaluated in fitted units. For
	''' FuncType 1 the value and limits are converted back with InverseTransform and optionally bias
	''' corrected, while FuncType 2 keeps them as computed. fit.FPT.Yplotmin and YPlotMax are
	''' widened to cover each non-marker value written, so they act as running extremes across calls
	''' and must be seeded before the first. The t value and variances read from group are the ones
	''' ComputeStatistics stores there.
	''' </summary>
	Public Sub ComputePredictions(ByRef index As Integer, ByVal computeLimits As Integer, ByRef xValue As Double, ByRef funcData As CurveFit.FuncDataType, ByRef fit As CurveFit.CFitType, ByRef group As CurveFit.CFGroupType)
		'       ************************************************************************************************************
		'       FORMPV CREATES THE FITTED LINE AND LOWER AND UPPER PREDICTION LIMITS
		'       IN RAW AND TRANSFORMED UNITS. MISSING VALUES ARE DEALT WITH LATER.
		'       ************************************************************************************************************
		Dim pred As CurveFit.PredValueType
		BootstrapModule.ComputeModelValue(xValue, fit.FPT.ModelType, group, pred.Yhat)
		'         EVALUATE THE FIT AT THE X-VALUE.
		Select Case fit.FPT.FuncType
			' Any FuncType other than 1 or 2 leaves the existing Yhat of this entry in place.
			Case 1
				'           TRANSFORM FITTED Y-VALUE BACK TO ORIGINAL UNITS
				funcData.P_V(index).Yhat = InverseTransform(fit.FPT.YTransNo, pred.Yhat)
				' ApplyBiasTransform takes its value ByRef and overwrites it as well as returning
				' it, which does no harm here because the result is assigned back to the same
				' field.
				If (fit.Bias <> 0) Then
					'       COMPUTE UNBIASED ESTIMATOR
					funcData.P_V(index).Yhat = ApplyBiasTransform(fit.FPT.YTransNo, funcData.P_V(index).Yhat, group.Sgm2, group.LogSgm2)
				End If
			Case 2
				funcData.P_V(index).Yhat = pred.Yhat
		End Select
		' Only values that are not the marker widen the running plot range.
		If (funcData.P_V(index).Yhat <> -1.7E+308) Then
			If (funcData.P_V(index).Yhat < fit.FPT.Yplotmin) Then
				fit.FPT.Yplotmin = funcData.P_V(index).Yhat
			End If
			If (funcData.P_V(index).Yhat > fit.FPT.YPlotMax) Then
				fit.FPT.YPlotMax = funcData.P_V(index).Yhat
			End If
		End If
		Dim predError As Double
		Dim confError As Double
		' When limits are not requested, this entry's LCL and UCL keep whatever they held, because
		' the copy into P_V happens only inside this branch.
		If (computeLimits = 1) Then
			If (funcData.P_V(index).Yhat = -1.7E+308) Then
				funcData.LPL = -1.7E+308
				funcData.UPL = -1.7E+308
			Else
				' The limits are built from predError, the second error this call returns, scaled
				' by group.TV.
				BootstrapModule.ComputePredictionError(fit, group, xValue, confError, predError)
				'       YHAT+ OR - TV*SDERR
				If (pred.Yhat = -1.7E+308) Then
					funcData.LPL = -1.7E+308
					funcData.UPL = -1.7E+308
				Else
					' The limits are formed in fitted units first. They are symmetric about Yhat
					' there, but need not stay symmetric after back-transforming.
					pred.UCL = (pred.Yhat + (group.TV * predError))
					pred.LCL = (pred.Yhat - (group.TV * predError))
					If fit.FPT.FuncType = 1 Then
						'NOTE DO NOT BACK-TRANSFORM THE LIMITS FOR FUNCTYPE = 2.
						pred.LCL = InverseTransform(fit.FPT.YTransNo, pred.LCL)
						If fit.Bias <> 0 Then
							pred.LCL = ApplyBiasTransform(fit.FPT.YTransNo, pred.LCL, group.Sgm2, group.LogSgm2)
						End If
						' Back-transforms that decrease, such as InverseTransform code 2 (1/v),
						' reverse the order of the two ends. With Yhat 0.5 and TV times predError
						' 0.1, LCL 0.4 becomes 2.5 and UCL 0.6 becomes about 1.67, and the swap
						' below puts them back in order.
						pred.UCL = InverseTransform(fit.FPT.YTransNo, pred.UCL)
						If fit.Bias <> 0 Then
							pred.UCL = ApplyBiasTransform(fit.FPT.YTransNo, pred.UCL, group.Sgm2, group.LogSgm2)
						End If
						'INTERCHANGE UCL AND LCL IF UCL < LCL NOW.
						If pred.UCL < pred.LCL Then MathHelper.SwapValues(pred.UCL, pred.LCL)
					End If
					' LPL and UPL are single fields on funcData that every call overwrites before
					' they are copied into this entry. Each end widens the plot range only when it
					' is not the marker.
					funcData.LPL = pred.LCL
					funcData.UPL = pred.UCL
					If (funcData.LPL <> -1.7E+308) Then
						If (funcData.LPL < fit.FPT.Yplotmin) Then
							fit.FPT.Yplotmin = funcData.LPL
						End If
						If (funcData.LPL > fit.FPT.YPlotMax) Then
							fit.FPT.YPlotMax = funcData.LPL
						End If
					End If
					If (funcData.UPL <> -1.7E+308) Then
						If (funcData.UPL < fit.FPT.Yplotmin) Then
							fit.FPT.Yplotmin = funcData.UPL
						End If
						If (funcData.UPL > fit.FPT.YPlotMax) Then
							fit.FPT.YPlotMax = funcData.UPL
						End If
					End If
				End If
			End If
			funcData.P_V(index).LCL = funcData.LPL
			funcData.P_V(index).UCL = funcData.UPL
		End If
	End Sub

	''' <summary>
	''' Applies operator code opCode to a 0-based value stack whose live entries are stack(0) to
	''' stack(stackSize-1). Binary operators combine the second entry (left operand) with the top
	''' (right operand), write the result into the second slot and shrink stackSize by one. Unary
	''' functions overwrite the top in place. stackSize must be at least 1, because the top is read
	''' before the code is examined. Codes 1 and 2, the parenthesis codes of ParseFormula's table,
	''' do nothing, and a code with no case leaves the stack unchanged.
	''' </summary>
	Public Sub EvaluateOperator(ByRef opCode As Integer, ByRef stackSize As Integer, ByRef stack() As Double, ByRef errorFlag As Integer)
		'       ***********************************************************************************
		'       EXECUTES OPERATOR opCode ON THE TOP ELEMENTS OF THE VALUE STACK.
		'       ***********************************************************************************
		Dim top As Double
		Dim second As Double
		Dim temp As Double
		Dim topIndex As Integer
		Dim secondIndex As Integer
		'       errorFlag = 1 MEANS THERE IS AN ERROR: TOO FEW ELEMENTS ON THE STACK.
		errorFlag = 0
		topIndex = (stackSize - 1)
		top = stack(topIndex)
		Select Case opCode
			Case 1, 2
			Case 3
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				' In VB a True comparison converts to -1 and False to 0, so Math.Abs makes every
				' comparison result 1 or 0. Comparisons test the raw values, the marker included.
				stack(secondIndex) = Math.Abs(CInt(second = top))
				'       RESET THE STACK POINTER.
				stackSize = topIndex
			Case 4
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				stack(secondIndex) = Math.Abs(CInt(second < top))
				stackSize = topIndex
			Case 5
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				stack(secondIndex) = Math.Abs(CInt(second > top))
				stackSize = topIndex
			Case 6
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				'       ^
				If (second <> -1.7E+308 And top <> -1.7E+308) Then
					' Power rules apply in this order. A zero base gives 0 before the exponent is
					' looked at, so 0^0 is 0. A zero exponent then gives 1. A positive base uses ^
					' unless top times ln(base) exceeds 87. A negative base is allowed only for
					' exponents 1, -1, 2, -2, 3 and -3, which are multiplied out directly. For
					' example (-2)^3 passes 3 ln 2, about 2.08, and gives -8, while (-2)^0.5
					' yields the marker.
					If (second = 0.0#) Then
						stack(secondIndex) = 0.0#
					ElseIf (top = 0.0#) Then
						stack(secondIndex) = 1.0#
					ElseIf (second > 0.0#) Then
						If ((top * Math.Log(second)) <= 87.0#) Then
							stack(secondIndex) = (second ^ top)
						Else
							'       BOUND RESULT SO IT DOESN`T OVERFLOW.
							stack(secondIndex) = -1.7E+308
						End If
					ElseIf (top = 1.0#) Then
						stack(secondIndex) = second
					ElseIf (top = -1.0#) Then
						stack(secondIndex) = (1.0# / second)
					ElseIf (top = 2.0#) Then
						If ((2.0# * Math.Log(Math.Abs(second))) <= 87.0#) Then
							stack(secondIndex) = (second * second)
						Else
							stack(secondIndex) = -1.7E+308
						End If
					ElseIf (top = -2.0#) Then
						' For the negative exponents on a negative base, the only guard is against
						' a zero square or cube before taking the reciprocal.
						temp = (second * second)
						If (temp <> 0.0#) Then
							stack(secondIndex) = (1.0# / temp)
						Else
							stack(secondIndex) = -1.7E+308
						End If
					ElseIf (top = 3.0#) Then
						If ((3.0# * Math.Log(Math.Abs(second))) <= 87.0#) Then
							stack(secondIndex) = (second * second * second)
						Else
							stack(secondIndex) = -1.7E+308
						End If
					ElseIf (top = -3.0#) Then
						temp = (second * second * second)
						If (temp <> 0.0#) Then
							stack(secondIndex) = (1.0# / temp)
						Else
							stack(secondIndex) = -1.7E+308
						End If
					Else
						stack(secondIndex) = -1.7E+308
					End If
				Else
					stack(secondIndex) = -1.7E+308
				End If
				stackSize = topIndex
			Case 7
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				'       *
				If (top <> -1.7E+308 And second <> -1.7E+308) Then
					' Zero operands are answered first, before any logarithm is taken. The sum of
					' the logs of the magnitudes is the log of the product's magnitude, which
					' bounds it without multiplying.
					If (top = 0.0# Or second = 0.0#) Then
						stack(secondIndex) = 0.0#
					ElseIf ((Math.Log(Math.Abs(top)) + Math.Log(Math.Abs(second))) <= 87.0#) Then
						stack(secondIndex) = top * second
					Else
						stack(secondIndex) = -1.7E+308
					End If
				Else
					stack(secondIndex) = -1.7E+308
				End If
				stackSize = topIndex
			Case 8
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				'       /
				If (top <> -1.7E+308 And second <> -1.7E+308 And top <> 0.0#) Then
					If (second = 0.0#) Then
						stack(secondIndex) = 0.0#
					ElseIf ((Math.Log(Math.Abs(second)) - Math.Log(Math.Abs(top))) <= 87.0#) Then
						stack(secondIndex) = second / top
					Else
						'       BOUND RESULT SO IT DOESN`T OVERFLOW.
						stack(secondIndex) = -1.7E+308
					End If
				Else
					stack(secondIndex) = -1.7E+308
				End If
				stackSize = topIndex
			Case 9
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				'       +
				If (top <> -1.7E+308 And second <> -1.7E+308) Then
					stack(secondIndex) = top + second
				Else
					stack(secondIndex) = -1.7E+308
				End If
				stackSize = topIndex
			Case 10
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				'       -
				If (top <> -1.7E+308 And second <> -1.7E+308) Then
					' The entry pushed first is the left operand, so the result is second - top.
					stack(secondIndex) = second - top
				Else
					stack(secondIndex) = -1.7E+308
				End If
				stackSize = topIndex
			Case 11
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				'       DIVIDE 2 OPERANDS AS LONG INTEGERS.
				If (top <> -1.7E+308 And second <> -1.7E+308 And top <> 0.0#) Then
					If (second = 0.0#) Then
						stack(secondIndex) = 0.0#
					ElseIf ((Math.Log(Math.Abs(second)) - Math.Log(Math.Abs(top))) <= 87.0#) Then
						' CLng rounds each operand to the nearest whole number, ties to even,
						' before \ truncates: 7.6 and 2.4 become 8 and 2, giving 4.
						stack(secondIndex) = (CLng(second) \ CLng(top))
					Else
						'       BOUND RESULT SO IT DOESN`T OVERFLOW.
						stack(secondIndex) = -1.7E+308
					End If
				Else
					stack(secondIndex) = -1.7E+308
				End If
				stackSize = topIndex
			Case 12
				'       LOG10; IF LESS THAN OR EQ ZERO RETURN -1.7E+308
				top = stack(topIndex)
				If (top > 0.0#) Then
					' Dividing the natural log by ln 10 gives the base-10 log. The test top > 0
					' also rejects the marker, since the marker is negative.
					stack(topIndex) = (Math.Log(top) / 2.30258509299405)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 13
				'       ABSOLUTE VALUE.
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = Math.Abs(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 14
				'       EXP; IF GREATER THAN 87 RETURN -1.7E+308
				top = stack(topIndex)
				If (top <> -1.7E+308 And top <= 87.0#) Then
					stack(topIndex) = Math.Exp(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 15
				'       SIN
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = Math.Sin(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 16
				'       COS
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = Math.Cos(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 17
				'       TAN
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = Math.Tan(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 18
				'       ATAN
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = Math.Atan(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 19
				'       SQRT
				top = stack(topIndex)
				' Because the marker is negative, the sign tests in SQRT, LN, LOG10 and codes 33
				' and 38 exclude it without a separate marker check.
				If (top >= 0.0#) Then
					stack(topIndex) = Math.Sqrt(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 20
				'       SIGN
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = Math.Sign(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 21
				'       INT
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					' Int rounds toward negative infinity, so -2.5 becomes -3.
					stack(topIndex) = Int(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			' Paired codes such as 22 and 29 run the same comparison. ParseFormula gives both
			' members of each pair precedence 2, with different symbols.
			Case 22, 29
				'        OPERATOR <=
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				stack(secondIndex) = Math.Abs(CInt(second <= top))
				stackSize = topIndex
			Case 23, 30
				'        OPERATOR >=
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				stack(secondIndex) = Math.Abs(CInt(second >= top))
				stackSize = topIndex
			Case 24, 31
				'        OPERATOR <>
				secondIndex = (topIndex - 1)
				If (secondIndex < 0) Then
					errorFlag = 1
					Return
				End If
				second = stack(secondIndex)
				stack(secondIndex) = Math.Abs(CInt(second <> top))
				stackSize = topIndex
			Case 25
				'          ARCSIN
				top = stack(topIndex)
				If (0.0# < top And top < 1.0#) Then
					' The arcsine is computed as atan(x / sqrt(1 - x^2)), which needs |x| < 1. The
					' range tested is 0 < x < 1, so 0 itself and negative inputs yield the marker.
					stack(topIndex) = Math.Atan((top / Math.Sqrt((1.0# - (top * top)))))
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 26, 32
				'        LN
				top = stack(topIndex)
				If (top > 0.0#) Then
					stack(topIndex) = Math.Log(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 27, 41
				'       NORM CDF
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					' The first argument of NormalFunction selects which quantity is returned;
					' codes 43 and 44 pass 5 and 6 in the same way.
					stack(topIndex) = MathHelper.NormalFunction(3, top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 33
				top = stack(topIndex)
				If (top >= 0.0#) Then
					stack(topIndex) = MathHelper.AngularTransform(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 34
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper2.GammaFunction(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 35
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper2.LogNormalFunction(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 36
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper2.NormalQuantile(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 37
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper2.LogNormalDensity(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 38
				top = stack(topIndex)
				If (top > 0.0#) Then
					stack(topIndex) = MathHelper2.LogGamma(top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 39
				'       NORMAL PDF
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper.NormalFunction(1, top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 40
				'       LOG( NORMAL CUMULATIVE DENSITY FUNCTION)
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper.NormalFunction(2, top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 42
				'        LOG( COMPLEMENTARY NORMAL CUMULATIVE DENSITY FUNCTION)
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper.NormalFunction(4, top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 43
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper.NormalFunction(5, top)
				Else
					stack(topIndex) = -1.7E+308
				End If
			Case 44
				top = stack(topIndex)
				If (top <> -1.7E+308) Then
					stack(topIndex) = MathHelper.NormalFunction(6, top)
				Else
					stack(topIndex) = -1.7E+308
				End If
		End Select
	End Sub

	''' <summary>
	''' Reads the X and Y value of each observation row from 1 to NumObs and stores raw and
	''' transformed copies. For polynomial work it also stores powers 2 to MaxPower of transformed X
	''' in powers(power, row). Rows that ConditionChecker.TryAdvance rejects, and missing values,
	''' become the marker so later passes can skip them. The raw and transformed minima and maxima
	''' in parms are gathered only over rows where both transformed values are valid. work1 to work3
	''' are only sized here, and errorCode is 0 unless one of the final checks sets it.
	''' </summary>
	Public Sub PrepareFitData(ByRef parms As CurveFit.FnPlotParmsType, ByRef values() As ValueModule.ValueType, ByRef rowData() As Object, ByRef work1() As Double, ByRef work2() As Double, ByRef powers(,) As Double, ByRef work3() As Double, ByRef xTrans() As Double, ByRef yTrans() As Double, ByRef xRaw() As Double, ByRef yRaw() As Double, ByRef errorCode As Integer)
		'       ************************************************************************************
		'         SUBROUTINE TO BUILD ARRAYS AND EXTREMES FOR WORKING WITH DATA.
		'       ************************************************************************************
		errorCode = 0

		' When no power above 1 is needed, powers gets a minimal (1, 0) shape rather than one
		' column per observation.
		If (parms.MaxPower > 1) Then
			ReDim powers(parms.MaxPower, parms.NumObs)
		Else
			ReDim powers(1, 0)
		End If

		' Each array is re-dimensioned to 0..NumObs and filled from index 1, so any contents the
		' caller passed in are discarded.
		ReDim work1(parms.NumObs)
		ReDim work2(parms.NumObs)
		ReDim work3(parms.NumObs)
		ReDim xTrans(parms.NumObs)
		ReDim yTrans(parms.NumObs)
		ReDim xRaw(parms.NumObs)
		ReDim yRaw(parms.NumObs)

		'      FIND RAW DATA AND TRANS XMIN AND XMAX YMIN AND YMAX. ALSO SET UP
		'       POWERS OF X.
		parms.YRawMin = 1.7E+308
		' Each minimum starts at +1.7E+308 and each maximum at -1.7E+308, so the first valid row
		' replaces both.
		parms.YRawMax = -1.7E+308
		parms.XRawMin = 1.7E+308
		parms.XRawMax = -1.7E+308
		parms.YTranMin = 1.7E+308
		parms.YTranMax = -1.7E+308
		parms.XTranMin = 1.7E+308
		parms.XTranMax = -1.7E+308

		Dim validCount As Integer = 0
		Dim readStatus As Integer

		Dim row As Integer
		For row = 1 To parms.NumObs
			'        KEEP THE APPLICATION RESPONSIVE OCCASIONALLY.
			If (row Mod 100 = 0) Then AppHelpers.Tick()
			If (ConditionChecker.TryAdvance(row)) Then
				' ApplyRowValues fills values(1) for X and values(2) for Y, each with a missing
				' flag and a column number into rowData.
				ExportHelpers.ApplyRowValues(row, 2, values, rowData, readStatus)
				If (values(1).IsMissing = False) Then
					xRaw(row) = CDbl(rowData(values(1).VarNo))
					xTrans(row) = ForwardTransform(parms.XTransNo, xRaw(row))
					' Powers are built by repeated multiplication: with xTrans 2 and MaxPower 3,
					' powers(2,row) = 4 and powers(3,row) = 8. Rows with missing X keep the zeros
					' left by ReDim.
					If (parms.MaxPower > 1) Then
						Dim product As Double
						product = xTrans(row)
						For power As Integer = 2 To parms.MaxPower
							product = (product * xTrans(row))
							powers(power, row) = product
						Next
					End If
				Else
					xRaw(row) = -1.7E+308
					xTrans(row) = -1.7E+308
				End If
				If (values(2).IsMissing = False) Then
					yRaw(row) = CDbl(rowData(values(2).VarNo))
					yTrans(row) = ForwardTransform(parms.YTransNo, yRaw(row))
				Else
					yRaw(row) = -1.7E+308
					yTrans(row) = -1.7E+308
				End If
				' A row counts only when both transformed values are valid. A row whose raw value
				' its transform rejects, for example ln of 0, is therefore left out of every
				' range.
				If (yTrans(row) <> -1.7E+308) Then
					If (xTrans(row) <> -1.7E+308) Then
						validCount = (validCount + 1)
						'Descriptive Stats
						If (yRaw(row) < parms.YRawMin) Then
							parms.YRawMin = yRaw(row)
						End If
						If (yRaw(row) > parms.YRawMax) Then
							parms.YRawMax = yRaw(row)
						End If
						If (xRaw(row) < parms.XRawMin) Then
							parms.XRawMin = xRaw(row)
						End If
						If (xRaw(row) > parms.XRawMax) Then
							parms.XRawMax = xRaw(row)
						End If

						'Plot limits
						If (yTrans(row) < parms.YTranMin) Then
							parms.YTranMin = yTrans(row)
						End If
						If (yTrans(row) > parms.YTranMax) Then
							parms.YTranMax = yTrans(row)
						End If
						If (xTrans(row) < parms.XTranMin) Then
							parms.XTranMin = xTrans(row)
						End If
						If (xTrans(row) > parms.XTranMax) Then
							parms.XTranMax = xTrans(row)
						End If
					End If
				End If
			Else
				yRaw(row) = -1.7E+308
				yTrans(row) = -1.7E+308
				xRaw(row) = -1.7E+308
				xTrans(row) = -1.7E+308
			End If
		Next row
		' The checks below run in order, so the code depends on how many valid rows exist. With
		' one valid row the X range is empty and code 49 is set. With none, the extremes are still
		' +1.7E+308 and -1.7E+308, both equality tests fail, and only the count test sets 51. Code
		' 50 means X varies but all valid Y values transform to one value.
		AppHelpers.Tick()

		'       CHECK FOR ERRORS.
		If (parms.XTranMax = parms.XTranMin) Then
			errorCode = 49
			Return
		End If

		If (parms.YTranMax = parms.YTranMin) Then
			errorCode = 50
			Return
		End If

		If (validCount = 0) Then
			errorCode = 51
			Return
		End If

	End Sub

	''' <summary>
	''' Turns fit.FPT.Model into postfix form in group.U.Post and NumPost. It also records the named
	''' parameters it uses in group's name, bound and start arrays and in NumParms. The text is
	''' rewritten by successive substitutions, then scanned into typed tokens: types 1, 2 and 4 are
	''' operands, and type 3 is an operator or function code. The tokens are then reordered by
	''' precedence. On a problem, group.U.FormError gets a message and the routine stops with Post
	''' still freshly sized; an unbalanced stack during reordering raises error 244 instead.
	''' </summary>
	Public Sub ParseFormula(ByRef fit As CurveFit.CFitType, ByRef group As CurveFit.CFGroupType)
		'       ******************************************************************************
		'       PARSEFORM PARSES THE USER SPECIFIED MODEL FORMULA AND SETS UP ITS
		'       POSTFIX FORM FOR FURTHER PROCESSING.
		'       ******************************************************************************
		Dim caretCount As Integer
		Dim closeCount As Integer
		group.U.FormStr = fit.FPT.Model
		' M = 500 sizes the postfix, value, token and operator-stack arrays alike, so it caps how
		' many tokens a formula may produce.
		group.U.M = 500
		ReDim group.U.Post(group.U.M)
		ReDim group.U.Value(group.U.M)

		Dim tokens() As CurveFit.CFParmType
		ReDim tokens(group.U.M)

		Dim opStack() As CurveFit.CFParmType
		ReDim opStack(group.U.M)

		' Operator codes 1 to 44 index ops from 1, leaving ops(0) unused. Tokens and the postfix
		' store these same codes.
		Dim numOps As Integer = 44
		Dim ops() As CurveFit.FormulaOperator
		ReDim ops(numOps)
		Dim n As Integer
		For n = 1 To numOps
			With ops(n)
				Select Case n
					Case 1
						' Precedence drives the reordering below: 99 and 98 belong to the opening
						' codes 1 and 28, 1 to the closing code 2 and 2 to the comparisons. Codes
						' 9 and 10 get 3, code 11 gets 5, codes 7 and 8 get 6, code 6 gets 8, and
						' the functions get 9.
						.Precedence = 99
						.Symbol = StringTable2.GetText(37187)
					Case 2
						.Precedence = 1
						.Symbol = StringTable2.GetText(36886)
					Case 3
						.Precedence = 2
						.Symbol = StringTable2.GetText(180058)
					Case 4
						.Precedence = 2
						.Symbol = StringTable2.GetText(180016)
					Case 5
						.Precedence = 2
						.Symbol = StringTable2.GetText(180519)
					Case 6
						.Precedence = 8
						.Symbol = StringTable2.GetText(180183)
					Case 7
						.Precedence = 6
						.Symbol = StringTable2.GetText(181313)
					Case 8
						.Precedence = 6
						.Symbol = StringTable2.GetText(175667)
					Case 9
						.Precedence = 3
						.Symbol = StringTable2.GetText(181242)
					Case 10
						.Precedence = 3
						.Symbol = StringTable2.GetText(171998)
					Case 11
						.Precedence = 5
						.Symbol = StringTable2.GetText(148695)
					Case 12
						.Precedence = 9
						.Symbol = StringTable2.GetText(825994)
					Case 13
						.Precedence = 9
						.Symbol = StringTable2.GetText(826001)
					Case 14
						.Precedence = 9
						.Symbol = StringTable2.GetText(826018)
					Case 15
						.Precedence = 9
						.Symbol = StringTable2.GetText(826025)
					Case 16
						.Precedence = 9
						.Symbol = StringTable2.GetText(826032)
					Case 17
						.Precedence = 9
						.Symbol = StringTable2.GetText(826039)
					Case 18
						.Precedence = 9
						.Symbol = StringTable2.GetText(826046)
					Case 19
						.Precedence = 9
						.Symbol = StringTable2.GetText(826053)
					Case 20
						.Precedence = 9
						.Symbol = StringTable2.GetText(826060)
					Case 21
						.Precedence = 9
						.Symbol = StringTable2.GetText(826067)
					Case 22
						.Precedence = 2
						.Symbol = StringTable2.GetText(185432)
					Case 23
						.Precedence = 2
						.Symbol = StringTable2.GetText(185437)
					Case 24
						.Precedence = 2
						.Symbol = StringTable2.GetText(185442)
					Case 25
						.Precedence = 9
						.Symbol = StringTable2.GetText(826074)
					Case 26
						.Precedence = 9
						.Symbol = StringTable2.GetText(826081)
					Case 27
						.Precedence = 9
						.Symbol = StringTable2.GetText(826088)
					Case 28
						.Precedence = 98
						.Symbol = StringTable2.GetText(37146)
					Case 29
						.Precedence = 2
						.Symbol = StringTable2.GetText(523268)
					Case 30
						.Precedence = 2
						.Symbol = StringTable2.GetText(523276)
					Case 31
						.Precedence = 2
						.Symbol = StringTable2.GetText(523281)
					Case 32
						.Precedence = 9
						.Symbol = StringTable2.GetText(826095)
					Case 33
						.Precedence = 9
						.Symbol = StringTable2.GetText(826100)
					Case 34
						.Precedence = 9
						.Symbol = StringTable2.GetText(826117)
					Case 35
						.Precedence = 9
						.Symbol = StringTable2.GetText(826134)
					Case 36
						.Precedence = 9
						.Symbol = StringTable2.GetText(826151)
					Case 37
						.Precedence = 9
						.Symbol = StringTable2.GetText(826166)
					Case 38
						.Precedence = 9
						.Symbol = StringTable2.GetText(826173)
					Case 39
						.Precedence = 9
						.Symbol = StringTable2.GetText(826190)
					Case 40
						.Precedence = 9
						.Symbol = StringTable2.GetText(826199)
					Case 41
						.Precedence = 9
						.Symbol = StringTable2.GetText(826208)
					Case 42
						.Precedence = 9
						.Symbol = StringTable2.GetText(826217)
					Case 43
						.Precedence = 9
						.Symbol = StringTable2.GetText(826230)
					Case 44
						.Precedence = 9
						.Symbol = StringTable2.GetText(826243)
				End Select
				' SymbolLength feeds the longest-first replacement of function names further down.
				.SymbolLength = Len(.Symbol)
			End With
		Next n

		' This test comes before FormError is cleared, so an early return keeps whatever FormError
		' already held.
		If (group.U.FormStr <= StringTable2.GetText(50052)) Then Return

		group.U.FormError = ""
		group.U.NumFormVars = 0

		If Left(group.U.FormStr, 1) = StringTable2.GetText(171998) Then
			group.U.FormStr = StringTable2.GetText(5584) + group.U.FormStr
		End If

		If InStr(group.U.FormStr, StringTable2.GetText(826256)) > 0 Then
			group.U.FormError = ReportSettings.Messages(591)
			Exit Sub
		End If

		group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, StringTable2.GetText(50052), "")

		group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, StringTable2.GetText(524517), StringTable2.GetText(524522))
		group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, StringTable2.GetText(171998), StringTable2.GetText(524534))
		group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, StringTable2.GetText(524534), StringTable2.GetText(524539))
		'  THE PARENTHESES MUST PAIR UP.
		FormatHelpers.CountOccurrences(group.U.FormStr, StringTable2.GetText(37187), n)
		' n now holds the count of operator 1's symbol. Only the two totals are compared here, not
		' their order.
		FormatHelpers.CountOccurrences(group.U.FormStr, StringTable2.GetText(36886), closeCount)
		If (n <> closeCount) Then
			group.U.FormError = ReportSettings.Messages(586)
			Exit Sub
		End If
		' The parameter marker is refused in the formula as entered, so after parameter
		' substitution below, every marker in the text comes from a parameter name.
		If (InStr(group.U.FormStr, StringTable2.GetText(512915)) > 0) Then
			group.U.FormError = ReportSettings.Messages(587)
			Exit Sub
		End If

		'   LOOP THROUGH THE FUNCTION NAMES BY DECREASING LENGTH,
		'   SEARCH FOR EACH OCCURRENCE IN THE FORMULA AND REPLACE IT BY ITS CODE
		'   *************************************************************
		Dim pattern As String
		Dim replacement As String
		Dim width As Integer
		' Function names are replaced longest first, from 8 characters down to 2, so a short name
		' contained in a longer one cannot break the longer name's occurrences first. A name
		' matches only when operator 1's symbol follows it directly. It then becomes the function
		' marker, its code formatted by a table pattern, and that symbol again. The scan below
		' reads exactly three characters after the marker as the code.
		For width = 8 To 2 Step -1
			For n = 1 To numOps
				Select Case n
					' These codes are the parenthesis, arithmetic and comparison operators, which
					' the scan matches by their symbols instead.
					Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 22, 23, 24, 29, 30, 31
					Case Else
						With ops(n)
							If (.SymbolLength = width) Then
								pattern = (.Symbol + StringTable2.GetText(37187))
								If (InStr(group.U.FormStr, pattern) > 0) Then
									replacement = StringTable2.GetText(521985) + Format(n, StringTable2.GetText(505297)) + StringTable2.GetText(37187)
									group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, pattern, replacement)
								End If
							End If
						End With
				End Select
			Next n
		Next width
		group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, StringTable2.GetText(522965), StringTable2.GetText(521985))
		'    UNARY MINUS RESUBSTITUTE.

		Dim unaryPattern As String
		Dim unaryReplacement As String
		unaryPattern = StringTable2.GetText(413408)
		If (InStr(group.U.FormStr, unaryPattern) > 0) Then
			unaryReplacement = StringTable2.GetText(826261)
			group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, unaryPattern, unaryReplacement)
		End If

		'    REPLACE PARAMETER NAME(S) WITH THEIR ASSOCIATED NUMBERS
		Dim parmCount As Integer
		parmCount = 0
		' Only the ten fit.Bound entries are scanned. Each named entry found in the formula gets
		' the next number, so numbering follows Bound order with unused entries skipped: if entry
		' 1 is absent and entry 2 is present, entry 2 becomes parameter 1. Its bounds and start
		' value are copied to that slot, Beta starts at the start value and FBnd is set to 1. Its
		' name in the text is then replaced by the marker followed by the number.
		For n = 1 To 10
			With fit.Bound(n)
				If (Len(.Parm) > 0) Then
					If (InStr(group.U.FormStr, .Parm) > 0) Then
						parmCount = (parmCount + 1)
						group.FBnd(parmCount) = 1.0#
						group.BName(parmCount) = .Parm
						group.LBnd(parmCount) = .Lower
						group.UBnd(parmCount) = .Upper
						group.SVFlag(parmCount) = .StartFlag
						group.SV(parmCount) = .Start
						group.Beta(parmCount) = .Start
						unaryReplacement = (StringTable2.GetText(512915) + Trim(CStr(parmCount)))
						group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, .Parm, unaryReplacement)
					End If
				End If
			End With
		Next n

		group.NumParms = parmCount
		group.U.FormStr = FormatHelpers.ReplaceAllOccurrences(0, group.U.FormStr, StringTable2.GetText(522996), StringTable2.GetText(523011))
		'   ANY LETTER LEFT BESIDES E IS NOT ALLOWED.
		For n = 65 To 90
			' Chr codes 65 to 90 are A to Z; 69, which is E, is skipped.
			If n <> 69 Then
				If (InStr(group.U.FormStr, Chr(n)) > 0) Then
					group.U.FormError = StringTable2.GetText(826266) & Chr(n) & StringTable2.GetText(826315) & fit.FPT.Model & StringTable2.GetText(826344)
					Exit Sub
				End If
			End If
		Next n

		group.U.FormStr = UCase(group.U.FormStr)
		Dim strLen As Integer
		strLen = Len(group.U.FormStr)
		'     INITIALIZE TO PARSE FORMULA.
		Dim tokenIdx As Integer
		tokenIdx = 0
		Dim pos As Integer
		pos = 1
		Dim operatorChars As String
		Dim operatorTail As String
		' operatorChars includes ReportSettings.Separator, so which character starts a type 2
		' token depends on the current settings.
		operatorChars = ReportSettings.Separator + StringTable2.GetText(523021)
		operatorTail = StringTable2.GetText(171998) + ReportSettings.Separator + StringTable2.GetText(826397)
		Dim token As String
		Dim nextChar As String
		Dim formLen As Integer
		Dim found As Integer
		' pos indexes the 1-based string, and each branch advances it past the characters it
		' consumed. The loop also stops as soon as any branch sets FormError.
		Do While pos <= strLen And group.U.FormError = ""
			token = Mid(group.U.FormStr, pos, 1)
			' A function marker is followed by a three-character code, so four characters are
			' consumed and the code becomes a type 3 token.
			If (token = StringTable2.GetText(521985)) Then
				'     FUNCTION CODE
				token = Mid(group.U.FormStr, (pos + 1), 3)
				tokenIdx = (tokenIdx + 1)
				tokens(tokenIdx).Type = 3
				tokens(tokenIdx).Value = MathHelper.ParseIntegerPart(token)
				pos = (pos + 4)
			ElseIf (token = StringTable2.GetText(498776)) Then
				' A type 1 token absorbs the following characters that belong to a table set, but
				' it always carries the value 1; none of the absorbed text is kept.
				nextChar = Mid(group.U.FormStr, (pos + 1), 1)
				Do While InStr(StringTable2.GetText(826422), nextChar) > 0 And pos <= strLen
					pos = (pos + 1)
					token = (token + nextChar)
					nextChar = Mid(group.U.FormStr, (pos + 1), 1)
				Loop
				pos = (pos + 1)
				tokenIdx = (tokenIdx + 1)
				tokens(tokenIdx).Type = 1
				tokens(tokenIdx).Value = 1.0#
			ElseIf (token = StringTable2.GetText(512915)) Then
				'     PARAMETER NUMBER
				formLen = Len(group.U.FormStr)
				nextChar = Mid(group.U.FormStr, (pos + 1), 1)
				' The text after the parameter marker is collected, and a run containing a second
				' marker is rejected. The marker is then stripped and the rest is parsed as the
				' parameter number of a type 4 token.
				Do While InStr(StringTable2.GetText(826445), nextChar) > 0 And formLen >= pos
					token = (token + nextChar)
					pos = (pos + 1)
					nextChar = Mid(group.U.FormStr, (pos + 1), 1)
				Loop
				pos = (pos + 1)
				FormatHelpers.CountOccurrences(token, StringTable2.GetText(512915), caretCount)

				If (caretCount > 1) Then
					group.U.FormError = StringTable2.GetText(826468)
					Exit Sub
				End If

				tokenIdx = (tokenIdx + 1)
				tokens(tokenIdx).Type = 4
				FormatHelpers.RemoveOccurrences(token, StringTable2.GetText(512915))
				tokens(tokenIdx).Value = MathHelper.ParseIntegerPart(token)
			ElseIf (InStr(operatorChars, token) > 0) Then
				'     OPERATORS
				formLen = Len(group.U.FormStr)
				nextChar = Mid(group.U.FormStr, (pos + 1), 1)
				' The run begins with one of operatorChars and continues over operatorTail
				' characters; when the next character is one particular table character, the
				' character after it is taken as well. The result is a type 2 token holding the
				' parsed value, or the marker when the run is only the separator.
				Do While InStr(operatorTail, nextChar) > 0 And formLen >= pos
					token = (token + nextChar)
					pos = (pos + 1)
					If (nextChar = StringTable2.GetText(276859)) Then
						token = (token + Mid(group.U.FormStr, (pos + 1), 1))
						pos = (pos + 1)
					End If
					nextChar = Mid(group.U.FormStr, (pos + 1), 1)
				Loop
				pos = (pos + 1)
				tokenIdx = (tokenIdx + 1)
				tokens(tokenIdx).Type = 2
				If (token = ReportSettings.Separator) Then
					tokens(tokenIdx).Value = -1.7E+308
				Else
					tokens(tokenIdx).Value = MathHelper.ParseIntegerPart(token)
				End If
			ElseIf (InStr(StringTable2.GetText(522970), token) > 0) Then
				If (token <> StringTable2.GetText(36886)) Then
					nextChar = Mid(group.U.FormStr, (pos + 1), 1)
					' Unless it is the closing code's symbol, an operator symbol grows by each
					' following character equal to the symbol of code 3, 5 or 4, so two-character
					' symbols are matched whole. A single character followed by itself is
					' rejected.
					Do While nextChar = StringTable2.GetText(180058) Or nextChar = StringTable2.GetText(180519) Or nextChar = StringTable2.GetText(180016)
						If (token = nextChar) Then
							group.U.FormError = StringTable2.GetText(826650) & nextChar & StringTable2.GetText(523263)
							Exit Sub
						End If
						token = (token + nextChar)
						pos = (pos + 1)
						nextChar = Mid(group.U.FormStr, (pos + 1), 1)
					Loop
				End If
				pos = (pos + 1)
				tokenIdx = (tokenIdx + 1)
				tokens(tokenIdx).Type = 3
				'GET THE OPERATOR NUMBER
				found = 0
				' The finished symbol must equal a symbol in ops exactly, and the first match
				' supplies its code.
				For n = 1 To numOps
					If ops(n).Symbol = token Then
						tokens(tokenIdx).Value = n
						found = 1
						Exit For
					End If
				Next n
				If (found = 0) Then
					group.U.FormError = StringTable2.GetText(826669) + token + StringTable2.GetText(826700)
					Exit Sub
				End If
			Else
				group.U.FormError = StringTable2.GetText(724524) + token
				Exit Sub
			End If
		Loop

		'    WE HAVE FINISHED THE PARSE
		Dim numTokens As Integer
10300:	numTokens = tokenIdx

		'       *************************************************************************************************
		'       CONVERTS INFIX -> POSTFIX.
		'       THIS ROUTINE IMPLEMENTS THE "SHUNTING YARD" ALGORITHM DUE TO DIJKSTRA.
		'       *************************************************************************************************

		If (group.U.FormError <> "") Then Exit Sub

		Dim postIdx As Integer
		Dim stackTop As Integer
		Dim below As Integer
		Dim precedence As Integer
		Dim topEntry As CurveFit.CFParmType
		tokenIdx = 1              '        MAIN POINTER
		postIdx = 1               '        POINTER INTO POSTFIX ARRAY
		stackTop = 1              '        POINTER INTO STACK ARRAY

		' stackTop is the next free slot of opStack, starting at 1, so the current top operator is
		' opStack(stackTop - 1). Operands of types 1, 2 and 4 go straight to the output.
		For tokenIdx = 1 To numTokens
			Select Case tokens(tokenIdx).Type
				Case 1, 2, 4
					group.U.Post(postIdx).Type = tokens(tokenIdx).Type
					group.U.Post(postIdx).Value = tokens(tokenIdx).Value
					postIdx = (postIdx + 1)
				Case 3 'OPERATOR
					If tokens(tokenIdx).Value = 1.0# Then
						'ITS A LEFT PARENTHESIS, SIMPLY PLACE ON STACK
						opStack(stackTop) = CType(tokens(tokenIdx).Clone(), CurveFit.CFParmType)
						stackTop = stackTop + 1
					ElseIf tokens(tokenIdx).Value = 2.0# Then
						'      RIGHT PARENTHESIS: POP OPERATORS UNTIL THE MATCHING LEFT ONE
						stackTop = (stackTop - 1)
						If (stackTop < 0) Then
							'CODE 244 CORRUPT FUNCTION
							Error 244
						End If
						' stackTop was just stepped back onto the top entry. The loop outputs
						' entries until it reaches code 1 or 28, then leaves stackTop on that
						' opener, so the opener counts as popped and the next push overwrites it.
						' The closing code itself is never stored.
						Do While opStack(stackTop).Value <> 1.0# And opStack(stackTop).Value <> 28.0#
							group.U.Post(postIdx).Type = 3
							group.U.Post(postIdx).Value = opStack(stackTop).Value
							postIdx = (postIdx + 1)
							stackTop = (stackTop - 1)
							If (stackTop < 0) Then
								Error 244
							End If
						Loop
					Else
						'     POP OFF ALL OPERATIONS WITH A HIGHER OR EQUAL PRECEDENCE
						below = (stackTop - 1)
						If (below < 1) Then below = 1
						topEntry = CType(opStack(below).Clone(), CurveFit.CFParmType)
						precedence = ops(CInt(tokens(tokenIdx).Value)).Precedence
						' below is the current top. Equal or higher precedence pops, so a chain of
						' one operator groups from the left: a - b - c becomes a b - c -. Openers
						' 1 and 28 stop the popping, and stackTop > 1 stops it at an empty stack.
						' Function codes, with precedence 9, are pushed like operators and leave
						' when an operator of no higher precedence arrives, or at the end.
						Do While ops(CInt(topEntry.Value)).Precedence >= precedence And stackTop > 1 And topEntry.Value <> 2.0# And topEntry.Value <> 1.0# And topEntry.Value <> 28.0#
							group.U.Post(postIdx).Type = 3
							group.U.Post(postIdx).Value = topEntry.Value
							postIdx = (postIdx + 1)
							stackTop = (stackTop - 1)
							If (stackTop < 0) Then
								Error 244
							End If
							topEntry = CType(opStack(stackTop).Clone(), CurveFit.CFParmType)
							below = (stackTop - 1)
							If (below < 1) Then below = 1
							topEntry = CType(opStack(below).Clone(), CurveFit.CFParmType)
						Loop
						opStack(stackTop) = CType(tokens(tokenIdx).Clone(), CurveFit.CFParmType)
						stackTop = stackTop + 1
					End If
				Case Else
			End Select
		Next tokenIdx

		'    FINISHED TRAVERSING THE FORMULA, CLEAR REMAINING ENTRIES ON STACK
		Do While stackTop > 0
			stackTop = stackTop - 1
			group.U.Post(postIdx).Type = 3
			group.U.Post(postIdx).Value = opStack(stackTop).Value
			postIdx = (postIdx + 1)
		Loop
120000:	group.U.NumPost = (postIdx - 2)
		' NumPost was set to postIdx - 2 on the line above. postIdx sits one past the last entry
		' written, and the last entry drained comes from opStack slot 0, which pushes never fill
		' because they start at 1. Trimming Post to NumPost drops that entry.
		ReDim Preserve group.U.Post(group.U.NumPost)

	End Sub

	''' <summary>
	''' Replaces the packed symmetric matrix, laid out as in CholeskySolve, with its lower Cholesky
	''' factor L, column by column. Each entry (row,col) first loses the dot product of the finished
	''' parts of rows row and col. The whole column, diagonal included, is then multiplied by 1/sqrt
	''' of the updated diagonal, which turns the diagonal into its own square root. Example with
	''' packed [4, 2, 5]: column 1 scales by 1/2 to [2, 1]; column 2 gets 5 - 1*1 = 4, scaled by 1/2
	''' to 2, so L = [2; 1 2].
	''' </summary>
	Public Sub CholeskyDecompose(ByRef count As Integer, ByRef failed As Integer, ByRef factor As Double, ByRef mask() As Double, ByRef matrix() As Double)
		'       ************************************************************************************
		'       FACTORS THE PACKED SYMMETRIC MATRIX IN PLACE (CHOLESKY DECOMPOSITION).
		'       failed = 1 WHEN THE MATRIX IS NOT POSITIVE DEFINITE.
		'       ************************************************************************************
		Dim row As Integer
		Dim col As Integer
		Dim prev As Integer
		Dim idx As Integer
		Dim diag As Integer
		For col = 1 To count
			diag = CInt(((col * (col + 1)) / 2.0#))
			If (col > 1) Then
				For row = col To count
					idx = CInt((((row * (row - 1)) / 2.0#) + col))
					factor = matrix(idx)
					prev = (col - 1)
					' matrix(idx - l) and matrix(diag - l) walk leftwards along rows row and col
					' from column col - 1 down to 1. For row = col they are the same entries,
					' which gives the sum of squares.
					For l As Integer = 1 To prev
						factor = (factor - (matrix((idx - l)) * matrix((diag - l))))
					Next
					matrix(idx) = factor
				Next row
			End If
			' A masked column, with a mask entry of zero or less, is zeroed including its
			' diagonal, so it drops out of the factor and CholeskySolve scales it to 0. A
			' non-positive pivot in an unmasked column sets failed and stops at once, leaving
			' later columns unfactored. failed is never cleared here, so callers reset it first.
			If (mask(col) <= 0.0#) Then
				factor = 0.0#
				matrix(diag) = 0.0#
			ElseIf (matrix(diag) > 0.0#) Then
				factor = (1.0# / Math.Sqrt(matrix(diag)))
			Else
				failed = 1
				Exit For
			End If
			For row = col To count
				idx = CInt((((row * (row - 1)) / 2.0#) + col))
				matrix(idx) = (matrix(idx) * factor)
			Next
		Next col
	End Sub

	''' <summary>
	''' Adjusts a back-transformed value for transform transNo using the error variance sigma2, or
	''' logSigma2 for transform 4, which ComputeStatistics sets to exp(Sgm2/2) for that transform.
	''' value is ByRef and is overwritten as well as returned, and codes other than 2 to 5 return it
	''' unchanged. Worked numbers: transform 2 with value 2 and sigma2 0.1 gives 2 * (1 + 0.2) =
	''' 2.4, and transform 5 gives 2.1.
	''' </summary>
	Public Function ApplyBiasTransform(ByRef transNo As Integer, ByRef value As Double, ByRef sigma2 As Double, ByRef logSigma2 As Double) As Double
		'       ***********************************************************************************************************
		'       GIVES THE UNBIASED ESTIMATOR OF A BACK-TRANSFORMED VALUE
		'       FOR TRANSFORMATION transNo.
		'       ************************************************************************************************************
		Select Case transNo
			Case 2
				value = (value * (1.0# + (value * sigma2)))
			Case 3
				' A zero input gives the marker, because the first step takes its reciprocal.
				If (value <> 0.0#) Then
					value = (1.0# / value)
					value = (1.0# / (value + sigma2) * (1.0# + (2.0# * sigma2 * (sigma2 + (2.0# * value))) / ((value + sigma2) ^ 2.0#)))
				Else
					value = -1.7E+308
				End If
			Case 4
				value = (value * logSigma2)
			Case 5
				value = (value + sigma2)
			Case 6
		End Select
		ApplyBiasTransform = value
	End Function

	''' <summary>
	''' Turns the typed bounds for one axis into numeric plot limits: axis 0 handles XminIn and
	''' XMaxIn, and any other value handles the Y pair. A non-empty entry is parsed with
	''' MathHelper.ParseIntegerPart and its flag is set to 1; an empty one clears the flag and
	''' leaves the old limit. For FuncType 2 the limits go through ForwardTransform unless the
	''' transform is 6. A marker result sets FormError and returns before the remaining bound is
	''' handled.
	''' </summary>
	Public Sub ValidatePlotLimits(ByRef axis As Integer, ByRef parms As CurveFit.FnPlotParmsType)
		'       ************************************************************************************************
		'       GETPLOTLIMITS TAKES USER ENTERED X,Y MIN AND MAX AND CHANGES THEM TO TRANSFORMED
		'       UNITS FOR NONLINEAR MODELS. ALSO CHECKS THEIR VALUES.
		'       ************************************************************************************************
		parms.FormError = ""
		'    HERE IF axis IS ZERO CONCERN IS FOR XMIN AND XMAX, OTHERWISE
		'    WITH YMIN AND YMAX.
		If (axis = 0) Then
			If (Len(parms.XminIn) > 0) Then
				parms.Xplotmin = MathHelper.ParseIntegerPart(parms.XminIn)
				'If parms.FuncType = 2 (NonLinear Model) transform the plot limits.
				If parms.FuncType = 2 Then
					'If this is the interval choice do not transform
					If parms.XTransNo <> 6 Then
						parms.Xplotmin = ForwardTransform(parms.XTransNo, parms.Xplotmin)
						If parms.Xplotmin = -1.7E+308 Then
							parms.FormError = StringTable2.GetText(826741)
							Exit Sub
						End If
					End If

				End If
				parms.Xminflag = 1
			Else
				parms.Xminflag = 0
			End If
			If (Len(parms.XMaxIn) > 0) Then
				parms.Xplotmax = MathHelper.ParseIntegerPart(parms.XMaxIn)
				'If parms.FuncType = 2 (NonLinear Model) transform the plot limits.
				If parms.FuncType = 2 Then
					'If this is the interval choice do not transform
					If parms.XTransNo <> 6 Then
						parms.Xplotmax = ForwardTransform(parms.XTransNo, parms.Xplotmax)
						If parms.Xplotmax = -1.7E+308 Then
							parms.FormError = StringTable2.GetText(826800)
							Exit Sub
						End If
					End If
				End If
				parms.Xmaxflag = 1
			Else
				parms.Xmaxflag = 0
			End If
			' Min and max are swapped together with their flags when out of order, which also
			' handles order-reversing transforms: with transform 2 (1/x), entries 2 and 10 become
			' 0.5 and 0.1 and are swapped back. If only one bound was entered, it is compared with
			' whatever the other limit already held.
			If (parms.Xplotmin > parms.Xplotmax) Then
				MathHelper.SwapValues(parms.Xplotmin, parms.Xplotmax)
				MathHelper.SwapFlags(parms.Xmaxflag, parms.Xminflag)
			End If
		Else
			'axis > 0 MEANS Y AXIS
			If (Len(parms.YminIn) > 0) Then
				parms.Yplotmin = MathHelper.ParseIntegerPart(parms.YminIn)
				'If parms.FuncType = 2 (NonLinear Model) transform the plot limits,
				'  unless this is the interval choice.
				If (parms.YTransNo <> 6 AndAlso parms.FuncType = 2) Then
					parms.Yplotmin = ForwardTransform(parms.YTransNo, parms.Yplotmin)
					If parms.Yplotmin = -1.7E+308 Then
						parms.FormError = StringTable2.GetText(826859)
						Exit Sub
					End If

				End If
				parms.Yminflag = 1
			Else
				parms.Yminflag = 0
			End If
			If (Len(parms.YMaxIn) > 0) Then
				parms.YPlotMax = MathHelper.ParseIntegerPart(parms.YMaxIn)
				'If parms.FuncType = 2 (NonLinear Model) transform the plot limits,
				'  unless this is the interval choice.
				If (parms.YTransNo <> 6 AndAlso parms.FuncType = 2) Then
					parms.YPlotMax = ForwardTransform(parms.YTransNo, parms.YPlotMax)
					If parms.YPlotMax = -1.7E+308 Then
						parms.FormError = StringTable2.GetText(826918)
						Exit Sub
					End If

				End If
				parms.Ymaxflag = 1
			Else
				parms.Ymaxflag = 0
			End If
			If (parms.Yplotmin > parms.YPlotMax) Then
				MathHelper.SwapValues(parms.Yplotmin, parms.YPlotMax)
				MathHelper.SwapFlags(parms.Ymaxflag, parms.Yminflag)
			End If
		End If
	End Sub

	''' <summary>
	''' Undoes ForwardTransform for the same code. Code 1 undoes 1/v^2 with 1/sqrt(v), 2 is its own
	''' inverse and 3 undoes 1/sqrt(v) with 1/v^2. Code 4 exponentiates, 5 squares and 7 takes the
	''' non-negative root. For example ForwardTransform 3 maps 4 to 0.5, and InverseTransform 3 maps
	''' 0.5 back to 4. The marker passes straight through, and an input outside a code's domain
	''' yields the marker.
	''' </summary>
	Public Function InverseTransform(ByRef transNo As Integer, ByRef value As Double) As Double
		'       ****************************************************************************************************
		'       CALCULATES THE ORIGINAL VALUE FOR A TRANSFORMED VARIABLE
		'       ****************************************************************************************************
		If (value = -1.7E+308) Then
			InverseTransform = -1.7E+308
			Exit Function
		End If
		Dim result As Double
		Select Case transNo
			Case 1
				If (value > 0.0#) Then
					result = (1.0# / Math.Sqrt(value))
				Else
					result = -1.7E+308
				End If
			Case 2
				If (value <> 0.0#) Then
					result = (1.0# / value)
				Else
					result = -1.7E+308
				End If
			Case 3
				result = (value * value)
				If (result <> 0.0#) Then
					result = (1.0# / result)
				Else
					'-1.7E+308 marks a boundary violation so that it will be
					'filtered out of the plotting of the curves later
					result = -1.7E+308
				End If
			Case 4
				' exp is computed only for inputs below 400; larger ones return the marker.
				If (value < 400.0#) Then
					result = Math.Exp(value)
				Else
					result = -1.7E+308
				End If
			Case 5
				result = (value * value)
			Case 6
				result = value
			Case 7
				If (value >= 0.0#) Then
					result = Math.Sqrt(value)
				Else
					result = -1.7E+308
				End If
			Case Else
				result = value
		End Select
		InverseTransform = result
	End Function

	''' <summary>
	''' Derives the fit statistics in group from the packed lower-triangle matrix in group.Jcb and
	''' the sums gathered during fitting. Jcb is expanded into the full symmetric CorrInv and copied
	''' into SSCP. SSCP is factored by CholeskyDecompose and solved against each unit vector, which
	''' yields one column of the inverse per parameter. The inverse's diagonal times Sigma2 gives
	''' each squared standard error, and its entries divided by the two standard errors give Corr.
	''' MSError, SSReg, R2, TV and SdErr follow from the error and total sums of squares and SumCnt.
	''' </summary>
	Public Sub ComputeStatistics(ByRef fit As CurveFit.CFitType, ByRef group As CurveFit.CFGroupType)
		'       **************************************************************************
		'       FINDRESULTS COMPUTES THE CORRELATION AND THE COVARIANCE AND STDERR
		'       AND MSERROR, MSREG, R2 AND T VALUE OF THE MODEL.
		'       USES SUBROUTINES SOLVE AND INVERT.
		'       **************************************************************************
		Dim probability As Double
		Dim determinant As Double
		Dim dfError As Double
		Dim row As Integer
		Dim k As Integer
		Dim factor As Double
		Dim product As Double
		Dim tValue As Double
		'***** INVERT SSCP MATRIX FOR VARIANCE AND COVARIANCE AND STD ERRORS
		group.Corr = New Double(group.NumParms, group.NumParms) {}
		group.CorrInv = New Double(group.NumParms, group.NumParms) {}

		'****FILL INVERSE MATRIX CORRINV()
		k = 0
		Dim col As Integer
		For row = 1 To group.NumParms
			For col = 1 To row
				k = (k + 1)
				' k walks the packed lower triangle row by row, so Jcb(k) is element (row, col)
				' with k = row(row-1)/2 + col.
				group.CorrInv(col, row) = group.Jcb(k)
				group.CorrInv(row, col) = group.Jcb(k)
			Next col
		Next row
		' Only the first NM entries are copied, and NM is also passed to CholeskySolve as the last
		' diagonal's position. It must therefore equal NumParms(NumParms+1)/2 for the whole factor
		' to be used.
		For row = 1 To group.NM
			group.SSCP(row) = group.Jcb(row)
		Next row
		AppHelpers.Tick()
		' Sigma2's divisor is SumCnt - NumParms + NumParmsNM. When that divisor would be zero or
		' negative, Sigma2 = -1, LogSgm2 = 1 and StdErr = -9999 mark that no variance exists, and
		' the matrix steps are skipped.
		If (group.SumCnt <= (group.NumParms - group.NumParmsNM)) Then
			group.Sigma2 = -1.0#
			group.Sgm2 = 0.0#
			group.LogSgm2 = 1.0#
			For row = 1 To group.NumParms
				group.StdErr(row) = -9999.0#
			Next row
		Else
			group.Sigma2 = (group.SumSquares / (group.SumCnt - group.NumParms + group.NumParmsNM))
			group.Sgm2 = group.Sigma2
			' LogSgm2 is recomputed only for transform 4; for other transforms it keeps its
			' earlier value.
			If (fit.FPT.YTransNo = 4) Then
				'       COMPUTE THE LOGNORMAL SIGMA2
				group.LogSgm2 = Math.Exp(group.Sgm2 / 2.0#)
			End If
			group.CantCompute = 0
			CholeskyDecompose(group.NumParms, group.CantCompute, factor, group.FBnd, group.SSCP)
			' A failed factorisation sets every StdErr to 0 and skips both the correlations and
			' the inversion of CorrInv.
			If (group.CantCompute <> 0) Then
				For row = 1 To group.NumParms
					group.StdErr(row) = 0.0#
				Next row
			Else
				' Solving with the unit vector e_k (T zeroed, T(k) = 1) leaves column k of the
				' inverse in T, so T(k) is its kth diagonal element: with T(k) = 0.25 and Sigma2 =
				' 4, StdErr(k) = sqrt(1) = 1. A zero product of standard errors is replaced by 1
				' to avoid dividing by zero. Masked parameters, whose T entries are 0, therefore
				' get correlation 0.
				For k = 1 To group.NumParms
					For row = 1 To group.NumParms
						group.T(row) = 0.0#
					Next row
					group.T(k) = 1.0#
					CholeskySolve(group.NumParms, group.NM, factor, group.FBnd, group.SSCP, group.T)
					group.StdErr(k) = Math.Sqrt(group.T(k) * Math.Abs(group.Sigma2))
					For row = 1 To k
						product = (group.StdErr(k) * group.StdErr(row))
						If (product = 0.0#) Then
							product = 1.0#
						End If
						group.Corr(k, row) = ((Math.Abs(group.Sigma2) * group.T(row)) / product)
						group.Corr(row, k) = group.Corr(k, row)
					Next row
				Next k
				' Gauss-Jordan inversion runs on CorrInv, which still holds the unfactored copy of
				' Jcb rather than the Cholesky factor.
				MatrixPrinter.InvertGaussJordan(group.CorrInv, group.NumParms, determinant, group.Azero)
			End If
		End If
		' MSError divides by SumCnt - NumParms, without the NumParmsNM term used for Sigma2, and
		' is held at 0 or above.
		If ((group.SumCnt - group.NumParms) > 0.0#) Then
			group.MSError = (group.SSError / (group.SumCnt - group.NumParms))
			If (group.MSError <= 0.0#) Then
				group.MSError = 0.0#
			End If
		Else
			group.MSError = 0.0#
		End If
		group.SSReg = (group.SSCTotal - group.SSError)
		If (group.SSReg < 0.0#) Then
			group.SSReg = 0.0#
		End If
		' R2 is set only when the total sum of squares is positive; otherwise it keeps its earlier
		' value.
		If (group.SSCTotal > 0.0#) Then
			group.R2 = (group.SSReg / group.SSCTotal)
		End If
		group.Warning1 = ""
		dfError = (group.SumCnt - group.NumParms)
		If (dfError < 0.0#) Then
			dfError = 0.0#
			group.R2 = 0.0#
			group.SSReg = 0.0#
		End If
		' TV is the two-sided t quantile: Alpha 0.05 asks InverseT for probability 0.975 with
		' dfError degrees of freedom. With no error degrees of freedom TV and SdErr are 0, which
		' makes ComputePredictions' limits collapse onto Yhat.
		If (dfError > 0.0#) Then
			probability = (1.0# - (group.Alpha / 2.0#))
			tValue = MathHelper2.InverseT(probability, dfError)
			group.TV = tValue
			group.SdErr = Math.Sqrt(group.MSError)
		Else
			group.TV = 0.0#
			group.SdErr = 0.0#
		End If
	End Sub

	''' <summary>
	''' Performs the same computation as ComputeStatistics, but reads counts and sums from parms and
	''' works on caller arrays. jacobian is the packed input, sscp receives its copy and is factored
	''' in place, mask selects the active parameters and stdErr receives the errors. work is the
	''' solve vector and, like stdErr, is indexed from 1 to NumParms. corr and corrInv are
	''' re-dimensioned here, so their earlier contents are lost.
	''' </summary>
	Public Sub ComputeStatisticsArrays(ByRef parms As CurveFit.FnPlotParmsType, ByRef corr(,) As Double, ByRef corrInv(,) As Double, ByRef jacobian() As Double, ByRef stdErr() As Double, ByRef mask() As Double, ByRef sscp() As Double, ByRef work() As Double)
		'       **************************************************************************
		'       FINDRESULTS COMPUTES THE CORRELATION AND THE COVARIANCE AND STDERR
		'       AND MSERROR, MSREG, R2 AND T VALUE OF THE MODEL.
		'       USES SUBROUTINES SOLVE AND INVERT.
		'       **************************************************************************
		ReDim corr(parms.NumParms, parms.NumParms)
		ReDim corrInv(parms.NumParms, parms.NumParms)

		Dim probability As Double
		Dim determinant As Double
		Dim dfError As Double
		Dim col As Integer
		Dim row As Integer
		Dim factor As Double
		Dim product As Double
		Dim tValue As Double
		'***** INVERT SSCP MATRIX FOR VARIANCE AND COVARIANCE AND STD ERRORS
		'****FILL INVERSE MATRIX CORRINV()
		Dim k As Integer = 0

		For row = 1 To parms.NumParms
			For col = 1 To row
				k = (k + 1)
				corrInv(col, row) = jacobian(k)
				corrInv(row, col) = jacobian(k)
			Next col
		Next row
		For row = 1 To parms.NM
			sscp(row) = jacobian(row)
		Next row
		AppHelpers.Tick()
		If (parms.NumNmObs <= (parms.NumParms - parms.NumParmsNotMasked)) Then
			parms.Sigma2 = -1.0#
			parms.Sgm2 = 0.0#
			parms.LogSgm2 = 1.0#

			For row = 1 To parms.NumParms
				stdErr(row) = -9999.0#
			Next
		Else
			' NumNmObs and NumParmsNotMasked take the roles that SumCnt and NumParmsNM have in
			' ComputeStatistics.
			parms.Sigma2 = (parms.SumSquares) / (parms.NumNmObs - parms.NumParms + parms.NumParmsNotMasked)
			parms.Sgm2 = parms.Sigma2
			If (parms.YTransNo = 4) Then
				'COMPUTE THE LOGNORMAL SIGMA2
				parms.LogSgm2 = System.Math.Exp(parms.Sgm2 / 2.0#)
			End If

			parms.CantCompute = 0
			CholeskyDecompose(parms.NumParms, parms.CantCompute, factor, mask, sscp)
			If (parms.CantCompute <> 0) Then
				For row = 1 To parms.NumParms
					stdErr(row) = 0.0#
				Next row
			Else
				For k = 1 To parms.NumParms
					For row = 1 To parms.NumParms
						work(row) = 0.0#
					Next row
					work(k) = 1.0#

					CholeskySolve(parms.NumParms, parms.NM, factor, mask, sscp, work)
					stdErr(k) = System.Math.Sqrt(work(k) * Math.Abs(parms.Sigma2))

					For row = 1 To k
						product = (stdErr(k) * stdErr(row))
						If (product = 0.0#) Then
							product = 1.0#
						End If
						corr(k, row) = ((Math.Abs(parms.Sigma2) * work(row)) / product)
						corr(row, k) = corr(k, row)
					Next row
				Next k

				MatrixPrinter.InvertGaussJordan(corrInv, parms.NumParms, determinant, parms.Azero)
			End If
		End If
		If ((parms.NumNmObs - parms.NumParms) > 0) Then
			parms.MSError = (parms.SSError / (parms.NumNmObs - parms.NumParms))
			If (parms.MSError <= 0.0#) Then
				parms.MSError = 0.0#
			End If
		Else
			parms.MSError = 0.0#
		End If
		parms.SSReg = (parms.CtotalSS - parms.SSError)
		If (parms.SSReg < 0.0#) Then
			parms.SSReg = 0.0#
		End If
		parms.R2 = (parms.SSReg / parms.CtotalSS)
		parms.Warning1 = ""
		dfError = (parms.NumNmObs - parms.NumParms)
		If (dfError < 0.0#) Then
			dfError = 0.0#
			parms.R2 = 0.0#
			parms.SSReg = 0.0#
		End If
		If (dfError > 0.0#) Then
			probability = (1.0# - (parms.Alpha / 2.0#))
			tValue = MathHelper2.InverseT(probability, dfError)
			parms.TV = tValue
			parms.SdErr = Math.Sqrt(parms.MSError)
		Else
			parms.TV = 0.0#
			parms.SdErr = 0.0#
		End If
	End Sub

	''' <summary>
	''' Takes a raw X or Y value to fitted units; PrepareFitData applies it to each observation and
	''' ValidatePlotLimits to typed limits. The marker passes through unchanged. An input outside a
	''' code's domain becomes the marker: zero for codes 1 and 2, values of zero or less for 3 and
	''' 4, and negative values for 5.
	''' </summary>
	Public Function ForwardTransform(ByRef transNo As Integer, ByRef value As Double) As Double
		'       ***********************************************************************************************
		'       APPLIES TRANSFORMATION transNo TO value:
		'       1 = Y^-2, 2 = 1/Y, 3 = Y^-.5, 4 = LN(Y), 5 = SQRT(Y), 7 = Y^2,
		'       ANY OTHER LEAVES THE VALUE UNCHANGED.
		'       ***********************************************************************************************
		If (value = -1.7E+308) Then
			ForwardTransform = -1.7E+308
			Exit Function
		End If
		Dim result As Double
		Select Case transNo
			Case 1
				result = (value * value)
				If (result <> 0.0#) Then
					result = (1.0# / result)
				Else
					result = -1.7E+308
				End If
			Case 2
				result = value
				If (result <> 0.0#) Then
					result = (1.0# / result)
				Else
					result = -1.7E+308
				End If
			Case 3
				If (value > 0.0#) Then
					result = (1.0# / Math.Sqrt(value))
				Else
					result = -1.7E+308
				End If
			Case 4
				If (value > 0.0#) Then
					result = Math.Log(value)
				Else
					result = -1.7E+308
				End If
			Case 5
				If (value >= 0.0#) Then
					result = Math.Sqrt(value)
				Else
					result = -1.7E+308
				End If
			Case 7
				' Squaring is defined for every input, so code 7 has no marker case.
				result = value * value
			Case Else
				result = value
		End Select
		ForwardTransform = result
	End Function
End Module
End Namespace
