Imports System.Reflection
Imports Charting

' The network analyses read their arcs from the data (the panel layout of these procedures is not
' in the files), so the tests give the solver steps their arcs directly and run them.
Public Class NetworkAnalysesTests
    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Private Shared Sub RunStep(target As Object, name As String)
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, Nothing)
    End Sub

    Private Shared Function Arc(fromNode As Integer, toNode As Integer, size As Double) As Network.Arc
        Return New Network.Arc With {.FromNode = fromNode, .ToNode = toNode, .StartNode = fromNode, .EndNode = toNode, .Capacity = size, .Distance = size}
    End Function

    ' Source 1, sink 4: 1-2 (3), 1-3 (2), 2-3 (1), 2-4 (2), 3-4 (3).
    Private Shared ReadOnly Arcs As Network.Arc() = {Nothing, Arc(1, 2, 3), Arc(1, 3, 2), Arc(2, 3, 1), Arc(2, 4, 2), Arc(3, 4, 3)}

    <Fact>
    Public Sub MaximumFlowOfFourNodesIsTheMinimumCut()
        ' Every cut between 1 and 4 ({1}, {1,2}, {1,2,3}) carries 5.
        Dim model As New BRAVATRO.MaxFlowCode()
        SetField(model, "OptimalArcs", Arcs)
        SetField(model, "JCount", 5)
        SetField(model, "NoOfRows", New Integer() {0, 4, 0})
        SetField(model, "FromNode", 1)
        SetField(model, "ToNode", 4)
        RunStep(model, "DataSolver")
        Assert.Equal(5.0, CDbl(GetField(model, "Objective")), 6)
        Dim flows = CType(GetField(model, "OptSolution"), Double())
        Assert.Equal(5.0, flows(4) + flows(5), 6)
    End Sub

    <Fact>
    Public Sub ShortestRouteOfFourNodesGoesThroughTheCheapLegs()
        ' With the sizes as lengths 1-2-4 and 1-3-4 are 5 long and 1-2-3-4 is 7.
        Dim route As New BRAVATRO.ShortestRouteCode()
        SetField(route, "BigMatrix", Arcs)
        SetField(route, "counter", 5)
        SetField(route, "Repeats", New Integer() {0, 4, 0})
        SetField(route, "StartNode", 1)
        SetField(route, "EndNode", 4)
        RunStep(route, "SolveLinearProgram")
        Assert.Equal(5.0, CDbl(GetField(route, "OptimalValue")), 6)
    End Sub

    <Fact>
    Public Sub TransshipmentShipsAlongTheCheapestChain()
        ' Node 1 supplies 3 and node 4 takes 3; costs 1-2 (1), 1-3 (4), 2-3 (1), 2-4 (5), 3-4 (1):
        ' 1-2-3-4 costs 3 a unit, so 9 in all.
        Dim costs() As Double = {0, 1, 4, 1, 5, 1}
        Dim shipArcs(5) As Network.Arc
        For i As Integer = 1 To 5
            shipArcs(i) = New Network.Arc With {.FromObs = Arcs(i).FromNode, .ToObs = Arcs(i).ToNode, .Cost = costs(i)}
        Next
        Dim model As New BRAVATRO.TransshipmentCode()
        SetField(model, "Arcs", shipArcs)
        SetField(model, "NArcs", 5)
        SetField(model, "NT", New Integer() {0, 4, 0})
        SetField(model, "RHS", New Double() {0, 3, 0, 0, -3})
        RunStep(model, "Solve")
        Assert.Equal(9.0, CDbl(GetField(model, "OptimalValue")), 6)
    End Sub

    <Fact>
    Public Sub GrubbsStatisticOfTheLargestValue()
        ' {2, 3, 3, 4, 10}: mean 4.4, sum of squares 41.2, s = Sqrt(10.3); G = 5.6 / s for value 10.
        Dim tests As New BRAVATRO.OutlierTests()
        Dim x() As Double = {0, 2, 3, 3, 4, 10}
        Dim value, g, p As Double
        Dim index As Integer
        tests.GrubbsCalc(0, 5, x, value, g, p, index)
        Assert.Equal(5.6 / Math.Sqrt(10.3), g, 9)
        Assert.Equal(5, index)
        Assert.Equal(10.0, value)
        Assert.InRange(p, 0.0, 0.05)
    End Sub
End Class
