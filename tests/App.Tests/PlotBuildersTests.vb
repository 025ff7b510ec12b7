Imports Charting

<Collection("Chart defaults")>
Public Class PlotBuildersTests
    <Fact>
    Public Sub LsMeanBarsChartEachOneFactorTermOnceAndEachTwoFactorTermBothWays()
        ChartMetafileTests.LoadChartDefaults()
        ' Terms: A (2 levels) and A*B (2 x 2); Vars(3) is Y. No covariate combos: LS-mean slot 0.
        Dim state As AnalysisTypes.AnalysisState
        state.LSMeanBar = 1
        With state.GLM
            .NumTerms = 2
            .NumXVars = 2
            ReDim .Terms(2), .Vars(3), .df(6)
            .Terms(1).V.NumClassVars = 1 : .Terms(1).NumDF = 2 : .Terms(1).df = {0, 1, 2} : .Terms(1).VarId = {0, 1}
            .Terms(2).V.NumClassVars = 2 : .Terms(2).NumDF = 4 : .Terms(2).df = {0, 3, 4, 5, 6} : .Terms(2).VarId = {0, 1, 2}
            For v As Integer = 1 To 2
                .Vars(v).NumLevels = 2
                .Vars(v).VarName = "V" & v
                .Vars(v).MixedModelInput.Class_Item.Cat = {"", "a", "b"}
            Next
            .Vars(3).VarName = "Y"
            Dim levels(,) As Integer = {{1, 0}, {2, 0}, {1, 1}, {1, 2}, {2, 1}, {2, 2}}
            For d As Integer = 1 To 6
                .df(d).Lvl = {0, levels(d - 1, 0), levels(d - 1, 1)}
                ReDim .df(d).LSMean(0)
                .df(d).LSMean(0).Ls.Mean = d
            Next
        End With
        Dim inputs(128) As PlotData.VariableInfo
        For Each k As Integer In {31, 32, 64, 65, 128}
            inputs(k).CheckBox = {"0"}
        Next
        Using panel As New BRAVATRO.PanelFrm()
            PlotBuilders.BuildBoxPlots(inputs, state, panel)
        End Using
        Assert.Equal(1, state.OneWayChartCount)
        Assert.Equal(2, state.TwoWayChartCount)
    End Sub
End Class
