Imports Charting

Public Class RobustStatisticsTests
    <Fact>
    Public Sub MedianAbsoluteDeviationIgnoresTheOutlier()
        ' |{1, 2, 3, 4, 100} - 3| sorted is {0, 1, 1, 2, 97}: the middle one is 1.
        Assert.Equal(1.0, RobustStatistics.MedianAbsoluteDeviation(5, 3.0, New Double() {0, 1, 2, 3, 4, 100}), 12)
        ' |{1, 2, 3, 4} - 2.5| sorted is {0.5, 0.5, 1.5, 1.5}: the mean of the middle two is 1.
        Assert.Equal(1.0, RobustStatistics.MedianAbsoluteDeviation(4, 2.5, New Double() {0, 1, 2, 3, 4}), 12)
    End Sub
End Class
