Imports Charting

Public Class KaplanMeierEstimateTests
    <Fact>
    Public Sub SurvivalAndGreenwoodErrorOfAFiveSubjectSample()
        ' Times 1 (death), 2 (censored), 3 (two deaths), 4 (death), all entering at 0: at risk 5, 4,
        ' 3, 1. S(1) = 4/5, S(2) = 4/5, S(3) = 4/5 * (1 - 2/3) = 4/15, S(4) = 0.
        ' Greenwood at 3: S * sqrt(1/(5*4) + 2/(3*1)) = 4/15 * sqrt(0.716667) = 0.225750.
        Dim rows(4) As ChartDataModule.KMRowType
        Dim times() As Double = {0, 1, 2, 3, 4}
        Dim counts() As Double = {0, 1, 1, 2, 1}
        Dim censor() As Integer = {0, 1, 0, 1, 1}
        For i As Integer = 1 To 4
            rows(i).Time = times(i) : rows(i).Count = counts(i) : rows(i).Censor = censor(i)
        Next i
        Dim km As ChartDataModule.KMType
        KaplanMeierAnalysis.ComputeKaplanMeier(4, km, rows)
        Assert.Equal(5.0, rows(1).Risk)
        Assert.Equal(0.8, rows(2).ST.Value, 9)
        Assert.Equal(4.0 / 15.0, rows(3).ST.Value, 9)
        Assert.Equal(4.0 / 15.0 * Math.Sqrt(0.05 + 2.0 / 3.0), rows(3).ST.SE, 9)
        Assert.Equal(0.0, rows(4).ST.Value, 9)
    End Sub
End Class
