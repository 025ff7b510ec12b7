Imports System.Reflection
Imports Charting

' What the procedure tests share: they reach a procedure's private fields and steps, build the
' panel's records, and borrow the output window and data-window columns for a run.
Friend Module TestReflection
    Friend Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Friend Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ' Runs the named private steps (their overloads without parameters) in order.
    Friend Sub RunStep(target As Object, ParamArray names() As String)
        For Each name In names
            target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, Type.EmptyTypes, Nothing).Invoke(target, Nothing)
        Next
    End Sub

    ' The panel's records 0 to count, each holding the one value blank.
    Friend Function Cells(count As Integer, Optional blank As Object = 0) As PlotData.VariableInfo()
        Dim records(count) As PlotData.VariableInfo
        For i As Integer = 0 To count
            records(i).Values = New Object() {blank}
        Next
        Return records
    End Function

    ' Message texts m0 to m(count).
    Friend Function Texts(count As Integer) As String()
        Dim t(count) As String
        For i As Integer = 0 To count
            t(i) = "m" & i
        Next
        Return t
    End Function

    ' A new report: its first heading starts a page with the title.
    Friend Function Report(title As String) As PlotData.HeType
        Dim he As New PlotData.HeType
        he.PageTitle.Title = title
        he.FirstTopTitle = 1
        Return he
    End Function

    ' Runs the action with a fresh output window as the report's target and returns the report's text.
    Friend Function WithOutputWindow(run As Action) As String
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        ' The output window sets the lines per table (ReportPrinter.ConfigureOutputForm); 0 would
        ' never end a page.
        ReportSettings.LayoutSettings.MaxCount = 100
        ' A new document: its first heading starts a page with the report title.
        ReportSettings.LayoutSettings.CurrentCount = 0
        Try
            run()
            Return frm.textControl1.Text
        Finally
            ReportSettings.EditorHost = previous
            frm.Dispose()
        End Try
    End Function

    ' Runs the entry with a panel and a fresh output window and returns the report's text.
    Friend Function ReportText(run As Action(Of BRAVATRO.PanelFrm)) As String
        Return WithOutputWindow(Sub()
                                    Using panel As New BRAVATRO.PanelFrm()
                                        run(panel)
                                    End Using
                                End Sub)
    End Function

    ' Writes the values into rows 1.. of a data-window column, runs the action, then clears them.
    Friend Sub WithColumn(column As Integer, values() As Double, run As Action)
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Try
            For r As Integer = 1 To values.Length
                ExportHelpers.SetCellValueSafe(sheet, r, column, values(r - 1))
            Next
            run()
        Finally
            For r As Integer = 1 To values.Length
                ExportHelpers.SetCellValueSafe(sheet, r, column, "")
            Next
        End Try
    End Sub
End Module
