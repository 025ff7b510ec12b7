Imports System.Reflection
Imports Charting

' Two correlated proportions (Props2corr2014, ids 339 and 349 to 351), run from the entry
' PanelFrm.RunProcedure calls. The paired table n11 = 20, n12 = 10, n21 = 4, n22 = 16 (n = 50):
' P1 = 30 / 50 = 0.6, P2 = 24 / 50 = 0.48, difference 0.12.
Public Class PairedProportionsTests
    Private Shared Function PairedTable(confidence As Double, alpha As Double) As PlotData.VariableInfo()
        Dim records(520) As PlotData.VariableInfo
        For i As Integer = 0 To 520
            records(i).Values = New Object() {0}
        Next
        records(1).Values(0) = 20 : records(2).Values(0) = 10 : records(3).Values(0) = 4 : records(4).Values(0) = 16
        records(5).Values(0) = confidence : records(6).Values(0) = alpha
        records(473).Values(0) = 1
        Return records
    End Function

    Private LastCrossTab As CrossTabModule.CrossTab22Type
    Private LastAnalysis As BRAVATRO.Props2corr2014

    Private Function RunAnalysis(procId As Integer, records As PlotData.VariableInfo()) As Context.ColumnOptionsType
        Dim analysis As New BRAVATRO.Props2corr2014()
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        ReportSettings.EditorHost = frm
        ReportSettings.LayoutSettings.MaxCount = 100
        ReportSettings.LayoutSettings.CurrentCount = 0
        Try
            Using panel As New BRAVATRO.PanelFrm()
                analysis.Run(procId, records, panel)
            End Using
        Finally
            ReportSettings.EditorHost = Nothing
            frm.Dispose()
        End Try
        LastAnalysis = analysis
        LastCrossTab = CType(GetType(BRAVATRO.Props2corr2014).GetField("_crossTab", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(analysis), CrossTabModule.CrossTab22Type)
        Return CType(GetType(BRAVATRO.Props2corr2014).GetField("ColumnOptions", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(analysis), Context.ColumnOptionsType)
    End Function

    <Fact>
    Public Sub McNemarTestAndWaldLimitsOfThePairedTable()
        ' McNemar: z = (10 - 4) / Sqrt(10 + 4) = 1.603567, two-sided p = 0.108809.
        ' Wald: SE = Sqrt(14 - 6^2 / 50) / 50 = 0.0728835, 0.12 -/+ 1.959964 * SE.
        ' Exact: 2 * P(X >= 10 | X ~ Bin(14, 1/2)) = 2 * 1471 / 16384.
        Dim co = RunAnalysis(339, PairedTable(95, 0.05))
        Assert.Equal(0.12, co.Difference.Value, 12)
        Assert.Equal(6 / Math.Sqrt(14), co.SeventhSample.Statistic, 9)
        Assert.Equal(0.108809, co.SeventhSample.PValue, 5)
        Assert.Equal(2 * 1471 / 16384.0, co.FifthSample.Prob, 12)
        Dim se = Math.Sqrt(14 - 36 / 50.0) / 50
        Assert.Equal(0.12 - 1.959964 * se, co.ThirdInterval.Lower, 5)
        Assert.Equal(0.12 + 1.959964 * se, co.ThirdInterval.Upper, 5)
    End Sub

    <Fact>
    Public Sub ScoreLimitsOfTheDifferenceGiveTheCriticalStatistic()
        ' At each score limit the score statistic equals the critical value: at D = -0.02, say,
        ' the constrained p21 solves Tango's quadratic; the limit found must give |z| = 1.959964.
        Dim co = RunAnalysis(339, PairedTable(95, 0.05))
        Dim lower = co.FirstInterval.Lower
        Dim w = -14 + (100 - 10 + 4) * lower
        Dim p21 = (Math.Sqrt(w * w + 8 * 50 * 4 * lower * (1 - lower)) - w) / 200
        Assert.Equal(1.959964, (6 - 50 * lower) / Math.Sqrt(50 * (2 * p21 + lower * (1 - lower))), 5)
        Assert.True(co.FirstInterval.Upper > 0.12)
    End Sub

    <Fact>
    Public Sub NonInferiorityTestOfTheDifferenceAgainstItsMargin()
        ' Id 351, margin -0.1: score z at D0 = -0.1 with p21 from Tango's quadratic
        ' (W = -14 + 94 * (-0.1) = -23.4), upper-tail p.
        Dim records = PairedTable(95, 0.05)
        records(470).Values(0) = -0.1
        Dim co = RunAnalysis(351, records)
        Dim w = -23.4
        Dim p21 = (Math.Sqrt(w * w + 8 * 50 * 4 * -0.1 * 1.1) - w) / 200
        Dim z = (6 + 5) / Math.Sqrt(50 * (2 * p21 - 0.11))
        Assert.Equal(1, co.SamplingMethodCode)
        Assert.Equal(z, co.SecondSample.Statistic, 9)
        Assert.Equal(MathHelper2.NormalCdf(-z), co.SecondSample.PValue, 12)
    End Sub

    <Fact>
    Public Sub TheChartTableHoldsTheFourCellCounts()
        ' The correlation chart plots the unformatted table (CopyResultsToGrid with False): its
        ' 2 x 2 grid holds the cells 20, 10, 4, 16, not the row and column totals.
        RunAnalysis(339, PairedTable(95, 0.05))
        Dim cells(2, 2) As Object, rowTotals(2) As Object, columnTotals(2) As Object
        GetType(BRAVATRO.Props2corr2014).GetMethod("CopyResultsToGrid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(LastAnalysis, New Object() {cells, Nothing, rowTotals, columnTotals, False})
        Assert.Equal({20.0, 10.0, 4.0, 16.0}, {CDbl(cells(1, 1)), CDbl(cells(1, 2)), CDbl(cells(2, 1)), CDbl(cells(2, 2))})
    End Sub

    <Fact>
    Public Sub AnInvalidConfidenceLevelStopsTheRun()
        ' 100% confidence leaves no tail: the check fails, flags the error and nothing is computed.
        Dim co = RunAnalysis(339, PairedTable(100, 0.05))
        Assert.Equal(1, LastCrossTab.ErrorFlag)
        Assert.Equal(0.0, co.Difference.Value)
    End Sub
End Class
