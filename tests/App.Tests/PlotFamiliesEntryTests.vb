Imports Charting

' The plot procedures run from the entry PanelFrm.RunProcedure calls (behind its licence check).
' Inputs that no fragment reads from the panel's records are set on the procedure's fields, as the
' step that computes them would leave them.
<Collection("Chart defaults")>
Public Class PlotFamiliesEntryTests
    Private Shared Sub DeleteFiles(files() As String)
        If files Is Nothing Then Return
        For Each f In files
            If Not String.IsNullOrEmpty(f) Then FileHelpers.DeleteFile(f)
        Next
    End Sub

    <Fact>
    Public Sub SideBySideBarsOneChartPerSecondFactorLevel_Layout87NotInFiles()
        ChartMetafileTests.LoadChartDefaults()
        ' Cell means X(level of factor 2, level of factor 1): 2 levels of factor 2, 3 of factor 1.
        Dim x(2, 3) As Double
        x(1, 1) = 1 : x(1, 2) = 2 : x(1, 3) = 3
        x(2, 1) = 4 : x(2, 2) = 5 : x(2, 3) = 6
        Dim builder As New PlotDataBuilder2
        SetField(builder, "X", x)
        SetField(builder, "NLV1", 3)
        SetField(builder, "NLV2", 2)
        SetField(builder, "LVL1T", New String() {"", "a", "b", "c"})
        SetField(builder, "LVL2T", New String() {"", "p", "q"})
        SetField(builder, "WQ", "T")
        SetField(builder, "validRowsCount", 6)
        SetField(builder, "Who", BRAVATRO.Enums._FormType.BarChartFrm1)
        SetField(builder, "_plotKind", BarChartRenderer.PlotKind.Standard)
        ' The chart's settings (record 6): the bars' base line at 0 (the default one is hidden string 5584).
        Dim chart As BarChartRenderer.BarChartStructure
        chart.PlotType = BarChartRenderer.PlotKind.Standard
        chart.ParseFields(BRAVATRO.Enums._FormType.BarChartFrm1, "")
        chart.CustomExtendLine = True
        chart.BarExtendLine.Txt = "0"
        Dim records = Cells(7)
        records(6).Values(0) = chart.ToSerializedString()
        Using panel As New BRAVATRO.PanelFrm()
            builder.Run(49, 0, 87, records, panel)
        End Using
        Dim files = CType(GetField(builder, "labelsExtra"), String())
        Try
            Assert.Null(GetField(builder, "errorMessage"))
            ' Mode 0: one chart per level of factor 2 (2 charts), each with factor 1's 3 bars; the
            ' last one holds row 2 of X: 4, 5, 6.
            Assert.Equal(2, CInt(GetField(builder, "ret1")))
            Assert.True(IO.File.Exists(files(2)))
            Dim d = CType(GetField(builder, "I4PLOT"), BoxPlotModule.BoxPlotInStructure)
            Assert.Equal(3, d.SPL.NumGroups)
            Assert.Equal({4.0, 5.0, 6.0}, d.XYData.Skip(1).Select(Function(p) p.Y).ToArray())
        Finally
            DeleteFiles(files)
        End Try
    End Sub
    ''' <summary>Runs layout 37 on X = 1, 2, ... in column 60 and ys in column 61, with maxLag 1.</summary>
    Private Shared Function RunCrossCorrelations(ys() As Object) As SeriesPlotter
        Dim rows As Integer = ys.Length
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim plotter As New SeriesPlotter
        Dim vars(2) As ValueModule.ValueType
        vars(1).VarNo = 60 : vars(1).InternalType = BRAVATRO.Enums._InternalType.Numeric
        vars(2).VarNo = 61 : vars(2).InternalType = BRAVATRO.Enums._InternalType.Numeric
        SetField(plotter, "valueRecords", vars)
        SetField(plotter, "xColumn", 60)
        SetField(plotter, "yColumn", 61)
        SetField(plotter, "maxRows", rows)
        SetField(plotter, "maxLag", 1)
        ' The report's page title, as the panel's start leaves it.
        Dim he As New PlotData.HeType
        he.PageTitle.Title = "T"
        he.FirstTopTitle = 1
        SetField(plotter, "reportWriter", he)
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        ReportSettings.LayoutSettings.MaxCount = 100
        ReportSettings.LayoutSettings.CurrentCount = 0
        Try
            For r As Integer = 1 To rows
                ExportHelpers.SetCellValueSafe(sheet, r, 60, r)
                ExportHelpers.SetCellValueSafe(sheet, r, 61, ys(r - 1))
            Next
            Using panel As New BRAVATRO.PanelFrm()
                plotter.Run(37, Cells(30), panel)
            End Using
        Finally
            ReportSettings.SortColumnIndex = columns
            ReportSettings.EditorHost = previous
            frm.Dispose()
            For r As Integer = 1 To rows
                ExportHelpers.SetCellValueSafe(sheet, r, 60, "")
                ExportHelpers.SetCellValueSafe(sheet, r, 61, "")
            Next
        End Try
        Return plotter
    End Function
    <Fact>
    Public Sub CrossCorrelationsOfTwoColumns_Layout37NotInFiles()
        ChartMetafileTests.LoadChartDefaults()
        ' X = 1..5 in column 60, Y = 3, 1, 4, 1, 5 in column 61. Deviations: x -2, -1, 0, 1, 2 (sum of
        ' squares 10), y 0.2, -1.8, 1.2, -1.8, 2.2 (12.8); denominator Sqrt(128) = 11.3137.
        ' Lag -1: sum x(t) y(t+1) = 3.6 - 1.2 + 0 + 2.2 = 4.6, r = 0.40659; lag 0: 4 / 11.3137 = 0.35355;
        ' lag +1: sum y(t) x(t+1) = -0.2 + 0 + 1.2 - 3.6 = -2.6, r = -0.22981.
        Dim plotter = RunCrossCorrelations(New Object() {3.0, 1.0, 4.0, 1.0, 5.0})
        Assert.Null(GetField(plotter, "errorMessage"))
        Dim lags = CType(GetField(plotter, "correlations"), Double())
        Assert.Equal(0.40659, lags(0), 5)
        Assert.Equal(0.35355, lags(1), 5)
        Assert.Equal(-0.22981, lags(2), 5)
    End Sub
    <Fact>
    Public Sub CrossCorrelationsOfTwoRowsKeepLagZero()
        ChartMetafileTests.LoadChartDefaults()
        ' X = 1, 2 and Y = 3, 1: deviations -0.5, 0.5 and 1, -1, so lag 0 is -1 / Sqrt(0.5 * 2) = -1. Two
        ' rows leave no lag with three pairs, so only lag 0 is kept.
        Dim plotter = RunCrossCorrelations(New Object() {3, 1})
        Dim lags = CType(GetField(plotter, "correlations"), Double())
        Assert.Equal(1, lags.Length)
        Assert.Equal(-1.0, lags(0), 9)
    End Sub
    <Fact>
    Public Sub TwoSampleBoxPlotOfTwoColumns_VariablesReadByNoFile()
        ChartMetafileTests.LoadChartDefaults()
        ' Group 1 = 4, 1, 3, 2 in column 60, group 2 = 10, 30, 20 in column 61 (its row 4 empty).
        ' Sorted: 1, 2, 3, 4 (median (2 + 3) / 2 = 2.5, mean 2.5) and 10, 20, 30 (median 20, mean 20).
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim one() As Object = {4, 1, 3, 2}
        Dim two() As Object = {10, 30, 20, ""}
        Dim builder As New BoxPlotBuilder2
        Dim factors(2) As StatisticalTypes.FactorType
        factors(1).Var.VarNo = 60 : factors(1).VarName = "A"
        factors(2).Var.VarNo = 61 : factors(2).VarName = "B"
        SetField(builder, "_factorsAll", factors)
        SetField(builder, "_factorIndexOne", 1)
        SetField(builder, "_factorIndexTwo", 2)
        SetField(builder, "_startIndex", 1)
        SetField(builder, "_endIndex", 4)
        SetField(builder, "_sampleCount", 4)
        SetField(builder, "_boxPlotSeries", New Network.PairedStatistic(0) {})
        Dim he As New PlotData.HeType
        he.PageTitle.Title = "T"
        he.FirstTopTitle = 1
        SetField(builder, "_heType", he)
        ' The box plot and the probability plots are asked for.
        SetField(builder, "_totalRowsTwo", 1)
        SetField(builder, "_rowOffset", 1)
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        ReportSettings.LayoutSettings.MaxCount = 100
        ReportSettings.LayoutSettings.CurrentCount = 0
        Try
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 60, one(r - 1))
                ExportHelpers.SetCellValueSafe(sheet, r, 61, two(r - 1))
            Next
            Using panel As New BRAVATRO.PanelFrm()
                builder.Run(12, Cells(40), panel)
            End Using
        Finally
            ReportSettings.SortColumnIndex = columns
            ReportSettings.EditorHost = previous
            frm.Dispose()
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 60, "")
                ExportHelpers.SetCellValueSafe(sheet, r, 61, "")
            Next
        End Try
        Dim files = CType(GetField(builder, "_seriesNames"), String())
        Try
            Dim first = CType(GetField(builder, "_groupOneStats"), TestResultTypes.MeanType)
            Dim second = CType(GetField(builder, "_groupTwoStats"), TestResultTypes.MeanType)
            Assert.Equal(4.0, first.N)
            Assert.Equal(2.5, first.Median)
            Assert.Equal(3.0, second.N)
            Assert.Equal(20.0, second.Median)
            Assert.Equal(20.0, second.Mean)
            ' Two probability plots and the box plot; the box plot's rows: group 1's four, then group 2's three.
            Assert.Equal(3, CInt(GetField(builder, "_minColumn")))
            Dim box = CType(GetField(builder, "_boxPlotInput"), BoxPlotModule.BoxPlotInStructure)
            Assert.Equal(7, box.SPL.NumRows)
            Assert.Equal({1, 1, 1, 1, 2, 2, 2}, box.XYData.Skip(1).Select(Function(p) p.Group).ToArray())
        Finally
            DeleteFiles(files)
        End Try
    End Sub
    <Fact>
    Public Sub DesignTypeZeroRefusesTwoFactors()
        ' Design type 0 is laid out for 3 to 6 factors only: 2 factors end with the message and no rows.
        ' (The layouts themselves are hidden strings, 921822 on, so the designs that run need the table.)
        Dim layout As New RulerLayout2
        SetField(layout, "designType", 0)
        SetField(layout, "factorCount", 2)
        Using panel As New BRAVATRO.PanelFrm()
            layout.Run(30, Cells(1), panel)
        End Using
        Assert.Equal(StringTable2.GetText(923823), GetField(layout, "errorMessage"))
        Assert.Null(GetField(layout, "designRows"))
    End Sub
End Class
