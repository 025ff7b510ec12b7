Imports System.Reflection
Imports System.Linq
Imports Charting

' Report procedures run from the entry PanelFrm.RunProcedure calls (Run(ProcIdNum, Records,
' panel)), behind its licence check. Where no fragment reads an input from the panel or the data
' window, the test sets that field before the run.
Public Class Rep5EntryTests
    Private Shared Function Cells(count As Integer) As PlotData.VariableInfo()
        Dim records(count) As PlotData.VariableInfo
        For i As Integer = 0 To count
            records(i).Values = New Object() {0}
        Next
        Return records
    End Function

    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Private Shared Function Texts(count As Integer) As String()
        Return Enumerable.Range(0, count + 1).Select(Function(i) "m" & i).ToArray()
    End Function

    ' Runs the entry with a fresh output window and returns the report's text.
    Private Shared Function ReportText(run As Action(Of BRAVATRO.PanelFrm)) As String
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        ReportSettings.LayoutSettings.MaxCount = 100
        ReportSettings.LayoutSettings.CurrentCount = 0
        Try
            Using panel As New BRAVATRO.PanelFrm()
                run(panel)
            End Using
            Return frm.textControl1.Text
        Finally
            ReportSettings.EditorHost = previous
            frm.Dispose()
        End Try
    End Function

    <Fact>
    Public Sub ContrastOfTwoEstimatesIsTheirWeightedSum()
        ' Estimates a = 2 and b = 3 (column 1 of rows 2 and 3), contrast a - b with target 0:
        ' 1 * 2 + (-1) * 3 = -1, the estimates table's total and the contrast's value.
        Dim rb As New ReportBuilder()
        SetField(rb, "messages", Texts(30))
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
End Class
