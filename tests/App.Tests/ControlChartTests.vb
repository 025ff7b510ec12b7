Imports Charting

' The control-chart procedures' panel layouts (ids 187, 321-330: which record holds the chart's
' settings and variables) are in no file, so no step reads those inputs: the tests set them and
' run the computing steps from the entry (Run), which fills the notes' table and rulers itself,
' on data in the data window, with the output window borrowed for its report.
Public Class ControlChartTests
    ' Three subgroups of three, one a row in columns 40 to 42: (1, 2, 3), (2, 4, 6), (3, 3, 6).
    Private Shared Function SubgroupColumns() As ValueModule.ValueType()
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim data(,) As Double = {{1, 2, 3}, {2, 4, 6}, {3, 3, 6}}
        Dim columns(3) As ValueModule.ValueType
        For c As Integer = 1 To 3
            For r As Integer = 1 To 3
                ExportHelpers.SetCellValueSafe(sheet, r, 39 + c, data(r - 1, c - 1))
            Next
            columns(c).VarNo = 39 + c
            columns(c).InternalType = BRAVATRO.Enums._InternalType.Numeric
        Next
        Return columns
    End Function

    <Fact>
    Public Sub XbarLimitsAreTheGrandMeanPlusMinusA2TimesTheMeanRange_InputsNoFileReads()
        ' Means 2, 4, 4 and ranges 2, 4, 3: x-double-bar 10/3, R-bar 3; A2 = 1.023 for n = 3, so
        ' the limits are 10/3 + 3.069 = 6.402 and 10/3 - 3.069 = 0.264. The report's R-chart
        ' upper limit is D4 * R-bar = (1 + 3 * 0.8884 / 1.6926) * 3 = 7.7238. The entry's second
        ' level takes level 1's sigma, R-bar / d2 = 3 / 1.6926 = 1.7724, as its given sigma (level 1
        ' leaves that column at 0, no sigma being given).
        Dim chart As New ChartParameters()
        Dim p As New ChartDataModule.QCXbarParmsType
        p.InputType = 1 : p.NumVars = 3 : p.RowStop = 3 : p.PrimaryMult = 3
        SetField(chart, "_chartParams", p)
        SetField(chart, "ValueEntries", SubgroupColumns())
        SetField(chart, "ReplicationIndex", 3) : SetField(chart, "PivotIndex", 42)
        SetField(chart, "MaximumRows", 1) : SetField(chart, "ColumnSpan", 1)
        Dim text = ReportText(Sub(panel) chart.Run(325, Cells(203), panel))
        p = CType(GetField(chart, "_chartParams"), ChartDataModule.QCXbarParmsType)
        Assert.Equal(10 / 3.0, p.XCenter(1), 9)
        Assert.Equal(10 / 3.0 + 1.023 * 3, p.xbarUp(1), 2)
        Assert.Equal(10 / 3.0 - 1.023 * 3, p.xbarLow(1), 2)
        Assert.Contains("7.7237", text)
        Assert.Equal(3 / 1.6926, CType(GetField(chart, "_sigmaTable"), Double(,))(1, 0), 3)
    End Sub
    <Fact>
    Public Sub CapabilityIndicesUseSigmaFromTheMeanRange_InputsNoFileReads()
        ' The same subgroups, given as one column of nine values taken three at a time (rows 1-3,
        ' 4-6, 7-9), with specs 0 and 8: sigma = R-bar / d2 = 3 / 1.693 = 1.772, so
        ' Cp = 8 / (6 * 1.772) = 0.752 and Cpk = (10/3 - 0) / (3 * 1.772) = 0.627, the nearer spec.
        ' The report's natural upper tolerance is 10/3 + 3 * 1.772 = 8.6507.
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim column() As Double = {1, 2, 3, 2, 4, 6, 3, 3, 6}
        For r As Integer = 1 To 9
            ExportHelpers.SetCellValueSafe(sheet, r, 45, column(r - 1))
        Next
        Dim analyzer As New CapabilityAnalyzer()
        Dim p As New ChartDataModule.QCXbarParmsType
        p.InputType = 0 : p.RespVar = 45 : p.SubgroupType = 1 : p.SubgroupSize = 3 : p.RowStop = 9
        p.PrimaryMult = 3 : p.showCap = 1
        p.LowerSpecFlag = -1 : p.LowerSpec = 0 : p.UpperSpecFlag = -1 : p.UpperSpec = 8
        SetField(analyzer, "_chartParams", p)
        SetField(analyzer, "_alpha", 0.05)
        Dim text = ReportText(Sub(panel) analyzer.Run(187, Cells(203), panel))
        p = CType(GetField(analyzer, "_chartParams"), ChartDataModule.QCXbarParmsType)
        Dim sigma As Double = 3 / 1.693
        Assert.Equal(8 / (6 * sigma), p.CpValues(1), 2)
        Assert.Equal((10 / 3.0) / (3 * sigma), p.cpk(1), 2)
        Assert.Contains("8.6506", text)
    End Sub
    <Fact>
    Public Sub CapabilityChiSquareCountsTheUpperTailOnce_InputsNoFileReads()
        ' The same nine values: observed 3, 4 and 2 in the classes -1.5..-0.5, -0.5..0.5 and
        ' 1.5..2.5 sigma. The classes up to 0.5 sigma expect 9 * 0.6915 = 6.2232 and hold 7; the
        ' rest, where the remainder is pooled once the 0.95 point is passed, expect 2.7768 and
        ' hold 2: chi-square 0.7768^2 / 6.2232 + 0.7768^2 / 2.7768 = 0.3143.
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim column() As Double = {1, 2, 3, 2, 4, 6, 3, 3, 6}
        For r As Integer = 1 To 9
            ExportHelpers.SetCellValueSafe(sheet, r, 45, column(r - 1))
        Next
        Dim analyzer As New CapabilityAnalyzer()
        Dim p As New ChartDataModule.QCXbarParmsType
        p.InputType = 0 : p.RespVar = 45 : p.SubgroupType = 1 : p.SubgroupSize = 3 : p.RowStop = 9
        p.PrimaryMult = 3 : p.showCap = 1
        SetField(analyzer, "_chartParams", p)
        SetField(analyzer, "_alpha", 0.05)
        ReportText(Sub(panel) analyzer.Run(187, Cells(203), panel))
        Dim e1 As Double = 9 * (MathHelper2.NormalCdf(0.5))
        Dim e2 As Double = 9 - e1
        Assert.Equal((7 - e1) ^ 2 / e1 + (2 - e2) ^ 2 / e2, CDbl(GetField(analyzer, "_originX")), 6)
    End Sub
    <Fact>
    Public Sub CapabilityNormalityTestOfASegmentUsesOnlyItsValues_InputsNoFileReads()
        ' Rows 1-9 and 10-18 are two segments of three subgroups of three. The last segment's
        ' Shapiro-Wilk W is that of its own nine values.
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim column() As Double = {1, 2, 3, 2, 4, 6, 3, 3, 6, 5, 7, 6, 8, 9, 7, 6, 8, 10}
        For r As Integer = 1 To 18
            ExportHelpers.SetCellValueSafe(sheet, r, 45, column(r - 1))
        Next
        Dim analyzer As New CapabilityAnalyzer()
        Dim p As New ChartDataModule.QCXbarParmsType
        p.InputType = 0 : p.RespVar = 45 : p.SubgroupType = 1 : p.SubgroupSize = 3 : p.RowStop = 18
        p.PrimaryMult = 3 : p.showCap = 1
        p.CalcRows.Method = 4
        p.CalcRows.rowList = "1" & StringTable2.GetText(328418) & "9" & StringTable2.GetText(37146) & "10" & StringTable2.GetText(328418) & "18"
        SetField(analyzer, "_chartParams", p)
        SetField(analyzer, "_alpha", 0.05)
        ReportText(Sub(panel) analyzer.Run(187, Cells(203), panel))
        p = CType(GetField(analyzer, "_chartParams"), ChartDataModule.QCXbarParmsType)
        Assert.Equal(9, p.capcount(2))
        Dim second() As Double = {0, 5, 6, 6, 7, 7, 8, 8, 9, 10}
        Dim w, prob As Double, err As Integer
        ShapiroWilkHelper.ComputeShapiroWilk(9, second, w, prob, err)
        Assert.Equal(w, CDbl(GetField(analyzer, "_shapiroW")), 9)
    End Sub
    <Fact>
    Public Sub CusumHeadStartIsGivenToEverySegment()
        ' Two segments, one subgroup each, on their centre (z = 0): with H 5, K 0.5 and the head
        ' start, each upper sum is 0 - 0.5 + 5 / 2 = 2.
        Dim analyzer As New CapabilityAnalyzer()
        Dim p As New ChartDataModule.QCXbarParmsType
        p.showCusum = 1 : p.CusumH = 5 : p.CuSumK = 0.5 : p.CuSumStart = 1 : p.CuSumRestart = 0
        p.obscount = 2
        p.XCenter = New Double() {0, 10, 20} : p.XSigma = New Double() {0, 1, 1}
        Dim obs(2) As ChartDataModule.Xbartype
        For i = 1 To 2
            obs(i).Count = 3 : obs(i).Segment = i : obs(i).Row = i : obs(i).xbar = 10 * i
        Next
        SetField(analyzer, "_chartParams", p)
        SetField(analyzer, "_observations", obs)
        SetField(analyzer, "_segmentCount2", 2)
        SetField(analyzer, "_captions", Texts(200))
        Using panel As New BRAVATRO.PanelFrm()
            SetField(analyzer, "_panelForm", panel)
            RunStep(analyzer, "ComputeCusumStatistics")
        End Using
        obs = CType(GetField(analyzer, "_observations"), ChartDataModule.Xbartype())
        Assert.Equal(2.0, obs(1).Cusum.Upper, 9)
        Assert.Equal(2.0, obs(2).Cusum.Upper, 9)
    End Sub
    <Theory>
    <InlineData(187, 820311)>
    <InlineData(321, 820311)>
    <InlineData(322, 820311)>
    <InlineData(323, 820311)>
    <InlineData(326, 874950)>
    <InlineData(327, 874950)>
    <InlineData(328, 874950)>
    <InlineData(329, 820311)>
    <InlineData(330, 820311)>
    Public Sub FixedMeanGivenAsTrueIsTheCentreTheReportPrints_InputsNoFileReads(procedure As Integer, fixedRow As Integer)
        ' A fixed mean of 5 whose flag holds -1 (True): the limits are centred on 5, so the report
        ' prints the fixed centre 5, beside or in place of the grand mean 10/3.
        Dim p As New ChartDataModule.QCXbarParmsType
        p.InputType = 1 : p.NumVars = 3 : p.RowStop = 3 : p.PrimaryMult = 3 : p.PrimaryFlag = 1
        p.FixedMeanInt = -1 : p.fixedxbar = 5
        Dim chart As Object, fields() As Object
        Select Case procedure
            Case 322 : chart = New ChartDataBuilder() : fields = {"_parameters", p, "_valueRecords", 0, "_labelIndex", 3, "_ruleNumber", 42, "_layoutColumns", 1}
            Case 326 : chart = New ControlChartBuilder() : fields = {"_parameters", p, "SampleValues", 0, "Gap", 3, "Degree", 42, "Layer", 1}
            Case 327 : chart = New ControlChartBuilder2() : fields = {"_barParams", p, "_valueSetA", 0, "_anchorCol", 3, "_sampleSize", 42, "_hasDetailRows", 1}
            Case 328 : chart = New ChartData() : fields = {"_parameters", p, "_valueEntries", 0, "_labelIndex", 3, "_binCount", 42, "_columnSpan", 1}
            Case 329 : chart = New ChartReportBuilder3() : fields = {"_chartParams", p, "ValueRecords", 0, "MaxCount", 3, "PageNumber", 42, "SectionIndex", 1}
            Case 321 : chart = New ChartReportBuilder() : fields = {"Parameters", p, "_valueTypesPrimary", 0, "LabelVarIndex", 3, "_zoneIndex", 42, "_sectionEnd", 1}
            Case 323 : chart = New ChartBuilder() : fields = {"_chartParams", p, "_valuesA", 0, "_labelVarIndex", 3, "_gridSpacingX", 42, "_hasXbarSection", 1}
            Case 187 : chart = New CapabilityAnalyzer() : fields = {"_chartParams", p, "_valueItems", 0, "_labelIndex", 3, "_decimalPlaces", 42, "_sectionOffset", 1, "_alpha", 0.05}
            Case Else
                p.showCap = 1
                chart = New ReportBuilder13() : fields = {"_chartParams", p, "_valueItems", 0, "_focusIndex", 3, "_dataStart", 42, "_lastSection", 1}
        End Select
        fields(3) = SubgroupColumns()
        For f As Integer = 0 To fields.Length - 1 Step 2
            SetField(chart, CStr(fields(f)), fields(f + 1))
        Next
        Dim text = ReportText(Sub(panel) chart.Run(procedure, Cells(250), panel))
        Assert.Contains(StringTable2.GetText(fixedRow) & vbTab & "5", text)
        ' The capability page labels the mean it prints as the fixed one.
        If procedure = 330 Then Assert.Contains(ResourceStrings.GetString(820768) & vbTab & "5", text)
    End Sub
End Class
