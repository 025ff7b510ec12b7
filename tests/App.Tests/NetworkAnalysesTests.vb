Imports Charting

' The network analyses' computing steps, run through their entries on arcs in the data window.
' Their layouts (367, 368, 380) are not in the files, so no file says which records name the node,
' size and supply columns or the two end nodes: these tests set them (Grubbs, 311, reads its own).
Public Class NetworkAnalysesTests
    Private Shared Function Arc(fromNode As Integer, toNode As Integer, size As Double) As Network.Arc
        Return New Network.Arc With {.FromNode = fromNode, .ToNode = toNode, .StartNode = fromNode, .EndNode = toNode, .Capacity = size, .Distance = size}
    End Function

    ' Source 1, sink 4: 1-2 (3), 1-3 (2), 2-3 (1), 2-4 (2), 3-4 (3).
    Private Shared ReadOnly Arcs As Network.Arc() = {Nothing, Arc(1, 2, 3), Arc(1, 3, 2), Arc(2, 3, 1), Arc(2, 4, 2), Arc(3, 4, 3)}

    ' The arcs as data rows: the end node, the start node and the size in sheet columns 60, 61
    ' and 62. The node columns are dates (nodes 1 to 4 are 1 to 4 March 2024, ranked by date): a
    ' number or text column is ranked by a function named by hidden string 291663.
    Private Shared Function Node(n As Integer) As String
        Return "2024-03-0" & n
    End Function

    Private Shared Function NodeColumn(varNo As Integer) As StatisticalTypes.FactorType
        Dim f As New StatisticalTypes.FactorType
        f.Var.VarNo = varNo : f.Var.DataType = ValueModule.DataKind.Date2
        Return f
    End Function

    Private Shared Sub RunOnArcs(run As Action, sizes() As Double, Optional arcList As Network.Arc() = Nothing)
        If arcList Is Nothing Then arcList = Arcs
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        ReportSettings.LayoutSettings.MaxCount = 100
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        Try
            For r As Integer = 1 To 5
                ExportHelpers.SetCellValueSafe(sheet, r, 60, Node(arcList(r).ToNode))
                ExportHelpers.SetCellValueSafe(sheet, r, 61, Node(arcList(r).FromNode))
                ExportHelpers.SetCellValueSafe(sheet, r, 62, sizes(r))
            Next
            run()
        Finally
            ReportSettings.SortColumnIndex = columns
            ReportSettings.EditorHost = previous
            frm.Dispose()
            For r As Integer = 1 To 5
                For c As Integer = 60 To 62
                    ExportHelpers.SetCellValueSafe(sheet, r, c, "")
                Next
            Next
        End Try
    End Sub

    <Fact>
    Public Sub MaximumFlowStepLayout368NotInFiles()
        ' Every cut between 1 and 4 ({1}, {1,2}, {1,2,3}) carries 5.
        Dim model As New BRAVATRO.MaxFlowCode()
        SetField(model, "List", New StatisticalTypes.FactorType() {Nothing, NodeColumn(60), NodeColumn(61)})
        SetField(model, "Nodes", New StatisticalTypes.FactorType() {Nothing, NodeColumn(62)})
        SetField(model, "NoVars", 2)
        SetField(model, "Arcs", 5)
        SetField(model, "FromNode", 1)
        SetField(model, "ToNode", 4)
        SetField(model, "Section2", Report("Maximum flow"))
        RunOnArcs(Sub()
                      Using panel As New BRAVATRO.PanelFrm()
                          model.Run(368, New PlotData.VariableInfo(10) {}, panel)
                      End Using
                  End Sub, New Double() {0, 3, 2, 1, 2, 3})
        Assert.Equal(5.0, CDbl(GetField(model, "Objective")), 6)
        Dim flows = CType(GetField(model, "OptSolution"), Double())
        Assert.Equal(5.0, flows(4) + flows(5), 6)
    End Sub

    <Fact>
    Public Sub ShortestRouteStepLayout367NotInFiles()
        ' With the sizes as lengths 1-2-4 and 1-3-4 are 5 long and 1-2-3-4 is 7.
        Dim route As New BRAVATRO.ShortestRouteCode()
        SetField(route, "TopFac", New StatisticalTypes.FactorType() {Nothing, NodeColumn(61), NodeColumn(60)})
        SetField(route, "AllFactors", New StatisticalTypes.FactorType() {Nothing, NodeColumn(62)})
        SetField(route, "IFac", 2)
        SetField(route, "EndRes", 5)
        SetField(route, "StartNode", 1)
        SetField(route, "EndNode", 4)
        SetField(route, "Section2", Report("Shortest route"))
        RunOnArcs(Sub()
                      Using panel As New BRAVATRO.PanelFrm()
                          route.Run(367, New PlotData.VariableInfo(10) {}, panel)
                      End Using
                  End Sub, New Double() {0, 3, 2, 1, 2, 3})
        Assert.Equal(5.0, CDbl(GetField(route, "OptimalValue")), 6)
    End Sub

    <Fact>
    Public Sub ShortestRouteTakesAnArcAgainstAnEarlierOne()
        ' Arcs are one-way: 3-2 (1) is kept beside the earlier 2-3 (5), so the route 1-3-2-4 is 3
        ' long; without 3-2 only the direct 1-4 (10) is left.
        Dim route As New BRAVATRO.ShortestRouteCode()
        SetField(route, "TopFac", New StatisticalTypes.FactorType() {Nothing, NodeColumn(61), NodeColumn(60)})
        SetField(route, "AllFactors", New StatisticalTypes.FactorType() {Nothing, NodeColumn(62)})
        SetField(route, "IFac", 2)
        SetField(route, "EndRes", 5)
        SetField(route, "StartNode", 1)
        SetField(route, "EndNode", 4)
        SetField(route, "Section2", Report("Shortest route"))
        RunOnArcs(Sub()
                      Using panel As New BRAVATRO.PanelFrm()
                          route.Run(367, New PlotData.VariableInfo(10) {}, panel)
                      End Using
                  End Sub, New Double() {0, 1, 5, 1, 1, 10}, {Nothing, Arc(1, 3, 1), Arc(2, 3, 5), Arc(3, 2, 1), Arc(2, 4, 1), Arc(1, 4, 10)})
        Assert.Equal(3.0, CDbl(GetField(route, "OptimalValue")), 6)
    End Sub

    <Fact>
    Public Sub TransshipmentStepLayout380NotInFiles()
        ' Node 1 supplies 3 and node 4 takes 3 (the supply table in columns 63 and 64); costs 1-2
        ' (1), 1-3 (4), 2-3 (1), 2-4 (5), 3-4 (1): 1-2-3-4 costs 3 a unit, so 9 in all.
        Dim model As New BRAVATRO.TransshipmentCode()
        SetField(model, "Factors", New StatisticalTypes.FactorType() {Nothing, NodeColumn(61), NodeColumn(60)})
        SetField(model, "NFactor", 2)
        SetField(model, "KVarCost", 62)
        SetField(model, "KVarFrom", 63)
        SetField(model, "KVarCap", 64)
        SetField(model, "Section2", Report("Transshipment"))
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Try
            ExportHelpers.SetCellValueSafe(sheet, 1, 63, Node(1)) : ExportHelpers.SetCellValueSafe(sheet, 1, 64, 3)
            ExportHelpers.SetCellValueSafe(sheet, 2, 63, Node(4)) : ExportHelpers.SetCellValueSafe(sheet, 2, 64, -3)
            RunOnArcs(Sub()
                          Using panel As New BRAVATRO.PanelFrm()
                              model.Run(380, New PlotData.VariableInfo(10) {}, panel)
                          End Using
                      End Sub, New Double() {0, 1, 4, 1, 5, 1})
        Finally
            For r As Integer = 1 To 2
                ExportHelpers.SetCellValueSafe(sheet, r, 63, "") : ExportHelpers.SetCellValueSafe(sheet, r, 64, "")
            Next
        End Try
        Assert.Equal(9.0, CDbl(GetField(model, "OptimalValue")), 6)
    End Sub

    <Fact>
    Public Sub GrubbsStatisticOfTheLargestValue()
        ' {2, 3, 3, 4, 10} in sheet column 60, named in the panel's variables box (record 3 of
        ' layout 311): mean 4.4, sum of squares 41.2, s = Sqrt(10.3); G = 5.6 / s = 1.7449.
        Dim records = Cells(50, "")
        records(3).Values(0) = "60"
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Dim text As String = ""
        Try
            WithColumn(60, New Double() {2, 3, 3, 4, 10}, Sub() text = ReportText(Sub(panel) Call New BRAVATRO.OutlierTests().Run(311, records, panel)))
        Finally
            ReportSettings.SortColumnIndex = columns
        End Try
        Assert.Contains(vbTab & "10" & vbTab & "1.7449" & vbTab, text)
    End Sub

    <Fact>
    Public Sub GrubbsWithAGroupVariableOfMoreThan20Values()
        ' Values in column 61 grouped by column 60 (records 5 and 4 of layout 311): 21 groups,
        ' one past the group table's first 20 columns.
        Dim records = Cells(50, "")
        records(3).Values(0) = "61" : records(4).Values(0) = "60" : records(5).Values(0) = "61"
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Dim groups(41) As Double, values(41) As Double
        For r As Integer = 0 To 41
            groups(r) = 1 + r \ 2 : values(r) = r
        Next
        Dim text As String = ""
        Try
            WithColumn(60, groups, Sub() WithColumn(61, values, Sub() text = ReportText(Sub(panel) Call New BRAVATRO.OutlierTests().Run(311, records, panel))))
        Finally
            ReportSettings.SortColumnIndex = columns
        End Try
        ' Group 21 holds rows 41 and 42 (values 40 and 41): s = Sqrt(0.5), G = 0.5 / s.
        Assert.Contains(vbLf & "21" & vbTab & "40" & vbTab & "0.7071" & vbTab, text)
    End Sub
End Class
