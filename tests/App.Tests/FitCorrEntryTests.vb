Imports System.Reflection
Imports Charting

' The fitting, correlation and clustering procedures run from the entry PanelFrm.RunProcedure
' calls (Run(ProcIdNum, Records, panel)), behind its licence check, on a few rows of the data window.
Public Class FitCorrEntryTests
    Private Shared Function Cells(count As Integer, blank As Object) As PlotData.VariableInfo()
        Dim records(count) As PlotData.VariableInfo
        For i As Integer = 0 To count
            records(i).Values = New Object() {blank}
        Next
        Return records
    End Function

    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ' Puts the columns into the data window from column 60 on, runs the procedure with an
    ' output window, and empties the columns again.
    Private Shared Sub WithSheet(columns()() As Object, run As Action(Of BRAVATRO.PanelFrm))
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        ReportSettings.LayoutSettings.MaxCount = 100
        ReportSettings.LayoutSettings.CurrentCount = 0
        Dim sortColumns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Try
            For c As Integer = 0 To columns.Length - 1
                For r As Integer = 1 To columns(c).Length
                    ExportHelpers.SetCellValueSafe(sheet, r, 60 + c, columns(c)(r - 1))
                Next
            Next
            Using panel As New BRAVATRO.PanelFrm()
                run(panel)
            End Using
        Finally
            ReportSettings.SortColumnIndex = sortColumns
            ReportSettings.EditorHost = previous
            frm.Dispose()
            For c As Integer = 0 To columns.Length - 1
                For r As Integer = 1 To columns(c).Length
                    ExportHelpers.SetCellValueSafe(sheet, r, 60 + c, "")
                Next
            Next
        End Try
    End Sub

    ' A new report: its first heading starts a page with the title.
    Private Shared Function Report(title As String) As PlotData.HeType
        Dim he As New PlotData.HeType
        he.PageTitle.Title = title
        he.FirstTopTitle = 1
        Return he
    End Function

    <Fact>
    Public Sub PearsonCorrelationOfTwoColumns()
        ' x = 1, 2, 3, 4 and y = 2, 1, 4, 3: Sxx = Syy = 5, Sxy = (-1.5)(-0.5) + (-0.5)(-1.5)
        ' + (0.5)(1.5) + (1.5)(0.5) = 3, r = 3 / 5 = 0.6.
        Dim ca As New CorrelationAnalysis()
        Dim records = Cells(20, 0)
        records(3).Values(0) = 2 : records(4).Values(0) = 1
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
        SetField(ca, "messages", Enumerable.Repeat("", 21).ToArray())
        SetField(ca, "reportWriter", Report("Correlation"))
        SetField(ca, "varLabels", New String() {"", "x", "y"})
        WithSheet({New Object() {1, 2, 3, 4}, New Object() {2, 1, 4, 3}}, Sub(panel) ca.Run(56, records, panel))
        Dim r = CType(GetField(ca, "pearsonMatrix"), Double(,))
        Assert.Equal(0.6, r(1, 3), 12)
    End Sub

    <Fact>
    Public Sub DemingSlopeOfOneGroup()
        ' x = 0, 1, 2 and y = 0, 2, 2 with no replicates: Lambda = 1. Sxx = 2, Syy = 8/3, Sxy = 2,
        ' so b1 = (8/3 - 2 + sqrt((2/3)^2 + 4 * 2^2)) / (2 * 2) = 1.18046 and b0 = 4/3 - b1.
        Dim dw As New DemingReportWriter()
        Dim reg As New DemingModel.DemingRegType
        reg.NumYVars = 1 : reg.NumXVars = 1 : reg.Alpha_CI = 0.05
        ReDim reg.YVars(1), reg.XVars(1)
        reg.YVars(1).Var.VarNo = 61 : reg.XVars(1).Var.VarNo = 60
        SetField(dw, "_regression", reg)
        SetField(dw, "Document", Report("Deming"))
        WithSheet({New Object() {0, 1, 2}, New Object() {0, 2, 2}}, Sub(panel) dw.Run(308, Cells(20, 0), panel))
        Dim fit = CType(GetField(dw, "_regression"), DemingModel.DemingRegType)
        Dim b1 As Double = (2.0 / 3.0 + Math.Sqrt(4.0 / 9.0 + 16.0)) / 4.0
        Assert.Equal(1.0, fit.Group(1).Lambda, 12)
        Assert.Equal(b1, fit.Group(1).Beta(1), 9)
        Assert.Equal(4.0 / 3.0 - b1, fit.Group(1).Beta(0), 9)
    End Sub
End Class
