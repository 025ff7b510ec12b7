' Evaluates curve-fit models at a point and fits their parameters with a bounded, damped
' least-squares search in the Levenberg–Marquardt style. FitModel drives the iterations. It calls
' ComputeModelValue once per observation and free parameter to get forward-difference derivatives,
' builds a packed J'J matrix and a gradient in the shared fit group, and solves the damped system
' through the Cholesky helpers. ComputeModelValue picks a closed-form model by type number or, for
' type 0, hands off to EvaluateExpression, which runs a postfix item list over a value stack. The
' model routines pass -1.7E+308 through as the marker for an undefined value, so callers test for
' that value instead of catching errors.
Namespace Charting
Partial Module BootstrapModule

    ''' <summary>
    ''' Runs the postfix item list in fitGroup.U.Post from item 1 to NumPost, using fitGroup.U.Value
    ''' as the operand stack, and returns the last value left on the stack in result.
    ''' </summary>
    Public Sub EvaluateExpression(ByRef x As Double, ByRef fitGroup As CurveFit.CFGroupType, ByRef result As Double)

        Dim i As Integer, errorCode, functionCode As Integer
        Dim top, first As Integer
        ' An undefined abscissa comes straight back as the marker, so the item list never runs
        ' with it.
        If x = -1.7E+308 Then
            result = -1.7E+308
            Exit Sub
        End If
        ' top is the next free stack slot: each push writes there and then moves top up by one.
        top = 1
        first = 1
        For i = first To fitGroup.U.NumPost
            With fitGroup.U.Post(i)
                ' Type 1 pushes x, type 2 pushes the item's own constant, type 3 applies an
                ' operator and type 4 pushes Beta at the index stored in Value. For example,
                ' Beta(1)+Beta(2)*x is the list [4:1][4:2][1][multiply][add], and the stack grows
                ' to three values before the operators fold it back to one.
                Select Case .Type
                    Case 1
                        fitGroup.U.Value(top) = x
                        top = top + 1
                    Case 2
                        fitGroup.U.Value(top) = .Value
                        top = top + 1
                    Case 3
                        functionCode = CInt(.Value)
                        ' The call gets top and the whole stack, so the operator can take its
                        ' operands and leave its result in place. A nonzero errorCode sets
                        ' FormError and returns with result unchanged.
                        CurveFitMath.EvaluateOperator(functionCode, top, fitGroup.U.Value, errorCode)
                        If errorCode <> 0 Then
                            fitGroup.FormError = StringTable2.GetText(834337)
                            Exit Sub
                        End If
                    Case 4
                        fitGroup.U.Value(top) = fitGroup.Beta(CInt(.Value))
                        top = top + 1
                End Select
            End With
        Next i
        ' Once the whole list has run, the answer sits just below the free slot. In the example
        ' above, the final add leaves top at 2, so slot 1 is read.
        result = fitGroup.U.Value(top - 1)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the fitted curve at x for the model numbered modelType, using fitGroup.Beta as the
    ''' parameters. Any case that would divide by zero, take a log or fractional power of a bad
    ''' argument, or overflow Exp returns -1.7E+308 instead.
    ''' </summary>
    Public Sub ComputeModelValue(ByRef x As Double, ByVal modelType As Integer, ByRef fitGroup As CurveFit.CFGroupType, ByRef result As Double)

        Dim Coef0, Coef1, Coef2, Coef3, Coef4, Coef5, Coef6, Coef7, Coef8, Coef9, Denom, TempX, X5, X6, X8 As Double

        If x = -1.7E+308 Then
            result = -1.7E+308
            Exit Sub
        End If

        Select Case (modelType)

            Case 100
                result = -1.7E+308
            Case 101
            Case 0

                ' Type 0 is a user expression, evaluated from the postfix list held in fitGroup.U.
                EvaluateExpression(x, fitGroup, result)

            Case 1
                result = fitGroup.Beta(1) + fitGroup.Beta(2) * x

            Case 2
                ' The polynomial cases use Horner form, so degree n costs n multiplies and n adds.
                result = fitGroup.Beta(1) + x * (fitGroup.Beta(2) + fitGroup.Beta(3) * x)

            Case 3
                result = fitGroup.Beta(1) + x * (fitGroup.Beta(2) + x * (fitGroup.Beta(3) + fitGroup.Beta(4) * x))

            Case 4
                ' In the rational cases the denominator's constant term is fixed at 1, which
                ' removes the scale ambiguity between numerator and denominator. A zero
                ' denominator gives the marker.
                Denom = 1.0# + fitGroup.Beta(3) * x
                If Denom <> 0.0# Then
                    result = (fitGroup.Beta(1) + fitGroup.Beta(2) * x) / Denom
                Else
                    result = -1.7E+308
                End If

            Case 5
                Denom = 1.0# + x * (fitGroup.Beta(4) + fitGroup.Beta(5) * x)
                If Denom <> 0.0# Then
                    result = (fitGroup.Beta(1) + x * (fitGroup.Beta(2) + fitGroup.Beta(3) * x)) / Denom
                Else
                    result = -1.7E+308
                End If

            Case 6
                Denom = 1.0# + x * (fitGroup.Beta(5) + x * (fitGroup.Beta(6) + fitGroup.Beta(7) * x))
                If Denom <> 0.0# Then
                    result = (fitGroup.Beta(1) + x * (fitGroup.Beta(2) + x * (fitGroup.Beta(3) + fitGroup.Beta(4) * x))) / Denom
                Else
                    result = -1.7E+308
                End If

            Case 7
                ' Case 7 builds its denominator 1+b6x+b7x²+b8x³+b9x⁴ in two Horner steps inside
                ' Coef8, then builds the numerator in Coef5 only once the denominator is known to
                ' be nonzero.
                Coef8 = x * (fitGroup.Beta(8) + fitGroup.Beta(9) * x)
                Coef8 = 1.0# + x * (fitGroup.Beta(6) + x * (fitGroup.Beta(7) + Coef8))
                If Coef8 <> 0.0# Then
                    Coef5 = x * (fitGroup.Beta(4) + fitGroup.Beta(5) * x)
                    Coef5 = x * (fitGroup.Beta(3) + Coef5)
                    result = (fitGroup.Beta(1) + x * (fitGroup.Beta(2) + Coef5)) / Coef8
                Else
                    result = -1.7E+308
                End If

            Case 8
                Denom = fitGroup.Beta(2) + x
                If Denom <> 0.0# Then
                    result = fitGroup.Beta(1) * x / Denom
                Else
                    result = -1.7E+308
                End If

            Case 9
                result = fitGroup.Beta(1) + fitGroup.Beta(2) * x
                If result <> 0.0# Then
                    result = 1.0# / result
                Else
                    result = -1.7E+308
                End If

            Case 10
                Coef1 = fitGroup.Beta(1) + fitGroup.Beta(2) * x
                ' A negative base with a real exponent -1/b3 has no real value, and b3 = 0 would
                ' divide by zero, so both go to the marker.
                If Coef1 >= 0.0# And fitGroup.Beta(3) <> 0.0# Then
                    result = Coef1 ^ (-1.0# / fitGroup.Beta(3))
                Else
                    result = -1.7E+308
                End If

            Case 11
                x = x
                ' x must be non-negative because Beta(3) can be fractional in x ^ Beta(3).
                If (x >= 0.0#) Then
                    result = fitGroup.Beta(1) + fitGroup.Beta(2) * x ^ fitGroup.Beta(3)
                    If result <> 0.0# Then
                        result = 1.0# / result
                    Else
                        result = -1.7E+308
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 12
                result = fitGroup.Beta(1) + fitGroup.Beta(2) * x + fitGroup.Beta(3) * x * x
                If result <> 0.0# Then
                    result = 1.0# / result
                Else
                    result = -1.7E+308
                End If

            Case 13
                If (x <> -1.7E+308) Then
                    result = Math.Exp(fitGroup.Beta(1) * (x - fitGroup.Beta(2)))
                Else
                    result = -1.7E+308
                End If

            Case 14
                Coef1 = -fitGroup.Beta(2) * (x - fitGroup.Beta(3))
                ' A limit of 100 on the exponent keeps Math.Exp well inside the Double range
                ' (e^100 is about 2.7E+43), and the same guard is used by the other exponential
                ' cases below.
                If Coef1 < 100.0# Then
                    result = fitGroup.Beta(1) * (1.0# - Math.Exp(Coef1))
                Else
                    result = -1.7E+308
                End If

            Case 15
                Coef1 = -fitGroup.Beta(3) * x
                If (Coef1 < 100.0#) Then
                    result = 1.0# + fitGroup.Beta(2) * Math.Exp(Coef1)
                    If result <> 0.0# Then
                        result = fitGroup.Beta(1) / result
                    Else
                        result = -1.7E+308
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 16
                ' This is a four-parameter logistic: it runs from Beta(4) as the exponential grows
                ' to Beta(1) as it vanishes. A denominator of exactly zero can only happen when
                ' Beta(2) is negative.
                result = 1.0# + fitGroup.Beta(2) * Math.Exp(-fitGroup.Beta(3) * x)
                If result <> 0.0# Then
                    result = fitGroup.Beta(4) + (fitGroup.Beta(1) - fitGroup.Beta(4)) / result
                Else
                    result = -1.7E+308
                End If

            Case 17

                ' This Gompertz-type curve has no overflow guard: a very negative inner exponent
                ' makes the outer Exp underflow to zero rather than fail.
                result = fitGroup.Beta(1) * Math.Exp(-Math.Exp(-fitGroup.Beta(2) * (x - fitGroup.Beta(3))))

            Case 18
                ' The curve is in |x|, and TempX must be strictly positive, so a zero x or a
                ' non-positive Beta(3) gives the marker.
                TempX = fitGroup.Beta(3) * Math.Abs(x)
                If TempX > 0.0# Then
                    Coef1 = TempX ^ fitGroup.Beta(4)
                    result = fitGroup.Beta(1) - (fitGroup.Beta(1) - fitGroup.Beta(2)) * Math.Exp(-Coef1)
                Else
                    result = -1.7E+308
                End If

            Case 19
                TempX = fitGroup.Beta(3) * Math.Abs(x)
                If TempX > 0.0# Then
                    Coef1 = 1.0# + TempX ^ fitGroup.Beta(4)
                    result = fitGroup.Beta(1) - (fitGroup.Beta(1) - fitGroup.Beta(2)) / Coef1
                Else
                    result = -1.7E+308
                End If

            Case 20
                ' With Beta(2) = 1 the exponent 1/(1-Beta(2)) would divide by zero. A base that is
                ' not positive is clamped to 0 rather than marked undefined.
                If (fitGroup.Beta(2) <> 1.0#) Then
                    Coef1 = 1.0# + (fitGroup.Beta(2) - 1.0#) * Math.Exp(-fitGroup.Beta(3) * (x - fitGroup.Beta(4)))
                    If Coef1 > 0.0# Then
                        result = fitGroup.Beta(1) * Coef1 ^ (1.0# / (1.0# - fitGroup.Beta(2)))
                    Else
                        result = 0.0#
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 21
                ' The log argument |x|-Beta(1) must be positive. For example, x = -5 with Beta(1)
                ' = 2 gives log(3).
                Coef1 = Math.Abs(x) - fitGroup.Beta(1)
                If Coef1 > 0.0# Then
                    result = fitGroup.Beta(2) * Math.Log(Coef1)
                Else
                    result = -1.7E+308
                End If

            Case 22
                If (fitGroup.Beta(2) >= 0.0#) Then
                    ' A negative Beta(2) raised to a non-integer x has no real value, so it is
                    ' rejected up front.
                    result = fitGroup.Beta(1) * (1.0# - fitGroup.Beta(2) ^ x)
                Else
                    result = -1.7E+308
                End If

            Case 23
                If (Math.Abs(x) <> 0.0#) Then
                    X6 = fitGroup.Beta(2) * Math.Abs(x) ^ fitGroup.Beta(3)
                    X8 = Math.Log(Math.Abs(x))
                    ' The power |x|^X6 equals exp(X6·ln|x|), so bounding the product X6·X8 below
                    ' 100 bounds the exponent, as in the Exp guards above.
                    If (X6 * X8 < 100.0#) Then
                        result = fitGroup.Beta(1) * Math.Abs(x) ^ (X6)
                    Else
                        result = -1.7E+308
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 24
                Coef1 = -fitGroup.Beta(2) * x
                Coef2 = -fitGroup.Beta(4) * x
                If ((Coef1 < 100.0#) And (Coef2 < 100.0#)) Then
                    result = fitGroup.Beta(1) * Math.Exp(Coef1)
                    result = result + fitGroup.Beta(3) * Math.Exp(Coef2)
                Else
                    result = -1.7E+308
                End If

            Case 25
                Coef1 = -fitGroup.Beta(3) * x
                If ((Coef1 < 100.0#) And (x >= 0.0#)) Then
                    ' x = 0 is returned as 0 directly, so 0 ^ Beta(2) is never evaluated, which
                    ' matters when Beta(2) is negative.
                    If (x = 0.0#) Then
                        result = 0.0#
                    Else
                        result = fitGroup.Beta(1) * Math.Exp(Coef1)
                        result = result * (x ^ fitGroup.Beta(2))
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 26
                Coef1 = -x * fitGroup.Beta(3)
                If (Coef1 < 100.0#) Then
                    result = fitGroup.Beta(1) + fitGroup.Beta(2) * x
                    result = result * Math.Exp(Coef1) + fitGroup.Beta(4)
                Else
                    result = -1.7E+308
                End If

            Case 27
                Coef1 = -fitGroup.Beta(3) * ((x - fitGroup.Beta(4)) ^ 2)
                If (Coef1 < 100.0#) Then
                    result = fitGroup.Beta(1) + fitGroup.Beta(2) * Math.Exp(Coef1)
                Else
                    result = -1.7E+308
                End If

            Case 28
                If (x > 0.0#) Then
                    ' The model is Gaussian in log x, scaled by 1/x. It needs x > 0 for the log
                    ' and uses the usual exponent guard.
                    result = (Math.Log(x) - fitGroup.Beta(4)) ^ 2
                    Coef1 = -result * fitGroup.Beta(3)
                    If (Coef1 < 100.0#) Then
                        result = Math.Exp(Coef1)
                        result = fitGroup.Beta(1) + fitGroup.Beta(2) / x * result
                    Else
                        result = -1.7E+308
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 29
                Coef1 = -fitGroup.Beta(2) * x
                If (Coef1 < 100.0#) Then
                    result = fitGroup.Beta(1) * Math.Exp(Coef1)
                Else
                    result = -1.7E+308
                End If

            Case 30
                Denom = fitGroup.Beta(2) + x
                If Denom <> 0.0# Then
                    ' Each saturating term Beta(k)·x/(Beta(k+1)+x) has its own denominator check,
                    ' and any zero denominator turns the whole sum into the marker.
                    result = fitGroup.Beta(1) * x / Denom
                    Denom = fitGroup.Beta(4) + x
                    If Denom <> 0.0# Then
                        result = result + fitGroup.Beta(3) * x / Denom
                    Else
                        result = -1.7E+308
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 31
                Denom = fitGroup.Beta(2) + x
                If Denom <> 0.0# Then
                    result = fitGroup.Beta(1) * x / Denom
                    Denom = fitGroup.Beta(4) + x
                    If Denom <> 0.0# Then
                        result = result + fitGroup.Beta(3) * x / Denom
                        Denom = fitGroup.Beta(6) + x
                        If Denom <> 0.0# Then
                            result = result + fitGroup.Beta(5) * x / Denom
                        Else
                            result = -1.7E+308
                        End If
                    Else
                        result = -1.7E+308
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 32
                X5 = x - fitGroup.Beta(4)
                ' X5·Sign(X5) equals |x-Beta(4)|, which puts a hinge at Beta(4). For example, x =
                ' 3 and Beta(4) = 5 give X5 = -2 and sign -1, so the term is 2. The following
                ' segmented cases reuse this form.
                X6 = Math.Sign(X5)
                result = fitGroup.Beta(1) + fitGroup.Beta(2) * x + fitGroup.Beta(3) * X5 * X6
            Case 33
                X5 = x - fitGroup.Beta(4)
                X6 = Math.Sign(X5)
                result = fitGroup.Beta(1) + fitGroup.Beta(2) * x + fitGroup.Beta(3) * x * x
                result = result + X5 * X6 * (fitGroup.Beta(3) * (x + fitGroup.Beta(4)) + fitGroup.Beta(5))
            Case 34
                X5 = x - fitGroup.Beta(4)
                X6 = Math.Sign(X5)
                result = fitGroup.Beta(1) + fitGroup.Beta(2) * x + fitGroup.Beta(3) * x * x
                result = result + X5 * X6 * (fitGroup.Beta(5) - fitGroup.Beta(3) * (x + fitGroup.Beta(4)))
            Case 35
                X5 = x - fitGroup.Beta(4)
                X6 = Math.Sign(X5)
                result = fitGroup.Beta(1) + fitGroup.Beta(2) * x + fitGroup.Beta(3) * x * x
                result = result + X5 * X6 * (fitGroup.Beta(6) + fitGroup.Beta(5) * (x + fitGroup.Beta(4)))
            Case 36
                X5 = x - fitGroup.Beta(4)
                X6 = Math.Sign(X5)
                ' Case 36 adds a second hinge at Beta(6), so there are two breakpoints, each with
                ' its own slope change.
                Dim X7 As Double = x - fitGroup.Beta(6)
                X8 = Math.Sign(X7)
                result = fitGroup.Beta(1) + fitGroup.Beta(2) * x + fitGroup.Beta(3) * X5 * X6 + fitGroup.Beta(5) * X7 * X8

            Case 37
                Coef1 = fitGroup.Beta(2) * x
                ' The guard here is 70 rather than 100, and it is checked on both exponents. A
                ' zero Beta(2) would divide by zero in Beta(1)/Beta(2).
                If Coef1 < 70.0# And (fitGroup.Beta(2) <> 0.0#) Then
                    result = 1.0# - Math.Exp(Coef1)
                    Coef1 = fitGroup.Beta(1) / fitGroup.Beta(2) * result
                    If (Coef1 < 70.0#) Then
                        result = Math.Exp(Coef1)
                    Else
                        result = -1.7E+308
                    End If
                Else
                    result = -1.7E+308
                End If
            Case 38
                If (x >= 0.0#) And (fitGroup.Beta(2) >= 0.0#) Then
                    ' In this saturating power form the value is half of Beta(1) at x = Beta(2).
                    ' Both base terms must be non-negative because Beta(3) can be fractional.
                    Coef1 = fitGroup.Beta(2) ^ fitGroup.Beta(3) + x ^ fitGroup.Beta(3)
                    If Coef1 <> 0.0# Then
                        result = fitGroup.Beta(1) * x ^ fitGroup.Beta(3) / Coef1
                    Else
                        result = -1.7E+308
                    End If
                Else
                    result = -1.7E+308
                End If

            Case 39
                Coef1 = -fitGroup.Beta(2) * x
                Coef2 = -fitGroup.Beta(4) * x
                Coef3 = -fitGroup.Beta(6) * x
                If ((Coef1 < 100.0#) And (Coef2 < 100.0#) _
                        And (Coef3 < 100.0#)) Then
                    ' The three exponentials are combined as plus, minus, plus, and all three
                    ' exponents must pass the guard before any of them is evaluated.
                    result = fitGroup.Beta(1) * Math.Exp(Coef1)
                    result = result - fitGroup.Beta(3) * Math.Exp(Coef2)
                    result = result + fitGroup.Beta(5) * Math.Exp(Coef3)
                Else
                    result = -1.7E+308
                End If

        End Select
        Exit Sub
    End Sub

    ''' <summary>
    ''' Fits fitGroup.Beta to the observations in fitGroup.D by damped Gauss–Newton steps.
    ''' Parameters are held inside LBnd/UBnd using the FBnd states: 0 means fixed, 1 means free, -2
    ''' means held at the lower bound and -1 means held at the upper bound. On return, Beta, SSCP
    ''' and the statistics reflect the last accepted step.
    ''' </summary>
    Public Sub FitModel(ByRef fit As CurveFit.CFitType, ByRef fitGroup As CurveFit.CFGroupType, ByRef panel As BRAVATRO.PanelFrm)

        Dim i, j, x, r, y As Integer
        Dim rowStart, topnum, lastCol, unchanged, offset As Integer
        Dim dRSize, dMaxSize, slope As Double
        Dim savedBeta, delta, modelValue, residual As Double
        Dim distance, absStep, logDistance, logStep, stepToBound, stepValue As Double

        fitGroup.iter = 0
        ' NumParmsNM starts at the total number of parameters and is reduced once for each
        ' parameter taking part in the fit, so it ends as the number of parameters with FBnd 0.
        fitGroup.NumParmsNM = fitGroup.NumParms

        For i = 1 To fitGroup.NumParms
            If fitGroup.FBnd(i) <> 0.0# Then
                fitGroup.FBnd(i) = 1
                fitGroup.NumParmsNM = fitGroup.NumParmsNM - 1
                ' A start value at or outside a bound is pulled onto that bound and marked as held
                ' there. If the value fails both tests (LBnd >= UBnd), the parameter is set to
                ' FBnd 0 and counted back as fixed.
                If fitGroup.Beta(i) <= fitGroup.LBnd(i) Then
                    fitGroup.Beta(i) = fitGroup.LBnd(i)
                    fitGroup.FBnd(i) = -2
                End If
                If fitGroup.Beta(i) >= fitGroup.UBnd(i) Then
                    If fitGroup.FBnd(i) > -2 Then
                        fitGroup.Beta(i) = fitGroup.UBnd(i)
                        fitGroup.FBnd(i) = -1
                    Else
                        fitGroup.FBnd(i) = 0
                        fitGroup.NumParmsNM = fitGroup.NumParmsNM + 1
                    End If
                End If
            End If
            ' FBeta keeps the last accepted parameters, so a rejected trial step can be measured
            ' from it and undone.
            fitGroup.FBeta(i) = fitGroup.Beta(i)
        Next i

        ' SSCP and Jcb hold a symmetric n×n matrix as its packed lower triangle, which needs
        ' n(n+1)/2 cells. For example, three parameters need 6 cells.
        fitGroup.NM = CInt((fitGroup.NumParms * (fitGroup.NumParms + 1)) / 2)
        ReDim fitGroup.SSCP(fitGroup.NM)
        ReDim fitGroup.Jcb(fitGroup.NM)
        ReDim fitGroup.T(fitGroup.NumParms)
        ReDim fitGroup.Grad(fitGroup.NumParms)
        ReDim fitGroup.StdErr(fitGroup.NumParms)

        ' The residuals and SSError left by this call form the baseline for the first iteration.
        ' There must be at least as many usable observations as parameters.
        Call ComputeSumSquares(fit, fitGroup)
        If fitGroup.NumNmObs < fitGroup.NumParms Then
            fitGroup.FormError = ReportSettings.Messages(588)
            Exit Sub
        End If
mlambda_phi:
        Do
            Call AppHelpers.Tick() 'check progress

            'decrease the lambda
            fitGroup.Lambda = fitGroup.LambdaDecrease * fitGroup.Lambda / fitGroup.LambdaIncrease
            ' SumSquares records the error of the current accepted point, and a trial step is
            ' accepted only if it does better.
            fitGroup.SumSquares = fitGroup.SSError

            ReDim fitGroup.Grad(fitGroup.NumParms)
            ReDim fitGroup.SSCP(fitGroup.NM)
            fit.StorePred = 0

            'derivstep
            fitGroup.DerivStep = 10 * Math.Sqrt(fit.PrecDbl)

            For j = 1 To fitGroup.NumObs
                If j Mod 100 = 0 Then
                    Call AppHelpers.Tick() 'check progress
                End If
                ' Only observations with a positive count and a defined abscissa and residual add
                ' to the normal equations.
                If fitGroup.D(j).Cnt > 0.0# AndAlso fitGroup.D(j).XTran <> -1.7E+308 Then
                    If fitGroup.D(j).ResidTran <> -1.7E+308 Then
                        For i = 1 To fitGroup.NumParms
                            If fitGroup.FBnd(i) <> 0.0# Then
                                savedBeta = fitGroup.Beta(i)
                                ' The step grows with |Beta| so it stays relative for large
                                ' values, and the extra DerivStep keeps it nonzero when Beta is 0.
                                delta = (fitGroup.DerivStep * (Math.Abs(savedBeta) + fitGroup.DerivStep))
                                fitGroup.Beta(i) = fitGroup.Beta(i) + delta
                                Call ComputeModelValue(fitGroup.D(j).XTran, fit.FPT.ModelType, fitGroup, modelValue)
                                If (modelValue <> -1.7E+308) Then
                                    residual = fitGroup.D(j).YTran - modelValue
                                    ' Because residual = Y - f, the old residual minus the new one
                                    ' equals f(β+δ) - f(β), so StdErr(i) holds the
                                    ' forward-difference derivative of the model. Here StdErr
                                    ' serves only as a scratch Jacobian row.
                                    fitGroup.StdErr(i) = (fitGroup.D(j).ResidTran - residual) / delta
                                Else
                                    fitGroup.StdErr(i) = 0.0#
                                End If
                                fitGroup.Beta(i) = savedBeta
                            End If
                        Next i
                        For i = 1 To fitGroup.NumParms
                            'Gradient (RefModFitTech.doc - page 3: JTe = g.)
                            fitGroup.Grad(i) = fitGroup.Grad(i) - fitGroup.StdErr(i) * fitGroup.D(j).ResidTran * fitGroup.D(j).Cnt
                            'SSCP is the matrix: JTJ .
                            rowStart = CInt(((i - 1) * i) / 2)
                            ' Row i begins after (i-1)i/2 cells, so element (i,y) is at
                            ' rowStart+y. For i = 3, the cells used are 4, 5 and 6, and cell 6 is
                            ' the diagonal.
                            For y = 1 To i
                                fitGroup.SSCP(rowStart + y) = fitGroup.SSCP(rowStart + y) + fitGroup.StdErr(i) * fitGroup.StdErr(y) * fitGroup.D(j).Cnt
                            Next y
                        Next i
                    End If
                End If
            Next j

            fitGroup.iter = fitGroup.iter + 1
            ' Save the Jcb.
            For x = 1 To fitGroup.NM
                ' Jcb keeps the undamped J'J, because every retry with a new lambda must start
                ' from it.
                fitGroup.Jcb(x) = fitGroup.SSCP(x)
            Next x

            For x = 1 To fitGroup.NumParms
                fitGroup.FBeta(x) = fitGroup.Beta(x)
            Next x

            'check if restricted indices could become free again
            For x = 1 To fitGroup.NumParms
                If fitGroup.FBnd(x) < 0 Then
                    ' A lower-held parameter (-2) gives a factor of -0.5 and is released when Grad
                    ' < 0. An upper-held one (-1) gives +0.5 and is released when Grad > 0. In
                    ' both cases the parameter is released only if descent would move it back
                    ' inside the bounds, and otherwise its gradient is zeroed.
                    If (fitGroup.FBnd(x) + 1.5) * fitGroup.Grad(x) > 0.0# Then
                        fitGroup.FBnd(x) = 1
                    Else
                        fitGroup.Grad(x) = 0.0#
                    End If
                End If
            Next x

            Do
mcalc_topnum:
                'calc topnum
                For x = 1 To fitGroup.NumParms
                    ' Diagonal i sits at i(i+1)/2. For example, parameter 3 uses cell 6.
                    topnum = CInt((x * (x + 1)) / 2) 'top number
                    ' Marquardt damping scales the diagonal by 1+Lambda and adds NashPhi·Lambda,
                    ' so the system stays solvable even when a diagonal entry of J'J is zero. The
                    ' off-diagonals are copied back unchanged below.
                    fitGroup.SSCP(topnum) = fitGroup.Jcb(topnum) * (1.0# + fitGroup.Lambda) + fitGroup.NashPhi * fitGroup.Lambda
                    ' The right-hand side is the negative gradient, and the solve overwrites T
                    ' with the step direction.
                    fitGroup.T(x) = -fitGroup.Grad(x)
                    If x > 1 Then
                        lastCol = x - 1
                        For r = 1 To lastCol
                            fitGroup.SSCP(topnum - r) = fitGroup.Jcb(topnum - r)
                        Next r
                    End If
                Next x

mchol_inv:
                fitGroup.CantCompute = 0

                ' A nonzero CantCompute here ends the fit immediately, leaving the current Beta in
                ' place.
                Call CurveFitMath.CholeskyDecompose(fitGroup.NumParms, fitGroup.CantCompute, dRSize, fitGroup.FBnd, fitGroup.SSCP)
                If fitGroup.CantCompute <> 0 Then
                    Exit Sub
                End If

mmult_d_sscp:
                Call CurveFitMath.CholeskySolve(fitGroup.NumParms, fitGroup.NM, dRSize, fitGroup.FBnd, fitGroup.SSCP, fitGroup.T)

                slope = 0.0#
                For x = 1 To fitGroup.NumParms
                    ' Only free parameters (FBnd = 1) take part in the step. The direction for
                    ' held or fixed parameters is forced to zero before the slope is summed.
                    If fitGroup.FBnd(x) <> 1 Then
                        fitGroup.T(x) = 0.0#
                    End If
                    slope = slope + fitGroup.Grad(x) * fitGroup.T(x)
                Next x

                ' A positive slope means T would increase the sum of squares. The block is then
                ' skipped and lambda is raised to retry with a step closer to steepest descent.
                If slope <= 0.0# Then
                    'determine dMaxSize
                    dMaxSize = 1.0#
                    For x = 1 To fitGroup.NumParms
                        If fitGroup.T(x) < 0.0# Then
                            'Calculate approx amount to get to bnd.
                            distance = Math.Abs(fitGroup.LBnd(x) - fitGroup.FBeta(x))
                            absStep = Math.Abs(fitGroup.T(x))
                            If distance = 0.0# Then
                                stepToBound = 0.0#
                            Else
                                ' The distance-to-step ratio is formed as exp(log d - log |T|),
                                ' which avoids overflow for tiny steps and is capped once the
                                ' ratio passes e^400. For example, FBeta = 5, LBnd = 0 and T = -10
                                ' give 0.5, and both sign factors are -1, so the result stays at
                                ' +0.5.
                                logDistance = Math.Log(distance)
                                If absStep = 0.0# Then
                                    logStep = -1.7E+308
                                Else
                                    logStep = Math.Log(absStep)
                                End If
                                If logDistance - logStep < 400 Then
                                    stepToBound = Math.Exp(logDistance - logStep)
                                Else
                                    stepToBound = 1.7E+308
                                End If
                            End If
                            'Adjust for sign of t
                            stepToBound = stepToBound * Math.Sign(fitGroup.T(x))
                            'Adjust for direction of correction
                            stepToBound = stepToBound * Math.Sign(fitGroup.LBnd(x) - fitGroup.FBeta(x))

                        ElseIf fitGroup.T(x) > 0.0# Then
                            'Calculate approx amount to get to bnd.
                            distance = Math.Abs(fitGroup.UBnd(x) - fitGroup.FBeta(x))
                            absStep = Math.Abs(fitGroup.T(x))
                            If distance = 0.0# Then
                                stepToBound = 0.0#
                            Else
                                logDistance = Math.Log(distance)
                                If absStep = 0.0# Then
                                    logStep = -1.7E+308
                                Else
                                    logStep = Math.Log(absStep)
                                End If
                                If logDistance - logStep < 400 Then
                                    stepToBound = Math.Exp(logDistance - logStep)
                                Else
                                    stepToBound = 1.7E+308
                                End If
                            End If
                            'Adjust for sign of t
                            stepToBound = stepToBound * Math.Sign(fitGroup.T(x))
                            'Adjust for direction of correction
                            stepToBound = stepToBound * Math.Sign(fitGroup.UBnd(x) - fitGroup.FBeta(x))
                        End If
                        ' dMaxSize is the smallest fraction of the full step that brings some
                        ' moving parameter onto its bound, capped at 1. With the example above,
                        ' the parameter lands exactly on 0.
                        If fitGroup.T(x) <> 0.0# AndAlso dMaxSize >= stepToBound Then
                            dMaxSize = stepToBound
                        End If
                    Next x

                    unchanged = 0
                    ' Adding 10 to both sides treats any move too small to change a value near 10
                    ' as no move. For example, a step of 1E-16 on a value of 1 compares equal.
                    offset = 10

                    'Calculate new parameters.
                    For x = 1 To fitGroup.NumParms
                        If fitGroup.FBnd(x) <> 0 Then
                            stepValue = dMaxSize * fitGroup.T(x)
                            fitGroup.Beta(x) = fitGroup.FBeta(x) + dMaxSize * fitGroup.T(x)
                            If fitGroup.Beta(x) + offset = fitGroup.FBeta(x) + offset Then
                                fitGroup.Beta(x) = fitGroup.FBeta(x) 'Accept physical zero as zero
                                unchanged = unchanged + 1
                            End If
                        End If
                    Next x

                    ' When every estimated parameter stayed put, the search has converged. This
                    ' iteration made no move, so it is taken off the count.
                    If unchanged = fitGroup.NumParms - fitGroup.NumParmsNM Then 'Exit because no step was taken.
                        fitGroup.iter = fitGroup.iter - 1
                        Exit Do
                    End If
                    ' Past MaxIters, the trial step is thrown away and the error is recomputed at
                    ' the last accepted point, so SSError matches the returned Beta.
                    If fitGroup.iter > fit.MaxIters Then 'Exit from reaching max iterations.
                        fitGroup.iter = fitGroup.iter - 1
                        For x = 1 To fitGroup.NumParms
                            fitGroup.Beta(x) = fitGroup.FBeta(x)
                        Next x
                        Call ComputeSumSquares(fit, fitGroup)
                        Exit Do
                    End If

mmodfitfam:
                    Call ComputeSumSquares(fit, fitGroup)

                    If fitGroup.CantCompute <> 0 Then
                        Exit Sub
                    End If
                    ' An improved step is accepted. Any free parameter now within precision of a
                    ' bound is marked as held there, and the outer loop restarts with a smaller
                    ' lambda and a fresh Jacobian.
                    If fitGroup.SSError < fitGroup.SumSquares Then
                        For x = 1 To fitGroup.NumParms
                            If fitGroup.FBnd(x) > 0.0# Then
                                'Check if one has hit either lower bound.
                                If fitGroup.Beta(x) - fitGroup.LBnd(x) <= (fit.PrecDbl * (Math.Abs(fitGroup.LBnd(x)) + fit.PrecDbl)) Then
                                    fitGroup.FBnd(x) = -2 'Hit bound so mark it with an FBnd < 0.0#.
                                End If
                                'Check if one hit upper bound two.
                                If fitGroup.UBnd(x) - fitGroup.Beta(x) <= (fit.PrecDbl * (Math.Abs(fitGroup.UBnd(x)) + fit.PrecDbl)) Then
                                    fitGroup.FBnd(x) = -1 'Hit bound so mark it with an FBnd < 0.0#.
                                End If
                            End If
                        Next x
                        GoTo mlambda_phi
                    End If
                End If

                ' A rejected or uphill step raises lambda and retries from the saved Jcb.
                ' Resetting a non-positive lambda to PrecDbl lets the multiplication grow it.
                fitGroup.Lambda = fitGroup.Lambda * fitGroup.LambdaIncrease
                If fitGroup.Lambda <= 0.0# Then
                    fitGroup.Lambda = fit.PrecDbl
                End If
                Call AppHelpers.Tick() 'check progress

            Loop
            Exit Do
        Loop

        ' The inner loop has exited, either because no step was taken or because the iteration
        ' limit was reached. SSCP is decomposed again before ComputeStatistics derives the fit
        ' statistics.
        Call CurveFitMath.CholeskyDecompose(fitGroup.NumParms, fitGroup.CantCompute, dRSize, fitGroup.FBnd, fitGroup.SSCP)

        Call CurveFitMath.ComputeStatistics(fit, fitGroup)

        Exit Sub
    End Sub

End Module
End Namespace
