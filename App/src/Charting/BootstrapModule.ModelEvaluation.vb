Namespace Charting
Partial Module BootstrapModule
   Public Sub EvaluateModel(ByVal x As Double, ByVal errorMultiple As Double, ByVal fit As CurveFit.CFitType, ByRef predicted As Double, ByRef transformed As Double)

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
      Dim term As Integer

      ' Both outputs stay at the undefined sentinel unless every step below succeeds.
      predicted = -1.7E+308
      transformed = -1.7E+308
      AddErr = -1.7E+308
      '
      If x = -1.7E+308 Then Exit Sub  'If X is undefined, then return values of undefined.
      '
      Numer = fit.FPT.Beta(1)  'Evaluate the polynomial or rational function.
      Denom = 1
      Poly = 0
      For k = 2 To fit.FPT.NumParms
         term = fit.FPT.Model1(k - 1)
         FTemp = ComputeBasis(fit.FPT.Inn(term), x, fit.FPT.Add(term), fit.FPT.Mult(term))
         ' Any undefined term sets the flag and suppresses the prediction entirely.
         If FTemp = -1.7E+308 Then
            Poly = 1  'Or term is undefined, then set flag to get 2nd best model.
         ElseIf term <= fit.FPT.InnNumerLimit Then '1st part of the denominator goes with the numerator.
            Numer = Numer + FTemp * fit.FPT.Beta(k)
         Else
            Denom = Denom + FTemp * fit.FPT.Beta(k)
         End If
      Next
      '
      If Poly = 0 Then  'Pick 2nd best model if the denominator sign changed.
         If System.Math.Abs(Denom) > 0 Then  'Functional value
            transformed = Numer / Denom
            ' Only when Id is 0 is errorMultiple applied. Otherwise errorMultiple is ignored and the
            ' transformed value is returned in both outputs.
            If fit.Id = 0 Then
               If errorMultiple = 0 Then
                  predicted = CurveFitMath.InverseTransform(fit.FPT.YTransNo, transformed) 'predicted value (untransformed)
               Else
                  AddErr = -1.7E+308
                  'Add error in the Y direction.
                  Temp = fit.FPTs.Beta(1)  'Evaluate the polynomial or rational function.
                  FTemp = 1
                  Poly = 0
                  For k = 2 To fit.FPTs.NumParms
                     term = fit.FPTs.Model1(k - 1)
                     AddErr = ComputeBasis(fit.FPTs.Inn(term), x, fit.FPTs.Add(term), fit.FPTs.Mult(term))
                     If AddErr = -1.7E+308 Then
                        Poly = 1  'Or term is undefined, then set flag to get 2nd best model.
                     ElseIf term <= fit.FPTs.InnNumerLimit Then '1st part of the denominator goes with the numerator.
                        Temp = Temp + AddErr * fit.FPTs.Beta(k)
                     Else
                        FTemp = FTemp + AddErr * fit.FPTs.Beta(k)
                     End If
                  Next
                  If Poly = 0 Then  'Pick 2nd best model if the denominator sign changed.
                     If System.Math.Abs(FTemp) > 0 Then  'Adding error in the X direction.
                        AddErr = Temp / FTemp
                        ' The prediction is shifted in transformed units by errorMultiple times the modelled
                        ' spread. With transformed = 4, errorMultiple = 1.96 and spread 0.5, transformed becomes 4.98.
                        transformed = transformed + errorMultiple * AddErr
                        predicted = CurveFitMath.InverseTransform(fit.FPT.YTransNo, transformed) 'predicted value (untransformed)
                     End If
                  End If
               End If
            Else
               predicted = transformed 'predicted function value
            End If
         End If
      End If
   End Sub
   Public Sub ComputeFunctionValues(ByRef func As CurveFit.FuncDataType, ByRef fit As CurveFit.CFitType)

      'DESCRIPTION:
      'This routine forces the predicted function value to
      'fall within the outlier cutoffs.
      Dim lowerRaw As Double
      Dim lowerTran As Double
      Dim upperRaw As Double
      Dim upperTran As Double

      func.FVal = -1.7E+308
      func.LCL = -1.7E+308
      func.UCL = -1.7E+308
      If func.XTran = -1.7E+308 Then Exit Sub
      ' With an error multiple of 0, YRaw gets the untransformed prediction and YTran the transformed one.
      EvaluateModel(func.XTran, 0, fit, func.YRaw, func.YTran) 'Calculate the untransformed model prediction.
      ' A FuncType other than 1 or 2 leaves FVal undefined, so the limits below are undefined too.
      Select Case fit.FPT.FuncType
         Case 1 'original units
            func.FVal = func.YRaw
         Case 2 'transformed units
            func.FVal = func.YTran
      End Select
      If func.FVal = -1.7E+308 Then
         func.LPL = -1.7E+308
         func.UPL = -1.7E+308
      ElseIf func.YTran = -1.7E+308 Then
         func.LPL = -1.7E+308
         func.UPL = -1.7E+308
      Else 'Calculate the UPL and LPL.
         'Find all options for predicted value from [YKN3] and [PESD3].
         EvaluateModel(func.XTran, fit.FPT.Zlo, fit, lowerRaw, lowerTran) 'Calculates the untransformed model prediction at the lower PL.
         EvaluateModel(func.XTran, fit.FPT.Zup, fit, upperRaw, upperTran) 'Calculates the untransformed model prediction at the upper PL.
         If fit.FPT.FuncType = 1 Then 'untransformed units
            'True value is between Zlo and Zup
            func.LPL = lowerRaw
            func.UPL = upperRaw
            ' A decreasing inverse transform, or a negative multiple or spread, can put the upper
            ' result below the lower one.
            If (func.UPL < func.LPL) Then
               MathHelper.Swap(func.UPL, func.LPL)
            End If
         Else 'transformed units
            'True value is between Zlo and Zup
            func.LPL = lowerTran
            func.UPL = upperTran
            If (func.UPL < func.LPL) Then
               MathHelper.Swap(func.UPL, func.LPL)
            End If
         End If
      End If
   End Sub
   Public Function PredictValue(ByVal x As Double, ByVal numParms As Integer, ByVal maxPower As Integer, ByVal model1 As Integer(), ByVal beta As Double(), ByVal inn As Integer(), ByVal add As Double(), ByVal mult As Double()) As Double

      'DESCRIPTION:
      'This routine calculates the functional value given
      'the predictor value from the model prediction equation
      '  for both rational and polynomial functions.
      'Translated from the FORTRAN subroutine YHATX from Chapter 10
      Dim undefinedTerm As Integer
      Dim denom As Double
      Dim numer As Double
      Dim FVal As Double
      Dim k As Integer
      Dim term As Integer
      Dim basisValue As Double

      FVal = -1.7E+308
      If x = -1.7E+308 Then
         PredictValue = FVal
         Exit Function
      End If

      'Evaluate the polynomial or rational function.
      numer = beta(1)
      denom = 1
      undefinedTerm = 0
      For k = 2 To numParms
         term = model1(k - 1)
         basisValue = ComputeBasis(inn(term), x, add(term), mult(term))
         If basisValue = -1.7E+308 Then
            undefinedTerm = 1
         ElseIf term <= 5 Then
            numer = numer + basisValue * beta(k)
         Else
            denom = denom + basisValue * beta(k)
         End If
      Next k

      'Pick 2nd best model if the denominator sign changed.
      If System.Math.Abs(denom) > 0 And undefinedTerm = 0 Then
         FVal = numer / denom
      Else
         FVal = -1.7E+308
      End If

      PredictValue = FVal
   End Function
   Public Function ComputeBasis(ByRef transformNo As Integer, ByRef value As Double, ByRef add As Double, ByRef mult As Double) As Double

      'DESCRIPTION: Translated from Module2: YTFINV subroutine in FORTRAN
      ' Purpose:  Transforms true function UTFM into true predictor UV.
      ' Parameters:  Run type INN, predictor variable V, predictor
      'transformation no. INN, parameters:  ADD, Mult.

      'DESCRIPTION:
      'This routine gives the inverse function transformation
      'on V given variable transformation IN.
      Dim result As Double
      Dim scaled As Double

      If scaled = -1.7E+308 Then
         result = -1.7E+308
      Else
         'Add to and multiply by constants.
         If Not mult = 1 Then 'multiply by a constant
            ' The predictor is scaled, then shifted, before the basis function is applied. With value
            ' = 3, mult = 2 and add = 1, scaled is 7, and case 2 returns 1/7.
            scaled = value * mult
         Else
            scaled = value
         End If
         If Not add = 0 Then 'could just add zero anyway (faster not to)
            scaled = scaled + add
         End If
         result = 0
         Select Case transformNo
            Case 1 '1/(X*X)
               result = scaled * scaled
               If result <> 0 Then
                  result = 1 / result
               Else
                  result = -1.7E+308
               End If
            Case 2 '1/X
               result = scaled
               If result <> 0 Then
                  result = 1 / result
               Else
                  result = -1.7E+308
               End If
            Case 3 '1/SQRT(X)
               If scaled > 0 Then
                  result = 1 / Math.Sqrt(scaled)
               Else
                  result = -1.7E+308
               End If
            Case 4 'LOG_E(X)
               If scaled > 0 Then
                  result = Math.Log(scaled)
               Else
                  result = -1.7E+308
               End If
            Case 5 'SQRT(X)
               If scaled >= 0 Then
                  result = Math.Sqrt(scaled)
               Else
                  result = -1.7E+308
               End If
            Case 6 'X
               result = scaled
            Case 7 'X*X
               result = scaled * scaled
            Case 8
               result = scaled * scaled * scaled
            Case 9 'X**4
               result = scaled * scaled * scaled * scaled
            Case 10 'x**5
               result = scaled * scaled * scaled * scaled * scaled
            Case 11 'EXP(X
               ' Exp overflows a Double just above 709, so 700 keeps the result finite. Beyond it
               ' the term is marked undefined.
               If scaled < 700 Then
                  result = Math.Exp(scaled)
               Else
                  result = -1.7E+308
               End If
            Case 12 'EXP(-X)
               If scaled > -700 Then
                  result = Math.Exp(-scaled)
               Else
                  result = -1.7E+308
               End If
            Case 13 'sin
               result = Math.Sin(scaled)
            Case 14 'cos
               result = Math.Cos(scaled)
            Case 15 'tan
               result = Math.Tan(scaled)
            Case 16 'sinh
               If System.Math.Abs(scaled) <= 700 Then
                  result = (Math.Exp(scaled) - Math.Exp(-scaled)) / 2
               Else
                  result = -1.7E+308
               End If
            Case 17 'cosh
               If System.Math.Abs(scaled) <= 700 Then
                  result = (Math.Exp(scaled) + Math.Exp(-scaled)) / 2
               Else
                  result = -1.7E+308
               End If
            Case 18 'tanh
               ' Tanh is within rounding of +1 or -1 far from zero, so it is saturated rather than
               ' computed from overflowing exponentials.
               If scaled > 700 Then
                  result = 1
               ElseIf scaled < -700 Then
                  result = -1
               Else
                  result = (Math.Exp(scaled) - Math.Exp(-scaled)) / (Math.Exp(scaled) + Math.Exp(-scaled))
               End If
            Case 19 'Ln(x)/x^2
               If scaled > 0 Then
                  result = Math.Log(scaled) / (scaled * scaled)
               Else
                  result = -1.7E+308
               End If
            Case 20 'Ln(x)/x
               If scaled > 0 Then
                  result = Math.Log(scaled) / scaled
               Else
                  result = -1.7E+308
               End If
            Case 21 'Ln(x)/x^.5
               If scaled > 0 Then
                  result = Math.Log(scaled) / Math.Sqrt(scaled)
               Else
                  result = -1.7E+308
               End If
            Case 22 'Ln(x)
               If scaled > 0 Then
                  result = Math.Log(scaled)
               Else
                  result = -1.7E+308
               End If
            Case 23 'Ln(x)x^.5
               If scaled > 0 Then
                  result = Math.Log(scaled) * Math.Sqrt(scaled)
               Else
                  result = -1.7E+308
               End If
            Case 24 'Ln(x)x
               If scaled > 0 Then
                  result = Math.Log(scaled) * scaled
               Else
                  result = -1.7E+308
               End If
            Case 25 'Ln(x)x^2
               If scaled > 0 Then
                  result = Math.Log(scaled) * scaled * scaled
               Else
                  result = -1.7E+308
               End If
            Case 26 'Ln(x)x^3
               If scaled > 0 Then
                  result = Math.Log(scaled) * scaled * scaled * scaled
               Else
                  result = -1.7E+308
               End If
            ' Unknown transformation numbers return the scaled and shifted predictor unchanged.
            Case Else
               result = scaled
         End Select
      End If
      ComputeBasis = result
   End Function
   Public Function ComputeStdError(ByVal x As Double, ByVal yHat As Double, ByRef fit As CurveFit.CFitType) As Double

      'DESCRIPTION:
      'Calculates the standard deviation of the predicted value
      'and the corresponding quality profile interval width.
      Dim stdError As Double
      Dim savedBeta As Double
      Dim stepSize As Double
      Dim shiftedValue As Double
      Dim varianceSum As Double
      Dim r As Integer
      Dim kk As Integer

      stdError = -1.7E+308
      If x = -1.7E+308 Or yHat = -1.7E+308 Then
         ComputeStdError = stdError
         Exit Function
      End If
      If fit.FPT.NumParms > 0 Then
         For kk = 1 To fit.FPT.NumParms
            fit.FPT.Gradient(kk) = 0 'Initialize all partial derivatives
            ' Parameters without FixedBound set keep a zero gradient and add nothing to the
            ' variance sum below.
            If fit.FPT.FixedBound(kk) Then
               If Not yHat = -1.7E+308 Then
                  savedBeta = fit.FPT.Beta(kk)
                  ' Forward-difference step scaled to the coefficient size, so large and near-zero
                  ' coefficients both get a usable step. With DerivStep 0.001 and Beta 2, the step
                  ' is 0.001 * 2.001 = 0.002001.
                  stepSize = fit.FPT.DerivStep * (System.Math.Abs(savedBeta) + fit.FPT.DerivStep)
                  fit.FPT.Beta(kk) += stepSize
                  shiftedValue = PredictValue(x, fit.FPT.NumParms, fit.FPT.MaxPower, fit.FPT.Model1, fit.FPT.Beta, fit.FPT.Inn, fit.FPT.Add, fit.FPT.Mult)
                  If Not shiftedValue = -1.7E+308 Then
                     fit.FPT.Gradient(kk) = (shiftedValue - yHat) / stepSize
                  End If
                  ' Restore the coefficient before moving on, so later derivatives and all callers
                  ' see the fitted model unchanged.
                  fit.FPT.Beta(kk) = savedBeta
               End If
            End If
         Next kk
         ' Starting at 1 adds the residual variance to the parameter variance g'Cg, which widens a
         ' confidence band into a prediction band. With g'Cg = 0.44 and SdErr 2, the result is 2 *
         ' Sqrt(1.44) = 2.4.
         varianceSum = 1 'Sum the product of all partial derivatives times the appropriate
         For r = 1 To fit.FPT.NumParms
            For kk = 1 To fit.FPT.NumParms
               varianceSum += fit.FPT.Gradient(kk) * fit.FPT.Gradient(r) * fit.FPT.CorrInv(r, kk)
            Next kk
         Next r
         ' Abs keeps Sqrt defined if rounding in CorrInv drives the sum slightly negative.
         stdError = fit.FPT.SdErr * System.Math.Sqrt(System.Math.Abs(varianceSum))
      Else
         stdError = fit.FPT.SdErr
      End If
      ComputeStdError = stdError
   End Function
   Public Sub ComputeFunctionOutputs(ByRef func As CurveFit.FuncDataType, ByRef fit As CurveFit.CFitType)

      'DESCRIPTION:
      'This subroutine calculates and enters the prediction
      'and quality profiles.
      Dim lower As Double
      Dim upper As Double
      Dim stdError As Double

      func.FVal = -1.7E+308
      func.LCL = -1.7E+308
      func.UCL = -1.7E+308
      If func.XTran = -1.7E+308 Then Exit Sub
      ' The transformed prediction is needed for the limits even when results are reported in
      ' original units.
      func.YTran = PredictValue(func.XTran, fit.FPT.NumParms, fit.FPT.MaxPower, fit.FPT.Model1, fit.FPT.Beta, fit.FPT.Inn, fit.FPT.Add, fit.FPT.Mult) 'This is always calculated.
      Select Case fit.FPT.FuncType
         Case 1
            func.YRaw = CurveFitMath.InverseTransform(fit.FPT.YTransNo, func.YTran) 'In certain cases, the untransformed data and untransformed fit can be very different.
            If fit.Bias Then
               func.YRaw = CurveFitMath.ApplyBiasTransform(fit.FPT.YTransNo, func.YRaw, fit.FPT.Sgm2, fit.FPT.LogSgm2) 'This corrects for the bias in some cases.
            End If
            func.FVal = func.YRaw
         Case 2 'Only transformed fit need be calculated.
            func.FVal = func.YTran
      End Select
      If func.FVal = -1.7E+308 Then
         func.LPL = -1.7E+308
         func.UPL = -1.7E+308
         Exit Sub
      End If
      ' When YTran is undefined this returns the sentinel, and the check below then leaves the
      ' limits undefined.
      stdError = ComputeStdError(func.XTran, func.YTran, fit)
      If func.YTran = -1.7E+308 Then
         func.LPL = -1.7E+308
         func.UPL = -1.7E+308
         Exit Sub
      End If
      ' The limits are symmetric in transformed units. With YTran 5, TV 2 and a standard error of
      ' 0.5, they are 6 and 4.
      upper = func.YTran + fit.FPT.TV * stdError
      lower = func.YTran - fit.FPT.TV * stdError
      If fit.FPT.FuncType = 1 Then
         ' Each limit is converted back the same way as the prediction, so the limits and FVal
         ' stay in the same units.
         lower = CurveFitMath.InverseTransform(fit.FPT.YTransNo, lower)
         If fit.Bias Then
            lower = CurveFitMath.ApplyBiasTransform(fit.FPT.YTransNo, lower, fit.FPT.Sgm2, fit.FPT.LogSgm2)
         End If
         upper = CurveFitMath.InverseTransform(fit.FPT.YTransNo, upper)
         If fit.Bias Then
            upper = CurveFitMath.ApplyBiasTransform(fit.FPT.YTransNo, upper, fit.FPT.Sgm2, fit.FPT.LogSgm2)
         End If
         'TV is always positive unless the model is truly hopeless!
         'We want to make sure that it still works when upper prediction is less than lower prediction
         If upper < lower Then
            MathHelper.Swap(upper, lower)
         End If
      End If
      func.LPL = lower
      func.UPL = upper
   End Sub
End Module
End Namespace
