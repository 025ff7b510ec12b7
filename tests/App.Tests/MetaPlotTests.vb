Imports Charting

<Collection("Chart defaults")>
Public Class MetaPlotTests

    ' Two studies of group 1 on rows 1 and 2: intervals 0.5 to 1.5 about 1 and 1 to 3 about 2.
    Private Shared Function TwoStudies() As MetaStudy.StudyPoint()
        Dim points(2) As MetaStudy.StudyPoint
        Dim low() As Double = {0, 0.5, 1}, center() As Double = {0, 1, 2}, high() As Double = {0, 1.5, 3}
        For i As Integer = 1 To 2
            points(i).Label = "S" & i : points(i).Group = 1 : points(i).Symbol = 1
            points(i).Low = low(i) : points(i).Center = center(i) : points(i).High = high(i)
            points(i).Position = i : points(i).SampleSize = 100
        Next
        Return points
    End Function

    <Fact>
    Public Sub ForestPlotIsDrawnOnItsAxes()
        ChartMetafileTests.LoadChartDefaults()
        Dim plotIn As New PlotData.ScatPlotInType
        Dim make As New PlotData.ScatPlotMakeType
        make.NumRows = 2
        Dim style As New ChartStructures.ScatterPlotType
        Dim file As String = MetaPlotBuilder.BuildScatterPlot(plotIn, make, style, Nothing, TwoStudies(), "T", "", "", {"", "A"})
        Try
            Assert.True(IO.File.Exists(file))
        Finally
            IO.File.Delete(file)
        End Try

        ' X from -2 to 2 over page units 1000 to 9000: 2000 units per unit of X; rows 0 to 2 over 8000 up to 2000: -3000 per row.
        Dim plots() As ChartStructures.ScatterPlotType = Nothing
        ArrayHelper.InitializePlots(1, plots)
        Dim plot As ChartStructures.ScatterPlotType = plots(1)
        plot.Axis(3).Ref.Minimum = -2 : plot.Axis(3).Ref.Maximum = 2
        plot.Axis(0).Ref.Minimum = 0 : plot.Axis(0).Ref.Maximum = 2
        plot.Meta.AxisLoc(0) = 1000 : plot.Meta.AxisLoc(1) = 9000 : plot.Meta.AxisLoc(2) = 2000 : plot.Meta.AxisLoc(3) = 8000
        plot.PlotData.N = 2
        Dim symbols(1) As ChartStructures.SymType
        MetaPlotBuilder.DrawDataPoints(0, TwoStudies(), plot, symbols)
        Assert.Equal(2000.0, plot.Xfactor, 6)
        Assert.Equal(-3000.0, plot.Yfactor, 6)
    End Sub
End Class
