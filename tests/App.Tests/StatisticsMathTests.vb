Imports Charting

Public Class StatisticsMathTests
    <Fact>
    Public Sub MillsRatioIsDensityOverUpperTail()
        Dim ratio As Double
        StatisticsMath.ComputeMillsRatio(1.0, ratio, 0.0000000001)
        ' phi(1) / Q(1) = 0.2419707 / 0.1586553
        Assert.Equal(1.525135, ratio, 4)
        StatisticsMath.ComputeMillsRatio(3.0, ratio, 0.0000000001)
        ' phi(3) / Q(3) = 0.004431848 / 0.001349898
        Assert.Equal(3.283063, ratio, 4)
    End Sub
End Class
