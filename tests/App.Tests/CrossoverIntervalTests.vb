Imports Charting

Public Class CrossoverIntervalTests
    <Fact>
    Public Sub TreatmentEffectOfATwoByTwoCrossover()
        ' Half period differences 1, 2, 3 in sequence 1 and -1, 0, 1 in sequence 2: means 2 and 0,
        ' each SS = 2, pooled variance 4 / 4 = 1, SE = sqrt(1/3 + 1/3) = 0.8164966, t = 2.4494897 on
        ' 4 df. For 4 df the two-sided p is 1 - x(3 - x^2)/2 with x = t / sqrt(t^2 + 4) = sqrt(0.6):
        ' 0.0704840. The 95% limits are 2 -/+ 2.7764451 * SE.
        Dim a, b As CurveFit.CFCellStatsType
        Dim x1() As Double = {1, 2, 3}
        Dim x2() As Double = {-1, 0, 1}
        a.validRowsCount = 3 : a.Mean = 2
        b.validRowsCount = 3 : b.Mean = 0
        For i As Integer = 0 To 2
            IntervalCalculator.AccumulateSquares(x1(i), a.Mean, a.SumSquares)
            IntervalCalculator.AccumulateSquares(x2(i), b.Mean, b.SumSquares)
        Next
        IntervalCalculator.ComputeGroupInterval(0.95, a)
        Assert.Equal(1.0, a.StdDev, 9)
        Assert.Equal(1 / Math.Sqrt(3), a.StdError, 9)

        Dim treatment As CurveFit.RulerOptions
        IntervalCalculator.ComputeContrastInterval(1, 0.95, treatment, a, b)
        Assert.Equal(2.0, treatment.Floor, 9)
        Assert.Equal(4.0, treatment.Increment, 9)
        Assert.Equal(0.8164966, treatment.Ceiling, 6)
        Assert.Equal(2.4494897, treatment.Span, 6)
        Assert.Equal(0.070484, treatment.RangeDelta, 5)
        Assert.Equal(2 - 2.7764451 * 0.8164966, treatment.LowerBound, 5)
        Assert.Equal(2 + 2.7764451 * 0.8164966, treatment.UpperBound, 5)
    End Sub

    <Fact>
    Public Sub WestlakeIntervalWithEqualMeansIsTheCentralOne()
        ' With equal formulation means k1 = -k2 = t(0.95; 4 df) = 2.1318468 for alpha 0.05, and the
        ' symmetric bound is k1 * SE.
        Dim k1, k2, delta As Double
        IntervalCalculator.FindRangeBounds(k1, k2, delta, 0.05, 2.0, 4, 10, 10)
        Assert.Equal(2.1318468, k1, 5)
        Assert.Equal(-2.1318468, k2, 5)
        Assert.Equal(2 * 2.1318468, delta, 4)
    End Sub
End Class
