Imports System.Linq
Imports Charting

' No file reads the inputs of these two procedures from the panel's records, so the tests set
' those inputs and run the procedure's entry.
Public Class CombinatorialBoxPlot2Tests
    <Fact>
    Public Sub IndependenceFitOfATwoByTwoTableGivesThePearsonChiSquare_VariablesReadByNoFile()
        ' Through the entry: rows of columns 83 and 84 (the two factors, date levels) with their
        ' counts in column 85, 10, 20 / 30, 40 (N 100, row totals 30 and 70, column totals 40 and
        ' 60), under the model A^B: expected 12, 18, 28, 42, so X^2 = 4/12 + 4/18 + 4/28 + 4/42 =
        ' 0.7937 on (2 - 1) * (2 - 1) = 1 degree of freedom; the same X^2 is the order-1 row of the
        ' table of k-factor models. The levels are dates: text and number levels are sorted through
        ' a Strings function named by hidden string 291663.
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim a() As String = {"2020-01-01", "2020-01-01", "2020-01-02", "2020-01-02"}
        Dim b() As String = {"2021-05-01", "2021-05-02", "2021-05-01", "2021-05-02"}
        Dim n() As Double = {10, 20, 30, 40}
        For r As Integer = 1 To 4
            ExportHelpers.SetCellValueSafe(sheet, r, 83, a(r - 1))
            ExportHelpers.SetCellValueSafe(sheet, r, 84, b(r - 1))
            ExportHelpers.SetCellValueSafe(sheet, r, 85, n(r - 1))
        Next
        Dim factors(2) As StatisticalTypes.FactorType
        Dim items(3) As ValueModule.ValueType
        For i As Integer = 1 To 3
            items(i).VarNo = 82 + i
            If i = 3 Then Exit For
            items(i).InternalType = BRAVATRO.Enums._InternalType.Text
            factors(i).Var = items(i) : factors(i).Var.DataType = ValueModule.DataKind.Date2
        Next
        Dim c As New CombinatorialAnalyzer()
        ' The panel's settings (no file reads them): the factors, the count column, the model,
        ' the fitting limits.
        SetField(c, "InputSize", 2) : SetField(c, "_factors", factors)
        SetField(c, "_valueItems", items) : SetField(c, "_designSize", 3)
        SetField(c, "_stepIndex", 85) : SetField(c, "_caseCount", 4)
        For Each flag In {"_mainFlag", "_stepFlag", "_checkFlag", "_extraFlag"}
            SetField(c, flag, 1)
        Next
        SetField(c, "Combined", "A^B") : SetField(c, "_maxPasses", 10) : SetField(c, "_convergenceTolerance", 0.0001)
        Dim document As New PlotData.HeType
        document.PageTitle.Title = "Log-linear models" : document.FirstTopTitle = 1
        SetField(c, "_document", document)
        Try
            ReportText(Sub(panel) c.Run(3, Nothing, panel))
        Finally
            For r As Integer = 1 To 4
                For col As Integer = 83 To 85
                    ExportHelpers.SetCellValueSafe(sheet, r, col, "")
                Next
            Next
        End Try
        ' The last step, the fits of single terms (BuildLayout2), joins terms with hidden string
        ' 37146 and stops at that message; the figures come from the steps before it.
        Assert.Equal(4, CInt(GetField(c, "_sigmaCount")))
        Dim x2 = 4 / 12.0 + 4 / 18.0 + 4 / 28.0 + 4 / 42.0
        Assert.Equal(x2, CType(GetField(c, "PearsonStats"), Double())(1), 6)
        Assert.Equal(1, CType(GetField(c, "Counts"), Integer())(1))
        Assert.Equal(x2, CType(GetField(c, "_secondaryValues"), Double())(2), 6)
    End Sub

    <Fact>
    Public Sub FactorGroupsSplitAColumnByTheGroupingValue_VariablesReadByNoFile()
        ' Rows 1 to 5 of columns 83 (values 1, 4, 2, 8, 6) and 84 (groups a, b, a, b, a): group a
        ' holds 1, 2, 6 (N 3, mean 3), group b 4, 8 (N 2, mean 6).
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim values() As Double = {1, 4, 2, 8, 6}
        Dim groups() As String = {"a", "b", "a", "b", "a"}
        For r As Integer = 1 To 5
            ExportHelpers.SetCellValueSafe(sheet, r, 83, values(r - 1))
            ExportHelpers.SetCellValueSafe(sheet, r, 84, groups(r - 1))
        Next
        Dim y(0) As StatisticalTypes.FactorType
        y(0).Var.VarNo = 83 : y(0).VarName = "Y"
        Dim g(1) As StatisticalTypes.FactorType
        g(1).Var.VarNo = 84 : g(1).VarName = "G"
        g(1).Var.InternalType = BRAVATRO.Enums._InternalType.Text
        g(1).Var.DataType = ValueModule.DataKind.Text2
        Dim table(2, 1) As Object
        table(1, 1) = "a" : table(2, 1) = "b"
        Dim bp As New PlotData.BreakParmType
        bp.NumVars = 1
        Dim b As New BoxPlotBuilder2()
        SetField(b, "_factorsAll", y)
        SetField(b, "_factorsOne", g)
        SetField(b, "_breakTable", table)
        SetField(b, "_breakParams", bp)
        SetField(b, "_groupOneCode", 1)
        SetField(b, "_groupTwoCode", 2)
        SetField(b, "_startIndex", 1)
        SetField(b, "_endIndex", 5)
        SetField(b, "_sampleCount", 5)
        SetField(b, "_boxPlotSeries", New Network.PairedStatistic(0) {})
        SetField(b, "_heType", Report("Box plot"))
        ReportText(Sub(panel) b.Run(12, Cells(40), panel))
        For r As Integer = 1 To 5
            ExportHelpers.SetCellValueSafe(sheet, r, 83, "")
            ExportHelpers.SetCellValueSafe(sheet, r, 84, "")
        Next
        Dim one = CType(GetField(b, "_groupOneStats"), TestResultTypes.MeanType)
        Dim two = CType(GetField(b, "_groupTwoStats"), TestResultTypes.MeanType)
        Assert.Equal(3.0, one.N) : Assert.Equal(3.0, one.Mean)
        Assert.Equal(2.0, two.N) : Assert.Equal(6.0, two.Mean)
        Assert.Equal("G=b", CStr(GetField(b, "_breakLineTwo")))
    End Sub
End Class
