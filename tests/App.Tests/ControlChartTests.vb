Imports System.Linq
Imports Charting

' The control-chart procedures' panel set-up (their parameters, messages and rulers) is in no
' file, so the tests give a procedure its parameters and run it from its entry (Run) on data in
' the data window, with the output window borrowed for its report.
Public Class ControlChartTests
    ' Runs the procedure's entry with the fields set by setup and returns the report's text.
    Private Shared Function RunEntry(target As Object, setup As Action(Of Object)) As String
        Dim records(203) As PlotData.VariableInfo
        Return ReportText(Sub(panel)
                              setup(target)
                              SetField(target, "_rulers", New PlotData.RulerType(20) {})
                              CallByName(target, "Run", CallType.Method, 1, records, panel)
                          End Sub)
    End Function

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
    Public Sub XbarLimitsAreTheGrandMeanPlusMinusA2TimesTheMeanRange()
        ' Means 2, 4, 4 and ranges 2, 4, 3: x-double-bar 10/3, R-bar 3; A2 = 1.023 for n = 3, so
        ' the limits are 10/3 + 3.069 = 6.402 and 10/3 - 3.069 = 0.264. The report's R-chart
        ' upper limit is D4 * R-bar = (1 + 3 * 0.8884 / 1.6926) * 3 = 7.7238. The entry's second
        ' level takes level 1's sigma, R-bar / d2 = 3 / 1.6926 = 1.7724, as its given sigma (level 1
        ' leaves that column at 0, no sigma being given).
        Dim chart As New ChartParameters()
        Dim p As New ChartDataModule.QCXbarParmsType
        p.InputType = 1 : p.NumVars = 3 : p.RowStop = 3 : p.PrimaryMult = 3
        Dim text = RunEntry(chart, Sub(c)
                                       SetField(c, "_chartParams", p)
                                       SetField(c, "_messages", Enumerable.Repeat("", 201).ToArray())
                                       SetField(c, "ValueEntries", SubgroupColumns())
                                       SetField(c, "ReplicationIndex", 3)
                                       SetField(c, "PivotIndex", 42)
                                       SetField(c, "MaximumRows", 1)
                                       SetField(c, "ColumnSpan", 1)
                                   End Sub)
        p = CType(GetField(chart, "_chartParams"), ChartDataModule.QCXbarParmsType)
        Assert.Equal(10 / 3.0, p.XCenter(1), 9)
        Assert.Equal(10 / 3.0 + 1.023 * 3, p.xbarUp(1), 2)
        Assert.Equal(10 / 3.0 - 1.023 * 3, p.xbarLow(1), 2)
        Assert.Contains("7.7237", text)
        Assert.Equal(3 / 1.6926, CType(GetField(chart, "_sigmaTable"), Double(,))(1, 0), 3)
    End Sub
    <Fact>
    Public Sub CapabilityIndicesUseSigmaFromTheMeanRange()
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
        Dim text = RunEntry(analyzer, Sub(a)
                                          SetField(a, "_chartParams", p)
                                          SetField(a, "_captions", Enumerable.Repeat("", 201).ToArray())
                                          SetField(a, "_alpha", 0.05)
                                      End Sub)
        p = CType(GetField(analyzer, "_chartParams"), ChartDataModule.QCXbarParmsType)
        Dim sigma As Double = 3 / 1.693
        Assert.Equal(8 / (6 * sigma), p.CpValues(1), 2)
        Assert.Equal((10 / 3.0) / (3 * sigma), p.cpk(1), 2)
        Assert.Contains("8.6506", text)
    End Sub
End Class
