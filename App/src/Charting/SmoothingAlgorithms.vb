Namespace Charting
	Friend Module SmoothingAlgorithms

		'===============================================================================
		'Divides the given data into sections of npart observations and computes the
		'average at either end.  These averages are used to compute the trend line and
		'the seasonal factors of the detrended data.
		'
		'PARAMETERS
		'   itype:  (integer, input)
		'           When zero, the differences from the trend are used.  When one, the
		'           relative differences are used and the factors are normalized.
		'   n:      (integer, input)
		'           Number of observations to be analyzed.
		'   npart:  (integer, input)
		'           Number of observations in each section (the season length).
		'   level, prevLevel:  (double, output)
		'           The intercept of the trend line.
		'   trend, cs:  (double, output)
		'           The common slope of the trend line.
		'   ff:     (double(), output, dimensioned npart)
		'           The seasonal factors.
		'   a:      (double(), input, dimensioned n)
		'           The observations.
		'===============================================================================
		Public Sub InitializeHoltWintersState(ByRef itype As Integer, ByRef n As Integer, ByRef npart As Integer, ByRef alpha As Double, ByRef beta As Double, ByRef gamma As Double, ByRef level As Double, ByRef prevLevel As Double, ByRef trend As Double, ByRef cs As Double, ByRef ff As Double(), ByRef a As Double())

			Dim ain, iain, ipart, mt, nspnp1 As Integer
			Dim aai() As Double
			Dim c() As Double
			Dim npp As Integer()
			Dim avpart, dn0, dn1, n1 As Double

			ReDim c(CInt(n / npart + 4.0#))
			ReDim npp(CInt(n / npart + 4.0#))

			ipart = 0
			ain = npart
			dn0 = 0.0#
			dn1 = 0.0#

			'Form the averages from both the beginning and end.
			For iain = 1 To npart
				dn0 = dn0 + a(iain)
				dn1 = dn1 + a(n - iain + 1)
			Next
			dn0 = dn0 / npart
			dn1 = dn1 / npart

			For iain = 1 To n
				'For a given part of observations, c(i) is the part mean.
				ain = ain + 1
				' ain starts at npart so the first observation opens section 1 at position 1.
				If ain > npart Then
					ain = 1
					ipart = ipart + 1
				End If
				c(ipart) = c(ipart) + a(iain)
				npp(ipart) = npp(ipart) + 1
			Next

			'Compute the part average mean.
			mt = ipart
			For ipart = 1 To mt
				If npp(ipart) > 0 Then
					c(ipart) = c(ipart) / npp(ipart)
				End If
			Next

			nspnp1 = n - npart
			'Compute the slope of the trend line based on the averages of
			'the beginning and the end of the data.

			cs = (dn1 - dn0) / nspnp1
			trend = cs
			' This is the trend value half a step before the first observation, e.g. npart=4 puts
			' dn0 at t=2.5 and this at t=0.5, two slopes lower.
			prevLevel = dn0 - npart * cs / 2.0#
			level = prevLevel

			'The data may now be detrended by using either the difference or
			'the relative difference of the data from the trended data.
			ReDim aai(n)
			ReDim ff(npart)
			ReDim npp(npart)
			ipart = 0
			ain = npart
			For iain = 1 To n
				ain = ain + 1
				If ain > npart Then
					ain = 1
					ipart = ipart + 1
				End If

				' Trend value at position ain of the section, centred on the section mean, e.g.
				' npart=4 and ain=1 gives c(ipart)-1.5*cs.
				avpart = c(ipart) - ((npart + 1) / 2.0# - ain) * cs

				If itype = 0 Then
					aai(iain) = a(iain) - avpart
				Else
					If avpart <> 0.0# Then
						aai(iain) = a(iain) / avpart
					End If
				End If
				' aai is zero when avpart is zero, so that observation pulls its factor toward
				' zero.
				ff(ain) = ff(ain) + aai(iain)
				npp(ain) = npp(ain) + 1
			Next
			n1 = 0.0#
			ain = 1
			Do While ain <= npart
				If npp(ain) > 0 Then
					ff(ain) = ff(ain) / npp(ain)
					n1 = n1 + ff(ain)
				End If
				ain = ain + 1
			Loop

			If itype = 1 Then
				' Scales the factors to average one, e.g. npart=4 and a factor sum of 3.8
				' multiplies each by 4/3.8.
				If n1 <> 0.0# Then
					n1 = npart / n1
					ain = 1
					Do While ain <= npart
						ff(ain) = ff(ain) * n1
						ain = ain + 1
					Loop
				End If
			End If
		End Sub

		'==============================================================================
		'Computes the average forecast error of a smoothing model for the given
		'parameters.  Returns 1.7E+308 if a parameter is outside [0, 1].
		'==============================================================================
		Public Function ComputeModelError(ByRef nParams As Integer, ByRef period As Integer, ByRef errorType As Integer, ByRef par As Double(), ByRef count As Integer, ByRef y As Double()) As Double
			Dim nid, ix2, isave, i2, itest As Integer
			Dim sum, sd, t, yhat0, yhat1 As Double
			Dim alpha, beta, gamma As Double
			Dim transx, pctErr As Double
			Dim seasonal() As Double

			ReDim seasonal(0)
			' A negative period selects multiplicative seasons and a positive one additive
			' seasons; its magnitude is the season length.
			If period < 0 Then
				nid = 1
			Else
				nid = 0
			End If
			ix2 = Math.Abs(period)
			alpha = par(1)
			beta = par(2)
			If nParams > 2 Then
				gamma = par(3)
			End If
			'Always find out if model is invalid.
			For itest = 1 To nParams
				If par(itest) < 0.0# Or par(itest) > 1.0# Then
					' The huge value makes the simplex reject any vertex outside the unit box
					' instead of clamping it.
					ComputeModelError = 1.7E+308
					Exit Function
				End If
			Next

			sum = 0.0#
			' Any other nParams leaves sum at zero, so the result is 0.
			Select Case nParams
				Case 2
					t = y(count - 1)
					sd = y(count - 1) - y(count)
					' Runs the recursion backwards from the end to obtain a starting level and
					' slope; the slope is negated afterwards because the forward pass runs the
					' other way in time.
					For i2 = count To 1 Step -1
						yhat0 = alpha * y(i2) + (1.0# - alpha) * (t + sd)
						yhat1 = beta * (yhat0 - t) + (1.0# - beta) * sd
						t = yhat0
						sd = yhat1
					Next
					sd = -sd
					For i2 = 1 To count - 1
						yhat0 = alpha * y(i2) + (1.0# - alpha) * (t + sd)
						yhat1 = beta * (yhat0 - t) + (1.0# - beta) * sd
						t = yhat0
						sd = yhat1

						transx = y(i2 + 1) - (yhat0 + yhat1)
						Select Case errorType
							Case 1
								sum += transx * transx
							Case 2
								sum += Math.Abs(transx)
							Case Else
								' A zero observation contributes no percentage error.
								If y(i2 + 1) = 0.0# Then
									pctErr = 0.0#
								Else
									pctErr = Math.Abs(100.0# * transx / y(i2 + 1))
								End If

								sum += pctErr
						End Select
					Next
				Case 3

					' yhat0 receives the level, t the previous level, yhat1 and sd the slope, and
					' seasonal is resized to ix2 factors.
					Call InitializeHoltWintersState(nid, count, ix2, alpha, beta, gamma, yhat0, t, yhat1, sd, seasonal, y)
					If nid = 0 Then
						transx = y(1) - (yhat0 + yhat1 + seasonal(1))
					Else
						transx = y(1) - (yhat0 + yhat1) * seasonal(1)
					End If
					Select Case errorType
						Case 1
							sum += transx * transx
						Case 2
							sum += Math.Abs(transx)
						Case Else
							If y(1) = 0.0# Then
								pctErr = 0.0#
							Else
								pctErr = Math.Abs(100.0# * transx / y(1))
							End If

							sum += pctErr
					End Select
					For i2 = 1 To count - 1
						' itest indexes the season of y(i2) and isave that of y(i2+1), e.g. ix2=4
						' and i2=4 give 4 and 1.
						itest = ((i2 - 1) Mod ix2) + 1
						isave = (i2 Mod ix2) + 1
						If nid = 0 Then
							yhat0 = alpha * (y(i2) - seasonal(itest)) + (1.0# - alpha) * (t + sd)
							yhat1 = beta * (yhat0 - t) + (1.0# - beta) * sd
							seasonal(itest) = gamma * (y(i2) - yhat0) + (1.0# - gamma) * seasonal(itest)
							t = yhat0
							sd = yhat1

							transx = y(i2 + 1) - (yhat0 + yhat1 + seasonal(isave))

						Else
							' A zero factor leaves yhat0 at its previous value rather than
							' dividing by zero.
							If seasonal(itest) <> 0.0# Then
								yhat0 = alpha * (y(i2) / seasonal(itest)) + _
								  (1.0# - alpha) * (t + sd)
							End If
							yhat1 = beta * (yhat0 - t) + (1.0# - beta) * sd
							seasonal(itest) = gamma * (y(i2) / yhat0) + _
							  (1.0# - gamma) * seasonal(itest)
							t = yhat0
							sd = yhat1
							transx = y(i2 + 1) - (yhat0 + yhat1) * seasonal(isave)
						End If


						Select Case errorType
							Case 1
								sum += transx * transx
							Case 2
								sum = sum + Math.Abs(transx)
							Case Else
								If y(i2 + 1) = 0.0# Then
									pctErr = 0.0#
								Else
									pctErr = Math.Abs(100.0# * transx / y(i2 + 1))
								End If

								sum = sum + pctErr
						End Select
					Next


			End Select

			ComputeModelError = sum / count
		End Function

		'==============================================================================
		'Downhill simplex search for the smoothing parameters that minimize the
		'model error.
		'==============================================================================
		Public Sub MinimizeWithSimplex(ByRef ndim As Integer, ByRef period As Integer, ByRef iter As Integer, ByRef errorType As Integer, ByRef count As Integer, ByRef data As Double(), ByRef alpha As Double, ByRef beta As Double, ByRef gamma As Double)
			Dim ftol As Double
			Dim i, j, ihi, ilo, inhi, itmax As Integer
			Dim mpts As Integer = ndim + 1
			Dim p(,) As Double
			Dim psum() As Double
			Dim pt() As Double
			Dim y() As Double
			Dim rtol, sum, swap, ysave, ytry As Double

			ReDim psum(ndim)
			ReDim p(mpts, ndim)
			ReDim pt(ndim)
			ReDim y(mpts)
			ftol = 0.000000001
			itmax = 1000

			Select Case ndim
				Case 1
					' Starting simplex: row 1 plus rows with one parameter moved, e.g. ndim=2
					' gives (0,1), (0,0) and (1,0).
					p(2, 1) = 0.5
				Case 2
					p(1, 2) = 1.0#
					p(3, 1) = 1.0#
				Case 3
					p(1, 3) = 0.1
					p(3, 1) = 0.5
					p(4, 2) = 0.5
			End Select

			For i = 1 To mpts
				For j = 1 To ndim
					pt(j) = p(i, j)
				Next
				Select Case ndim
					Case 2
						y(i) = ComputeModelError(ndim, period, errorType, pt, count, data)
					Case 3
						y(i) = ComputeModelError(ndim, period, errorType, pt, count, data)
				End Select
			Next

			iter = 0
			Do
				For j = 1 To ndim
					sum = 0.0#
					For i = 1 To mpts
						sum += p(i, j)
					Next
					psum(j) = sum
				Next
				Do
					ilo = 1
					If y(1) > y(2) Then
						ihi = 1
						inhi = 2
					Else
						ihi = 2
						inhi = 1
					End If
					For i = 1 To mpts
						If y(i) <= y(ilo) Then
							ilo = i
						End If
						If y(i) > y(ihi) Then
							inhi = ihi
							ihi = i
						ElseIf y(i) > y(inhi) AndAlso i <> ihi Then
							inhi = i
						End If
					Next
					rtol = 2.0# * Math.Abs(y(ihi) - y(ilo)) / (Math.Abs(y(ihi)) + Math.Abs(y(ilo)))
					' Converged: the best vertex is moved to row 1 so the parameters are read from
					' there.
					If rtol < ftol Then
						swap = y(1)
						y(1) = y(ilo)
						y(ilo) = swap
						For j = 1 To ndim
							swap = p(1, j)
							p(1, j) = p(ilo, j)
							p(ilo, j) = swap
						Next
						alpha = p(1, 1)
						If ndim >= 2 Then
							beta = p(1, 2)
						End If
						If ndim >= 3 Then
							gamma = p(1, 3)
						End If
						Exit Sub
					End If
					If iter >= itmax Then
						alpha = p(ilo, 1)
						If ndim >= 2 Then
							beta = p(ilo, 2)
						End If
						If ndim >= 3 Then
							gamma = p(ilo, 3)
						End If
						Exit Sub
					End If
					' Counts a reflection plus a second evaluation up front; the decrement below
					' takes one back when only the reflection was used.
					iter = iter + 2
					ytry = EvaluateSimplexPoint(p, y, psum, ndim, period, ihi, -1.0#, errorType, count, data)
					If ytry <= y(ilo) Then
						ytry = EvaluateSimplexPoint(p, y, psum, ndim, period, ihi, 2.0#, errorType, count, data)
					ElseIf ytry >= y(inhi) Then
						ysave = y(ihi)
						ytry = EvaluateSimplexPoint(p, y, psum, ndim, period, ihi, 0.5, errorType, count, data)
						' Contraction failed, so every vertex is pulled halfway toward the best
						' one, costing ndim evaluations; leaving the inner loop rebuilds psum.
						If ytry >= ysave Then
							For i = 1 To mpts
								If i <> ilo Then
									For j = 1 To ndim
										psum(j) = 0.5 * (p(i, j) + p(ilo, j))
										p(i, j) = psum(j)
									Next
									y(i) = ComputeModelError(ndim, period, errorType, psum, count, data)
								End If
							Next
							iter = iter + ndim
							Exit Do
						End If
					Else
						iter = iter - 1
					End If
				Loop
			Loop
		End Sub

		'==============================================================================
		'Extrapolates through the face of the simplex opposite the high point by
		'the factor fac and replaces the high point if the new point is better.
		'==============================================================================
		Public Function EvaluateSimplexPoint(ByRef p As Double(,), ByRef y As Double(), ByRef psum As Double(), ByRef ndim As Integer, ByRef period As Integer, ByRef ihi As Integer, ByRef fac As Double, ByRef errorType As Integer, ByRef count As Integer, ByRef data As Double()) As Double
			Dim j As Integer
			Dim ptry() As Double
			Dim fac1, fac2, ytry As Double
			ReDim ptry(ndim)
			' With fac1 and fac2 the new point is (1-fac)*centroid of the other vertices +
			' fac*high point, so fac=-1 reflects, 2 expands and 0.5 contracts.
			fac1 = (1.0# - fac) / ndim
			fac2 = fac1 - fac
			For j = 1 To ndim
				ptry(j) = psum(j) * fac1 - p(ihi, j) * fac2
			Next
			ytry = ComputeModelError(ndim, period, errorType, ptry, count, data)
			If ytry < y(ihi) Then
				y(ihi) = ytry
				For j = 1 To ndim
					' Keeps psum current so the caller needs no full recompute after a
					' replacement.
					psum(j) = psum(j) - p(ihi, j) + ptry(j)
					p(ihi, j) = ptry(j)
				Next
			End If
			EvaluateSimplexPoint = ytry
		End Function

		'==============================================================================
		'One-dimensional minimization of the smoothing error by golden section and
		'parabolic interpolation.
		'==============================================================================
		Public Sub BrentMinimize(ByRef method As Integer, ByRef count As Integer, ByRef errorType As Integer, ByRef data As Double(), ByRef ax As Double, ByRef bx As Double, ByRef cx As Double, ByRef xmin As Double, ByRef fmin As Double)
			Dim iter, itmax As Integer
			Dim a, b, d, e, etemp, fu, fv, fw, fx, p, q, r, u, v, w, x, xm As Double
			Dim cgold, tol, tol1, tol2, zeps As Double

			d = 0.0#
			itmax = 100

			' This is 1 minus the reciprocal of the golden ratio, the fraction of the larger
			' segment taken by a golden-section step.
			cgold = 0.381966      'Golden ratio
			zeps = 0.0000000001   'Protects against a minimum of exactly zero.
			tol = 0.0000000000001 'Fractional tolerance for convergence.
			' ax and cx must bracket a minimum, and bx is the starting best point between them.
			If ax < cx Then     'arrange that a <= b
				a = ax
			Else
				a = cx
			End If
			If ax > cx Then
				b = ax
			Else
				b = cx
			End If
			v = bx
			w = v
			x = v
			e = 0.0#
			' Zero selects simple smoothing; any other method selects double smoothing.
			If method = 0 Then
				fx = SmoothingErrors.SimpleSmoothingError(count, x, errorType, data)
			Else
				fx = SmoothingErrors.DoubleSmoothingError(count, x, errorType, data)
			End If

			fv = fx
			fw = fx

			For iter = 1 To itmax
				xm = 0.5 * (a + b) 'Find distance to current min.
				tol1 = tol * Math.Abs(x) + zeps
				tol2 = 2.0# * tol1
				' |x-xm| + (b-a)/2 is the larger distance from x to an end, so this stops once
				' both ends lie within tol2 of x.
				If Math.Abs(x - xm) <= tol2 - 0.5 * (b - a) Then
					Exit For
				End If
				'Fit a parabola and find its minimum.
				If Math.Abs(e) > tol1 Then

					r = (x - w) * (fx - fv)
					q = (x - v) * (fx - fw)
					p = (x - v) * q - (x - w) * r
					q = 2.0# * (q - r)
					If q > 0.0# Then
						p = -p
					End If
					q = Math.Abs(q)
					etemp = e
					e = d
					'The parabolic step must fall within the interval and be less
					'than half of the step before the last one.

					If Math.Abs(p) >= Math.Abs(0.5 * q * etemp) Or p <= q * (a - x) Or p >= q * (b - x) Then
						GoTo L0
					End If

					'This section is a parabolic approximation to the minimum.
					d = p / q
					u = x + d
					' A point within tol2 of an end is replaced by a tol1 step toward the
					' midpoint.
					If Not (u - a < tol2 Or b - u < tol2) Then
						GoTo L1
					End If
					If xm - x < 0.0# Then
						d = -Math.Abs(tol1)
					Else
						d = Math.Abs(tol1)
					End If
					GoTo L1
				End If
L0:             'A golden section is used here.
				If x >= xm Then
					e = a - x
				Else
					e = b - x
				End If
				d = cgold * e
L1:             'The step should not be less than the
				'required tolerance.
				If Math.Abs(d) >= tol1 Then
					u = x + d
				ElseIf d < 0.0# Then
					u = x - Math.Abs(tol1)
				Else
					u = x + Math.Abs(tol1)
				End If
				If method = 0 Then
					fu = SmoothingErrors.SimpleSmoothingError(count, u, errorType, data)
				Else
					fu = SmoothingErrors.DoubleSmoothingError(count, u, errorType, data)
				End If
				' The new best point shrinks the bracket on the far side of x; w and v keep the
				' previous second and third best for the next parabola.
				If fu <= fx Then
					If u >= x Then
						a = x
					Else
						b = x
					End If
					v = w
					fv = fw
					w = x
					fw = fx
					x = u
					fx = fu

				Else
					' A worse u still becomes a bracket end on its side of x.
					If u < x Then
						a = u
					Else
						b = u
					End If

					If fu <= fw Or w = x Then
						v = w
						fv = fw
						w = u
						fw = fu
					ElseIf fu <= fv Or v = x Or v = w Then
						v = u
						fv = fu
					End If
				End If

			Next iter

			' After itmax iterations the current best point is returned without any sign of
			' non-convergence.
			xmin = x
			fmin = fx
		End Sub

	End Module
End Namespace
