' Compares two groups, each given as success and failure counts. Depending on caseType it computes
' a point estimate and confidence limits, and for cases 0 and 1 a standard error. Every result
' field starts at -1.7E+308, which later checks in the method compare against to mean "not
' available", so a branch that cannot produce a figure simply leaves it. Difference methods use
' closed forms or quadratic roots. The inverse-normal, score, ratio-search and Fisher branches
' pass a seven-element argument array to BoundEvaluator.SolveRoot to search for each limit between
' two starting values, and case 3 seeds that search by calling ComputeLimits itself with case 2. A
' shared tail reorders reversed limits and clamps the difference methods listed there to [-1, 1].
Namespace Charting
Module EffectEstimator

    ''' <summary>
    ''' zValue may be negative; branches either use its absolute value or flip signs so the lower
    ''' limit stays on the low side, and the tail swaps any pair still reversed.
    ''' </summary>
    Public Sub ComputeLimits(ByRef caseType As Integer, ByRef success1 As Double, ByRef failure1 As Double, ByRef success2 As Double, ByRef failure2 As Double, ByRef zValue As Double, ByRef result As EquivalenceTests.ConLimType)

        Dim total1, total2, p1, p2 As Double

        Dim qa, qb, qc, root As Double
        Dim lowerDist, upperDist As Double
        Dim lowerStart, upperStart, midValue As Double
        Dim limitArgs() As Double
        Dim low1, low2, high1, high2 As Double
        Dim maxIter As Integer
        Dim tolerance As Double
        Dim total As Double
        Dim adj1, adj2, q1, q2 As Double
        Dim logSE, estimate, zSquared As Double
        Dim whole1, whole2, whole3, whole4 As Double
        Dim initLimits As EquivalenceTests.ConLimType

        result.Value = -1.7E+308
        result.Lower = -1.7E+308
        result.Upper = -1.7E+308
        result.SE = -1.7E+308

        total1 = success1 + failure1
        total2 = success2 + failure2

        ' An empty group leaves the proportions undefined, so the method returns with every field
        ' still at the sentinel.
        If total1 <= 0.0 Or total2 <= 0.0 Then
            Return
        End If
        total = total1 + total2
        p1 = success1 / total1
        p2 = success2 / total2

        ' A caseType matched by no branch leaves Value, Lower and SE at the sentinel.
        Select Case caseType
            Case 0 'Simple difference
                result.Value = p1 - p2

                ' Example: 8 of 10 against 5 of 10 gives Value 0.3 and SE = sqrt(0.16/10 +
                ' 0.25/10) ≈ 0.2025. With z 1.96 the limits are about -0.097 and 0.697. If either
                ' success count is 0, only Value is set.
                If success1 > 0.0 And success2 > 0.0 Then

                    result.SE = Math.Sqrt(p1 * (1.0 - p1) / total1 + p2 * (1.0 - p2) / total2)

                    If zValue > 0 Then
                        result.Lower = result.Value - (zValue * result.SE)
                        result.Upper = result.Value + (zValue * result.SE)
                    Else
                        result.Lower = result.Value + (zValue * result.SE)
                        result.Upper = result.Value - (zValue * result.SE)

                    End If

                    If result.Upper > 1.0 Then
                        result.Upper = 1.0
                    End If
                    If result.Lower < -1.0 Then
                        result.Lower = -1.0
                    End If

                End If

            Case 1 'Simple Difference with simple continuity correction
                result.Value = p1 - p2

                If (success1 > 0.0 And success2 > 0.0) Then

                    result.SE = Math.Sqrt((p1 * (1.0 - p1) / total1) + (p2 * (1.0 - p2) / total2))

                    If zValue > 0 Then
                        ' Each side is widened by half the summed reciprocal group sizes; with 10
                        ' per group that adds 0.5·(0.1 + 0.1) = 0.1 to each side.
                        result.Lower = result.Value - (zValue * result.SE) - 0.5 * ((1.0 / total1) + (1.0 / total2))
                        result.Upper = result.Value + (zValue * result.SE) + 0.5 * ((1.0 / total1) + (1.0 / total2))
                    Else
                        result.Lower = result.Value + (zValue * result.SE) - 0.5 * ((1.0 / total1) + (1.0 / total2))
                        result.Upper = result.Value - (zValue * result.SE) + 0.5 * ((1.0 / total1) + (1.0 / total2))

                    End If

                    If result.Upper > 1.0 Then
                        result.Upper = 1.0
                    End If
                    If result.Lower < -1.0 Then
                        result.Lower = -1.0
                    End If

                End If

            Case 2 'Z Difference
                result.Value = p1 - p2
                ' For each group, the roots of qa·p² + qb·p + qc = 0 bracket its proportion.
                ' Example: 8 of 10 with z 1.96 gives qa ≈ 13.84, qb ≈ -19.84 and qc = 6.4, so the
                ' roots are about 0.490 and 0.943.
                zSquared = zValue * zValue
                qa = total1 + zSquared
                qb = (-success1 - success1 - zSquared)
                qc = (success1 * success1 / total1)

                root = Math.Sqrt(Math.Abs(qb * qb - (4.0 * qa * qc)))
                low1 = ((-qb) - root) / (qa + qa)

                high1 = ((-qb) + root) / (qa + qa)

                qa = total2 + zSquared
                qb = (-success2 - success2 - zSquared)
                qc = (success2 * success2 / total2)

                root = Math.Sqrt(Math.Abs(qb * qb - (4.0 * qa * qc)))
                low2 = ((-qb) - root) / (qa + qa)

                high2 = ((-qb) + root) / (qa + qa)

                ' The lower distance pairs group 1's low root with group 2's high root, and the
                ' upper distance the reverse, because p1 - p2 is smallest when p1 is low and p2
                ' high.
                lowerDist = zValue * Math.Sqrt(Math.Abs(low1 * (1.0 - low1) / total1 + high2 * (1.0 - high2) / total2))

                upperDist = zValue * Math.Sqrt(Math.Abs(high1 * (1.0 - high1) / total1 + low2 * (1.0 - low2) / total2))

                result.Lower = result.Value - lowerDist

                result.Upper = result.Value + upperDist

            Case 3, 103, 203 'Inverse Normal difference
                ' Four corner patterns get closed-form limits and skip the search. Example: both
                ' groups 0 of 10 with z 1.96 give ±3.8416/13.8416 ≈ ±0.278 around 0.
                If success1 = 0.0 And success2 = 0.0 Then
                    zSquared = zValue * zValue
                    result.Value = 0.0
                    result.Lower = -zSquared / (total2 + zSquared)
                    result.Upper = zSquared / (total1 + zSquared)

                ElseIf failure1 = 0.0 And failure2 = 0 Then
                    zSquared = zValue * zValue
                    result.Value = 0.0
                    result.Lower = -zSquared / (total1 + zSquared)
                    result.Upper = zSquared / (total2 + zSquared)

                ElseIf success1 = 0.0 And failure2 = 0 Then
                    zSquared = zValue * zValue
                    result.Value = -1.0
                    result.Lower = -1.0
                    result.Upper = -(total1 + total2 - zSquared) / (total1 + total2 + zSquared)

                ElseIf failure1 = 0.0 And success2 = 0 Then
                    zSquared = zValue * zValue
                    result.Value = 1.0
                    result.Lower = (total1 + total2 - zSquared) / (total1 + total2 + zSquared)
                    result.Upper = 1.0
                Else
                    result.Value = p1 - p2

                    'Need some initial values to start the iteration procedures off nicely
                    Call ComputeLimits(2, success1, failure1, success2, failure2, zValue, initLimits)
                    midValue = result.Value
                    If initLimits.Lower <> -1.7E+308 Then

                        ' Each start is pushed outward by the gap between the estimate and the
                        ' case-2 limit, doubling that gap, and then held within ±0.9999999999. For
                        ' instance, Value 0.3 with a seed of -0.05 starts at -0.4.
                        lowerStart = initLimits.Lower - Math.Abs(result.Value - initLimits.Lower)
                    Else
                        lowerStart = -0.9999999999
                    End If
                    If lowerStart < -0.9999999999 Then lowerStart = -0.9999999999

                    If initLimits.Upper <> -1.7E+308 Then
                        upperStart = initLimits.Upper + Math.Abs(result.Value - initLimits.Upper)
                        If upperStart > 0.9999999999 Then
                            upperStart = 0.9999999999
                        End If
                    Else
                        upperStart = 0.9999999999
                    End If
                    If upperStart > 0.9999999999 Then upperStart = 0.9999999999
                    ' Indices 1 to 4 carry the four counts and index 5 carries |z|, which is
                    ' negated before the upper search.
                    limitArgs = New Double() {0.0#, success1, failure1, success2, failure2, Math.Abs(zValue), 0.0#}

                    maxIter = 500
                    tolerance = 0.0000000001

                    ' An estimate already at -1 or 1 fixes that side directly instead of searching
                    ' a bracket of zero width.
                    If result.Value = -1.0 Then
                        result.Lower = -1.0
                    Else
                        result.Lower = BoundEvaluator.SolveRoot(caseType, 0, lowerStart, midValue, tolerance, limitArgs, maxIter)
                    End If
                    limitArgs(5) = -Math.Abs(zValue)
                    If result.Value = 1.0 Then
                        result.Upper = 1.0
                    Else
                        result.Upper = BoundEvaluator.SolveRoot(caseType, 0, midValue, upperStart, tolerance, limitArgs, maxIter)
                    End If

                    ' If the upper search left the sentinel while the estimate is essentially 1,
                    ' the upper limit is set to 1.
                    If result.Upper = -1.7E+308 Then
                        If result.Value > 0.9999 Then
                            result.Upper = 1.0
                        End If
                    End If

                End If

            Case 5 'Ratio
                ' When group 1 has no successes, its proportion is replaced by 0.5/total1. The 2.0
                ' in logSE is then 1/0.5 standing in for 1/success1. Both groups empty leaves
                ' Value and Upper unavailable with Lower 0.
                If success1 = 0.0 Then

                    If success2 = 0.0 Then
                        result.Value = -1.7E+308
                        result.Lower = 0.0
                        result.Upper = -1.7E+308
                    Else
                        'Deduce value from 'linear'
                        estimate = 0.5 / total1 / p2

                        result.Value = estimate
                        logSE = 2.0 - (1.0 / total1) + (1.0 / success2) - (1.0 / total2)
                        logSE = Math.Sqrt(Math.Abs(logSE)) * Math.Abs(zValue)
                        result.Lower = 0

                        ' Upper is computed only when logSE is below 50; otherwise it stays at the
                        ' sentinel instead of an extreme multiple of the estimate.
                        If logSE < 50.0 Then

                            result.Upper = estimate * Math.Exp(logSE)
                        Else
                            result.Upper = -1.7E+308
                        End If

                    End If


                ElseIf success2 = 0.0 Then
                    'Deduce value from 'linear'
                    estimate = p1 / (0.5 / total2)
                    result.Value = estimate

                    logSE = (1.0 / success1) - (1.0 / total1) + 2.0 - (1.0 / total2)
                    logSE = Math.Sqrt(Math.Abs(logSE)) * Math.Abs(zValue)
                    result.Lower = estimate * Math.Exp(-logSE)

                    result.Upper = -1.7E+308

                ElseIf failure1 > 0.0 Or failure2 > 0.0 Then
                    ' Example: 8 of 10 against 5 of 10 gives ratio 1.6 and logSE = 1/8 - 1/10 +
                    ' 1/5 - 1/10 = 0.125. With z 1.96 the spread is about 0.693, so the limits are
                    ' near 0.8 and 3.2.
                    estimate = p1 / p2
                    result.Value = estimate

                    logSE = (1.0 / success1) - (1.0 / total1) + (1.0 / success2) - (1.0 / total2)


                    logSE = Math.Sqrt(Math.Abs(logSE)) * Math.Abs(zValue)
                    result.Lower = estimate * Math.Exp(-logSE)

                    If logSE < 50.0 Then
                        result.Upper = estimate * Math.Exp(logSE)
                    Else
                        result.Upper = -1.7E+308
                    End If
                Else
                    'Haldane estimators for small samples
                    'to prevent problems in calculation of intervals with 0's

                    adj1 = (total1 - 0.5) / total1
                    adj2 = (total2 - 0.5) / total2

                    ' This branch is reached only when neither group has failures, so both
                    ' proportions are 1. Each is shrunk to (n - 0.5)/n, so 10 of 10 becomes 0.95,
                    ' and logSE uses success - 0.5.
                    estimate = adj1 / adj2
                    result.Value = estimate


                    logSE = (1.0 / (success1 - 0.5)) - (1.0 / total1) + (1.0 / (success2 - 0.5)) - (1.0 / total2)

                    logSE = Math.Sqrt(Math.Abs(logSE)) * Math.Abs(zValue)
                    result.Lower = estimate * Math.Exp(-logSE)

                    If logSE < 50.0 Then
                        result.Upper = estimate * Math.Exp(logSE)
                    Else
                        result.Upper = -1.7E+308
                    End If

                End If

            Case 6 'log Ratio

                ' Counts are truncated to whole numbers and the totals are rebuilt from them, so a
                ' fractional count such as 7.6 counts as 7.
                whole1 = Int(success1)
                whole2 = Int(failure1)
                whole3 = Int(success2)
                whole4 = Int(failure2)
                total1 = whole1 + whole2
                total2 = whole3 + whole4

                If total1 <= 0.0 Or total2 <= 0.0 Then
                    'Illegal -report missing
                    Return
                Else
                    total = total1 + total2
                    p1 = whole1 / total1
                    p2 = whole3 / total2
                    'continuity correction
                    total1 += 0.5
                    ' Adding 0.5 to each success count and total keeps the ratio and the log terms
                    ' finite when a group has no successes; for example, 0 of 10 becomes 0.5/10.5.
                    total2 += 0.5
                    adj1 = (whole1 + 0.5) / total1
                    adj2 = (whole3 + 0.5) / total2

                    estimate = adj1 / adj2

                    result.Value = estimate
                    'based on renlevo1 but altered
                    logSE = (1.0 / (whole1 + 0.5)) - (1.0 / total1) + (1.0 / (whole3 + 0.5)) - (1.0 / total2)


                    logSE = Math.Sqrt(Math.Abs(logSE)) * Math.Abs(zValue)
                    result.Lower = estimate * Math.Exp(-logSE)

                    If logSE < 50.0 Then
                        result.Upper = estimate * Math.Exp(logSE)
                    Else
                        result.Upper = -1.7E+308
                    End If

                End If

            Case 8 'Score (Miettinen)
                ' Value is set only when p2 is positive, and the limits are searched only when all
                ' four counts are positive. Here index 5 of the argument array holds z squared
                ' rather than z. The lower search runs from 1e-9 up to the estimate and the upper
                ' from the estimate to 1e9.
                If p2 > 0.0 Then result.Value = p1 / p2

                If success1 > 0.0 And failure1 > 0.0 And success2 > 0.0 And failure2 > 0 Then

                    limitArgs = New Double() {0.0#, success1, failure1, success2, failure2, zValue * zValue, 0.0#}

                    maxIter = 500
                    tolerance = 0.0000000001
                    lowerStart = 0.000000001

                    upperStart = p1 / p2

                    result.Lower = BoundEvaluator.SolveRoot(6, 0, lowerStart, upperStart, tolerance, limitArgs, maxIter)
                    lowerStart = p1 / p2
                    upperStart = 1000000000.0

                    result.Upper = BoundEvaluator.SolveRoot(8, 0, lowerStart, upperStart, tolerance, limitArgs, maxIter)
                End If


            Case 9 'Adj Score (Simple + 0.5)
                result.Value = p1 - p2
                zSquared = zValue * zValue
                qa = total1 + zSquared
                ' The ±1 in qb and the ±s/n term in qc give separate quadratics for each side, so
                ' each group's low and high roots come from different equations.
                qb = (-success1 - success1 - zSquared + 1.0)
                qc = (success1 * success1 / total1 + (1.0 / (4.0 * total1)) - (success1 / total1))

                root = Math.Sqrt(Math.Abs(qb * qb - (4.0 * qa * qc)))
                low1 = ((-qb) - root) / (qa + qa)
                qb = (-success1 - success1 - zSquared - 1.0)
                qc = (success1 * success1 / total1 + (1.0 / (4.0 * total1)) + (success1 / total1))

                root = Math.Sqrt(Math.Abs(qb * qb - (4.0 * qa * qc)))
                high1 = ((-qb) + root) / (qa + qa)

                qa = total2 + zSquared
                qb = (-success2 - success2 - zSquared + 1.0)
                qc = (success2 * success2 / total2 + (1.0 / (4.0 * total2)) - (success2 / total2))

                root = Math.Sqrt(Math.Abs(qb * qb - (4.0 * qa * qc)))
                low2 = ((-qb) - root) / (qa + qa)

                qb = (-success2 - success2 - zSquared - 1.0)

                qc = (success2 * success2 / total2 + (1.0 / (4.0 * total2)) + (success2 / total2))

                root = Math.Sqrt(Math.Abs(qb * qb - (4.0 * qa * qc)))
                high2 = ((-qb) + root) / (qa + qa)


                ' The distances combine the two groups' gaps as a root of summed squares, with no
                ' z factor, since z already enters through the quadratics.
                lowerDist = Math.Sqrt(Math.Abs(((success1 / total1 - low1) ^ 2.0) + ((high2 - (success2 / total2)) ^ 2.0)))

                upperDist = Math.Sqrt(Math.Abs(((success1 / total1 - high1) ^ 2.0) + ((low2 - (success2 / total2)) ^ 2.0)))

                result.Lower = result.Value - lowerDist
                result.Upper = result.Value + upperDist


            Case 19, 119, 219
                If p2 > 0.0 Then result.Value = p1 / p2

                limitArgs = New Double() {0.0#, success1, failure1, success2, failure2, Math.Abs(zValue), 0.0#}

                maxIter = 500
                tolerance = 0.0000000001

                ' With no successes in group 1, both zero gives fixed values of 0 and 9.876E+300.
                ' Otherwise only the upper limit is searched, from the zero estimate up to 1e9,
                ' with index 5 negated. Exit Select still runs the tail below.
                If success1 = 0.0 Then
                    If success2 = 0.0 Then
                        result.Value = 0.0
                        result.Lower = 0.0
                        result.Upper = 9.876E+300
                        Exit Select
                    Else
                        result.Value = 0.0
                        result.Lower = 0.0

                        limitArgs(5) = -Math.Abs(zValue)
                        lowerStart = p1 / p2
                        upperStart = 1000000000.0
                        result.Upper = BoundEvaluator.SolveRoot(caseType, 0, lowerStart, upperStart, tolerance, limitArgs, maxIter)

                        Exit Select
                    End If
                End If

                ' With no successes in group 2, only the lower limit is searched over 1e-9 to
                ' 1000, and Value and Upper are set to 9.876E+300.
                If success2 = 0.0 Then
                    lowerStart = 0.000000001
                    upperStart = 1000.0
                    result.Lower = BoundEvaluator.SolveRoot(caseType, 0, lowerStart, upperStart, tolerance, limitArgs, maxIter)
                    result.Upper = 9.876E+300
                    result.Value = 9.876E+300
                Else
                    lowerStart = 0.000000001
                    upperStart = p1 / p2
                    result.Lower = BoundEvaluator.SolveRoot(caseType, 0, lowerStart, upperStart, tolerance, limitArgs, maxIter)

                    ' Index 5 is negated before the upper search, the same sign convention used in
                    ' case 3.
                    limitArgs(5) = -Math.Abs(zValue)
                    lowerStart = p1 / p2
                    upperStart = 1000000000.0
                    result.Upper = BoundEvaluator.SolveRoot(caseType, 0, lowerStart, upperStart, tolerance, limitArgs, maxIter)
                End If

            Case 20, 120 'Fisher exact variants

                q1 = 1.0 - p1
                q2 = 1.0 - p2

                If p2 > 0.0 And q1 > 0.0 Then

                    ' The estimate is (p1·q2)/(p2·q1); for example, 8 of 10 against 5 of 10 gives
                    ' (0.8·0.5)/(0.5·0.2) = 4.
                    result.Value = (p1 * q2) / p2 / (q1)

                End If

                limitArgs = New Double() {0.0#, success1, failure1, success2, failure2, Math.Abs(zValue), 0.0#}

                maxIter = 500
                tolerance = 0.0000000001

                ' If group 1 has no successes while group 2 is neither empty nor full, the
                ' estimate and lower limit are 0 and the upper limit is unavailable. Any other
                ' boundary count leaves all three at the sentinel.
                If success1 = 0.0 And success2 > 0.0 And success2 < total2 Then
                    result.Lower = 0.0
                    result.Upper = -1.7E+308
                    result.Value = 0.0
                ElseIf success1 = 0.0 Or success1 = total1 Or success2 = 0.0 Or success2 = total2 Then
                    result.Lower = -1.7E+308  'This can deal with the cases where the result will be extended (and it is unreliable).
                    result.Upper = -1.7E+308
                    result.Value = -1.7E+308
                Else
                    lowerStart = 0.000000001
                    If p2 > 0.0 And q1 > 0.0 Then
                        upperStart = (p1 * q2) / p2 / (q1)
                    End If
                    result.Lower = BoundEvaluator.SolveRoot(caseType, 0, lowerStart, upperStart, tolerance, limitArgs, maxIter)

                    limitArgs(5) = -Math.Abs(zValue)
                    lowerStart = (p1 * q2) / p2 / (q1)
                    upperStart = 1000000000.0
                    result.Upper = BoundEvaluator.SolveRoot(caseType, 0, lowerStart, upperStart, tolerance, limitArgs, maxIter)

                End If


        End Select

        'ensure that the limits are in the correct order
        If result.Lower <> -1.7E+308 And result.Upper <> -1.7E+308 Then
            ' Limits are compared only when both exist. A reversed pair, such as a negative zValue
            ' produces in case 2, is put back in order.
            If result.Lower > result.Upper Then
                Call MathHelper.OrderLimits(result.Lower, result.Upper)
            End If
        End If

        ' Only these difference methods are clamped to [-1, 1]; the ratio-scale cases keep their
        ' values, and case 0 already clamped itself. Equal limits, including two sentinels, have
        ' the upper limit moved to 0.9999999999.
        Select Case caseType
            Case 1, 2, 3, 4, 9
                'keep limits in range '1' or '-1'
                If result.Lower = result.Upper Then
                    result.Upper = 0.9999999999
                End If
                If result.Lower <> -1.7E+308 Then
                    If result.Lower < -1.0 Then
                        result.Lower = -1.0
                    End If
                End If
                If result.Upper <> -1.7E+308 Then
                    If result.Upper > 1.0 Then
                        result.Upper = 1.0
                    End If
                End If

        End Select
    End Sub

End Module
End Namespace
