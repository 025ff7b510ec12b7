' Scores how well exponential smoothing with one weight fits a series held at indexes 1 to
' intPeriods. Index 0 is never read. Each function first smooths backward from the last point to
' seed a starting forecast. It then walks forward and accumulates one-step-ahead errors under
' intCriterion: 1 sums squares, 2 sums absolute errors, and any other value sums absolute
' percentage errors. A weight outside 0 to 1 returns 1.7E+308 without reading the data.
Namespace Charting
Friend Module SmoothingErrors

    Public Function SimpleSmoothingError(ByRef intCriterion As Integer, ByRef dblSmoothingWeight As Double, ByRef intPeriods As Integer, ByRef dblDataArray() As Double) As Double

        Dim dblSumSquares As Double
        Dim j As Integer
        Dim dblForecast As Double
        Dim dblError As Double
        Dim dblPercentError As Double


        ' Make sure smoothing weight is in the range 0-1.
        If dblSmoothingWeight < 0.0# Or dblSmoothingWeight > 1.0# Then
            SimpleSmoothingError = 1.7E+308
            Exit Function
        End If

        ' Initialize sum.
        dblSumSquares = 0.0#

        ' Forecast the initial value by smoothing backward through the data.
        dblForecast = dblDataArray(intPeriods)
        ' Worked example with weight 0.5 and data(1..2) = 4, 2: the forecast starts at 2, stays 2
        ' at j=2, and becomes 3 at j=1.
        For j = intPeriods To 1 Step -1
            dblForecast = dblSmoothingWeight * dblDataArray(j) + (1.0 - dblSmoothingWeight) * dblForecast
        Next j

        ' Forecast and sum squares going forward.
        For j = 1 To intPeriods
            ' The error is taken before data(j) updates the forecast. In the example, j=1 gives
            ' error 1 and forecast 3.5, and j=2 gives error -1.5, so criterion 1 returns 3.25.
            dblError = dblDataArray(j) - dblForecast
            dblForecast = dblSmoothingWeight * dblDataArray(j) + (1.0 - dblSmoothingWeight) * dblForecast

            ' Select criteria.
            If intCriterion = 1 Then
                ' Least squares
                dblSumSquares = dblSumSquares + dblError * dblError
            ElseIf intCriterion = 2 Then
                ' Least absolute value
                dblSumSquares = dblSumSquares + Math.Abs(dblError)
            Else
                ' Least percentage error
                If dblDataArray(j) = 0.0# Then
                    ' A zero observation adds nothing to the percentage criterion, which avoids
                    ' dividing by zero.
                    dblPercentError = 0.0#
                Else
                    dblPercentError = Math.Abs(100.0# * dblError / dblDataArray(j))
                End If
                dblSumSquares = dblSumSquares + dblPercentError
            End If
        Next j

        ' Return criterion.
        SimpleSmoothingError = dblSumSquares

    End Function

    Public Function DoubleSmoothingError(ByRef intCriterion As Integer, ByRef dblSmoothingWeight As Double, ByRef intPeriods As Integer, ByRef dblDataArray() As Double) As Double

        Dim dblSumSquares As Double
        Dim dblLevel, dblTrend As Double
        Dim dblForecast As Double
        Dim dblTrendCorrection As Double
        Dim dblError As Double
        Dim j As Integer
        Dim dblPercentError As Double

        ' Make sure smoothing weight is in the range 0-1.
        If dblSmoothingWeight < 0.0# Or dblSmoothingWeight > 1.0# Then
            DoubleSmoothingError = 1.7E+308
            Exit Function
        End If

        ' With fewer than two periods the function exits without assigning, so it returns 0.
        If intPeriods < 2 Then Exit Function

        ' Initialize sum.
        dblSumSquares = 0.0#

        ' Load initial level and trend values.
        dblLevel = dblDataArray(intPeriods)
        ' Level and trend are both seeded from the last observation, then smoothed backward like
        ' the single version.
        dblTrend = dblDataArray(intPeriods)

        ' Estimate level and trend going backward
        For j = intPeriods To 1 Step -1
            dblLevel = dblSmoothingWeight * dblDataArray(j) + (1.0 - dblSmoothingWeight) * dblLevel
            dblTrend = dblSmoothingWeight * dblLevel + (1.0 - dblSmoothingWeight) * dblTrend
        Next j

        ' Forecast the initial value.
        dblForecast = dblLevel + dblLevel - dblTrend

        ' Estimate level and trend going foreward.
        For j = 1 To intPeriods
            ' dblTrendCorrection starts at 0. After that it holds the value computed at the end of
            ' the previous step, so each error compares data(j) with the prior step's 2*level -
            ' trend plus that correction.
            dblError = dblDataArray(j) - (dblForecast + dblTrendCorrection)
            dblLevel = dblSmoothingWeight * dblDataArray(j) + (1.0 - dblSmoothingWeight) * dblLevel
            dblTrend = dblSmoothingWeight * dblLevel + (1.0 - dblSmoothingWeight) * dblTrend
            dblForecast = dblLevel + dblLevel - dblTrend

            ' Computing forecast value.
            If dblSmoothingWeight < 1.0 Then
                ' The factor weight / (1 - weight) is undefined at weight 1, so the correction is
                ' forced to 0 there. At weight 0.5 the factor is 1, and the correction equals
                ' level minus trend.
                dblTrendCorrection = dblSmoothingWeight / (1.0 - dblSmoothingWeight) * (dblLevel - dblTrend)
            Else
                dblTrendCorrection = 0.0#
            End If

            ' Select criteria.
            If intCriterion = 1 Then
                ' Least squares
                dblSumSquares = dblSumSquares + dblError * dblError
            ElseIf intCriterion = 2 Then
                ' Least absolute value
                dblSumSquares = dblSumSquares + Math.Abs(dblError)
            Else
                ' Least percentage error
                If dblDataArray(j) = 0.0# Then
                    dblPercentError = 0.0#
                Else
                    dblPercentError = Math.Abs(100.0# * dblError / dblDataArray(j))
                End If
                dblSumSquares = dblSumSquares + dblPercentError
            End If
        Next j

        ' Return criterion.
        DoubleSmoothingError = dblSumSquares

    End Function

End Module
End Namespace
