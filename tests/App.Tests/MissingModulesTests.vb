Imports Charting

Public Class MissingModulesTests
    <Fact>
    Public Sub DemingSlopeWithEqualErrorVariances()
        ' x = 0, 1, 2 and y = 0, 2, 2 with no replicates: Lambda = 1. Sxx = 2, Syy = 8/3, Sxy = 2,
        ' so b1 = (8/3 - 2 + sqrt((2/3)^2 + 4 * 2^2)) / (2 * 2) = 1.18046 and b0 = 4/3 - b1.
        Dim reg As New DemingModel.DemingRegType
        reg.NumYVars = 1 : reg.NumXVars = 1
        ReDim reg.Group(1)
        reg.Group(1).SetupGroupSums(3, 1, 1)
        Dim xs() As Double = {0, 1, 2}, ys() As Double = {0, 2, 2}
        For i As Integer = 1 To 3
            reg.Group(1).N = i
            reg.Group(1).Weights(i) = 1
            reg.Group(1).XData(i) = xs(i - 1)
            reg.Group(1).YData(i) = ys(i - 1)
        Next
        DemingCalculator.ComputeGroupStats(1, reg, 0)
        Dim slope As Double = (2.0 / 3.0 + Math.Sqrt(4.0 / 9.0 + 16.0)) / 4.0
        Assert.False(reg.Group(1).BetaError)
        Assert.Equal(1.0, reg.Group(1).Lambda, 12)
        Assert.Equal(slope, reg.Group(1).Beta(1), 9)
        Assert.Equal(4.0 / 3.0 - slope, reg.Group(1).Beta(0), 9)
    End Sub

    <Fact>
    Public Sub MomentSkewnessAndKurtosisOfASmallSample()
        ' 1, 2, 3, 10: mean 4, deviations -3, -2, -1, 6; m2 = 50/4, m3 = 180/4, m4 = 1394/4, so
        ' sqrt(b1) = 45 / 12.5^1.5 = 1.018233 and b2 = 348.5 / 156.25 = 2.23040. n = 4 is too small
        ' for the z scores, which stay unset.
        Dim test As New NormalityTests.NormTestType
        MomentsCalculator.InitNormTest(test)
        Dim sums() As Double = {0, 0, 50, 180, 1394}
        Dim moments() As Double = {0, 0, 12.5, 45, 348.5}
        MomentsCalculator.ComputeMomentTest(4.0, sums, moments, test)
        Assert.Equal(45.0 / 12.5 ^ 1.5, test.SqrtB1, 9)
        Assert.Equal(2.2304, test.B2Statistic, 9)
        Assert.Equal(-1.7E+308, test.SqrtB1ZScore)
    End Sub
End Class
