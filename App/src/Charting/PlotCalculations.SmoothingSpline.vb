Namespace Charting
	Partial Module PlotCalculations

		''' <summary>
		''' Fits a natural cubic smoothing spline to the n points (x(i), y(i)), i = 1 to n, x strictly
		''' increasing (FitSmoothCurve's averaged points). It minimises the squared residuals plus
		''' lambda times the integral of the squared second derivative, with lambda = 10 ^ (smoothness
		''' - 1) times the cube of the mean spacing, so smoothness 1 follows the data closely and each
		''' step smooths ten times more. On return y holds the fitted values and coefficients(i) the
		''' second derivative at x(i) (0 at both ends), which EvaluateSmoothingSpline reads. workSize
		''' is the size of the work space (at least 2n). fitCode 0 is a fit, 1 too few points;
		''' fitError is 0, or 1 when the band system is singular or the work space too small.
		''' </summary>
		Public Sub ComputeSmoothingSpline(ByVal n As Integer, ByVal x() As Double, ByRef y() As Double, ByRef coefficients() As Double, ByVal smoothness As Integer, ByVal workSize As Integer, ByRef fitCode As Integer, ByRef fitError As Integer)
			fitCode = 0
			fitError = 0
			If n < 3 Then
				fitCode = 1
				Return
			End If
			If workSize < 2 * n Then
				fitError = 1
				Return
			End If
			Dim m As Integer = n - 2
			Dim h(n - 1) As Double
			Dim i As Integer
			For i = 1 To n - 1
				h(i) = x(i + 1) - x(i)
				If h(i) <= 0 Then
					fitError = 1
					Return
				End If
			Next
			Dim lambda As Double = (10.0# ^ (smoothness - 1)) * ((x(n) - x(1)) / (n - 1)) ^ 3

			' The band of R + lambda Q'Q (diagonal a, first and second off-diagonals b and c) and
			' the right side Q'y, for the interior knots k = 1 to m (knot k + 1).
			Dim a(m + 2) As Double, b(m + 2) As Double, c(m + 2) As Double, r(m + 2) As Double
			Dim k As Integer
			For k = 1 To m
				i = k + 1
				Dim qPrev As Double = 1 / h(i - 1)
				Dim qMid As Double = -1 / h(i - 1) - 1 / h(i)
				Dim qNext As Double = 1 / h(i)
				a(k) = (h(i - 1) + h(i)) / 3 + lambda * (qPrev * qPrev + qMid * qMid + qNext * qNext)
				If k < m Then
					Dim qMid2 As Double = -1 / h(i) - 1 / h(i + 1)
					b(k) = h(i) / 6 + lambda * (qMid * (1 / h(i)) + qNext * qMid2)
				End If
				If k < m - 1 Then c(k) = lambda * qNext * (1 / h(i + 1))
				r(k) = (y(i + 1) - y(i)) / h(i) - (y(i) - y(i - 1)) / h(i - 1)
			Next

			' L D L' factorisation of the band, then the two substitutions.
			Dim d(m + 2) As Double, e(m + 2) As Double, f(m + 2) As Double, z(m + 2) As Double
			For k = 1 To m
				d(k) = a(k)
				If k > 1 Then d(k) -= e(k - 1) * e(k - 1) * d(k - 1)
				If k > 2 Then d(k) -= f(k - 2) * f(k - 2) * d(k - 2)
				If d(k) <= 0 Then
					fitError = 1
					Return
				End If
				e(k) = b(k)
				If k > 1 Then e(k) -= e(k - 1) * f(k - 1) * d(k - 1)
				e(k) /= d(k)
				f(k) = c(k) / d(k)
				z(k) = r(k)
				If k > 1 Then z(k) -= e(k - 1) * z(k - 1)
				If k > 2 Then z(k) -= f(k - 2) * z(k - 2)
			Next
			Dim gamma(n + 1) As Double
			For k = m To 1 Step -1
				gamma(k + 1) = z(k) / d(k) - e(k) * gamma(k + 2) - f(k) * gamma(k + 3)
			Next
			gamma(1) = 0
			gamma(n) = 0

			' Fitted values: y - lambda Q gamma.
			Dim fitted(n) As Double
			For i = 1 To n
				Dim qGamma As Double = 0
				If i > 1 Then qGamma += gamma(i - 1) / h(i - 1) - gamma(i) / h(i - 1)
				If i < n Then qGamma += gamma(i + 1) / h(i) - gamma(i) / h(i)
				fitted(i) = y(i) - lambda * qGamma
			Next
			If coefficients Is Nothing OrElse coefficients.Length < n + 1 Then ReDim coefficients(n)
			For i = 1 To n
				y(i) = fitted(i)
				coefficients(i) = gamma(i)
			Next
		End Sub

		''' <summary>
		''' Evaluates the spline ComputeSmoothingSpline fitted (values y, second derivatives
		''' coefficients) at curveX(1 to curvePoints), giving curveY and the slopes curveSlopes.
		''' Points outside x(1) to x(n) take the end cubic. Nothing is evaluated when fitCode is not
		''' 0; fitError is then set to fitCode.
		''' </summary>
		Public Sub EvaluateSmoothingSpline(ByVal fitCode As Integer, ByVal n As Integer, ByVal x() As Double, ByVal y() As Double, ByVal coefficients() As Double, ByVal curvePoints As Integer, ByVal curveX() As Double, ByRef curveY() As Double, ByRef curveSlopes() As Double, ByRef fitError As Integer)
			If fitCode <> 0 Then
				fitError = fitCode
				Return
			End If
			Dim interval As Integer = 1
			For p As Integer = 1 To curvePoints
				Dim t As Double = curveX(p)
				Do While interval < n - 1 AndAlso t > x(interval + 1)
					interval += 1
				Loop
				Do While interval > 1 AndAlso t < x(interval)
					interval -= 1
				Loop
				Dim hi As Double = x(interval + 1) - x(interval)
				Dim wa As Double = (x(interval + 1) - t) / hi
				Dim wb As Double = (t - x(interval)) / hi
				Dim g0 As Double = coefficients(interval), g1 As Double = coefficients(interval + 1)
				curveY(p) = wa * y(interval) + wb * y(interval + 1) + ((wa ^ 3 - wa) * g0 + (wb ^ 3 - wb) * g1) * hi * hi / 6
				curveSlopes(p) = (y(interval + 1) - y(interval)) / hi - (3 * wa * wa - 1) / 6 * hi * g0 + (3 * wb * wb - 1) / 6 * hi * g1
			Next
		End Sub

	End Module
End Namespace
