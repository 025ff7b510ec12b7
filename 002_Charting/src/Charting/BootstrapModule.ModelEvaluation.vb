Namespace Charting
Partial Module BootstrapModule
   Public Sub EvaluateModel(ByVal d As Double, ByVal e As Double, ByVal g As CurveFit.CFitType, ByRef i As Double, ByRef j As Double)

      'DESCRIPTION:
      'This routine calculates the functional value given
      'the predictor value from the model prediction equation
      '  for both rational and polynomial functions.
      Dim Poly As Integer
      Dim Denom As Double
      Dim Numer As Double
      Dim AddErr As Double
      Dim Temp As Double
      Dim FTemp As Double
      Dim k As Integer
      Dim m As Integer

      ' Both outputs stay at the undefined sentinel unless every step below succeeds.
      i = -1.7E+308
      j = -1.7E+308
      AddErr = -1.7E+308
      '
      If d = -1.7E+308 Then Exit Sub  'If X is undefined, then return values of undefined.
      '
      Numer = g.FPT.Beta(1)  'Evaluate the polynomial or rational function.
      Denom = 1
      Poly = 0
      For k = 2 To g.FPT.NumParms
         m = g.FPT.Model1(k - 1)
         FTemp = ComputeBasis(g.FPT.Inn(m), d, g.FPT.Add(m), g.FPT.Mult(m))
         ' Any undefined term sets the flag and suppresses the prediction entirely.
         If FTemp = -1.7E+308 Then
            Poly = 1  'Or term is undefined, then set flag to get 2nd best model.
         ElseIf m <= g.FPT.InnNumerLimit Then '1st part of the denominator goes with the numerator.
            Numer = Numer + FTemp * g.FPT.Beta(k)
         Else
            Denom = Denom + FTemp * g.FPT.Beta(k)
         End If
      Next
      '
      If Poly = 0 Then  'Pick 2nd best model if the denominator sign changed.
         If System.Math.Abs(Denom) > 0 Then  'Functional value
            j = Numer / Denom
            ' Only when Id is 0 is the error multiple e applied. Otherwise e is ignored and the
            ' transformed value is returned in both outputs.
            If g.Id = 0 Then
               If e = 0 Then
                  i = CurveFitMath.InverseTransform(g.FPT.YTransNo, j) 'predicted value (untransformed)
               Else
                  AddErr = -1.7E+308
                  'Add error in the Y direction.
                  Temp = g.FPTs.Beta(1)  'Evaluate the polynomial or rational function.
                  FTemp = 1
                  Poly = 0
                  For k = 2 To g.FPTs.NumParms
                     m = g.FPTs.Model1(k - 1)
                     AddErr = ComputeBasis(g.FPTs.Inn(m), d, g.FPTs.Add(m), g.FPTs.Mult(m))
                     If AddErr = -1.7E+308 Then
                        Poly = 1  'Or term is undefined, then set flag to get 2nd best model.
                     ElseIf m <= g.FPTs.InnNumerLimit Then '1st part of the denominator goes with the numerator.
                        Temp = Temp + AddErr * g.FPTs.Beta(k)
                     Else
                        FTemp = FTemp + AddErr * g.FPTs.Beta(k)
                     End If
                  Next
                  If Poly = 0 Then  'Pick 2nd best model if the denominator sign changed.
                     If System.Math.Abs(Denom) > 0 Then  'Adding error in the X direction.
                        AddErr = Temp / FTemp
                        ' The prediction is shifted in transformed units by e times the modelled
                        ' spread. With j = 4, e = 1.96 and spread 0.5, j becomes 4.98.
                        j = j + e * AddErr
                        i = CurveFitMath.InverseTransform(g.FPT.YTransNo, j) 'predicted value (untransformed)
                     End If
                  End If
               End If
            Else
               i = j 'predicted function value
            End If
         End If
      End If
   End Sub
   Public Sub ComputeFunctionValues(ByRef d As CurveFit.FuncDataType, ByRef e As CurveFit.CFitType)

      'DESCRIPTION:
      'This routine forces the predicted function value to
      'fall within the outlier cutoffs.
      Dim g As Double
      Dim i As Double
      Dim j As Double
      Dim m As Double

      d.FVal = -1.7E+308
      d.LCL = -1.7E+308
      d.UCL = -1.7E+308
      If d.XTran = -1.7E+308 Then Exit Sub
      ' With e = 0, YRaw gets the untransformed prediction and YTran the transformed one.
      EvaluateModel(d.XTran, 0, e, d.YRaw, d.YTran) 'Calculate the untransformed model prediction.
      ' A FuncType other than 1 or 2 leaves FVal undefined, so the limits below are undefined too.
      Select Case e.FPT.FuncType
         Case 1 'original units
            d.FVal = d.YRaw
         Case 2 'transformed units
            d.FVal = d.YTran
      End Select
      If d.FVal = -1.7E+308 Then
         d.LPL = -1.7E+308
         d.UPL = -1.7E+308
      ElseIf d.YTran = -1.7E+308 Then
         d.LPL = -1.7E+308
         d.UPL = -1.7E+308
      Else 'Calculate the UPL and LPL.
         'Find all options for predicted value from [YKN3] and [PESD3].
         EvaluateModel(d.XTran, e.FPT.Zlo, e, g, i) 'Calculates the untransformed model prediction at the lower PL.
         EvaluateModel(d.XTran, e.FPT.Zup, e, j, m) 'Calculates the untransformed model prediction at the upper PL.
         If e.FPT.FuncType = 1 Then 'untransformed units
            'True value is between Zlo and Zup
            d.LPL = g
            d.UPL = j
            ' A decreasing inverse transform, or a negative multiple or spread, can put the upper
            ' result below the lower one.
            If (d.UPL < d.LPL) Then
               MathHelper.Swap(d.UPL, d.LPL)
            End If
         Else 'transformed units
            'True value is between Zlo and Zup
            d.LPL = i
            d.UPL = m
            If (d.UPL < d.LPL) Then
               MathHelper.Swap(d.UPL, d.LPL)
            End If
         End If
      End If
   End Sub
   Public Function PredictValue(ByVal d As Double, ByVal e As Integer, ByVal g As Integer, ByVal i As Integer(), ByVal j As Double(), ByVal m As Integer(), ByVal n As Double(), ByVal o As Double()) As Double

      'DESCRIPTION:
      'This routine calculates the functional value given
      'the predictor value from the model prediction equation
      '  for both rational and polynomial functions.
      'Translated from the FORTRAN subroutine YHATX from Chapter 10
      Dim r As Integer
      Dim x As Double
      Dim y As Double
      Dim FVal As Double
      Dim k As Integer
      Dim p As Integer
      Dim l As Double

      FVal = -1.7E+308
      If d = -1.7E+308 Then
         PredictValue = FVal
         Exit Function
      End If

      'Evaluate the polynomial or rational function.
      y = j(1)
      x = 1
      r = 0
      For k = 2 To e
         p = i(k - 1)
         l = ComputeBasis(m(p), d, n(p), o(p))
         If l = -1.7E+308 Then
            r = 1
         ElseIf p <= 5 Then
            y = y + l * j(k)
         Else
            x = x + l * j(k)
         End If
      Next k

      'Pick 2nd best model if the denominator sign changed.
      If System.Math.Abs(x) > 0 And r = 0 Then
         FVal = y / x
      Else
         FVal = -1.7E+308
      End If

      PredictValue = FVal
   End Function
   Public Function ComputeBasis(ByRef d As Integer, ByRef e As Double, ByRef g As Double, ByRef i As Double) As Double

      'DESCRIPTION: Translated from Module2: YTFINV subroutine in FORTRAN
      ' Purpose:  Transforms true function UTFM into true predictor UV.
      ' Parameters:  Run type INN, predictor variable V, predictor
      'transformation no. INN, parameters:  ADD, Mult.

      'DESCRIPTION:
      'This routine gives the inverse function transformation
      'on V given variable transformation IN.
      Dim j As Double
      Dim m As Double

      If m = -1.7E+308 Then
         j = -1.7E+308
      Else
         'Add to and multiply by constants.
         If Not i = 1 Then 'multiply by a constant
            ' The predictor is scaled, then shifted, before the basis function is applied. With e
            ' = 3, i = 2 and g = 1, m is 7, and case 2 returns 1/7.
            m = e * i
         Else
            m = e
         End If
         If Not g = 0 Then 'could just add zero anyway (faster not to)
            m = m + g
         End If
         j = 0
         Select Case d
            Case 1 '1/(X*X)
               j = m * m
               If j <> 0 Then
                  j = 1 / j
               Else
                  j = -1.7E+308
               End If
            Case 2 '1/X
               j = m
               If j <> 0 Then
                  j = 1 / j
               Else
                  j = -1.7E+308
               End If
            Case 3 '1/SQRT(X)
               If m > 0 Then
                  j = 1 / Math.Sqrt(m)
               Else
                  j = -1.7E+308
               End If
            Case 4 'LOG_E(X)
               If m > 0 Then
                  j = Math.Log(m)
               Else
                  j = -1.7E+308
               End If
            Case 5 'SQRT(X)
               If m >= 0 Then
                  j = Math.Sqrt(m)
               Else
                  j = -1.7E+308
               End If
            Case 6 'X
               j = m
            Case 7 'X*X
               j = m * m
            Case 8
               j = m * m * m
            Case 9 'X**4
               j = m * m * m * m
            Case 10 'x**5
               j = m * m * m * m * m
            Case 11 'EXP(X
               ' Exp overflows a Double just above 709, so 700 keeps the result finite. Beyond it
               ' the term is marked undefined.
               If m < 700 Then
                  j = Math.Exp(m)
               Else
                  j = -1.7E+308
               End If
            Case 12 'EXP(-X)
               If m > -700 Then
                  j = Math.Exp(-m)
               Else
                  j = -1.7E+308
               End If
            Case 13 'sin
               j = Math.Sin(m)
            Case 14 'cos
               j = Math.Cos(m)
            Case 15 'tan
               j = Math.Tan(m)
            Case 16 'sinh
               If System.Math.Abs(m) <= 700 Then
                  j = (Math.Exp(m) - Math.Exp(-m)) / 2
               Else
                  j = -1.7E+308
               End If
            Case 17 'cosh
               If System.Math.Abs(m) <= 700 Then
                  j = (Math.Exp(m) + Math.Exp(-m)) / 2
               Else
                  j = -1.7E+308
               End If
            Case 18 'tanh
               ' Tanh is within rounding of +1 or -1 far from zero, so it is saturated rather than
               ' computed from overflowing exponentials.
               If m > 700 Then
                  j = 1
               ElseIf m < -700 Then
                  j = -1
               Else
                  j = (Math.Exp(m) - Math.Exp(-m)) / (Math.Exp(m) + Math.Exp(-m))
               End If
            Case 19 'Ln(x)/x^2
               If m > 0 Then
                  j = Math.Log(m) / (m * m)
               Else
                  j = -1.7E+308
               End If
            Case 20 'Ln(x)/x
               If m > 0 Then
                  j = Math.Log(m) / m
               Else
                  j = -1.7E+308
               End If
            Case 21 'Ln(x)/x^.5
               If m > 0 Then
                  j = Math.Log(m) / Math.Sqrt(m)
               Else
                  j = -1.7E+308
               End If
            Case 22 'Ln(x)
               If m > 0 Then
                  j = Math.Log(m)
               Else
                  j = -1.7E+308
               End If
            Case 23 'Ln(x)x^.5
               If m > 0 Then
                  j = Math.Log(m) * Math.Sqrt(m)
               Else
                  j = -1.7E+308
               End If
            Case 24 'Ln(x)x
               If m > 0 Then
                  j = Math.Log(m) * m
               Else
                  j = -1.7E+308
               End If
            Case 25 'Ln(x)x^2
               If m > 0 Then
                  j = Math.Log(m) * m * m
               Else
                  j = -1.7E+308
               End If
            Case 26 'Ln(x)x^3
               If m > 0 Then
                  j = Math.Log(m) * m * m * m
               Else
                  j = -1.7E+308
               End If
            ' Unknown transformation numbers return the scaled and shifted predictor unchanged.
            Case Else
               j = m
         End Select
      End If
      ComputeBasis = j
   End Function
   Public Function ComputeStdError(ByVal d As Double, ByVal e As Double, ByRef g As CurveFit.CFitType) As Double

      'DESCRIPTION:
      'Calculates the standard deviation of the predicted value
      'and the corresponding quality profile interval width.
      Dim i As Double
      Dim j As Double
      Dim m As Double
      Dim n As Double
      Dim o As Double
      Dim r As Integer
      Dim kk As Integer

      i = -1.7E+308
      If d = -1.7E+308 Or e = -1.7E+308 Then
         ComputeStdError = i
         Exit Function
      End If
      If g.FPT.NumParms > 0 Then
         For kk = 1 To g.FPT.NumParms
            g.FPT.Gradient(kk) = 0 'Initialize all partial derivatives
            ' Parameters without FixedBound set keep a zero gradient and add nothing to the
            ' variance sum below.
            If g.FPT.FixedBound(kk) Then
               If Not e = -1.7E+308 Then
                  j = g.FPT.Beta(kk)
                  ' Forward-difference step scaled to the coefficient size, so large and near-zero
                  ' coefficients both get a usable step. With DerivStep 0.001 and Beta 2, the step
                  ' is 0.001 * 2.001 = 0.002001.
                  m = g.FPT.DerivStep * (System.Math.Abs(j) + g.FPT.DerivStep)
                  g.FPT.Beta(kk) += m
                  n = PredictValue(d, g.FPT.NumParms, g.FPT.MaxPower, g.FPT.Model1, g.FPT.Beta, g.FPT.Inn, g.FPT.Add, g.FPT.Mult)
                  If Not n = -1.7E+308 Then
                     g.FPT.Gradient(kk) = (n - e) / m
                  End If
                  ' Restore the coefficient before moving on, so later derivatives and all callers
                  ' see the fitted model unchanged.
                  g.FPT.Beta(kk) = j
               End If
            End If
         Next kk
         ' Starting at 1 adds the residual variance to the parameter variance g'Cg, which widens a
         ' confidence band into a prediction band. With g'Cg = 0.44 and SdErr 2, the result is 2 *
         ' Sqrt(1.44) = 2.4.
         o = 1 'Sum the product of all partial derivatives times the appropriate
         For r = 1 To g.FPT.NumParms
            For kk = 1 To g.FPT.NumParms
               o += g.FPT.Gradient(kk) * g.FPT.Gradient(r) * g.FPT.CorrInv(r, kk)
            Next kk
         Next r
         ' Abs keeps Sqrt defined if rounding in CorrInv drives the sum slightly negative.
         i = g.FPT.SdErr * System.Math.Sqrt(System.Math.Abs(o))
      Else
         i = g.FPT.SdErr
      End If
      ComputeStdError = i
   End Function
   Public Sub ComputeFunctionOutputs(ByRef d As CurveFit.FuncDataType, ByRef e As CurveFit.CFitType)

      'DESCRIPTION:
      'This subroutine calculates and enters the prediction
      'and quality profiles.
      Dim g As Double
      Dim i As Double
      Dim j As Double

      d.FVal = -1.7E+308
      d.LCL = -1.7E+308
      d.UCL = -1.7E+308
      If d.XTran = -1.7E+308 Then Exit Sub
      ' The transformed prediction is needed for the limits even when results are reported in
      ' original units.
      d.YTran = PredictValue(d.XTran, e.FPT.NumParms, e.FPT.MaxPower, e.FPT.Model1, e.FPT.Beta, e.FPT.Inn, e.FPT.Add, e.FPT.Mult) 'This is always calculated.
      Select Case e.FPT.FuncType
         Case 1
            d.YRaw = CurveFitMath.InverseTransform(e.FPT.YTransNo, d.YTran) 'In certain cases, the untransformed data and untransformed fit can be very different.
            If e.Bias Then
               d.YRaw = CurveFitMath.ApplyBiasTransform(e.FPT.YTransNo, d.YRaw, e.FPT.Sgm2, e.FPT.LogSgm2) 'This corrects for the bias in some cases.
            End If
            d.FVal = d.YRaw
         Case 2 'Only transformed fit need be calculated.
            d.FVal = d.YTran
      End Select
      If d.FVal = -1.7E+308 Then
         d.LPL = -1.7E+308
         d.UPL = -1.7E+308
         Exit Sub
      End If
      ' When YTran is undefined this returns the sentinel, and the check below then leaves the
      ' limits undefined.
      j = ComputeStdError(d.XTran, d.YTran, e)
      If d.YTran = -1.7E+308 Then
         d.LPL = -1.7E+308
         d.UPL = -1.7E+308
         Exit Sub
      End If
      ' The limits are symmetric in transformed units. With YTran 5, TV 2 and a standard error of
      ' 0.5, they are 6 and 4.
      i = d.YTran + e.FPT.TV * j
      g = d.YTran - e.FPT.TV * j
      If e.FPT.FuncType = 1 Then
         ' Each limit is converted back the same way as the prediction, so the limits and FVal
         ' stay in the same units.
         g = CurveFitMath.InverseTransform(e.FPT.YTransNo, g)
         If e.Bias Then
            g = CurveFitMath.ApplyBiasTransform(e.FPT.YTransNo, g, e.FPT.Sgm2, e.FPT.LogSgm2)
         End If
         i = CurveFitMath.InverseTransform(e.FPT.YTransNo, i)
         If e.Bias Then
            i = CurveFitMath.ApplyBiasTransform(e.FPT.YTransNo, i, e.FPT.Sgm2, e.FPT.LogSgm2)
         End If
         'TV is always positive unless the model is truly hopeless!
         'We want to make sure that it still works when upper prediction is less than lower prediction
         If i < g Then
            MathHelper.Swap(i, g)
         End If
      End If
      d.LPL = g
      d.UPL = i
   End Sub
End Module
End Namespace
