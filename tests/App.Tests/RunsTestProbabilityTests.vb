Imports Charting

' The runs tests of DescriptiveStats compute each section through ProbabilityCalculator.
Public Class RunsTestProbabilityTests
    <Fact>
    Public Sub TwoGroupNormalApproximationGivesTheHandZ()
        ' Groups of 5 and 5, 3 runs: mean 2*5*5/10 + 1 = 6, variance 2*25*(50 - 10)/(100*9) = 20/9.
        Dim s As New ProbabilityCalculator.DistributionState With {.TotalCount = 10, .Counts = New Double() {0, 5, 5}, .Runs = 3, .MeanRuns = 6, .MinRuns = 2, .MaxRuns = 10}
        ProbabilityCalculator.ComputeRunsNormalApproximation(s, False)
        Assert.Equal(-3 / Math.Sqrt(20 / 9.0), s.Z, 9)
        ' With the continuity correction the distance shrinks by a half run.
        ProbabilityCalculator.ComputeRunsNormalApproximation(s, True)
        Assert.Equal(-2.5 / Math.Sqrt(20 / 9.0), s.Z, 9)
        Assert.Equal(2 * s.ProbLower, s.ProbTwoSided, 12)
    End Sub

    <Fact>
    Public Sub TwoGroupExactProbabilitiesOfTwoAndTwo()
        ' AABB, ABBA, ABAB, BBAA, BAAB, BABA: 2, 3 and 4 runs each have probability 1/3.
        Dim s As New ProbabilityCalculator.DistributionState With {.TotalCount = 4, .Counts = New Double() {0, 2, 2}, .Runs = 2, .MeanRuns = 3, .MinRuns = 2, .MaxRuns = 4}
        ProbabilityCalculator.ComputeExactRunsProbabilities(s)
        Assert.Equal(1 / 3.0, s.ProbLower, 9)
        ' The other tail as far from the mean (4 runs) is added.
        Assert.Equal(2 / 3.0, s.ProbTwoSided, 9)
    End Sub

    <Fact>
    Public Sub RunsTableCountsTheRunsOfEachCategory()
        ' 1 1 2 2 2 1: three runs, two of category 1 and one of category 2, the longest 3 long.
        Dim total, longest, rowCount As Integer
        Dim perCategory(), longestPer(), lengths() As Integer
        Dim table(,) As Integer
        ProbabilityCalculator.BuildRunsTable(6, 2, New Integer() {0, 1, 1, 2, 2, 2, 1}, total, perCategory, longestPer, longest, rowCount, table, lengths)
        Assert.Equal(3, total)
        Assert.Equal(New Integer() {0, 2, 1}, perCategory)
        Assert.Equal(3, longest)
        ' Lengths 1, 2 and 3 occur: one run of 1 and one of 2 in category 1, one of 3 in category 2.
        Assert.Equal(New Integer() {0, 1, 2, 3}, lengths)
        Assert.Equal(1, table(3, 2))
        Assert.Equal(1, table(2, 1))
    End Sub
End Class
