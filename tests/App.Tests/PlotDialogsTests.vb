Imports Charting

<Collection("Chart defaults")>
Public Class PlotDialogsTests

    <Fact>
    Public Sub HistogramIsDrawnWithSturgesClasses()
        ChartMetafileTests.LoadChartDefaults()
        Dim names() As String = Nothing
        Dim count As Integer = 0
        Dim data() As Double = {0, 1, 2, 2, 3, 9}
        PlotDialogs.ShowHistogram("", "", 0, 0, count, names, 5, data, "T", "X", Nothing)
        Try
            Assert.Equal(1, count)
            Assert.True(IO.File.Exists(names(1)))
        Finally
            IO.File.Delete(names(1))
        End Try
        ' Five values give 1 + log2(5), rounded up, = 4 classes of width 2 from 1: [1,3) holds 1, 2, 2; [7,9] holds 9.
        Dim lower, width As Double
        Dim counts() As Integer = Nothing
        HullPlotting.CountClasses({1, 2, 2, 3, 9}, lower, width, counts)
        Assert.Equal(2.0, width)
        Assert.Equal({0, 3, 1, 0, 1}, counts)
    End Sub

    <Fact>
    Public Sub ProbabilityPlotTakesNormalScoresByRank()
        ChartMetafileTests.LoadChartDefaults()
        Dim settings As New ChartStructures.SpInParmsType
        settings.NumRows = 3
        settings.NumGroups = 1
        settings.GroupName = {"", "A"}
        settings.Formtype = BRAVATRO.Enums._FormType.ProbPlotFrm
        Dim rows(3) As ChartStructures.PlotArrayType
        Dim values() As Double = {0, 5, 1, 3}
        For i As Integer = 1 To 3
            rows(i).X = values(i) : rows(i).Group = 1
        Next
        Dim names() As String = Nothing
        Dim count As Integer = 0
        ProbPlotConverter.ExchangeParameters(settings, rows, count, names, "", BRAVATRO.Enums._ProbPlotSubType.Normal, Nothing)
        Try
            Assert.True(IO.File.Exists(names(1)))
        Finally
            IO.File.Delete(names(1))
        End Try
        ' Blom positions (i - 0.375) / 3.25: the middle value 3 gets 0, the smallest 1 and the largest 5 -0.8694 and +0.8694.
        Assert.Equal(0.0, rows(3).Y, 6)
        Assert.Equal(-0.8694, rows(2).Y, 3)
        Assert.Equal(0.8694, rows(1).Y, 3)
    End Sub

    <Fact>
    Public Sub ClusterPlotSpansItsLeaves()
        ChartMetafileTests.LoadChartDefaults()
        ' Three leaves: 1 and 2 join at height 1, then 3 at height 3.
        Dim cluster As New ResultTypes.ClusterType
        cluster.NumRows = 3 : cluster.XStart = 1 : cluster.XStop = 3 : cluster.RowsPerPlot = 3 : cluster.Rightspace = 1500
        Dim matrix(2, 3) As Integer
        matrix(1, 1) = 1 : matrix(1, 2) = 2
        matrix(2, 1) = 1 : matrix(2, 2) = 2 : matrix(2, 3) = 3
        Dim plot As New ChartStructures.ScatterPlotType
        plot.ApplyPlotSubType(0)
        plot.PlotData.XMin = -3
        Dim plotIn As New PlotData.ScatPlotInType
        Dim file As String = PlotDialogs.RenderClusterPlot(cluster, plot, plotIn, Nothing, {0, 1, 3}, matrix, {0, 2, 3}, {0, 1, 2, 3}, {"", "a", "b", "c"})
        Try
            Assert.True(IO.File.Exists(file))
        Finally
            IO.File.Delete(file)
        End Try
        ' The leaf axis runs from one before the first leaf shown to one after the last.
        Assert.Equal(0.0, plot.Axis(0).Ref.Minimum)
        Assert.Equal(4.0, plot.Axis(0).Ref.Maximum)
    End Sub
End Class
