Imports System.Reflection
Imports System.Linq
Imports Charting

' The panel set-up of these two procedures (their messages and inputs) is in no file, so the
' tests give a procedure its inputs and run its own steps.
Public Class CombinatorialBoxPlot2Tests
    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Private Shared Sub RunStep(target As Object, name As String)
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, Nothing)
    End Sub

    <Fact>
    Public Sub IndependenceFitOfATwoByTwoTableGivesThePearsonChiSquare()
        ' Counts 10, 20 / 30, 40 (N 100, row totals 30 and 70, column totals 40 and 60) under the
        ' model A^B: expected 12, 18, 28, 42, so X^2 = 4/12 + 4/18 + 4/28 + 4/42 = 0.7937.
        Dim a As New CombinatorialAnalyzer()
        Dim margins(2, 2) As Integer
        margins(1, 1) = 1 : margins(1, 2) = 2
        SetField(a, "InputSize", 2)
        SetField(a, "_levels", New Integer() {0, 2, 2})
        SetField(a, "_lowIndex", 4)
        SetField(a, "_highIndex", 4)
        SetField(a, "_bottomIndex", 10)
        SetField(a, "_drift", 0.0001)
        SetField(a, "MaxWordLength", 2)
        SetField(a, "_matrixIndex", margins)
        SetField(a, "_innerIndex", 10)
        SetField(a, "_cellValues", New Double() {0, 10, 20, 30, 40})
        SetField(a, "_baseValues2", New Double() {0, 1, 1, 1, 1})
        SetField(a, "_indexValues", New Double(10) {})
        SetField(a, "_loadFactors", New Double(4) {})
        SetField(a, "_curvatures", New Double(10) {})
        SetField(a, "_bandSizes", New Integer(2) {})
        SetField(a, "_selectorOrder", New Integer(2) {})
        SetField(a, "_combinationSizes", New Integer(2) {})
        RunStep(a, "RunAnalysis2")
        RunStep(a, "ComputeDivergence")
        Assert.Equal(0, CInt(GetField(a, "_pivotIndex")))
        Assert.Equal(New Double() {0, 12, 18, 28, 42}, CType(GetField(a, "_baseValues2"), Double()).Select(Function(v) Math.Round(v, 6)).ToArray())
        Assert.Equal(4 / 12.0 + 4 / 18.0 + 4 / 28.0 + 4 / 42.0, CDbl(GetField(a, "_loadRatio")), 6)
    End Sub

    <Fact>
    Public Sub FactorGroupsSplitAColumnByTheGroupingValue()
        ' Rows 1 to 5 of columns 83 (values 1, 4, 2, 8, 6) and 84 (groups a, b, a, b, a): group a
        ' holds 1, 2, 6 (N 3, sum 9), group b 4, 8 (N 2, sum 12).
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
        Using panel As New BRAVATRO.PanelFrm()
            SetField(b, "_panel", panel)
            SetField(b, "_labels", Enumerable.Repeat("", 100).ToArray())
            SetField(b, "_factorsAll", y)
            SetField(b, "_factorsOne", g)
            SetField(b, "_breakTable", table)
            SetField(b, "_breakParams", bp)
            SetField(b, "_groupOneCode", 1)
            SetField(b, "_groupTwoCode", 2)
            SetField(b, "_startIndex", 1)
            SetField(b, "_endIndex", 5)
            SetField(b, "_sampleCount", 5)
            RunStep(b, "ReadFactorGroups")
        End Using
        For r As Integer = 1 To 5
            ExportHelpers.SetCellValueSafe(sheet, r, 83, "")
            ExportHelpers.SetCellValueSafe(sheet, r, 84, "")
        Next
        Dim one = CType(GetField(b, "_groupOneStats"), TestResultTypes.MeanType)
        Dim two = CType(GetField(b, "_groupTwoStats"), TestResultTypes.MeanType)
        Assert.Equal(3.0, one.N) : Assert.Equal(9.0, one.Mean)
        Assert.Equal(2.0, two.N) : Assert.Equal(12.0, two.Mean)
        Assert.Equal("G=b", CStr(GetField(b, "_breakLineTwo")))
    End Sub
End Class
