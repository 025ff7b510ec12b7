Imports Charting

Public Class ComputeModulesTests
    <Fact>
    Public Sub ProbabilityPlotFitOnTheBase10Scale()
        ' Failures at 1, 10 and 100, mean ranks 1/4, 2/4, 3/4: x = -0.6745, 0, 0.6745 (normal
        ' quantiles), y = log10(t) = 0, 1, 2. The y-on-x line has intercept 1 (log10 of the median
        ' 10) and slope 1/0.6745 = 1.4826.
        Dim vr As New StatisticalRecords.ChartSettings
        vr.ShowSymbols = 1 : vr.ShowCaption = 5 : vr.ShowErrorBars = 2 : vr.ShowBars = 2
        ReDim vr.Groups(1)
        vr.Groups(1).N = 3 : vr.Groups(1).SumTotalCount = 3
        Dim rows(3) As StatisticalRecords.WeibullRowType
        Dim times() As Double = {0, 1, 10, 100}
        For i As Integer = 1 To 3
            rows(i).Time = times(i) : rows(i).Censor = 1 : rows(i).Count = 1
        Next
        WeibullAnalysis.FitLinearRegression(vr, rows)
        Assert.Equal(2.0, rows(3).Y, 9)
        Assert.Equal(1.0, vr.Groups(1).wPP.Shape.Value, 6)
        Assert.Equal(1.482602, vr.Groups(1).wPP.Scale.Value, 5)
    End Sub
End Class
