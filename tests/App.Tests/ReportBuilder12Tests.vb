Imports Charting

' Response-surface report (ReportBuilder12: its entry and its ANOVA rows) and stepwise
' discriminant steps (GridBuilder), run on small figures set straight into their fields.
Public Class ReportBuilder12Tests
    <Fact>
    Public Sub AnovaRowsTestTermsAgainstTheResidualAndSkipEmptyKinds()
        ' Linear terms: SS 12 on 2 df, residual mean square 2 on 6 df, total SS 24. MS 6, F 3,
        ' P(F(2,6) > 3) = (1 + 2*3/6)^-3 = 0.125, share 0.5. The residual row (SS 12 on 6 df) has
        ' MS 2 and no test; kinds with no terms (0 df) are not written.
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        ReportSettings.EditorHost = frm
        Dim rb As New ReportBuilder12()
        SetField(rb, "_messageTexts", Texts(99))
        SetField(rb, "ReportBlock", New PlotData.HeType With {.FirstSectionTitle = 1})
        SetField(rb, "IntOption91", 2)
        SetField(rb, "RealOption47", 12.0)
        SetField(rb, "RealOption37", 2.0)
        SetField(rb, "RealOption01", 2.0)
        SetField(rb, "RealOption02", 6.0)
        SetField(rb, "_totalSS", 24.0)
        SetField(rb, "_residualSS", 12.0)
        SetField(rb, "_errorDf", 6.0)
        RunStep(rb, "WriteDetailFields")
        ReportPrinter.Commit(CType(GetField(rb, "ReportBlock"), PlotData.HeType))
        Dim text As String = frm.textControl1.Text
        Assert.Contains("m52" & vbTab & "2" & vbTab & "12" & vbTab & "6" & vbTab & "3" & vbTab & "0.125" & vbTab & "0.5", text)
        Assert.Contains("m61" & vbTab & "6" & vbTab & "12" & vbTab & "2" & vbTab & vbTab & vbTab & "0.5", text)
        Assert.DoesNotContain("m53", text)
    End Sub

    <Fact>
    Public Sub EntryReadsTheVariablesAndSummarizesTheResponse()
        ' Response y (column 53) = 2, 4, 10, 16, 26 on x (column 52) = 1 to 5: the data summary
        ' lists each variable's count, mean, minimum and maximum, for y 5, 58 / 5 = 11.6, 2 and 26
        ' and for x 5, 3, 1 and 5. Records 1 and 2 name the response and the factor; 75 asks for
        ' the descriptive statistics. The sections built from hidden texts (76, 78) stay off.
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        ' The read takes 21 record numbers from hidden text 1174222 in three-digit slices; without
        ' the table its token gives up to 742, so the panel is given that many records.
        Dim records = Cells(800)
        records(1).Values(0) = "53" : records(2).Values(0) = "52" : records(75).Values(0) = 1
        Dim rb As New ReportBuilder12()
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.EditorHost = frm
        ReportSettings.LayoutSettings.MaxCount = 100
        ReportSettings.SortColumnIndex = 100
        Try
            For r As Integer = 1 To 5
                ExportHelpers.SetCellValueSafe(sheet, r, 52, r)
                ExportHelpers.SetCellValueSafe(sheet, r, 53, r * r + (r Mod 2))
            Next
            Using panel As New BRAVATRO.PanelFrm()
                ReportPrinter.ProcedureForm = panel
                rb.Run(28, records, panel)
            End Using
        Finally
            ReportSettings.EditorHost = previous
            ReportSettings.SortColumnIndex = columns
            For r As Integer = 1 To 5
                ExportHelpers.SetCellValueSafe(sheet, r, 52, "")
                ExportHelpers.SetCellValueSafe(sheet, r, 53, "")
            Next
        End Try
        Dim text As String = frm.textControl1.Text
        Assert.Contains(vbTab & "5" & vbTab & "3" & vbTab & "1" & vbTab & "5", text)
        Assert.Contains(vbTab & "5" & vbTab & "11.6" & vbTab & "2" & vbTab & "26", text)
    End Sub

    <Fact>
    Public Sub EnteringAVariableGivesItsFToRemove()
        ' Two groups (1 between df), 10 subjects. Total matrix T = [4 2; 2 3], within W = [2 1; 1 2]
        ' in packed cells 2..4. Sweeping variable 1 leaves 1/4 and 1/2 on its diagonal, so its
        ' partial lambda is (1/4)/(1/2) = 0.5 and the overall lambda 1 becomes 0.5. F to remove =
        ' (1 - 0.5) * (10 - 1 - 1) / (0.5 * 1) = 8. The other variable's T cell becomes 3 - 2*2/4 = 2.
        Dim gb As New GridBuilder()
        SetField(gb, "Values", New Double(1, 4) {{0, 0, 0, 0, 0}, {0, 0, 4, 2, 3}})
        SetField(gb, "Weights2", New Double(1, 4) {{0, 0, 0, 0, 0}, {0, 0, 2, 1, 2}})
        SetField(gb, "Factors2", New Double(1, 4) {{0, 0, 0, 0, 0}, {0, 0, 4, 2, 3}})
        SetField(gb, "_columnTotal", 2)
        SetField(gb, "VisitState", New Integer() {0, 0, 0})
        SetField(gb, "StartIndex", 1)
        RunStep(gb, "EliminatePivot")
        Assert.Equal(2.0, CType(GetField(gb, "Values"), Double(,))(1, 4), 9)

        SetField(gb, "_rowIndex", 1)
        SetField(gb, "_finalRatio", 1.0)
        SetField(gb, "_limitValues", New Double() {0, 4, 3})
        SetField(gb, "GroupCounts", New Integer() {10, 5, 5})
        SetField(gb, "_activeRowCount", 1)
        SetField(gb, "EnteredCount", 1)
        SetField(gb, "_minRemoveF", 1.0E+30)
        SetField(gb, "_factors", New StatisticalTypes.FactorType(2) {})
        RunStep(gb, "EvaluateSection")
        Assert.Equal(8.0, CDbl(GetField(gb, "_fRatio")), 9)
        Assert.Equal(0.5, CDbl(GetField(gb, "_finalRatio")), 9)
        Assert.Equal(8.0, CDbl(GetField(gb, "_minRemoveF")), 9)
    End Sub
End Class
