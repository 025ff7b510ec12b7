Imports Charting

Public Class WeibullMomentsTests
    <Fact>
    Public Sub MomentsOfAWeibullWithShapeTwo()
        ' Shape 2, scale 1, threshold 0.5: mean 0.5 + Gamma(1.5) = 0.5 + sqrt(pi)/2, variance
        ' Gamma(2) - Gamma(1.5)^2 = 1 - pi/4, mode 0.5 + sqrt(1/2), median 0.5 + sqrt(ln 2).
        Dim w As New StatisticalRecords.WeibullParmsType
        w.Shape.Value = 2 : w.Scale.Value = 1 : w.Threshold.Value = 0.5
        WeibullFunctions.ComputeWeibullMoments(w)
        Assert.Equal(0.5 + Math.Sqrt(Math.PI) / 2, w.Mean, 6)
        Assert.Equal(1 - Math.PI / 4, w.Variance, 6)
        Assert.Equal(0.5 + Math.Sqrt(0.5), w.Mode, 9)
        Assert.Equal(0.5 + Math.Sqrt(Math.Log(2)), w.median, 9)
    End Sub

    <Fact>
    Public Sub LogisticHazardIsTheCdfOverTheSpread()
        ' Logistic with location 0 and spread 1 at x = 1: the hazard f/S is F(1) = 1 / (1 + e^-1).
        Dim bv() As Double = {0, 0, 1}
        Assert.Equal(1 / (1 + Math.Exp(-1)), SurvivalFunctions.Density(1.0, 7, bv), 12)
    End Sub

    <Fact>
    Public Sub CensoredLastRowTiedWithAFailureCountsBeforeItsRank()
        ' Failures at 1, 2 and 3 and a censored unit at 3 (the last row), mean ranks over 4
        ' units: the tied censored unit is removed before the failure at 3, whose rank is then
        ' 2 + (5 - 2) / (5 - 3) = 3.5, so its X is ln(-ln(1 - 3.5 / 5)).
        Dim s As New StatisticalRecords.ChartSettings
        ReDim s.Groups(1)
        s.CurrentGroup = 1 : s.PlottingPositionType = 2
        s.Groups(1).N = 4 : s.Groups(1).SumTotalCount = 4
        Dim rows(4) As StatisticalRecords.WeibullRowType
        For r As Integer = 1 To 4
            rows(r).Time = Math.Min(r, 3) : rows(r).Count = 1 : rows(r).Censor = If(r < 4, 1, 0)
        Next
        WeibullFunctions.FitRankRegression(s, rows)
        Assert.Equal(Math.Log(-Math.Log(1 - 3.5 / 5)), rows(3).X, 9)
    End Sub
End Class
