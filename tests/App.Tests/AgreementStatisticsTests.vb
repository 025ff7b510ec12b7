Imports Charting

Public Class AgreementStatisticsTests
    <Fact>
    Public Sub FisherExactTestOfATwoByTwoTable()
        ' Rows (3, 1) and (1, 3): every margin is 4 and N = 8, so P(a = k) = C(4,k)^2 / 70, giving
        ' 1, 16, 36, 16, 1 over 70. The observed a = 3 has 16/70; tables no more probable are
        ' k = 0, 1, 3, 4 (34/70); the difference of proportions 0.5 or more is k = 3, 4 (17/70).
        Dim table As New RowData.TableAnalysis
        table.Cell11 = 3 : table.Cell12 = 1 : table.Cell21 = 1 : table.Cell22 = 3
        AgreementStatistics.ComputeTwoByTwoTest(table)
        Assert.Equal(0, table.ErrorCode)
        Assert.Equal(34.0 / 70.0, table.TwoTailProbability, 9)
        Assert.Equal(17.0 / 70.0, table.UpperTailProbability, 9)
        Assert.Equal(69.0 / 70.0, table.LowerTailProbability, 9)
        ' Yates: each cell is 1 from its expected 2, so (1 - 0.5)^2 / 2 four times = 0.5.
        Assert.Equal(0.5, table.ChiSquare, 9)
        Assert.Equal(0.4795001, table.ChiSquareProbability, 5)
        ' (9 - 1) / sqrt(4^4)
        Assert.Equal(0.5, table.Phi, 9)
        Assert.Equal(0.5, table.ProportionDifference, 9)
    End Sub

    <Fact>
    Public Sub TwoByTwoTableWithAnEmptyMarginIsAnError()
        Dim table As New RowData.TableAnalysis
        table.Cell11 = 0 : table.Cell12 = 0 : table.Cell21 = 2 : table.Cell22 = 3
        AgreementStatistics.ComputeTwoByTwoTest(table)
        Assert.Equal(1, table.ErrorCode)
    End Sub

    <Fact>
    Public Sub OddsRatioLimitsOfATwoByTwoTableAreInOrder()
        ' With 0.5 added to each cell, 10.5 20.5 / 5.5 15.5: odds ratio 1.44346, log SE 0.62478, so at level
        ' 0.05 the limits are exp(0.36704 -+ 1.95996 * 0.62478) = 0.42422 and 4.91157.
        Dim table As New RowData.TableAnalysis
        table.a = 10 : table.b = 20 : table.c = 5 : table.d = 15
        table.ConfLevel = 0.05
        ReportWriter3.ComputeAllEstimates(table)
        Assert.Equal(0.42422, table.OddsRatioLower, 4)
        Assert.Equal(4.91157, table.OddsRatioUpper, 4)
    End Sub

    <Fact>
    Public Sub RankScoreStatisticWithTies()
        ' Groups (3, 1) and (1, 3) over two levels: S = 3*3 - 1*1 = 8, and with the tie correction
        ' Var = 4*4/7 * (64 - (64 + 64)/8) / 3 = 36.571, Z = 8 / 6.0474 = 1.3229.
        Dim counts(2, 2) As Double
        counts(1, 1) = 3 : counts(1, 2) = 1 : counts(2, 1) = 1 : counts(2, 2) = 3
        counts(1, 0) = 4 : counts(2, 0) = 4 : counts(0, 1) = 4 : counts(0, 2) = 4 : counts(0, 0) = 8
        Dim result As New ScoreStatistics
        AgreementStatistics.ComputeScoreStatistic(2, counts, result)
        Assert.Equal(8.0, result.Statistic, 9)
        Assert.Equal(256.0 / 7.0, result.Variance, 9)
        Assert.Equal(1.322876, result.ZValue, 5)
        Assert.Equal(0.1858767, result.TwoSidedProbability, 5)
    End Sub
End Class
