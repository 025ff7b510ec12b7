Namespace Charting
Partial Module HeuristicSearch
    ''' <summary>
    ''' The test surface both searches run on: x*sin(4x) + 1.1*y*sin(2y), whose least value is
    ''' -18.5547 (the stop test of both searches). RunEvolutionSearch ranks ascending and passes
    ''' 0 (the value itself); RunDifferentialSearch keeps the higher score and passes 1 (the value
    ''' negated, so that its best is 18.5547).
    ''' </summary>
    Private Function EvaluateObjective(ByVal maximize As Integer, ByVal x As Double, ByVal y As Double) As Double
        Dim value As Double = x * Math.Sin(4 * x) + 1.1 * y * Math.Sin(2 * y)
        If maximize <> 0 Then Return -value
        Return value
    End Function
End Module
End Namespace
