Imports Charting

Public Class MissingModulesTests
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

    <Fact>
    Public Sub ArimaSumOfSquaresOfAnAr1Series()
        ' AR(1) with phi = 0.5 on 1, 2, 3: back-forecasting gives the exact sum of squares
        ' (1 - phi^2) w1^2 + (w2 - phi w1)^2 + (w3 - phi w2)^2 = 0.75 + 2.25 + 4 = 7.
        Dim off As Integer = 20, n As Integer = 3, total As Integer = 20 + 3 + 22
        Dim w(total) As Double, resid() As Double = Nothing, back() As Double = Nothing, ss As Double
        w(off + 1) = 1 : w(off + 2) = 2 : w(off + 3) = 3
        Dim phi() As Double = {0, 0.5}, none() As Double = {0}
        ArimaModule.ForwardBackwardPass(resid, w, back, phi, none, none, none, 1, off, n, total, 20, 1, 0, 0, 0, ss)
        Assert.Equal(7.0, ss, 6)
        Assert.Equal(2.0, resid(off + 3), 9)
    End Sub

    <Fact>
    Public Sub ArimaExpandsArWithADifferenceAndGivesPsiWeights()
        ' (1 - 0.5B)(1 - B) = 1 - 1.5B + 0.5B^2: phi* = 1.5, -0.5; psi1 = 1.5, psi2 = 1.5 * 1.5 - 0.5.
        Dim psi() As Double = Nothing, ar() As Double = Nothing, ma() As Double = Nothing
        Dim phi() As Double = {0, 0.5}, none() As Double = {0}
        ArimaModule.ComputeMaPolynomial(2, 1, 0, 1, 0, 1, 0, 0, 2, 1, phi, none, none, none, psi, ar, ma)
        Assert.Equal(1.5, ar(1), 12)
        Assert.Equal(-0.5, ar(2), 12)
        Assert.Equal(1.75, psi(2), 12)
    End Sub

    <Fact>
    Public Sub DurbinWatsonStatisticAndItsExactProbability()
        ' Residuals 1, -1, 0 of a mean-only fit: d = ((-2)^2 + 1^2) / 2 = 2.5. For n = 3 with an
        ' intercept D = (z1^2 + 3 z2^2) / (z1^2 + z2^2), so P(D <= 2.5) = P(z2^2 <= 3 z1^2)
        ' = (2 / pi) * atan(sqrt(3)) = 2/3.
        Dim dw As New Network.MRDWType
        Dim design(0, 3) As Double
        Dim resid() As Double = {0, 1, -1, 0}
        Estimator.ComputeDurbinWatson(3, 0, 0, resid, design, dw)
        Assert.Equal(2.5, dw.P, 12)
        Assert.Equal(2.0 / 3.0, dw.PosProb, 6)
    End Sub

    <Fact>
    Public Sub SignedRankAndSignTestAgainstAMedianOfZero()
        ' 1, 2, 3, 4, -5: the ranks of |d| are 1 to 5 and only rank 5 is negative, so W+ = 10.
        ' W+ >= 10 means W- <= 5: 10 of the 32 sign patterns ({}, 1, 2, 3, 4, 5, 1+2, 1+3, 1+4,
        ' 2+3), 0.3125. Sign test: 4 of 5 above, P(X >= 4) = 6/32.
        Dim w As New PassMarkovModule.WilcoxonType
        RunTester.InitWilcoxon(w)
        RunTester.RunWilcoxonTest(5, New Double() {0, 1, 2, 3, 4, -5}, 0.0, w, Nothing)
        Assert.Equal(10.0, CDbl(w.SumRanks), 12)
        Assert.Equal(10.0 / 32.0, w.ExactProb.Upper, 12)
        Assert.Equal(6.0 / 32.0, w.BinomProb.Upper, 12)
    End Sub
End Class
