' Autoregressive and ARMA helpers that pass all inputs and results through ByRef arguments and use
' 1-based arrays, with element 0 of a coefficient array as the lag-zero slot.
' ComputeResidualCorrelation fits AR coefficients with LevinsonDurbinRecursion, filters the series
' into residuals, then correlates those residuals. StepDownReflection runs the same order-by-order
' coefficient update, driven by autocovariances instead of raw data. The fitted coefficients enter
' residuals with a plus sign, whereas UpdateArmaRecursion and ComputeImpulseResponse subtract the
' AR terms, so coefficients moved between them need their sign convention checked.
Namespace Charting
Partial Module LinearPredictor

    ''' <summary>
    ''' Fits an autoregression of order arOrder to series and passes its residuals to
    ''' ResidualAutocorrelations. errorCode stays 0 on success, takes the fit's flag if the
    ''' fit fails, and is 5 if the correlation step reports a nonzero status.
    ''' </summary>
    Public Sub ComputeResidualCorrelation(ByRef seriesLength As Integer, ByRef arOrder As Integer, ByRef lagCount As Integer, ByRef extraLength As Integer, ByRef series As Double(), ByRef variance As Double, ByRef arCoefficients As Double(), ByRef correlations As Double(), ByRef errorCode As Integer)

        errorCode = 0
        Dim residualLength As Integer = seriesLength - arOrder
        ' The residual buffer is widened when extraLength + arOrder - lagCount exceeds the n - p
        ' residuals actually produced.
        If extraLength + arOrder - lagCount > residualLength Then residualLength = extraLength + arOrder - lagCount
        Dim lag As Integer, status As Integer, timeIndex As Integer, residualCount As Integer, residualVariance As Double, workSize As Integer, workArray As Double(), residual As Double, residuals As Double()
        ReDim workArray(extraLength), residuals(residualLength)
        If arOrder <= 0 Then Exit Sub
        LevinsonDurbinRecursion(seriesLength, arOrder, series, residualVariance, arCoefficients, errorCode)
        If errorCode <> 0 Then Exit Sub

        ' Residual at time t is x(t) + sum a(lag)·x(t-lag); only times p+1..n have a full lag
        ' window, so residuals(1..n-p) are filled.
        For timeIndex = arOrder + 1 To seriesLength
            residual = series(timeIndex)
            For lag = 1 To arOrder
                residual += arCoefficients(lag) * series(timeIndex - lag)
            Next
            residuals(timeIndex - arOrder) = residual

        Next
        If lagCount > 0 Then
            residualCount = seriesLength - arOrder
            workSize = 4 * lagCount
            ResidualAutocorrelations(residualCount, lagCount, workSize, residuals, variance, correlations, status)
            If status <> 0 Then errorCode = 5
        End If


    End Sub

    Public Sub UpdateArmaRecursion(ByRef innovations As Double(), ByRef forward As Double(), ByRef backward As Double(), ByRef arCoefficients As Double(), ByRef maCoefficients As Double(), ByRef offset As Integer, ByRef seriesLength As Integer, ByRef reserved As Integer, ByRef backcastLength As Integer, ByRef arOrder As Integer, ByRef maOrder As Integer, ByRef sumOfSquares As Double)
        arCoefficients(0) = -1.0
        maCoefficients(0) = -1.0

        Dim message As String
        ' Backward pass from the series end: b(t) = f(t) - sum a·f(t+lag) + sum ma·b(t+lag).
        ' Forward values at times 1..seriesLength, and backward values beyond seriesLength -
        ' arOrder, are read as they are on entry.
        For time As Integer = seriesLength - arOrder To 1 Step -1

            Dim index As Integer, lag As Integer
            index = time + offset
            backward(index) = forward(index)
            For lag = 1 To arOrder : backward(index) = backward(index) - arCoefficients(lag) * forward(index + lag) : Next
            For lag = 1 To maOrder : backward(index) = backward(index) + maCoefficients(lag) * backward(index + lag) : Next
        Next

        ' Backcasts values for times 0 down to -backcastLength by running the model in reverse;
        ' array index is time + offset, so offset must be at least backcastLength.
        For time As Integer = 0 To -backcastLength Step -1

            Dim index As Integer = time + offset
            forward(index) = backward(index)
            For lag As Integer = 1 To arOrder : forward(index) += arCoefficients(lag) * forward(index + lag) : Next
            For lag As Integer = 1 To maOrder : forward(index) -= maCoefficients(lag) * backward(index + lag) : Next
        Next

        sumOfSquares = 0.0
        For time As Integer = 1 - backcastLength To seriesLength
            Dim index As Integer = time + offset
            innovations(index) = forward(index)
            message = ""
            ' Any value above 1e20 aborts with sumOfSquares = -100, a result that no real sum of
            ' squares can produce.
            If Math.Abs(innovations(index)) > 10.0 ^ 20.0 Then
                sumOfSquares = -100
                Exit Sub
            End If

            Dim lag As Integer, laggedIndex As Integer
            For lag = 1 To arOrder
                laggedIndex = index - lag
                ' The test is on the array index, not the time, so lags that fall below index 1
                ' are skipped.
                If laggedIndex > 0 Then innovations(index) = innovations(index) - arCoefficients(lag) * forward(laggedIndex)
            Next
            For lag = 1 To maOrder
                laggedIndex = index - lag
                If laggedIndex > 0 Then innovations(index) = innovations(index) + maCoefficients(lag) * innovations(laggedIndex)
            Next
            ' Backcast times (time <= 0) feed later innovations but are kept out of the sum of
            ' squares.
            If time > 0 Then
                sumOfSquares += (innovations(index) * innovations(index))
            End If

        Next
    End Sub

    Public Sub LevinsonDurbinRecursion(ByRef seriesLength As Integer, ByRef order As Integer, ByRef series As Double(), ByRef variance As Double, ByRef coefficients As Double(), ByRef errorFlag As Integer)

        Dim denominator As Double, backward As Double(), forward As Double()


        ReDim forward(seriesLength), backward(seriesLength)

        errorFlag = 0
        variance = 0
        Dim index As Integer, currentOrder As Integer, mirrorIndex As Integer, halfOrder As Integer, numerator As Double, reflection As Double, temp As Double, scale As Double
        ' Variance starts as the mean square of the raw series, with no mean removed; denominator
        ' starts at twice the total sum of squares.
        For index = 1 To seriesLength : variance += series(index) * series(index) : Next : denominator = variance * 2 : variance /= seriesLength
        If order = 0 Then Exit Sub

        For index = 1 To seriesLength : forward(index) = series(index) : backward(index) = series(index) : Next
        scale = 1
        currentOrder = 0
        Do

            currentOrder += 1
            numerator = 0
            ' Example with series [1, 2] at order 1: numerator = f(2)·b(1) = 2, denominator = 10 -
            ' 1 - 4 = 5, reflection = -0.8, scale = 0.36, variance = 2.5·0.36 = 0.9.
            For index = currentOrder + 1 To seriesLength : numerator += forward(index) * backward(index - 1) : Next

            ' Scaling by the previous (1 - k²) and dropping the edge terms f(m)² and b(n)² updates
            ' the energy of the remaining error terms without re-summing them.
            denominator = scale * denominator - forward(currentOrder) ^ 2 - backward(seriesLength) ^ 2
            reflection = -2 * numerator / denominator
            scale = 1 - reflection ^ 2
            variance *= scale

            ' A reflection with |k| >= 1 stops the fit with errorFlag 1 before that order's
            ' coefficient is stored.
            If scale <= 0# Then errorFlag = 1 : Exit Sub
            coefficients(currentOrder) = reflection
            If currentOrder <> 1 Then
                halfOrder = CInt(Int(currentOrder / 2))
                ' Coefficients are updated in symmetric pairs, a(i) and a(m-i), with temp holding
                ' the old a(i). When m is even, the middle index is its own mirror and is updated
                ' only once.
                For index = 1 To halfOrder : mirrorIndex = currentOrder - index

                    temp = coefficients(index)
                    coefficients(index) = temp + reflection * coefficients(mirrorIndex)
                    If index <> mirrorIndex Then coefficients(mirrorIndex) += reflection * temp
                Next
            End If
            If currentOrder = order Then
                Exit Sub
            End If
            ' Runs downward so that backward(index-1) still holds the previous order's value when
            ' it is used.
            For index = seriesLength To currentOrder + 1 Step -1
                temp = forward(index)


                forward(index) = temp + reflection * backward(index - 1)
                backward(index) = backward(index - 1) + reflection * temp

            Next
        Loop
    End Sub

    Public Sub StepDownReflection(ByRef order As Integer, ByRef initialVariance As Double, ByRef autocovariances As Double(), ByRef variance As Double, ByRef coefficients As Double(), ByRef errorFlag As Integer)


        ' initialVariance plays the role of the lag-0 autocovariance; with order 0 it is returned
        ' unchanged.
        variance = initialVariance
        errorFlag = 0
        If order = 0 Then Exit Sub
        Dim lag As Integer
        Dim currentOrder As Integer = 0

        Dim halfOrder As Integer, mirrorIndex As Integer, sum As Double, reflection As Double
        While True
            currentOrder = currentOrder + 1
            sum = autocovariances(currentOrder)
            If currentOrder <> 1 Then
                For lag = 1 To currentOrder - 1 : sum += coefficients(lag) * autocovariances(currentOrder - lag) : Next
            End If

            ' Example: c0 = 1, c1 = 0.5 gives reflection = -0.5, variance = 0.75, coefficients(1)
            ' = -0.5.
            reflection = -sum / variance

            variance *= (1.0 - reflection * reflection)
            ' A nonpositive prediction variance sets errorFlag 1; coefficients of lower orders are
            ' left in place.
            If variance <= 0# Then
                errorFlag = 1
                Exit Sub
            End If

            coefficients(currentOrder) = reflection
            If currentOrder <> 1 Then
                halfOrder = CInt(Int(currentOrder / 2))
                For lag = 1 To halfOrder : mirrorIndex = currentOrder - lag : sum = coefficients(lag)

                    coefficients(lag) = sum + reflection * coefficients(mirrorIndex)
                    If lag <> mirrorIndex Then coefficients(mirrorIndex) += reflection * sum
                Next
            End If
            If currentOrder >= order Then
                Exit Sub
            End If
        End While

    End Sub

    '!> Routine computes the first ( count + 1 ) coefficients of the power series
    Public Sub ComputeImpulseResponse(ByRef count As Integer, ByRef arOrder As Integer, ByRef maOrder As Integer, ByRef arCoefficients As Double(), ByRef maCoefficients As Double(), ByRef weights As Double())
        ' Writes 1.0 into element 0 of both coefficient arrays, overwriting the caller's values.
        arCoefficients(0) = 1.0 : maCoefficients(0) = 1.0 : weights(0) = 1.0
        Dim arTerm As Double, previousWeight As Double

        For term As Integer = 1 To count : Dim lag As Integer
            For lag = 1 To arOrder
                If lag > 0 And lag <= arOrder Then
                    arTerm = arCoefficients(lag)
                Else
                    arTerm = 0.0
                End If
                If term - lag >= 0 Then
                    previousWeight = weights(term - lag)
                Else
                    previousWeight = 0.0
                End If


                ' Adds onto the current weights(term), so weights(1..count) must be zero on entry.
                ' Example: arOrder 1 with a1 = 0.5 and maOrder 1 with ma1 = 0.3 gives w1 = 0.5 -
                ' 0.3 = 0.2 and w2 = 0.5·0.2 = 0.1.
                weights(term) = weights(term) + arTerm * previousWeight
            Next

            ' MA coefficients only enter at terms up to maOrder; later weights follow the AR
            ' recursion alone.
            If term > 0 And term <= maOrder Then weights(term) -= maCoefficients(term)
        Next

    End Sub

End Module
End Namespace
