Imports Charting

Public Class ChartLayoutRulesTests
    <Fact>
    Public Sub LineIsCutAtThePlotEdgesAndLinesOutsideAreDropped()
        Dim result, x1, y1, x2, y2 As Integer
        ' From (-10, 50) to (110, 50) across a 0..100 box: both ends move to the edges.
        ChartHelpers.ClipSegmentToBounds(-10, 50, 110, 50, 0, 0, 100, 100, result, x1, y1, x2, y2)
        Assert.Equal(2, result)
        Assert.Equal({0, 50, 100, 50}, {x1, y1, x2, y2})
        ' A line inside is kept as it is.
        ChartHelpers.ClipSegmentToBounds(10, 10, 90, 80, 0, 0, 100, 100, result, x1, y1, x2, y2)
        Assert.Equal(0, result)
        Assert.Equal({10, 10, 90, 80}, {x1, y1, x2, y2})
        ' A line above the box is not drawn.
        ChartHelpers.ClipSegmentToBounds(10, -20, 90, -5, 0, 0, 100, 100, result, x1, y1, x2, y2)
        Assert.Equal(-1, result)
    End Sub

    <Fact>
    Public Sub LegendEntriesFillColumnsTopToBottom()
        ' Two sections of 3 and 4 entries in 3 columns: 3, 3 and the last 1.
        Dim rows() As Integer = Nothing
        AxisGeometry.DistributeRows(3, 2, {0, 3, 4}, rows)
        Assert.Equal({3, 3, 1}, {rows(1), rows(2), rows(3)})
    End Sub
End Class
