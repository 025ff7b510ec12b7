Imports Charting

Public Class Percentiles2RankedQuantileTests
    <Fact>
    Public Sub MedianOfTiedValuesFromRunningCounts()
        ' Values 1, 2, 2, 2, 5, 7 as distinct values with running counts 1, 4, 5, 6.
        Dim y() As Double = {0, 1, 2, 5, 7}
        Dim counts() As Integer = {0, 1, 4, 5, 6}
        ' Position p(n + 1): 0.5 * 7 = 3.5 falls between items 3 and 4, both 2.
        Assert.Equal(2.0, Percentiles2.ComputeRankedQuantile(1, 0.5, 4, y, counts), 10)
        ' 0.75 * 7 = 5.25: a quarter of the way from item 5 (5) to item 6 (7).
        Assert.Equal(5.5, Percentiles2.ComputeRankedQuantile(1, 0.75, 4, y, counts), 10)
    End Sub
End Class
