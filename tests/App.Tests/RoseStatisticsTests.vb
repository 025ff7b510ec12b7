Imports Charting

<Collection("Chart defaults")>
Public Class RoseStatisticsTests

    <Fact>
    Public Sub RoseLegendIsSizedAndAxisLabelMovesToItsSide()
        ChartMetafileTests.LoadChartDefaults()
        Dim plots() As ChartStructures.ScatterPlotType = Nothing
        ArrayHelper.InitializePlots(1, plots)
        Dim plot As ChartStructures.ScatterPlotType = plots(1)
        plot.Legend.NumGroups = 2
        plot.Legend.Label.Text = "Dir"
        plot.Legend.Label.Font.Size = 10
        Dim symbols(2) As ChartStructures.SymType
        symbols(1).Text = "North" : symbols(2).Text = "Southwest"
        Dim font, fontNum As Integer
        Dim fontLeg As ChartStructures.FontType = Nothing
        Dim fontName As String = ""
        Dim subs As ChartStructures.SPSubsType = Nothing
        ReportSettings.DPass = 0
        ' The longest text, 9 characters, is capped at 6: (6 + 2) * size 10 * 39 = 3120.
        RoseStatistics.ApplyScatterPlotSetting(3, plot, font, symbols, fontLeg, fontNum, fontName, subs)
        Assert.Equal(3120, plot.Meta.LegendLength)
        ' Position 1 puts the bottom axis's label on the top axis.
        plot.Axis(3).PositionLabel = 1
        plot.Axis(3).Label.Text = "East"
        plot.Axis(2).Label.Text = ""
        RoseStatistics.ApplyScatterPlotSetting(2, plot, font, symbols, fontLeg, fontNum, fontName, subs)
        Assert.Equal("East", plot.Axis(2).Label.Text)
        Assert.Equal("", plot.Axis(3).Label.Text)
    End Sub

    <Fact>
    Public Sub SpotRegressionTakesRunningMeansAndDeviations()
        ' One spot over two files, 2 then 4: mean 3, SSCP 1 * (4 - 2) = 2, SD sqrt(2 / 1).
        Dim ab As New TestResultTypes.DataSourceItem
        Dim al As New TestResultTypes.AnalysisState
        al.NumberOfRowsX = 1 : al.RowLast = 2
        Dim spots(2) As MicroarrayFiles.SpotRecord
        spots(1).predictedSums = {0, 2.0}
        spots(2).predictedSums = {0, 4.0}
        Dim flag As Integer
        Dim sscp, xsscp, asscp As Double(,)
        Dim mxN(), d1(), sum(), avg() As Double
        Dim var() As Integer = Nothing
        sscp = Nothing : xsscp = Nothing : asscp = Nothing : mxN = Nothing : d1 = Nothing : sum = Nothing : avg = Nothing
        RegressionModule.ComputeRegressionStats(ab, al, spots, flag, sscp, xsscp, asscp, mxN, var, d1, sum, avg)
        Assert.Equal(3.0, sum(1), 9)
        Assert.Equal(2.0, sscp(1, 1), 9)
        Assert.Equal(Math.Sqrt(2), avg(1), 9)
    End Sub

    <Fact>
    Public Sub VonMisesFitTailDropsTheEstimatedPair()
        ' As kappa goes to 0 the estimated mean and kappa take out the first pair of weights:
        ' 2 * 3 * exp(-8 pi^2 * 0.05) - 2 * 8 * exp(-18 pi^2 * 0.05) = 0.1158 - 0.0022 = 0.1136.
        Assert.Equal(0.1136, MathHelper2.ProbK(0.05, 0.000001), 3)
    End Sub

End Class
