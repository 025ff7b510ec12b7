Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module IntervalCalculator

        ''' <summary>Adds the squared deviation of x from mean to sumSquares.</summary>
        Public Sub AccumulateSquares(ByVal x As Double, ByVal mean As Double, ByRef sumSquares As Double)
            sumSquares = sumSquares + (x - mean) * (x - mean)
        End Sub

        ''' <summary>
        ''' Adds the cross product of the deviations of x and y from their means to crossProduct, and
        ''' the squared deviations of x and y to termX and termY (so that crossProduct /
        ''' sqrt(termX · termY) is the correlation of the two periods).
        ''' </summary>
        Public Sub AccumulateCrossProducts(ByVal x As Double, ByVal y As Double, ByVal meanX As Double, ByVal meanY As Double, _
                                          ByRef crossProduct As Double, ByRef termX As Double, ByRef termY As Double)
            crossProduct = crossProduct + (x - meanX) * (y - meanY)
            termX = termX + (x - meanX) * (x - meanX)
            termY = termY + (y - meanY) * (y - meanY)
        End Sub

        ''' <summary>
        ''' The count, standard deviation sqrt(SumSquares / (n - 1)) and standard error of the mean
        ''' of one cell. With fewer than two values the deviation and error are -1.7E+308.
        ''' </summary>
        Public Sub ComputeGroupInterval(ByVal level As Double, ByRef cell As CurveFit.CFCellStatsType)
            cell.Count = cell.validRowsCount
            If cell.validRowsCount < 2 Then
                cell.StdDev = -1.7E+308
                cell.StdError = -1.7E+308
                Return
            End If
            cell.StdDev = Math.Sqrt(cell.SumSquares / (cell.validRowsCount - 1))
            cell.StdError = cell.StdDev / Math.Sqrt(cell.validRowsCount)
        End Sub

        ''' <summary>
        ''' Two-sample t comparison of the two sequences of a crossover: kind 1 the treatment effect
        ''' (mean of a minus mean of b, on the half period differences), kind 2 the period effect (their
        ''' sum), kind 3 the carry-over (difference of the subject totals). The variance is pooled over
        ''' both sequences with n1 + n2 - 2 degrees of freedom. range gets the estimate (Floor), its
        ''' standard error (Ceiling, StandardError), t (Span), the two-sided probability (RangeDelta),
        ''' the degrees of freedom (Increment, DegreesOfFreedom) and the limits at confidence level
        ''' level (LowerBound/UpperBound, also in Lower/Upper and LowerLimit/UpperLimit).
        ''' </summary>
        Public Sub ComputeContrastInterval(ByVal kind As Integer, ByVal level As Double, ByRef range As CurveFit.RulerOptions, _
                                          ByRef a As CurveFit.CFCellStatsType, ByRef b As CurveFit.CFCellStatsType)
            Dim n1 As Double = a.validRowsCount
            Dim n2 As Double = b.validRowsCount
            Dim df As Double = n1 + n2 - 2
            Dim estimate As Double
            If kind = 2 Then
                estimate = a.Mean + b.Mean
            Else
                estimate = a.Mean - b.Mean
            End If
            range.Floor = estimate
            range.Increment = df
            range.DegreesOfFreedom = df
            If n1 < 1 OrElse n2 < 1 OrElse df <= 0 Then
                range.Ceiling = -1.7E+308 : range.StandardError = -1.7E+308
                range.Span = -1.7E+308 : range.RangeDelta = -1.7E+308
                range.LowerBound = -1.7E+308 : range.UpperBound = -1.7E+308
                range.Lower = -1.7E+308 : range.Upper = -1.7E+308
                range.LowerLimit = -1.7E+308 : range.UpperLimit = -1.7E+308
                Return
            End If
            Dim se As Double = Math.Sqrt((a.SumSquares + b.SumSquares) / df * (1 / n1 + 1 / n2))
            range.Ceiling = se
            range.StandardError = se
            If se > 0 Then
                range.Span = estimate / se
                range.RangeDelta = 2 * (1 - MathHelper2.TCdf(Math.Abs(range.Span), df))
            Else
                range.Span = -1.7E+308
                range.RangeDelta = -1.7E+308
            End If
            Dim tCritical As Double = MathHelper2.InverseT(1 - (1 - level) / 2, df)
            range.LowerBound = estimate - tCritical * se
            range.UpperBound = estimate + tCritical * se
            range.Lower = range.LowerBound
            range.Upper = range.UpperBound
            range.LowerLimit = range.LowerBound
            range.UpperLimit = range.UpperBound
        End Sub

        ''' <summary>
        ''' Westlake's symmetric confidence interval for the difference meanTest - meanReference with
        ''' standard error se and df degrees of freedom: k1 and k2 satisfy (k1 + k2) · se = 2 (meanTest
        ''' - meanReference) and P(k2 &lt; T &lt; k1) = 1 - 2 alpha; the interval is -delta to delta with
        ''' delta = k1 · se - (meanTest - meanReference). All three are -1.7E+308 without a standard
        ''' error or degrees of freedom.
        ''' </summary>
        Public Sub FindRangeBounds(ByRef k1 As Double, ByRef k2 As Double, ByRef delta As Double, ByVal alpha As Double, _
                                   ByVal se As Double, ByVal df As Double, ByVal meanReference As Double, ByVal meanTest As Double)
            k1 = -1.7E+308 : k2 = -1.7E+308 : delta = -1.7E+308
            If se <= 0 OrElse df <= 0 OrElse se = -1.7E+308 Then Return
            Dim difference As Double = meanTest - meanReference
            Dim total As Double = 2 * difference / se
            Dim coverage As Double = 1 - 2 * alpha
            ' Coverage grows from 0 (k1 = k2 = total / 2) towards 1 as k1 grows: bisection on k1.
            Dim low As Double = total / 2
            Dim high As Double = low + 1
            Do While MathHelper2.TCdf(high, df) - MathHelper2.TCdf(total - high, df) < coverage
                high = low + 2 * (high - low)
            Loop
            For iteration As Integer = 1 To 200
                Dim middle As Double = (low + high) / 2
                If MathHelper2.TCdf(middle, df) - MathHelper2.TCdf(total - middle, df) < coverage Then
                    low = middle
                Else
                    high = middle
                End If
            Next iteration
            k1 = (low + high) / 2
            k2 = total - k1
            delta = k1 * se - difference
        End Sub

    End Module
End Namespace
