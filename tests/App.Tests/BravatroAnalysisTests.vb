Imports Charting

' The BRAVATRO analyses run from the entry PanelFrm.RunProcedure calls (Run(ProcIdNum, Records,
' panel)), behind its licence check: the records are the panel's input cells, typed here.
Public Class BravatroAnalysisTests
    <Fact>
    Public Sub TwoProportionZStatisticOfTheEnteredTable()
        ' Group 1: 30 of 50, group 2: 20 of 50. Pooled p = 0.5, SE = Sqrt(0.25 * 2 / 50) = 0.1,
        ' z = (0.6 - 0.4) / 0.1 = 2.
        Dim records = Cells(520)
        records(216).Values(0) = 30 : records(214).Values(0) = 20
        records(212).Values(0) = 20 : records(215).Values(0) = 30
        records(5).Values(0) = 95 : records(6).Values(0) = 0.5 : records(218).Values(0) = 1000
        Dim analysis As New BRAVATRO.Prop2Inference2014()
        ' Run stops in ConfigureSearch without the string table (a Math function named by hidden
        ' string 166521 is called late-bound), so the steps from the counts on are run here, with
        ' the one confidence level ConfigureSearch sets up.
        Using panel As New BRAVATRO.PanelFrm()
            SetField(analysis, "_cellRows", records)
            SetField(analysis, "_bootOptions", New Network.BootType With {.NAlphas = 1, .Alpha = New Double(1) {}})
            SetField(analysis, "_panel", panel)
            RunStep(analysis, "LoadInputs", "ComputeProportions", "UpdateOutputs")
        End Using
        Dim options = CType(GetField(analysis, "_options"), Statistics.AnalysisInput)
        Assert.Equal(2.0, options.m_Chi_Sq.Lower, 9)
        Assert.Equal(2.0, options.Hypotheses(1).Ts, 9)
    End Sub

    <Theory>
    <InlineData("Opt71", 1.0, 0.0, 0.0)>
    <InlineData("Opt74", 0.0, 1.0, 0.0)>
    <InlineData("Opt146", 0.0, 1.0, 0.0)>
    Public Sub OneOptionOfAnEightBlockSetsTheFlagOfItsPosition(optionName As String, group21 As Double, group22 As Double, group23 As Double)
        ' In each eight-option block positions 1-3 set Group21, 4-6 Group22 and 7-8 Group23.
        Dim options As System.ValueType = New Statistics.AnalysisInput()
        GetType(Statistics.AnalysisInput).GetField(optionName).SetValue(options, 1)
        Dim analysis As New BRAVATRO.Prop2Inference2014()
        SetField(analysis, "_options", options)
        RunStep(analysis, "ComputeFlags")
        Dim flags = CType(GetField(analysis, "_options"), Statistics.AnalysisInput)
        Assert.Equal({group21, group22, group23}, {flags.Group21, flags.Group22, flags.Group23})
    End Sub

    Private Shared Function Record(ParamArray values() As Double) As Context.DataRecord2
        Return New Context.DataRecord2 With {.Values = values, .X = values}
    End Function

    <Fact>
    Public Sub LinearProgramReportStepLayout361NotInFiles()
        ' The solved program's report (the solving step is in no file): x = 2, y = 3 with
        ' objective coefficients 5 and 4 give 2 * 5 + 3 * 4 = 22; constraint x + 2y reaches 8.
        Dim lp As New BRAVATRO.LP11Code()
        Dim constraint = Record(0, 1, 2)
        constraint.Response = 1 : constraint.Max = 20 : constraint.Number = 1
        SetField(lp, "Rows", New Context.DataRecord2() {Nothing, constraint, Record(0, 5, 4), Record(0, 2, 3)})
        SetField(lp, "ItemM", 1) : SetField(lp, "StatN", 2) : SetField(lp, "StatL", 2) : SetField(lp, "StatMe", 3)
        SetField(lp, "LetN", New String() {"", "x", "y"})
        SetField(lp, "Frmt", New String() {"", "0", "0"})
        SetField(lp, "RulerStops", New PlotData.RulerType(4) {})
        SetField(lp, "Section2", Report("Linear program"))
        Dim text = ReportText(Sub(panel) lp.Run(361, Cells(10), panel))
        Assert.Contains(vbTab & vbTab & "22", text)
        Assert.Contains(vbTab & "8" & vbTab & "20", text)
    End Sub

    <Fact>
    Public Sub MixedIntegerReportStepLayout362NotInFiles()
        ' Integer solution x = 4, y = 1 with objective coefficients 3 and 2: 4 * 3 + 1 * 2 = 14;
        ' constraint 2x + y reaches 9.
        Dim milp As New BRAVATRO.MILPcode()
        Dim constraint = Record(0, 2, 1)
        constraint.Status = 1 : constraint.Constant = 9 : constraint.Id = 1
        SetField(milp, "Results", New Context.DataRecord2() {Nothing, constraint, Record(0, 3, 2), Record(0, 4, 1)})
        SetField(milp, "NumConstraints", 1) : SetField(milp, "LastRow", 1) : SetField(milp, "NumVars", 2)
        SetField(milp, "ObjectiveRow", 2) : SetField(milp, "SolutionRow", 3)
        SetField(milp, "VarNames", New String() {"", "x", "y"})
        SetField(milp, "VarTypes", New Integer() {0, 4, 4})
        SetField(milp, "Formats", New String() {"", "0", "0"})
        SetField(milp, "RulerStops", New PlotData.RulerType(4) {})
        SetField(milp, "Section2", Report("Mixed integer program"))
        Dim text = ReportText(Sub(panel) milp.Run(362, Cells(10), panel))
        Assert.Contains(vbTab & vbTab & vbTab & "14", text)
        Assert.Contains(vbTab & "9" & vbTab & "9", text)
    End Sub

    <Fact>
    Public Sub QuadraticProgramReportStepLayout363NotInFiles()
        ' Solution (gPlt row) x = 3, y = 4; constraint x + 2y with right side 12 reaches 11. With
        ' G as below and linear terms -1, -2 (gSample row) the objective the solve leaves in DSum
        ' is 0.5 * (9 + 2 * 0.5 * 12 + 3 * 16) - 3 - 8 = 34.5 - 11 = 23.5.
        Dim qp As New BRAVATRO.QPcode()
        Dim constraint = Record(0, 1, 2)
        constraint.gStdUS = 1 : constraint.gResid = 12 : constraint.Lb = "c1"
        SetField(qp, "QPCrx", New Context.DataRecord2() {Nothing, constraint, Record(0, 3, 4), Record(0, -1, -2)})
        SetField(qp, "Savg", 1) : SetField(qp, "NC", 2) : SetField(qp, "gPlt", 2) : SetField(qp, "MatDim", 2)
        SetField(qp, "gSample", 3) : SetField(qp, "DSum", 23.5)
        SetField(qp, "GMatrix", New Double(,) {{0, 0, 0}, {0, 1, 0.5}, {0, 0.5, 3}})
        SetField(qp, "VarLb", New String() {"", "x", "y"})
        SetField(qp, "NumFormats", New String() {"", "0", "0.0"})
        SetField(qp, "RulerStops", New PlotData.RulerType(4) {})
        SetField(qp, "Section2", Report("Quadratic program"))
        Dim text = ReportText(Sub(panel) qp.Run(363, Cells(10), panel))
        Assert.Contains(vbTab & "12" & vbTab & "11.0", text)
        Assert.Contains("y" & vbTab & "-2" & vbTab & "4.0", text)
        Assert.Contains(vbTab & vbTab & "23.5", text)
    End Sub

    ' The series 1, 2, 3, 4, 5 about its mean 3: c0 = 10 / 5 = 2, c1 = 4 / 5, c2 = -1 / 5, so
    ' r1 = 0.4 and r2 = -0.1; Ljung-Box Q(1) = 5 * 7 * 0.16 / 4 = 1.4, Q(2) = 1.4 + 35 * 0.01 / 3.
    Private Shared ReadOnly Series As Double() = {0, 1, 2, 3, 4, 5}

    <Fact>
    Public Sub ArimaStepsLayout39NotInFiles()
        ' The series 1 to 5 in sheet column 60 with the mean-only model (no AR, MA or differencing
        ' terms; the mean is taken out): its residuals are the series about its mean 3. No file
        ' reads the series, the orders or the search settings from the panel, so they are set here.
        Dim arima As New BRAVATRO.ARIMA11()
        Dim column(1) As ValueModule.ValueType
        column(1).VarNo = 60 : column(1).InternalType = BRAVATRO.Enums._InternalType.Numeric
        SetField(arima, "ValueList", column) : SetField(arima, "ValueColumnIndex", 60)
        SetField(arima, "DataLength", 5) : SetField(arima, "RemoveMeanFlag", 1)
        SetField(arima, "MaxSolves", 20) : SetField(arima, "RelativeTolerance", 0.0001)
        SetField(arima, "Alpha", 0.05) : SetField(arima, "ForecastCount", 2)
        SetField(arima, "Document", Report("ARIMA"))
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Try
            For r As Integer = 1 To 5
                ExportHelpers.SetCellValueSafe(sheet, r, 60, Series(r))
            Next
            ' The plots of the series and of the autocorrelations are drawn with the chart defaults.
            ' The report then takes in the series plot, whose metafile libgdiplus leaves empty (0
            ' bytes), and reading it back fails here (GDI+ out of memory): the run ends there.
            ChartMetafileTests.LoadChartDefaults()
            Try
                ReportText(Sub(panel) arima.Run(39, Cells(60), panel))
            Catch ex As OutOfMemoryException
            End Try
        Finally
            ReportSettings.SortColumnIndex = columns
            For r As Integer = 1 To 5
                ExportHelpers.SetCellValueSafe(sheet, r, 60, "")
            Next
        End Try
        Dim acf = CType(GetField(arima, "ResidualAutocorrelations"), Double())
        Dim q = CType(GetField(arima, "QStatistics"), Double())
        Assert.Equal(0.4, acf(1), 12) : Assert.Equal(-0.1, acf(2), 12)
        Assert.Equal(1.4, q(1), 12) : Assert.Equal(1.4 + 0.35 / 3, q(2), 12)
    End Sub

    <Fact>
    Public Sub ArimaForecastErrorOfARandomWalkGrowsWithTheLead()
        ' One difference and no AR or MA term: the psi weights are all 1, so the forecast error
        ' variance is s2 at lead 1 and 2 * s2 at lead 2 (s2 the residual variance).
        Dim arima As New BRAVATRO.ARIMA11()
        Dim column(1) As ValueModule.ValueType
        column(1).VarNo = 60 : column(1).InternalType = BRAVATRO.Enums._InternalType.Numeric
        SetField(arima, "ValueList", column) : SetField(arima, "ValueColumnIndex", 60)
        SetField(arima, "DataLength", 6) : SetField(arima, "Differences", 1)
        SetField(arima, "MaxSolves", 20) : SetField(arima, "RelativeTolerance", 0.0001)
        SetField(arima, "Alpha", 0.05) : SetField(arima, "ForecastCount", 2)
        SetField(arima, "Document", Report("ARIMA"))
        Dim walk() As Double = {0, 1, 3, 2, 5, 4, 7}
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Try
            For r As Integer = 1 To 6
                ExportHelpers.SetCellValueSafe(sheet, r, 60, walk(r))
            Next
            ChartMetafileTests.LoadChartDefaults()
            Try
                ReportText(Sub(panel) arima.Run(39, Cells(60), panel))
            Catch ex As OutOfMemoryException
            End Try
        Finally
            ReportSettings.SortColumnIndex = columns
            For r As Integer = 1 To 6
                ExportHelpers.SetCellValueSafe(sheet, r, 60, "")
            Next
        End Try
        Dim s2 = CDbl(GetField(arima, "ResidualVariance"))
        Dim errors = CType(GetField(arima, "ErrorVector"), Double())
        Assert.True(s2 > 0)
        Assert.Equal(Math.Sqrt(s2), errors(1), 12)
        Assert.Equal(Math.Sqrt(2 * s2), errors(2), 12)
    End Sub

    <Fact>
    Public Sub DescriptiveTableHoldsTheMeanOfEachVariable()
        ' Variables 60 and 61 over rows 1 to 4 (one variable group), the mean (statistic 4) as the
        ' one row: (1 + 3 + 5 + 7) / 4 = 4 and (2 + 2 + 4 + 12) / 4 = 5. The panel cells put the
        ' statistics on the rows (107) and the variables on the columns (106), no grouping
        ' variables (2, 7), the variables in cell 75. No file reads the statistics or rows from
        ' the panel (the statistics list's texts are filled by nothing), so they are set here.
        Dim tables As New BRAVATRO.DescTables11()
        Dim dataPanel As ResultTypes.PanelData
        dataPanel.GroupCount = 1
        dataPanel.GroupOrder = New Integer() {0, 4}
        dataPanel.IncludeStats = New Integer(24) {}
        dataPanel.IncludeStats(4) = -1
        dataPanel.GroupNames = New String(24) {}
        dataPanel.GroupNames(4) = "Mean"
        Dim formats(24) As String
        formats(4) = "0.000"
        SetField(tables, "DataPanel", dataPanel) : SetField(tables, "NGroups", 1) : SetField(tables, "BoxColName", formats)
        SetField(tables, "brk", New PlotData.BreakParmType(1) {})
        SetField(tables, "vargrp", New Integer() {0, 1, 1, 1, 1})
        SetField(tables, "NRows", 4) : SetField(tables, "FirstRow", 1) : SetField(tables, "LastRow", 4)
        SetField(tables, "he", Report("Descriptive tables"))
        Dim records = Cells(200)
        records(106).Values(0) = BRAVATRO.Enums._ItemLoc.Column
        records(107).Values(0) = BRAVATRO.Enums._ItemLoc.Row
        ' The two columns of cell 75 joined by the list separator (a hidden string).
        records(75).Values(0) = "60" & StringTable2.GetText(37146) & "61"
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim a() As Double = {1, 3, 5, 7}, b() As Double = {2, 2, 4, 12}
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        ' The panel's list texts (the statistics list of cell 129 is empty here).
        Dim lists() As String = ReportSettings.ColumnHeaders
        ReportSettings.ColumnHeaders = New String() {""}
        Dim text As String
        Try
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 60, a(r - 1))
                ExportHelpers.SetCellValueSafe(sheet, r, 61, b(r - 1))
            Next
            text = ReportText(Sub(panel) tables.Run(393, records, panel))
        Finally
            ReportSettings.SortColumnIndex = columns
            ReportSettings.ColumnHeaders = lists
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 60, "")
                ExportHelpers.SetCellValueSafe(sheet, r, 61, "")
            Next
        End Try
        ' The one table's row: the statistic, then the variables' cells (the separators are
        ' the printer's hidden strings).
        Assert.Contains("Mean" & StringTable2.GetText(509393) & "4.000" & StringTable2.GetText(171779) & "5.000", text)
    End Sub
End Class
