Imports Charting

' The fitting, correlation and clustering procedures run from the entry PanelFrm.RunProcedure
' calls (Run(ProcIdNum, Records, panel)), behind its licence check, on a few rows of the data window.
Public Class FitCorrEntryTests
    ' Puts the columns into the data window from column 60 on, runs the procedure with an
    ' output window, and empties the columns again; gives the report's text.
    Private Shared Function WithSheet(columns()() As Object, run As Action(Of BRAVATRO.PanelFrm)) As String
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        ReportSettings.LayoutSettings.MaxCount = 100
        ReportSettings.LayoutSettings.CurrentCount = 0
        Dim sortColumns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        ' Variables are named by their labels in the sheet's label list.
        Dim labels() As String = ReportSettings.ColumnLabels
        ReportSettings.ColumnLabels = New String(100) {}
        Try
            For c As Integer = 0 To columns.Length - 1
                For r As Integer = 1 To columns(c).Length
                    ExportHelpers.SetCellValueSafe(sheet, r, 60 + c, columns(c)(r - 1))
                Next
            Next
            Using panel As New BRAVATRO.PanelFrm()
                ' As RunProcedure does before it starts a procedure.
                Dim previousPanel = ReportPrinter.ProcedureForm
                ReportPrinter.ProcedureForm = panel
                Try
                    run(panel)
                Finally
                    ReportPrinter.ProcedureForm = previousPanel
                End Try
            End Using
            Return frm.textControl1.Text
        Finally
            ReportSettings.SortColumnIndex = sortColumns
            ReportSettings.ColumnLabels = labels
            ReportSettings.EditorHost = previous
            frm.Dispose()
            For c As Integer = 0 To columns.Length - 1
                For r As Integer = 1 To columns(c).Length
                    ExportHelpers.SetCellValueSafe(sheet, r, 60 + c, "")
                Next
            Next
        End Try
    End Function

    <Fact>
    Public Sub PearsonCorrelationOfTwoColumns_Layout56NotInFiles()
        ' x = 1, 2, 3, 4 and y = 2, 1, 4, 3: Sxx = Syy = 5, Sxy = (-1.5)(-0.5) + (-0.5)(-1.5)
        ' + (0.5)(1.5) + (1.5)(0.5) = 3, r = 3 / 5 = 0.6. The data are their own ranks, so
        ' Spearman's r is 0.6 too. With r, p and n rows (box 6) on 4 - 2 = 2 df:
        ' t = 0.6 Sqrt(2 / 0.64) = 1.06066 and the two-sided p = 1 - t / Sqrt(2 + t²) = 0.4.
        Dim ca As New CorrelationAnalysis()
        Dim records = Cells(20, 0)
        records(3).Values(0) = 2 : records(4).Values(0) = 1 : records(6).Values(0) = 1
        Dim vars(2) As ValueModule.ValueType
        vars(1).VarNo = 60 : vars(2).VarNo = 61
        SetField(ca, "valueRecords", vars)
        SetField(ca, "pairRecords", New ValueModule.ValueType(2) {})
        SetField(ca, "indexA", New Integer() {0, 60, 61})
        SetField(ca, "maxObsIndex", 2) : SetField(ca, "displayCount", 2)
        SetField(ca, "matrixRows", 1) : SetField(ca, "matrixCols", 4)
        SetField(ca, "columnCount", 100)
        SetField(ca, "firstRow", 1) : SetField(ca, "lastRow", 4) : SetField(ca, "progressStep", 100)
        SetField(ca, "printCounts", New Integer(2) {})
        SetField(ca, "reportWriter", Report("Correlation"))
        SetField(ca, "varLabels", New String() {"", "x", "y"})
        WithSheet({New Object() {1, 2, 3, 4}, New Object() {2, 1, 4, 3}}, Sub(panel) ca.Run(56, records, panel))
        Dim r = CType(GetField(ca, "pearsonMatrix"), Double(,))
        Assert.Equal(0.6, r(1, 3), 12)
        ' The last table printed (Spearman's): rows r, p, n of the first variable.
        Dim table = CType(GetField(ca, "reportMatrix"), Double(,))
        Assert.Equal(0.6, table(1, 2), 12)
        Assert.Equal(0.4, table(2, 2), 6)
        Assert.Equal(4.0, table(3, 2))
    End Sub

    <Fact>
    Public Sub DemingSlopeOfOneGroup_VariablesReadByNoFile()
        ' x = 0, 1, 2 and y = 0, 2, 2 with no replicates: Lambda = 1. Sxx = 2, Syy = 8/3, Sxy = 2,
        ' so b1 = (8/3 - 2 + sqrt((2/3)^2 + 4 * 2^2)) / (2 * 2) = 1.18046 and b0 = 4/3 - b1.
        Dim dw As New DemingReportWriter()
        Dim reg As New DemingModel.DemingRegType
        reg.NumYVars = 1 : reg.NumXVars = 1 : reg.Alpha_CI = 0.05
        ReDim reg.YVars(1), reg.XVars(1)
        reg.YVars(1).Var.VarNo = 61 : reg.XVars(1).Var.VarNo = 60
        SetField(dw, "_regression", reg)
        WithSheet({New Object() {0, 1, 2}, New Object() {0, 2, 2}}, Sub(panel) dw.Run(308, Cells(20, 0), panel))
        Dim fit = CType(GetField(dw, "_regression"), DemingModel.DemingRegType)
        Dim b1 As Double = (2.0 / 3.0 + Math.Sqrt(4.0 / 9.0 + 16.0)) / 4.0
        Assert.Equal(1.0, fit.Group(1).Lambda, 12)
        Assert.Equal(b1, fit.Group(1).Beta(1), 9)
        Assert.Equal(4.0 / 3.0 - b1, fit.Group(1).Beta(0), 9)
    End Sub

    <Fact>
    Public Sub CorrelogramOfTheResidualsOfAMeanModel_Layout34NotInFiles()
        ' The series 1, 2, 3, 4, 5 with no AR or MA term and no mean removed: the forecasts are 0,
        ' the residuals the series itself, about its mean 3: c0 = 10 / 5 = 2, c1 = 4 / 5,
        ' c2 = -1 / 5, so r1 = 0.4 and r2 = -0.1; Ljung-Box Q(1) = 5 * 7 * 0.16 / 4 = 1.4,
        ' Q(2) = 1.4 + 35 * 0.01 / 3.
        ChartMetafileTests.LoadChartDefaults()
        Dim arima As New CorrelogramReport()
        Dim vars(1) As ValueModule.ValueType
        vars(1).VarNo = 60
        SetField(arima, "Values", vars) : SetField(arima, "ValueIndex", 60)
        SetField(arima, "Order", 5) : SetField(arima, "ExtraCount", 1)
        SetField(arima, "SeasonalPeriod", 1) : SetField(arima, "Axis", 10)
        SetField(arima, "Alpha", 0.0001) : SetField(arima, "Beta", 0.05)
        SetField(arima, "Document", Report("Correlogram"))
        ' Records 24 and 28 hold the two plots' settings (blank: the defaults), 25 and 29 their edit switches.
        Dim records = Cells(30, 0)
        records(24).Values(0) = "" : records(28).Values(0) = ""
        WithSheet({New Object() {1, 2, 3, 4, 5}}, Sub(panel)
                                                          Try
                                                              arima.Run(34, records, panel)
                                                          Catch ex As OutOfMemoryException
                                                              ' Mono's GDI+ records the two charts' metafiles empty, and the
                                                              ' picture section cannot read them back: the run ends there,
                                                              ' after the tables.
                                                          End Try
                                                      End Sub)
        Dim r = CType(GetField(arima, "Correlations"), Double())
        Dim q = CType(GetField(arima, "LjungBoxQ"), Double())
        Assert.Equal(0.4, r(1), 12) : Assert.Equal(-0.1, r(2), 12)
        Assert.Equal(1.4, q(1), 12) : Assert.Equal(1.4 + 0.35 / 3, q(2), 12)
    End Sub

    <Fact>
    Public Sub CorrelogramForecastErrorOfARandomWalkGrowsWithTheLead()
        ' One difference and no AR or MA term: the psi weights are all 1, so the forecast error
        ' variance is s2 at lead 1 and 2 * s2 at lead 2 (s2 the residual variance).
        ChartMetafileTests.LoadChartDefaults()
        Dim arima As New CorrelogramReport()
        Dim vars(1) As ValueModule.ValueType
        vars(1).VarNo = 60
        SetField(arima, "Values", vars) : SetField(arima, "ValueIndex", 60)
        SetField(arima, "Order", 6) : SetField(arima, "ExtraCount", 2) : SetField(arima, "DiffOrder", 1)
        SetField(arima, "SeasonalPeriod", 1) : SetField(arima, "Axis", 10)
        SetField(arima, "Alpha", 0.0001) : SetField(arima, "Beta", 0.05)
        SetField(arima, "Document", Report("Correlogram"))
        Dim records = Cells(30, 0)
        records(24).Values(0) = "" : records(28).Values(0) = ""
        WithSheet({New Object() {1, 3, 2, 5, 4, 7}}, Sub(panel)
                                                             Try
                                                                 arima.Run(34, records, panel)
                                                             Catch ex As OutOfMemoryException
                                                             End Try
                                                         End Sub)
        Dim s2 = CDbl(GetField(arima, "ResidualVariance"))
        Dim errors = CType(GetField(arima, "ForecastStdErrors"), Double())
        Assert.True(s2 > 0)
        Assert.Equal(Math.Sqrt(s2), errors(1), 12)
        Assert.Equal(Math.Sqrt(2 * s2), errors(2), 12)
    End Sub

    <Fact>
    Public Sub ScalingOfThreePointsOnALine_Layout52NotInFiles()
        ' The data window holds the dissimilarities of three points at 0, 1 and 2 (rows and
        ' columns 1 to 3): d12 = d23 = 1, d13 = 2. Double centring -D²/2 gives B = x xT with
        ' x = (-1, 0, 1), whose one nonzero eigenvalue is 1 + 0 + 1 = 2.
        Dim mds As New ClusterAnalysis3()
        Dim vars(3) As ValueModule.ValueType
        vars(1).VarNo = 60 : vars(2).VarNo = 61 : vars(3).VarNo = 62
        SetField(mds, "VariableDescriptors", vars) : SetField(mds, "Data", New Object(100) {})
        SetField(mds, "MaxRows", 3) : SetField(mds, "RecordCount", 3)
        SetField(mds, "Method", 0) : SetField(mds, "Column", 1)
        SetField(mds, "BaseLines", 1) : SetField(mds, "Pivot", 1) : SetField(mds, "Columns", 1)
        SetField(mds, "Generation", 50) : SetField(mds, "Cost", 0.000001) : SetField(mds, "SumSquares", 0.000001)
        SetField(mds, "Aliases", New String() {"", "a", "b", "c"})
        ' The plots' edit switch and settings: records 1 and 2 here.
        SetField(mds, "Step", 1) : SetField(mds, "Kind", 2)
        Dim records = Cells(100, 0)
        records(2).Values(0) = ""
        ChartMetafileTests.LoadChartDefaults()
        WithSheet({New Object() {0, 1, 2}, New Object() {1, 0, 1}, New Object() {2, 1, 0}}, Sub(panel) mds.Run(52, records, panel))
        Dim eigen = CType(GetField(mds, "Corrections"), Double())
        Assert.Equal(2.0, eigen(1), 9)
    End Sub

    <Fact>
    Public Sub CurveFitOfAStraightLine()
        ' Model class 2 with the one term X (box 42): y = A + B1 X. x = 1, 2, 3, 4 and
        ' y = 3, 4, 6, 8: Sxx = 5, Sxy = (-1.5)(-2.25) + (-0.5)(-1.25) + (0.5)(0.75) + (1.5)(2.75)
        ' = 8.5, so B1 = 1.7 and A = 5.25 - 1.7 * 2.5 = 1. Residuals 0.3, -0.4, -0.1, 0.2: the
        ' analysis of variance's error row has 4 - 2 = 2 df, SS 0.09 + 0.16 + 0.01 + 0.04 = 0.3
        ' and mean square 0.15 (format of box 104); the model row (1 df) has Syy - 0.3 = 14.75 - 0.3
        ' = 14.45 = B1 Sxy. The predicted values, stored in column 63 (box 83), are 1 + 1.7 x:
        ' 2.7 at x = 1 and 7.8 at x = 4.
        Dim fw As New FitReportWriter()
        Dim records = LineFitRecords()
        records(83).Values(0) = "63"
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim first, last As Object
        Dim text = WithSheet({New Object() {1, 2, 3, 4}, New Object() {3, 4, 6, 8}, New Object() {"", "", "", ""}},
                             Sub(panel)
                                 fw.Run(394, records, panel)
                                 first = ExportHelpers.GetCellValue(sheet, 1, 63) : last = ExportHelpers.GetCellValue(sheet, 4, 63)
                             End Sub)
        Assert.Contains(vbTab & "2" & vbTab & "0.3000" & vbTab & "0.1500", text)
        Assert.Contains(vbTab & "1" & vbTab & "14.4500" & vbTab & "14.4500", text)
        Assert.Equal(2.7, CDbl(first), 9)
        Assert.Equal(7.8, CDbl(last), 9)
    End Sub

    <Fact>
    Public Sub RationalFitOfExactData()
        ' Model class 2 with X in the numerator (box 42) and in the denominator (box 11):
        ' y = (A + B1 X) / (1 + C1 X). The data y = (1 + 2x) / (1 + x) at x = 0, 1, 2, 3 (1, 3/2,
        ' 5/3, 7/4) lie on the model, so the linear start y = A + B1 x - C1 x y is exact: the error
        ' row has 4 - 3 = 1 df and SS 0, and the uncorrected regression row (3 df) takes the whole
        ' SS 1 + 9/4 + 25/9 + 49/16 = 9.0903, mean square 3.0301.
        Dim fw As New FitReportWriter2()
        Dim records = LineFitRecords()
        records(11).Values(0) = 1
        Dim text = WithSheet({New Object() {0, 1, 2, 3}, New Object() {1, 1.5, 5 / 3, 1.75}}, Sub(panel) fw.Run(356, records, panel))
        Assert.Contains(vbTab & "3" & vbTab & "9.0903" & vbTab & "3.0301", text)
        Assert.Contains(vbTab & "1" & vbTab & "0.0000" & vbTab & "0.0000", text)
    End Sub

    <Fact>
    Public Sub CurveFitOfNineAddedFormsInModelClass1()
        ' Model class 1 with nine of its sixteen forms ticked (boxes 20, 21, 22, 18, 19, 16, 17, 15
        ' and 110: X, X², X³, Ln X, Sqrt X, 1/X, 1/Sqrt X, 1/X² and X Ln X), all added to A.
        ' y = 1 + x Ln x at x = 1 to 12 lies on the model: the error row has 12 - 10 = 2 df and SS 0.
        Dim records = LineFitRecords()
        records(45).Values(0) = 1 : records(42).Values(0) = 0
        For Each box As Integer In {20, 21, 22, 18, 19, 16, 17, 15, 110}
            records(box).Values(0) = 1
        Next
        Dim xs(11), ys(11) As Object
        For i As Integer = 0 To 11
            xs(i) = i + 1 : ys(i) = 1 + (i + 1) * Math.Log(i + 1)
        Next
        Dim text = WithSheet({xs, ys}, Sub(panel) Call New FitReportWriter().Run(394, records, panel))
        Assert.Contains(vbTab & "2" & vbTab & "0.0000" & vbTab & "0.0000", text)
    End Sub

    ' The records of a fit of y (column 61) on x (column 60), raw (transform 6), with model class 2 and
    ' the one term X (box 42); Marquardt's lambda 0.01 (box 46), its steps 10 and 0.1, 20 iterations,
    ' 95 percent limits; the analysis of variance, residual, normality and correlation reports.
    Private Shared Function LineFitRecords() As PlotData.VariableInfo()
        Dim records = Cells(170, 0)
        records(1).Values(0) = "61" : records(3).Values(0) = "60"
        records(2).Values(0) = 5
        records(45).Values(0) = 2 : records(42).Values(0) = 1
        records(46).Values(0) = 0.01 : records(47).Values(0) = 10 : records(48).Values(0) = 0.1
        records(50).Values(0) = 20 : records(54).Values(0) = 95
        records(61).Values(0) = 1 : records(58).Values(0) = 1 : records(64).Values(0) = 1 : records(57).Values(0) = 1
        records(66).Values(0) = "" : records(67).Values(0) = "" : records(71).Values(0) = ""
        records(104).Values(0) = "0.0000"
        For i As Integer = 83 To 86
            records(i).Values(0) = ""
        Next
        Return records
    End Function

    <Fact>
    Public Sub CurveFitsOfOneObservationShowTheirMessage()
        ' One row is too few to fit (message 824025): each fit stops with the message in the panel's notes.
        Dim notes(1) As String
        WithSheet({New Object() {1}, New Object() {3}}, Sub(panel)
                                                           Call New FitReportWriter().Run(394, LineFitRecords(), panel)
                                                           notes(0) = panel.RichTextBox_Notes.Text
                                                           Call New FitReportWriter2().Run(356, LineFitRecords(), panel)
                                                           notes(1) = panel.RichTextBox_Notes.Text
                                                       End Sub)
        Assert.Equal(StringTable2.GetText(824025), notes(0))
        Assert.Equal(notes(0) & vbCrLf & notes(0), notes(1))
    End Sub

    <Fact>
    Public Sub CurveFitDrawsTheFunctionAndRawResidualsAskedFor()
        ' The straight line of CurveFitOfAStraightLine, and a fifth row without y (missing: left out of
        ' the fit and the plot), with its raw residual plot on (box 87): the plot (settings in record
        ' 128, blank: the defaults; edit switch 129 on, so its dialog is handed the chart's data) shows
        ' y - (1 + 1.7 x) against x. Its raw function plot (box 59, records 124/125 alike) is handed the
        ' points (x, y) and draws the line with the 2.5 and 97.5 percent limits (boxes 35, 36) of the
        ' residuals' spread fit.
        ChartMetafileTests.LoadChartDefaults()
        Dim records = LineFitRecords()
        records(87).Values(0) = 1 : records(128).Values(0) = "" : records(129).Values(0) = 1
        records(59).Values(0) = 1 : records(124).Values(0) = "" : records(125).Values(0) = 1
        records(35).Values(0) = 2.5 : records(36).Values(0) = 97.5
        Dim drawn, curve As ChartStructures.ScatterPlotInType
        Using t As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim cf = System.Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.CFPlotFrm)().FirstOrDefault()
                                   If cf IsNot Nothing AndAlso cf.Visible Then curve = cf.SPScatterPlotData : cf.Close() : Return
                                   Dim frm = System.Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.ScatterPlotFrm1)().FirstOrDefault()
                                   If frm Is Nothing OrElse Not frm.Visible Then Return
                                   t.Stop() : drawn = frm.Frm : frm.Close()
                               End Sub
            t.Start()
            WithSheet({New Object() {1, 2, 3, 4, 5}, New Object() {3, 4, 6, 8, ""}}, Sub(panel) Call New FitReportWriter().Run(394, records, panel))
        End Using
        Assert.Equal(4, drawn.SPL.NumRows) : Assert.Equal(4, curve.SPL.NumRows)
        Dim residuals() As Double = {0.3, -0.4, -0.1, 0.2}, ys() As Double = {3, 4, 6, 8}
        For i As Integer = 1 To 4
            Assert.Equal(CDbl(i), drawn.XYData(i).X) : Assert.Equal(residuals(i - 1), drawn.XYData(i).Y, 9)
            Assert.Equal(CDbl(i), curve.XYData(i).X) : Assert.Equal(ys(i - 1), curve.XYData(i).Y)
        Next
    End Sub
End Class
