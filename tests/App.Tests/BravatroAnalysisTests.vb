Imports System.Reflection
Imports Charting

' The BRAVATRO analyses run from the entry PanelFrm.RunProcedure calls (Run(ProcIdNum, Records,
' panel)), behind its licence check: the records are the panel's input cells, typed here.
Public Class BravatroAnalysisTests
    Private Shared Function Cells(count As Integer) As PlotData.VariableInfo()
        Dim records(count) As PlotData.VariableInfo
        For i As Integer = 0 To count
            records(i).Values = New Object() {0}
        Next
        Return records
    End Function

    Private Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Sub RunSteps(target As Object, ParamArray names() As String)
        For Each name In names
            target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, Type.EmptyTypes, Nothing).Invoke(target, Nothing)
        Next
    End Sub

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
            RunSteps(analysis, "LoadInputs", "ComputeProportions", "UpdateOutputs")
        End Using
        Dim options = CType(GetField(analysis, "_options"), Statistics.AnalysisInput)
        Assert.Equal(2.0, options.m_Chi_Sq.Lower, 9)
        Assert.Equal(2.0, options.Hypotheses(1).Ts, 9)
    End Sub

    Private Shared Function Record(ParamArray values() As Double) As Context.DataRecord2
        Return New Context.DataRecord2 With {.Values = values, .X = values}
    End Function

    Private Shared Function Report(title As String) As PlotData.HeType
        Dim he As New PlotData.HeType
        he.PageTitle.Title = title
        he.FirstTopTitle = 1
        Return he
    End Function

    Private Shared Function ReportText(run As Action(Of BRAVATRO.PanelFrm)) As String
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        ' The output window sets the lines per table (ReportPrinter.ConfigureOutputForm); 0 would
        ' never end a page.
        ReportSettings.LayoutSettings.MaxCount = 100
        ' A new document: its first heading starts a page with the report title.
        ReportSettings.LayoutSettings.CurrentCount = 0
        Using panel As New BRAVATRO.PanelFrm()
            run(panel)
        End Using
        Dim text = frm.textControl1.Text
        ReportSettings.EditorHost = previous
        frm.Dispose()
        Return text
    End Function

    <Fact>
    Public Sub LinearProgramReportTotalsTheObjective()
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
    Public Sub MixedIntegerProgramReportTotalsTheObjective()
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
    Public Sub QuadraticProgramReportGivesEachConstraintItsValue()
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
    Public Sub ArimaAutocorrelationsAndLjungBox()
        Dim arima As New BRAVATRO.ARIMA11()
        SetField(arima, "InputSeries", Series) : SetField(arima, "MeanAccumulator", 3.0) : SetField(arima, "DataLength", 5)
        RunSteps(arima, "ComputeAutocorrelations")
        Dim r = CType(GetField(arima, "LagWeights"), Double())
        Dim q = CType(GetField(arima, "CorrectionVector"), Double())
        Assert.Equal(0.4, r(1), 12) : Assert.Equal(-0.1, r(2), 12)
        Assert.Equal(1.4, q(1), 12) : Assert.Equal(1.4 + 0.35 / 3, q(2), 12)
    End Sub

    <Fact>
    Public Sub CorrelogramAutocorrelationsAndLjungBox()
        Dim report As New CorrelogramReport()
        SetField(report, "Abscissas2", Series) : SetField(report, "Mean", 3.0) : SetField(report, "SeriesLength", 5)
        RunSteps(report, "ComputeCorrelations")
        Dim r = CType(GetField(report, "Correlations"), Double())
        Dim q = CType(GetField(report, "Intercepts"), Double())
        Assert.Equal(0.4, r(1), 12) : Assert.Equal(-0.1, r(2), 12)
        Assert.Equal(1.4, q(1), 12) : Assert.Equal(1.4 + 0.35 / 3, q(2), 12)
    End Sub

    <Fact>
    Public Sub DescriptiveTableSplitsIntoOneTablePerLayer()
        ' Two groups (rows) by two variables (columns) with two statistics (layers) stacked as
        ' row (group - 1) * 2 + statistic; one table per statistic keeps groups by variables.
        Dim d As ResultTypes.TableData
        d.Allocate(2, 2, 2)
        For row = 1 To 4
            For col = 1 To 2
                d.Cells(row, col).Text = row & "," & col
            Next
        Next
        Dim e As ResultTypes.ReportOptions
        e.NoteContents = BRAVATRO.Enums._TableContents.Stats
        e.TitleContents = BRAVATRO.Enums._TableContents.Group1
        e.LabelContents = BRAVATRO.Enums._TableContents.Data
        e.ValueLocation = BRAVATRO.Enums._ItemLoc.Row
        e.LabelLocation = BRAVATRO.Enums._ItemLoc.Column
        e.TitleLocation = BRAVATRO.Enums._ItemLoc.Table
        Dim split = GetType(BRAVATRO.DescTables11).GetMethod("SplitTablesByGroup", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim tables = CType(split.Invoke(New BRAVATRO.DescTables11(), New Object() {d, e}), ResultTypes.TableCollection)
        Assert.Equal(2, tables.Count)
        ' The second statistic of group 2, variable 1 is stacked row 4.
        Assert.Equal("4,1", tables.Tables(2).Cells(2, 1).Text)
        Assert.Equal("1,2", tables.Tables(1).Cells(1, 2).Text)
    End Sub
End Class
