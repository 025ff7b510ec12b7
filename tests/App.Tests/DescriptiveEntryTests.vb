Imports Charting

' The descriptive procedures run from the entry PanelFrm.RunProcedure calls (Run(ProcIdNum,
' Records, panel)) on a few rows of the data window. Where no file says which panel cell holds
' an input (the variable, the rows, the message table), the test sets that field.
<Collection("Chart defaults")>
Public Class DescriptiveEntryTests
    <Fact>
    Public Sub OneColumnGivesTheHandMeanAndStandardDeviation_Layout51NotInFiles()
        ' 2, 4, 4, 4, 5, 5, 7, 9: sum 40, mean 5; squared deviations 9+1+1+1+0+0+4+16 = 32,
        ' s = Sqrt(32 / 7) = 2.138; median (4 + 5) / 2 = 4.5.
        Dim values() As Double = {2, 4, 4, 4, 5, 5, 7, 9}
        Dim ds As New DescriptiveStatistics()
        SetField(ds, "VariableIndexes", New Integer() {0, 70})
        SetField(ds, "SelectedIndex", 1)
        SetField(ds, "FirstIndex", 1)
        SetField(ds, "LastIndex", 8)
        SetField(ds, "ValueCount", 8)
        SetField(ds, "SignificanceLevel", 0.05)
        SetField(ds, "GroupInfos", New Network.PairedStatistic(0) {})
        Using panel As New BRAVATRO.PanelFrm()
            WithColumn(70, values, Sub() ds.Run(51, Cells(160), panel))
        End Using
        Dim stats = CType(GetField(ds, "MeanState"), TestResultTypes.MeanType)
        Assert.Equal(8, CInt(stats.N))
        Assert.Equal(5.0, stats.Mean, 12)
        Assert.Equal(Math.Sqrt(32 / 7.0), stats.StdDev, 12)
        Assert.Equal(4.5, stats.Median, 12)
    End Sub

    <Fact>
    Public Sub TwoCategoryRunsTestGivesTheHandZ_Layout334NotInFiles()
        ' Categories 1 1 2 2 2 1: three runs of groups of 3 and 3. Expected runs 2*3*3/6 + 1 = 4,
        ' variance 2*3*3*(2*3*3 - 6) / (6^2 * 5) = 1.2, so z = (3 - 4) / Sqrt(1.2).
        Dim values() As Double = {1, 1, 2, 2, 2, 1}
        Dim rs As New DescriptiveStats()
        SetField(rs, "_passCount", 1)
        SetField(rs, "_varNumbers", New Integer() {0, 71})
        SetField(rs, "_sampleCount", 6)
        SetField(rs, "_maxValue", 100.0)
        SetField(rs, "_currentItem", New ProbabilityCalculator.ChartInput With {.Mode = ProbabilityCalculator.ComputeMode.Detailed})
        Dim items(6) As ProbabilityCalculator.DistributionState
        For i As Integer = 1 To 3
            items(i).Selected = True
        Next
        SetField(rs, "_items", items)
        SetField(rs, "_heType", Report("Runs test"))
        SetField(rs, "_columnWidths", New Integer(4) {})
        Using panel As New BRAVATRO.PanelFrm()
            WithOutputWindow(Sub() WithColumn(71, values, Sub() rs.Run(334, Cells(160), panel)))
        End Using
        items = CType(GetField(rs, "_items"), ProbabilityCalculator.DistributionState())
        Assert.Equal(3.0, items(2).Runs)
        Assert.Equal(4.0, items(2).MeanRuns, 12)
        Assert.Equal(-1 / Math.Sqrt(1.2), items(2).Z, 9)
    End Sub

    <Fact>
    Public Sub PairedColumnsGiveTheHandTAndCorrelation_Layout21NotInFiles()
        ' Pairs (1, 2), (3, 6), (5, 7): means 3 and 5, cross products 6 + 0 + 4 = 10, sums of
        ' squares 8 and 14, so r = 10 / Sqrt(112). Differences -1, -3, -2: mean -2, s = 1,
        ' t against the hypothesized difference 0 = -2 / (1 / Sqrt(3)).
        Dim pb As New PageBuilder()
        SetField(pb, "_firstVarNumbers", New Integer() {0, 72})
        SetField(pb, "_secondVarNumbers", New Integer() {0, 73})
        SetField(pb, "_groupIndex", 1)
        SetField(pb, "_rowCount", 3)
        SetField(pb, "_firstRow", 1)
        SetField(pb, "_lastRow", 3)
        SetField(pb, "SignificanceLevel", 0.05)
        SetField(pb, "SecondaryStat", 0.05)
        SetField(pb, "PlotSeriesList", New Network.PairedStatistic(0) {})
        Using panel As New BRAVATRO.PanelFrm()
            WithColumn(72, New Double() {1, 3, 5}, Sub() WithColumn(73, New Double() {2, 6, 7}, Sub() pb.Run(21, Cells(160), panel)))
        End Using
        Assert.Equal(10 / Math.Sqrt(112), CDbl(GetField(pb, "ScaledRatio")), 12)
        Dim t = CType(GetField(pb, "ConfidenceOptions"), TestResultTypes.ConfidenceSettings).T
        Assert.Equal(-2 * Math.Sqrt(3), t.TValue, 9)
    End Sub

    <Fact>
    Public Sub CrossoverNeedsTwoSubjectsInEachSequence_Layout145NotInFiles()
        ' Four subjects with both periods, three in sequence 1 and one in sequence 2: enough rows
        ' (4) but sequence 2 has fewer than two, so the run ends with that message in the notes
        ' before any table.
        Dim rb As New ReportBuilder8()
        Dim readings(3) As ValueModule.ValueType
        For i As Integer = 1 To 3
            readings(i).VarNo = 73 + i
            readings(i).InternalType = BRAVATRO.Enums._InternalType.Numeric
        Next
        SetField(rb, "Readings", readings)
        SetField(rb, "Repeat", 4)
        SetField(rb, "PlotMakers", New PlotData.ScatPlotMakeType(1) {})
        SetField(rb, "_factors", New StatisticalTypes.FactorType(2) {})
        Using panel As New BRAVATRO.PanelFrm()
            WithColumn(74, New Double() {10, 11, 9, 13}, Sub() WithColumn(75, New Double() {12, 14, 10, 10}, Sub() WithColumn(76, New Double() {1, 1, 1, 2}, Sub() rb.Run(145, Cells(160), panel))))
            Assert.Equal(StringTable2.GetText(872106), panel.RichTextBox_Notes.Text.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Last())
        End Using
        Assert.Equal(3, CType(GetField(rb, "Cells"), CurveFit.SectionInfo())(1).Difference.validRowsCount)
    End Sub

    <Fact>
    Public Sub TwoByTwoFactorialEffects_Layout27NotInFiles()
        ' A = -1, 1, -1, 1 and B = -1, -1, 1, 1 with y = 10, 14, 12, 20: effect of A
        ' (14 + 20 - 10 - 12) / 2 = 6, of B (12 + 20 - 10 - 14) / 2 = 4, of AB (10 + 20 - 14 - 12) / 2 = 2.
        ' The run ends with the normal probability plot of the effects, drawn with the chart defaults.
        ChartMetafileTests.LoadChartDefaults()
        Dim tb As New ReportTableBuilder()
        Dim vars(3) As ValueModule.ValueType
        For i As Integer = 1 To 3
            vars(i).VarNo = 76 + i
            vars(i).InternalType = BRAVATRO.Enums._InternalType.Numeric
        Next
        SetField(tb, "DataValues", vars)
        SetField(tb, "StartColumn", 4)
        SetField(tb, "FactorCount", 2)
        SetField(tb, "LayoutIndex", 3)
        SetField(tb, "LabelIndex", 79)
        SetField(tb, "ReplicateCount", 1)
        SetField(tb, "Report", Report("Factorial"))
        SetField(tb, "ColumnFactors", New StatisticalTypes.FactorType(2) {})
        SetField(tb, "Factors", New StatisticalTypes.FactorType(1) {})
        ' The row buffer spans the sheet's columns (SortColumnIndex).
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        ' The tables name the response by its column label.
        Dim labels() As String = ReportSettings.ColumnLabels
        ReportSettings.ColumnLabels = New String(100) {}
        Try
            Using panel As New BRAVATRO.PanelFrm()
                WithOutputWindow(Sub() WithColumn(77, New Double() {-1, 1, -1, 1}, Sub() WithColumn(78, New Double() {-1, -1, 1, 1}, Sub() WithColumn(79, New Double() {10, 14, 12, 20}, Sub() tb.Run(27, Cells(160), panel)))))
                Assert.Equal("", panel.RichTextBox_Notes.Text)
            End Using
        Finally
            ReportSettings.SortColumnIndex = columns
            ReportSettings.ColumnLabels = labels
        End Try
        ' The effects A, B and AB, in the order of their names.
        Assert.Equal(New String() {"A", "B", "AB"}, CType(GetField(tb, "ColumnNames"), String()).Skip(1).Take(3).ToArray())
        Assert.Equal(New Double() {6, 4, 2}, CType(GetField(tb, "EffectEstimates"), Double()).Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub KMeansSplitsTwoSeparateGroups_VariablesReadByNoFile()
        ' Values 0, 1, 2 and 10, 11, 12 in two clusters: {0, 1, 2} and {10, 11, 12}. The within
        ' sum of squares 2 + 2 = 4 against the total 36+25+16+16+25+36 = 154 (about the mean 6) is 400 / 154
        ' percent; the scaling by the standard deviation cancels in the ratio.
        Dim km As New DataAnalyzer()
        Dim vars(1) As ValueModule.ValueType
        vars(1).VarNo = 80
        vars(1).InternalType = BRAVATRO.Enums._InternalType.Numeric
        SetField(km, "ValueItems", vars)
        SetField(km, "VariableTotal", 1)
        SetField(km, "CaseTotal", 1)
        SetField(km, "StartCase", 1)
        SetField(km, "EndCase", 6)
        SetField(km, "LabelCapacity", 100)
        SetField(km, "Limit", 2)
        SetField(km, "MinCases", 2)
        SetField(km, "ItemsPerPage", 1)
        Using panel As New BRAVATRO.PanelFrm()
            WithOutputWindow(Sub() WithColumn(80, New Double() {0, 1, 2, 10, 11, 12}, Sub() km.Run(8, Cells(160), panel)))
        End Using
        Assert.Equal(400 / 154.0, CType(GetField(km, "PartialSums"), Double())(1), 9)
        Dim cases = CType(GetField(km, "_records"), CrossTabModule.Segment())
        Assert.Equal(cases(1).PrimaryCluster, cases(3).PrimaryCluster)
        Assert.Equal(cases(4).PrimaryCluster, cases(6).PrimaryCluster)
        Assert.NotEqual(cases(1).PrimaryCluster, cases(4).PrimaryCluster)
    End Sub

    <Fact>
    Public Sub XbarChartLimitsOfThreeSubgroups_InputsNoFileReads()
        ' Subgroups (rows) (1, 2, 3), (2, 4, 6), (3, 3, 6): means 2, 4, 4 and ranges 2, 4, 3, so
        ' x-double-bar 10/3 and R-bar 3; with A2 = 1.023 for n = 3 the upper limit is
        ' 10/3 + 1.023 * 3. The chart's settings and variables are read by no file (id 330's layout
        ' is in none), so they are set here.
        Dim xbar As New ReportBuilder13()
        Dim p As New ChartDataModule.QCXbarParmsType
        p.InputType = 1 : p.NumVars = 3 : p.RowStop = 3 : p.PrimaryMult = 3 : p.PrimaryFlag = 1
        Dim columns(3) As ValueModule.ValueType
        For c As Integer = 1 To 3
            columns(c).VarNo = 80 + c
            columns(c).InternalType = BRAVATRO.Enums._InternalType.Numeric
        Next
        SetField(xbar, "_chartParams", p)
        SetField(xbar, "_valueItems", columns)
        SetField(xbar, "_focusIndex", 3)
        SetField(xbar, "_dataStart", 100)
        Using panel As New BRAVATRO.PanelFrm()
            WithColumn(81, New Double() {1, 2, 3}, Sub() WithColumn(82, New Double() {2, 4, 3}, Sub() WithColumn(83, New Double() {3, 6, 6}, Sub() xbar.Run(330, Cells(250), panel))))
        End Using
        Dim first = CType(GetField(xbar, "_bars"), ChartDataModule.Xbartype())(1)
        Assert.Equal(10 / 3.0 + 1.023 * 3, first.XPriLimits.Upper, 2)
        Assert.Equal(10 / 3.0 - 1.023 * 3, first.XPriLimits.Lower, 2)
    End Sub

    <Fact>
    Public Sub RunsAboutTheMedianGiveTheHandZ_Layout334NotInFiles()
        ' 1, 5, 2, 6, 3, 7 about the median 4: below, above, below, above, below, above, six runs
        ' of groups of 3 and 3. Expected runs 4 and variance 1.2, so z = (6 - 4) / Sqrt(1.2).
        Dim rs As New DescriptiveStats()
        SetField(rs, "_passCount", 1)
        SetField(rs, "_varNumbers", New Integer() {0, 71})
        SetField(rs, "_sampleCount", 6)
        SetField(rs, "_currentItem", New ProbabilityCalculator.ChartInput With {.Mode = ProbabilityCalculator.ComputeMode.Labelled, .CutStyle = ProbabilityCalculator.StatisticKind.Median, .GroupSizes = New Double(2) {}})
        Dim items(6) As ProbabilityCalculator.DistributionState
        items(2).Selected = True
        SetField(rs, "_items", items)
        SetField(rs, "_heType", Report("Runs test"))
        SetField(rs, "_columnWidths", New Integer(4) {})
        Using panel As New BRAVATRO.PanelFrm()
            WithOutputWindow(Sub() WithColumn(71, New Double() {1, 5, 2, 6, 3, 7}, Sub() rs.Run(334, Cells(160), panel)))
        End Using
        items = CType(GetField(rs, "_items"), ProbabilityCalculator.DistributionState())
        Assert.Equal(6.0, items(2).Runs)
        Assert.Equal(2 / Math.Sqrt(1.2), items(2).Z, 9)
    End Sub
End Class
