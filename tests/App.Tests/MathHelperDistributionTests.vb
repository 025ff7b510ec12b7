Imports Charting

Public Class MathHelperDistributionTests
    <Fact>
    Public Sub NormalMatchesTableValues()
        Assert.Equal(0.9750021, MathHelper2.NormalCdf(1.96), 6)
        Assert.Equal(0.1586553, MathHelper2.NormalCdf(-1.0), 6)
        Assert.Equal(0.0000317, MathHelper2.NormalCdf(-4.0), 7)
        Assert.Equal(-1.959964, MathHelper2.NormalQuantile(0.025), 5)
        Assert.Equal(2.326348, MathHelper2.InverseNormal(0.99), 5)
    End Sub

    <Fact>
    Public Sub TMatchesTableValues()
        Assert.Equal(2.228139, MathHelper2.InverseT(0.975, 10), 5)
        Assert.Equal(-2.015048, MathHelper2.InverseT(0.05, 5), 5)
        Assert.Equal(0.975, MathHelper2.TCdf(2.228139, 10), 6)
        Assert.Equal(0.025, MathHelper2.TCdf(-12.7062, 1), 5)
    End Sub

    <Fact>
    Public Sub ChiSquareAndFMatchTableValues()
        Assert.Equal(0.95, MathHelper2.Evaluate(3.841459, 1), 6)
        Assert.Equal(18.307038, MathHelper2.InverseChiSquare(0.95, 10), 4)
        Assert.Equal(0.95, MathHelper2.FProb(3.708265, 3, 10), 6)
        ' The quantile used for standardized-ratio limits: an F quantile (F(0.95; 3, 10) = 3.708).
        Assert.Equal(3.708265, MathHelper2.FQuantile(0.95, 3, 10), 4)
    End Sub

    <Fact>
    Public Sub BinomialPairProbabilityIsTheProductOfTwoBinomials()
        ' C(3,1)/8 * C(4,2)/16
        Assert.Equal(0.140625, MathHelper2.GR_PMF2(1, 2, 3, 4, 0.5, 0.5), 10)
        Assert.Equal(0.0, MathHelper2.GR_PMF2(4, 2, 3, 4, 0.5, 0.5), 10)
    End Sub

    <Fact>
    Public Sub PowerOfTTestFollowsTheNoncentralT()
        ' No effect: the power is the level. Large df and noncentrality 2.8: the familiar 80%.
        Assert.Equal(0.05, MathHelper2.PowerT(0, 0.0, 20, 0.05), 6)
        Assert.Equal(0.7995, MathHelper2.PowerT(0, 2.8, 100000, 0.05), 3)
        Assert.Equal(0.8, MathHelper2.PowerT(2, 2.486475, 100000, 0.05), 3)
    End Sub

    <Fact>
    Public Sub ExactCorrelationAndSmirnovProbabilities()
        ' Under rho = 0, r = 0.5 with n = 10 is t = 1.63299 on 8 df.
        Assert.Equal(MathHelper2.TCdf(0.5 * Math.Sqrt(8) / Math.Sqrt(0.75), 8), MathHelper2.CorrelationProbability(0.5, 10, 0), 5)
        Assert.True(MathHelper2.CorrelationProbability(0.5, 10, 0.5) > 0.4 AndAlso MathHelper2.CorrelationProbability(0.5, 10, 0.5) < 0.6)
        ' Two samples of 2: the two splits with full separation out of 6 give D = 1.
        Assert.Equal(1.0 / 3.0, MathHelper2.KolmogorovSmirnovProb(2, 2, 1.0), 10)
    End Sub

    <Fact>
    Public Sub ControlChartConstantsMatchTheTables()
        Dim d2Table() As Double = Nothing, d3Table() As Double = Nothing
        Assert.Equal(1.128, MathHelper2.GetD2(2, d2Table), 3)
        Assert.Equal(2.326, MathHelper2.GetD2(5, d2Table), 3)
        Assert.Equal(0.853, MathHelper2.GetD3(2, d3Table), 3)
        Assert.Equal(0.864, MathHelper2.GetD3(5, d3Table), 3)
        Assert.Equal(0.9400, MathHelper2.GetC4(5), 4)
        Assert.Equal(0.3412, MathHelper2.GetF1(5, MathHelper2.GetC4(5)), 4)
    End Sub
End Class
