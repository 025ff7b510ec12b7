' Fits a linear, or linearized rational, model of transformed X/Y data and prepares the fitted
' coefficients for display and bounded refinement. RunSweep accumulates running means and a packed
' triangular cross-product matrix in one pass, solves it by elimination and back substitution, and
' stores coefficients in FPT.Beta shifted so Beta(1) is the intercept. BuildModelString reads that
' shifted Beta layout to write the formula text in d.Mdl, so it must run after RunSweep.
' ApplyBounds clamps each Beta to LowerBound/UpperBound, records the clamp state in FixedBound and
' copies results to FBeta.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class FitReportWriter
	
	Private Sub RunSweep(ByRef d As CurveFit.CFitType)
		Dim i, Il, RowR, RowDiag, m As Integer
		Dim xI, yI, wI, wyI, Loc, Loc1, Loc2 As Double
		Dim Sum As Double
		
		d.numXys = d.NumXs + 1
		' Packed lower-triangle size n(n+1)/2; for numXys=3 that is 3+3=6, and n(n-1) is always
		' even so the division is exact.
		Il = d.numXys * (d.numXys - 1) / 2 + d.numXys
		ReDim d.SSCP(Il)
		ReDim d.Jacobian(d.numXys)
		d.N = 0
		Sum = 0
		Dim Jacobiantemp(d.numXys) As Double
		For k As Integer = 1 To d.FPT.NumObs
			If k Mod 100 = 0 Then
				AppHelpers.Tick()
			End If
			yI = d.YTran(k)
			xI = d.XTran(k)
			' Rows whose X or Y equals -1.7E+308 are skipped, as is any row where a basis value
			' returns that marker.
			If xI <> - 1.7E+308 And yI <> - 1.7E+308 Then
				Dim ZeroM As Integer = 0
				Select Case d.FPT.ModelClass
					Case 0
						For j As Integer = 1 To d.NumXs
							m = d.FPT.Model1(j)
							Jacobiantemp(j) = BootstrapModule.ComputeBasis(d.FPT.Inn(m), xI, d.FPT.Add(m), d.FPT.Mult(m))
							If Jacobiantemp(j) = - 1.7E+308 Then ZeroM = 1
						Next j
					Case 1
						For j As Integer = 1 To d.NumXs
							m = d.FPT.Model1(j)
							Jacobiantemp(j) = BootstrapModule.ComputeBasis(d.FPT.Inn(m), xI, d.FPT.Add(m), d.FPT.Mult(m))
							If Jacobiantemp(j) = - 1.7E+308 Then ZeroM = 1
						Next j
					Case 2
						For j As Integer = 1 To d.NumXs
							m = d.FPT.Model1(j)
							Loc = BootstrapModule.ComputeBasis(d.FPT.Inn(m), xI, d.FPT.Add(m), d.FPT.Mult(m))
							If Loc <> - 1.7E+308 Then
								' Terms past InnNumerLimit are entered as y times the basis, which
								' linearizes a denominator; their coefficients come out with
								' opposite sign and are flipped when Beta is shifted.
								If m <= d.FPT.InnNumerLimit Then
									Jacobiantemp(j) = Loc
								Else
									Jacobiantemp(j) = yI * Loc
								End If
							Else
								ZeroM = 1
							End If
						Next j
				End Select
				If ZeroM = 0 Then
					Jacobiantemp(d.numXys) = yI
				Else
					Jacobiantemp(d.numXys) = - 1.7E+308
				End If
			Else
				Jacobiantemp(d.numXys) = - 1.7E+308
			End If
			' Single-pass update of means (Jacobian) and deviation cross-products (SSCP); for
			' values 2 then 4 the second row gives wI=1, Loc=1 and SSCP += 1*(4-2)=2, the sum of
			' squared deviations.
			If Jacobiantemp(d.numXys) <> - 1.7E+308 Then
				d.N = d.N + 1
				Sum = Sum + 1
				For i = 1 To d.numXys
					wyI = Jacobiantemp(i)
					If d.N > 1 Then
						wI = (wyI - d.Jacobian(i)) / Sum
						Loc = (Sum - 1) * wI
						' Must use the old means for j >= i, so this loop has to run before
						' Jacobian(i) is updated.
						For j As Integer = i To d.numXys
							Loc2 = CurveFitMath.VLoc(j, i)
							d.SSCP(Loc2) = d.SSCP(Loc2) + Loc * (Jacobiantemp(j) - d.Jacobian(j))
						Next j
					Else
						wI = (wyI - d.Jacobian(i)) / Sum
					End If
					d.Jacobian(i) = d.Jacobian(i) + wI
				Next i
			End If
		Next k
		d.NumObs = d.N
		AppHelpers.Tick()
		d.numXys = d.NumXs + 1
		ReDim d.FPT.Beta(d.numXys)
		ReDim d.FPT.Gradient(Il)
		For i = 1 To d.numXys
			' Any near-zero variance, including Y's, aborts with FormError before any Beta is
			' computed.
			If d.SSCP(CurveFitMath.VLoc(i, i)) < d.FPT.Azero Then
				d.FormError = "Divisor Zero in Forming Regression for Parameter " & CStr(i) & ""
				Exit Sub
			End If
		Next i
		' adds in the SSCP matrix
		RowR = CurveFitMath.VLoc(d.numXys, d.numXys)
		For i = 0 To RowR
			d.FPT.Gradient(i) = d.SSCP(i)
		Next i
		' At least NumXs+1 usable rows are required.
		If d.N < d.NumXs + 1 Then
			d.FormError = "Insuffiecient Data to Form Regression"
			Exit Sub
		End If
		' calculates the estimated Beta at each execution
		For l As Integer = 2 To d.numXys
			For j As Integer = 1 To l - 1
				RowDiag = CurveFitMath.VLoc(j, j)
				If d.FPT.Gradient(RowDiag) > d.FPT.Azero Then
					RowR = CurveFitMath.VLoc(l, j)
					Loc = d.FPT.Gradient(RowR) / d.FPT.Gradient(RowDiag)
				Else
					d.FPT.Gradient(RowDiag) = 0.0#
					Loc = 0.0#
				End If
				For k As Integer = l To d.numXys
					Loc1 = CurveFitMath.VLoc(k, l)
					Loc2 = CurveFitMath.VLoc(k, j)
					d.FPT.Gradient(Loc1) = d.FPT.Gradient(Loc1) - d.FPT.Gradient(Loc2) * Loc
				Next k
			Next j
		Next l
		' Back substitution from the last coefficient down; a zeroed pivot leaves its Beta at 0.
		For j As Integer = d.NumXs To 1 Step - 1
			RowDiag = CurveFitMath.VLoc(j, j)
			d.FPT.Beta(j) = 0.0#
			If d.FPT.Gradient(RowDiag) > d.FPT.Azero Then
				d.FPT.Beta(j) = d.FPT.Gradient(CurveFitMath.VLoc(d.numXys, j)) / d.FPT.Gradient(RowDiag)
				If j <> d.NumXs Then
					For k As Integer = j + 1 To d.NumXs
						d.FPT.Beta(j) = d.FPT.Beta(j) - d.FPT.Beta(k) * d.FPT.Gradient(CurveFitMath.VLoc(k, j)) / d.FPT.Gradient(RowDiag)
					Next k
				End If
			Else
				d.FPT.Gradient(RowDiag) = 0.0#
			End If
		Next j
		' Intercept is meanY minus the sum of meanX(j)*Beta(j).
		d.FPT.Beta(0) = d.Jacobian(d.numXys)
		For j As Integer = 1 To d.NumXs
			If System.Math.Abs(d.FPT.Beta(j)) < d.FPT.Azero Then d.FPT.Beta(j) = 0.0#
			' Intercept
			d.FPT.Beta(0) = d.FPT.Beta(0) - d.Jacobian(j) * d.FPT.Beta(j)
		Next j
		AppHelpers.Tick()
		If System.Math.Abs(d.FPT.Beta(0)) < d.FPT.Azero Then d.FPT.Beta(0) = 0.0#
		ReDim d.SSCP(0)
		ReDim d.Jacobian(0)
		ReDim d.FPT.Gradient(0)
		d.FPT.NumParms = d.NumXs + 1
		' Every parameter starts effectively unbounded and with FixedBound set.
		For j As Integer = 1 To d.FPT.NumParms
			d.LowerBound(j) = - 1.0E+119
			d.UpperBound(j) = 1.0E+119
			d.FPT.FixedBound(j) = 1.0#
		Next j
		' Runs downward so each Beta(j-1) is copied before being overwritten, leaving the
		' intercept in Beta(1).
		For j As Integer = d.FPT.NumParms To 1 Step - 1
			d.FPT.Beta(j) = d.FPT.Beta((j - 1))
			If d.FPT.Model1((j - 1)) > d.FPT.InnNumerLimit Then d.FPT.Beta(j) = - d.FPT.Beta(j)
		Next j
		d.FPT.Beta(0) = 0.0#
	End Sub
	
	Private Sub BuildModelString(ByRef d As CurveFit.CFitType)
		Dim Inn As Integer
		Dim S, modelText, termText, T1 As String
		
		If d.Dbl = 2 Then
			modelText = CStr(CSng(d.FPT.Beta(1)))
		Else
			modelText = CStr(d.FPT.Beta(1))
		End If
		S = "+0"
		' TT starts at the intercept and advances once per active term, matching the order
		' RunSweep shifted Beta into.
		Dim TT As Integer = 1
		For i As Integer = 1 To d.FPT.InnLimit
			If d.FPT.Inn(i) > 0 Then
				TT = TT + 1
				T1 = d.FPT.LabTranX
				' With Mult=2, Add=3 and label x this gives "(2*x+3)".
				If d.FPT.Mult(i) <> 1.0# Then T1 = CStr(d.FPT.Mult(i)) & "*" & d.FPT.LabTranX
				If d.FPT.Add(i) <> 0.0# Then T1 = T1 & "+" & CStr(d.FPT.Add(i))
				If T1 <> d.FPT.LabTranX Then T1 = "(" & T1 & ")"
				Inn = 0
				termText = FormatHelpers.ReplaceAllOccurrences(Inn, d.FuncSym(d.FPT.Inn(i)), "(", T1)
				If i <= d.FPT.InnNumerLimit Then
					' Sign is written explicitly and the absolute value appended, so the text
					' never contains "+-"; Dbl=2 prints in single precision.
					If d.FPT.Beta(TT) < 0.0# Then
						If d.Dbl = 2 Then
							modelText = modelText & "-" & Trim(CStr(System.Math.Abs(CSng(d.FPT.Beta(TT))))) & "*" & termText
						Else
							modelText = modelText & "-" & Trim(CStr(System.Math.Abs(d.FPT.Beta(TT)))) & "*" & termText
						End If
					Else
						If d.Dbl = 2 Then
							modelText = modelText & "+" & Trim(CStr(System.Math.Abs(CSng(d.FPT.Beta(TT))))) & "*" & termText
						Else
							modelText = modelText & "+" & Trim(CStr(System.Math.Abs(d.FPT.Beta(TT)))) & "*" & termText
						End If
					End If
				Else
					If d.FPT.Beta(TT) < 0.0# Then
						If d.Dbl = 2 Then
							S = S & "-" & Trim(CStr(System.Math.Abs(CSng(d.FPT.Beta(TT))))) & "*" & termText
						Else
							S = S & "-" & Trim(CStr(System.Math.Abs(d.FPT.Beta(TT)))) & "*" & termText
						End If
					Else
						If d.Dbl = 2 Then
							S = S & "+" & Trim(CStr(System.Math.Abs(CSng(d.FPT.Beta(TT))))) & "*" & termText
						Else
							S = S & "+" & Trim(CStr(System.Math.Abs(d.FPT.Beta(TT)))) & "*" & termText
						End If
					End If
				End If
			End If
		Next i
		' Only when some terms went to S is the numerator text combined with it.
		If S <> "+0" Then
			modelText = "(" & modelText & ")*(" & S & ")"
		End If
		d.Mdl = "(" & modelText & ")"
		FormatHelpers.INSERTMULT(d.Mdl, "")
		modelText = ""
	End Sub
	
	Private Sub ApplyBounds(ByRef d As CurveFit.CFitType)
		Dim i As Integer
		
		d.StepSize = 0.0#
		d.FPT.NumParmsNotMasked = d.FPT.NumParms
		For i = 1 To d.FPT.NumParms
			' Nonzero FixedBound marks a parameter subject to bounds, and each one is removed from
			' NumParmsNotMasked unless restored below.
			If d.FPT.FixedBound(i) <> 0.0# Then
				d.FPT.FixedBound(i) = 1.0#
				d.FPT.NumParmsNotMasked = d.FPT.NumParmsNotMasked - 1
				If d.FPT.Beta(i) <= d.LowerBound(i) Then
					If d.ShowIters = 1 Then
						PlotIter(d)
						d.Iter(d.NumIterLines).Flag = 1
						d.Iter(d.NumIterLines).Message = d.BetaName(i) & " of " & CStr(CSng(d.FPT.Beta(i))) & " <= Lower Bound of " & CStr(CSng(d.LowerBound(i)))
					End If
					d.FPT.Beta(i) = d.LowerBound(i)
					' -2 records a clamp to the lower bound, which the upper-bound check below
					' consults.
					d.FPT.FixedBound(i) = - 2.0#
				End If
				If d.FPT.Beta(i) >= d.UpperBound(i) Then
					If d.ShowIters = 1 Then
						PlotIter(d)
						d.Iter(d.NumIterLines).Flag = 1
						d.Iter(d.NumIterLines).Message = d.BetaName(i) & " of " & CStr(CSng(d.FPT.Beta(i))) & " <= Lower Bound of " & CStr(CSng(d.UpperBound(i)))
					End If
					' A parameter already clamped low that also reaches the upper bound is
					' released to state 0 and counted as unmasked again.
					If d.FPT.FixedBound(i) > - 2.0# Then
						d.FPT.Beta(i) = d.UpperBound(i)
						d.FPT.FixedBound(i) = - 1.0#
					Else
						d.FPT.FixedBound(i) = 0.0#
						d.FPT.NumParmsNotMasked = d.FPT.NumParmsNotMasked + 1
						If d.ShowIters = 1 Then
							PlotIter(d)
							d.Iter(d.NumIterLines).Flag = 1
							d.Iter(d.NumIterLines).Message = "New " & d.BetaName(i) & " is less than Upper Bound of " & CStr(CSng(d.UpperBound(i)))
						End If
					End If
				End If
			End If
			' FBeta mirrors Beta after any clamping for every parameter.
			d.FBeta(i) = d.FPT.Beta(i)
		Next i
	End Sub
End Class
End Namespace
