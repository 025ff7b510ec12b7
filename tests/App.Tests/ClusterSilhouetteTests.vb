Imports Charting

Public Class ClusterSilhouetteTests
    <Fact>
    Public Sub SilhouetteOfTwoWellSeparatedPairs()
        ' Points 0, 1, 10, 11 in clusters {1, 2} and {3, 4}. Unit 1: own average 1, nearest other
        ' (10 + 11) / 2 = 10.5, s = 1 - 1/10.5; unit 2: other (9 + 10) / 2 = 9.5, s = 1 - 1/9.5; units
        ' 3 and 4 mirror them; the average is Sumsilhouette. Each unit's own-cluster distance sum is 1,
        ' and each distance is counted from both ends, so SumDistance = 4 / 2.
        Dim x() As Double = {0, 0, 1, 10, 11}
        Dim distances(4, 4) As Double
        Dim sortRow(4, 4), sortCol(4, 4) As Integer
        For i As Integer = 1 To 4
            For j As Integer = 1 To 4
                distances(i, j) = Math.Abs(x(i) - x(j))
                sortRow(i, j) = i : sortCol(i, j) = j
            Next
        Next
        Dim info As New ResultTypes.ClusterType
        info.NumRows = 4 : info.NumClusters = 2
        Dim groups(4) As ResultTypes.ClusterGroupType
        groups(1).SelectedCluster = 1 : groups(2).SelectedCluster = 1
        groups(3).SelectedCluster = 2 : groups(4).SelectedCluster = 2

        ClusterAnalysis2.ComputeSilhouette(info, distances, groups, sortRow, sortCol)

        Assert.Equal(1 - 1 / 10.5, groups(1).silhumax, 9)
        Assert.Equal(1 - 1 / 9.5, groups(2).silhumax, 9)
        Assert.Equal(2, groups(1).SelectedCluster2)
        Assert.Equal(9.5, groups(3).NearestClusterNo, 9)
        Assert.Equal((2 * (1 - 1 / 10.5) + 2 * (1 - 1 / 9.5)) / 4, info.Sumsilhouette, 9)
        Assert.Equal(2.0, info.SumDistance, 9)
    End Sub
End Class
