Imports Charting

Public Class ChartLineClipTests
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
End Class
