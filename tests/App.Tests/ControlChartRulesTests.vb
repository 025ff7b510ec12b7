Imports Charting

Public Class ControlChartRulesTests
    <Fact>
    Public Sub XbarPointBeyondThreeSigmaOfTheSubgroupMeanSignals()
        ' Centre 10, process sigma 2, subgroups of 4: the mean's sigma is 2 / sqrt(4) = 1, so the
        ' 3-sigma limits are 7 and 13 (not 4 and 16). 13.5 is above, 6.5 below, 12.5 inside.
        Dim p As New ChartDataModule.QCXbarParmsType
        p.ChartType = 1
        Dim centers(1, 1) As Double, sigmas(1, 1) As Double, other(1, 1) As Double
        centers(1, 1) = 10
        sigmas(1, 1) = 2
        Dim xbars(3) As ChartDataModule.Xbartype
        Dim values() As Double = {0, 13.5, 12.5, 6.5}
        For i = 1 To 3
            xbars(i).Count = 4 : xbars(i).Segment = 1 : xbars(i).Row = i : xbars(i).xbar = values(i)
        Next
        Dim signals() As Integer = Nothing
        Dim expected() As Integer = {0, 1, 0, -1}
        For n = 1 To 3
            ControlChartHelpers.EvaluateRunRules(1, n, 1, p, centers, sigmas, other, other, xbars, signals, Nothing)
            Assert.Equal(expected(n), signals(1))
        Next
    End Sub

    <Fact>
    Public Sub XbarTrendLineIsFittedWithinItsSegment()
        ' Segment 1 holds rows 1, 2, 3 with means 2, 4, 6: slope 2, intercept 0. The row of
        ' segment 2 is left out.
        Dim xbars(4) As ChartDataModule.Xbartype
        Dim rows() As Integer = {0, 1, 2, 3, 4}
        Dim means() As Double = {0, 2, 4, 6, 50}
        For i = 1 To 4
            xbars(i).Count = 5 : xbars(i).Row = rows(i) : xbars(i).xbar = means(i)
            xbars(i).Segment = If(i = 4, 2, 1)
        Next
        Dim intercept, slope As Double
        ControlChartHelpers.ComputeRegressionLine(1, 4, 1, 0, xbars, intercept, slope, Nothing)
        Assert.Equal(2.0, slope, 9)
        Assert.Equal(0.0, intercept, 9)
    End Sub
End Class
