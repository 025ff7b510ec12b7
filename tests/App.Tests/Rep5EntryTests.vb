Imports System.Linq
Imports Charting

' Report procedures run from the entry PanelFrm.RunProcedure calls (Run(ProcIdNum, Records,
' panel)), behind its licence check. Where no fragment reads an input from the panel or the data
' window, the test sets that field before the run.
Public Class Rep5EntryTests
    ' Runs the entry with a fresh output window, the panel as the printer's procedure form, and
    ' returns the report's text.
    Private Shared Function ReportText(run As Action(Of BRAVATRO.PanelFrm)) As String
        Return TestReflection.ReportText(Sub(panel)
                                             ReportPrinter.ProcedureForm = panel
                                             run(panel)
                                         End Sub)
    End Function

    <Fact>
    Public Sub ContrastOfTwoEstimatesIsTheirWeightedSum_Layout84NotInFiles()
        ' Estimates a = 2 and b = 3 (column 1 of rows 2 and 3), contrast a - b with target 0:
        ' 1 * 2 + (-1) * 3 = -1, the estimates table's total and the contrast's value.
        Dim rb As New ReportBuilder()
        SetField(rb, "formats", New String() {"", "0.###", "0.###", "0.###", "0.###"})
        SetField(rb, "validRowsCount", 2) : SetField(rb, "rowTermCount", 2)
        SetField(rb, "rowTerms", New Integer() {0, 1, 2}) : SetField(rb, "columnTerms", New Integer() {0, 1, 2})
        SetField(rb, "estimates", New Double(3, 3) {{0, 0, 0, 0}, {0, 0, 0, 0}, {0, 2, 0, 0}, {0, 3, 0, 0}})
        SetField(rb, "variableLabels", New String() {"", "a", "b"})
        Dim contrast As New Context.DataRecord2 With {.Coefficients = New Double() {0, 1, -1}, .Direction = 1, .obsIndex = 1}
        SetField(rb, "contrasts", New Context.DataRecord2() {Nothing, contrast})
        SetField(rb, "contrastCount", 1) : SetField(rb, "groupIndices", New Integer() {0, 1})
        SetField(rb, "showEstimates", 1) : SetField(rb, "showContrasts", 1)
        Dim text = ReportText(Sub(panel) rb.Run(84, Cells(10), panel))
        Assert.Contains(StringTable2.GetText(1006058) & vbTab & "-1", text)
        Assert.Contains(vbTab & "0" & vbTab & "-1" & vbTab & "a" & StringTable2.GetText(171998) & "b", text)
    End Sub
    <Fact>
    Public Sub CanonicalCorrelationOfOnePairIsTheirCorrelation_Layout44NotInFiles()
        ' x = 1, 2, 3 and y = 1, 3, 2 (columns 50 and 51): deviations -1, 0, 1 and -1, 1, 0 give
        ' Sxy = 1, Sxx = Syy = 2, r = 1 / 2 = 0.5. With one variable in each set the canonical
        ' correlation is |r| = 0.5. The variable lists (rows x, y against columns x, y) and the
        ' tolerance are set up by no fragment, so they are set here.
        Dim rb As New ReportBuilder3()
        SetField(rb, "ColumnSpecs", Columns(50, 51, 50, 51)) : SetField(rb, "DataRows", New Object(60) {})
        SetField(rb, "ModelCount", 3) : SetField(rb, "CandidateCount", 4)
        SetField(rb, "PredictorCount", 2) : SetField(rb, "ObservationCount", 2)
        SetField(rb, "OffsetRow", 1) : SetField(rb, "SecondBlockSize", 1)
        SetField(rb, "Epsilon", 0.0000000001)
        SetField(rb, "Factors", New StatisticalTypes.FactorType(2) {})
        WithPairData(Sub() ReportText(Sub(panel) rb.Run(44, Cells(40), panel)))
        Assert.Equal(0.5, CType(GetField(rb, "_dataValues"), Double())(1), 9)
    End Sub

    ' Writes x = 1, 2, 3 and y = 1, 3, 2 into columns 50 and 51 for the run, then clears them.
    Private Shared Sub WithPairData(run As Action)
        WithColumn(50, New Double() {1, 2, 3}, Sub() WithColumn(51, New Double() {1, 3, 2}, run))
    End Sub

    Private Shared Function Columns(ParamArray varNos() As Integer) As ValueModule.ValueType()
        Dim specs(varNos.Length) As ValueModule.ValueType
        For c As Integer = 1 To varNos.Length
            specs(c).VarNo = varNos(c - 1)
            specs(c).InternalType = BRAVATRO.Enums._InternalType.Numeric
        Next
        Return specs
    End Function

    <Fact>
    Public Sub StepwiseFirstStepGivesTheEnteringVariablesT_Layout61NotInFiles()
        ' y on x with x = 1, 2, 3 and y = 1, 3, 2: SST = 2, Sxy = 1, Sxx = 2, so x would explain
        ' 1^2 / 2 = 0.5, leaving 1.5 on 3 - 2 = 1 df: F = 0.5 / 1.5 = 1/3, t = Sqrt(1/3) = 0.5774.
        ' The empty model's root MSE is Sqrt(2 / 2) = 1. The variable lists are read by no
        ' fragment, so they are set here.
        Dim pr As New ProfileReport()
        SetField(pr, "varCount", 1) : SetField(pr, "totalVarCount", 2)
        SetField(pr, "columnIds", New Integer() {0, 50, 51}) : SetField(pr, "valueRecords", Columns(50, 51))
        SetField(pr, "rowOffset", 2) : SetField(pr, "maxColumn", 60)
        SetField(pr, "firstRow", 1) : SetField(pr, "lastRow", 3)
        SetField(pr, "positionMap", New Integer(2) {})
        SetField(pr, "variableNames", New String() {"", "x", "y"}) : SetField(pr, "columnLabels", New String() {"", "x", "y"})
        SetField(pr, "probToEnter", 1.0)
        WithPairData(Sub() ReportText(Sub(panel) pr.Run(61, Cells(10), panel)))
        Assert.Equal(1.0, CDbl(GetField(pr, "rootMse")), 9)
        Assert.Equal(Math.Sqrt(1 / 3.0), CDbl(GetField(pr, "maxEnterT")), 9)
        Assert.Equal(50, CInt(GetField(pr, "optimumVariable")))
    End Sub
    ' Runs a control chart's entry on three subgroups of three, a row each in columns 40 to 42:
    ' (1, 2, 3), (2, 4, 6), (3, 3, 6). The chart's settings and variable list come from no
    ' fragment's read of the panel (ids 321 and 329: their layouts are in no file), so setUp gives them.
    Private Shared Sub RunOnSubgroups(setUp As Action(Of ValueModule.ValueType()), run As Action(Of BRAVATRO.PanelFrm))
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim data(,) As Double = {{1, 2, 3}, {2, 4, 6}, {3, 3, 6}}
        Try
            For c As Integer = 1 To 3
                For r As Integer = 1 To 3
                    ExportHelpers.SetCellValueSafe(sheet, r, 39 + c, data(r - 1, c - 1))
                Next
            Next
            setUp(Columns(40, 41, 42))
            ReportText(run)
        Finally
            For c As Integer = 1 To 3
                For r As Integer = 1 To 3
                    ExportHelpers.SetCellValueSafe(sheet, r, 39 + c, "")
                Next
            Next
        End Try
    End Sub

    Private Shared Function XbarSettings(rangeChart As Integer) As ChartDataModule.QCXbarParmsType
        Dim p As New ChartDataModule.QCXbarParmsType
        p.InputType = 1 : p.NumVars = 3 : p.RowStop = 3 : p.PrimaryMult = 3 : p.PrimaryFlag = 1
        p.RangeChart = rangeChart
        Return p
    End Function

    <Fact>
    Public Sub XbarAndRangeLimitsFromTheMeanRange_InputsNoFileReads()
        ' Means 2, 4, 4 and ranges 2, 4, 3: x-double-bar 10/3, R-bar 3. For n = 3, A2 = 1.023 and
        ' D4 = 2.574: X-bar limits 10/3 +- 3.069 = 6.402 and 0.264, range upper limit 7.722.
        Dim chart As New ChartReportBuilder()
        RunOnSubgroups(Sub(columns)
                           SetField(chart, "Parameters", XbarSettings(0))
                           SetField(chart, "_valueTypesPrimary", columns)
                           SetField(chart, "LabelVarIndex", 3) : SetField(chart, "_zoneIndex", 42)
                       End Sub, Sub(panel) chart.Run(321, Cells(10), panel))
        Dim p = CType(GetField(chart, "Parameters"), ChartDataModule.QCXbarParmsType)
        Assert.Equal(10 / 3.0, p.XCenter(1), 9)
        Assert.Equal(10 / 3.0 + 1.023 * 3, p.xbarUp(1), 2)
        Assert.Equal(10 / 3.0 - 1.023 * 3, p.xbarLow(1), 2)
        Assert.Equal(2.574 * 3, p.rbarUp(1), 2)
    End Sub

    <Fact>
    Public Sub XbarLimitsFromTheCalculationRowsWhileTheLaterRowIsCharted_InputsNoFileReads()
        ' Limits from rows 1 and 2 only, (1, 2, 3) and (2, 4, 6): means 2 and 4, ranges 2 and 4, so
        ' x-double-bar 3 and R-bar 3; A2 = 1.023 gives an upper limit of 3 + 3.069. Row 3 is
        ' charted past the calculation rows.
        Dim chart As New ChartReportBuilder()
        Dim settings = XbarSettings(0)
        settings.CalcRows.Method = 1 : settings.CalcRows.FirstRow = 1 : settings.CalcRows.LastRow = 2
        RunOnSubgroups(Sub(columns)
                           SetField(chart, "Parameters", settings)
                           SetField(chart, "_valueTypesPrimary", columns)
                           SetField(chart, "LabelVarIndex", 3) : SetField(chart, "_zoneIndex", 42)
                       End Sub, Sub(panel) chart.Run(321, Cells(10), panel))
        Dim p = CType(GetField(chart, "Parameters"), ChartDataModule.QCXbarParmsType)
        Assert.Equal(3.0, p.XCenter(1), 9)
        Assert.Equal(3 + 1.023 * 3, p.xbarUp(1), 2)
    End Sub

    <Fact>
    Public Sub XbarAndSLimitsFromTheMeanStandardDeviation_InputsNoFileReads()
        ' Standard deviations 1, 2 and Sqrt(3) (for 3, 3, 6: squares 1 + 1 + 4 over 2): s-bar =
        ' (3 + Sqrt(3)) / 3 = 1.5774. For n = 3, B4 = 2.568 and A3 = 1.954: s upper limit 4.051,
        ' X-bar upper limit 10/3 + 3.082 = 6.416. The entry's second level takes level 1's sigma,
        ' s-bar / c4 = 1.5774 / 0.8862 = 1.780, as its given sigma (level 1 leaves that column at 0).
        Dim chart As New ChartReportBuilder3()
        RunOnSubgroups(Sub(columns)
                           SetField(chart, "_chartParams", XbarSettings(1))
                           SetField(chart, "ValueRecords", columns)
                           SetField(chart, "MaxCount", 3) : SetField(chart, "PageNumber", 42)
                       End Sub, Sub(panel) chart.Run(329, Cells(10), panel))
        Dim p = CType(GetField(chart, "_chartParams"), ChartDataModule.QCXbarParmsType)
        Dim sBar As Double = (3 + Math.Sqrt(3)) / 3
        Assert.Equal(2.568 * sBar, p.sbarUp(1), 2)
        Assert.Equal(10 / 3.0 + 1.954 * sBar, p.xbarUp(1), 2)
        Assert.Equal(sBar / 0.8862, CType(GetField(chart, "OffsetMatrix"), Double(,))(1, 0), 3)
    End Sub

    <Fact>
    Public Sub SLimitsFromTheCalculationRowsWhileTheLaterRowIsCharted_InputsNoFileReads()
        ' Limits from rows 1 and 2 only, (1, 2, 3) and (2, 4, 6): standard deviations 1 and 2, so
        ' s-bar 1.5 and the s upper limit B4 * s-bar = 2.568 * 1.5. Row 3 is charted past the
        ' calculation rows.
        Dim chart As New ChartReportBuilder3()
        Dim settings = XbarSettings(1)
        settings.CalcRows.Method = 1 : settings.CalcRows.FirstRow = 1 : settings.CalcRows.LastRow = 2
        RunOnSubgroups(Sub(columns)
                           SetField(chart, "_chartParams", settings)
                           SetField(chart, "ValueRecords", columns)
                           SetField(chart, "MaxCount", 3) : SetField(chart, "PageNumber", 42)
                       End Sub, Sub(panel) chart.Run(329, Cells(10), panel))
        Dim p = CType(GetField(chart, "_chartParams"), ChartDataModule.QCXbarParmsType)
        Assert.Equal(2.568 * 1.5, p.sbarUp(1), 2)
    End Sub
    <Fact>
    Public Sub ComparablesAdjustedToTheSubjectAverageInTheSummaryColumn()
        ' Subject (column 60 set) of size 10 with 3 rooms; comparables priced 100, 125 and 140
        ' (column 61) with 2, 3 and 4 rooms (column 63, adjusted at 10 a room): adjusted prices
        ' 100 + 10 = 110, 125 and 140 - 10 = 130, whose mean (summary 2) 365 / 3 = 121.667 goes
        ' into column 64 on the subject's row. Size (column 62, weight 1) is the feature matched.
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim data(,) As Object = {{1, "", 10, 3}, {"", 100, 8, 2}, {"", 125, 10, 3}, {"", 140, 12, 4}}
        Dim records = Cells(500)
        records(97).Values(0) = 2 : records(95).Values(0) = 1
        records(1).Values(0) = "60" : records(23).Values(0) = "61"
        records(25).Values(0) = "62" : records(26).Values(0) = "1"
        records(201).Values(0) = "63" : records(202).Values(0) = "10"
        records(84).Values(0) = 3 : records(86).Values(0) = 3 : records(350).Values(0) = "64"
        records(340).Values(0) = "" : records(343).Values(0) = ""
        Dim writer As New ReportWriter()
        ' The report's page title and the shared number formats are set by no fragment.
        Dim he As New PlotData.HeType
        he.PageTitle.Title = "Comparables" : he.FirstTopTitle = 1
        SetField(writer, "Sheet", he)
        Dim formats() As String = ReportSettings.NumberFormats
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.NumberFormats = New String() {"0", "0.0", "0.00", "0.000"}
        ReportSettings.SortColumnIndex = 100
        ChartMetafileTests.LoadChartDefaults()
        Try
            For r As Integer = 1 To 4
                For c As Integer = 0 To 3
                    ExportHelpers.SetCellValueSafe(sheet, r, 60 + c, data(r - 1, c))
                Next
            Next
            ' Under Mono the charts' metafiles are recorded empty, and reading the first one back
            ' for the report fails (GDI+ out of memory) after the summary is stored.
            Try
                ReportText(Sub(panel) writer.Run(371, records, panel))
            Catch ex As OutOfMemoryException
            End Try
            Assert.Equal(365 / 3.0, CDbl(ExportHelpers.GetCellValue(sheet, 1, 64)), 9)
        Finally
            ReportSettings.NumberFormats = formats
            ReportSettings.SortColumnIndex = columns
            For r As Integer = 1 To 4
                For c As Integer = 0 To 4
                    ExportHelpers.SetCellValueSafe(sheet, r, 60 + c, "")
                Next
            Next
        End Try
    End Sub
    <Fact>
    Public Sub ComponentRegressionOfOnePredictorIsItsLeastSquaresLine_Layout98NotInFiles()
        ' y on x with x = 1, 2, 3 and y = 1, 3, 2: r = 0.5 and both sums of squares 2, so the one
        ' component gives the slope 0.5 * Sqrt(2 / 2) = 0.5, the intercept 2 - 0.5 * 2 = 1,
        ' R^2 = 0.25, and in the table a regression SS of 0.25 * 2 = 0.5 on 1 df. The variable list,
        ' the components kept, the names and formats and the page title are read by no fragment.
        Dim factors(2) As StatisticalTypes.FactorType
        factors(1).Var.VarNo = 50 : factors(2).Var.VarNo = 51
        Dim he As New PlotData.HeType
        he.PageTitle.Title = "Components" : he.FirstTopTitle = 1
        Dim rb As New ReportBuilder15()
        SetField(rb, "_variable", 2) : SetField(rb, "_column", 2) : SetField(rb, "_dataCount", 1)
        SetField(rb, "_pivot", 60) : SetField(rb, "_lastRow", 3) : SetField(rb, "_increment", 2)
        SetField(rb, "_valueRows", Columns(50, 51)) : SetField(rb, "_factors", factors)
        SetField(rb, "_split", 1) : SetField(rb, "_report", he)
        SetField(rb, "_rowLabels", New String() {"", "x", "y"})
        SetField(rb, "_formats", Enumerable.Repeat("0.####", 7).ToArray())
        Dim text As String = Nothing
        WithPairData(Sub() text = ReportText(Sub(panel) rb.Run(98, Cells(10), panel)))
        Dim fit = CType(GetField(rb, "_clusters"), StatTypes.ChartSeries())(1)
        Assert.Equal(0.5, fit.Coefficients(1), 9)
        Assert.Equal(1.0, fit.Coefficients(0), 9)
        Assert.Contains(vbLf & vbTab & "1" & vbTab & "0.5" & vbTab & "0.5", text)
        Assert.Contains(vbLf & vbTab & "0.25", text)
    End Sub
    <Fact>
    Public Sub RidgeConstantShrinksTheStandardizedSlope_Layout97NotInFiles()
        ' y on x with x = 1, 2, 3 and y = 1, 3, 2 (r = 0.5, both sums of squares 2), ridge
        ' constant k = 1: the correlation matrix's one eigenvalue is 1, so the standardized slope
        ' 0.5 shrinks by 1 / (1 + 1) to 0.25; slope 0.25 * Sqrt(2 / 2) = 0.25, intercept
        ' 2 - 0.25 * 2 = 1.5, R^2 = 0.25 * 0.5 = 0.125 and a regression SS of 0.125 * 2 = 0.25.
        ' The variable list, the constants to try, names, formats and page title are read by no
        ' fragment; the two plots' settings (records 44, 52) are left empty.
        Dim factors(2) As StatisticalTypes.FactorType
        factors(1).Var.VarNo = 50 : factors(2).Var.VarNo = 51
        Dim constants(1) As StatTypes.ChartSeries
        constants(1).CellValue = 1
        Dim he As New PlotData.HeType
        he.PageTitle.Title = "Ridge" : he.FirstTopTitle = 1
        Dim rb As New ReportBuilder2()
        SetField(rb, "LastGroupIndex", 2) : SetField(rb, "_lastCellIndex", 60)
        SetField(rb, "_sampleCount", 3) : SetField(rb, "_dataColumnCount", 2)
        SetField(rb, "_valueBuffer", Columns(50, 51)) : SetField(rb, "_factors", factors)
        SetField(rb, "ColumnCount2", 1) : SetField(rb, "ColumnCount", 2)
        SetField(rb, "ColumnOrder", New Integer(2) {})
        SetField(rb, "Cells", constants) : SetField(rb, "ItemCount", 1) : SetField(rb, "Values", New Double(1) {})
        SetField(rb, "ColumnFormats", Enumerable.Repeat("0.####", 10).ToArray())
        SetField(rb, "GroupLabels", New String() {"", "x", "y"}) : SetField(rb, "Header", he)
        Dim records = Cells(220)
        records(44).Values(0) = "" : records(52).Values(0) = ""
        ChartMetafileTests.LoadChartDefaults()
        Dim text As String = Nothing
        WithPairData(Sub() text = ReportText(Sub(panel) rb.Run(97, records, panel)))
        Dim fit = CType(GetField(rb, "Cells"), StatTypes.ChartSeries())(1)
        Assert.Equal(0.25, fit.Coefficients(1), 9)
        Assert.Equal(1.5, fit.Coefficients(0), 9)
        Assert.Contains(vbLf & vbTab & "1" & vbTab & "0.25" & vbTab & "0.25", text)
        Assert.Contains(vbLf & vbTab & "0.125", text)
    End Sub
End Class
