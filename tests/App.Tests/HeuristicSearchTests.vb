Imports Charting

Public Class HeuristicSearchTests
    <Fact>
    Public Sub DifferentialSearchInAPointBoxScoresTheNegatedSurface()
        ' Bounds pin x = y = 1: every candidate scores -(1*sin(4) + 1.1*1*sin(2)) = -(-0.7568025 + 1.0002271).
        Dim lo() As Double = {0, 1, 1}, hi() As Double = {0, 1, 1}
        Dim best As Double, gens As Integer
        HeuristicSearch.RunDifferentialSearch(2, lo, hi, Nothing, best, gens)
        Assert.Equal(-0.2434247, best, 6)
    End Sub
End Class
