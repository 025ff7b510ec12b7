Imports Charting

Public Class ChartAxisScaleTests
    <Fact>
    Public Sub LogAxisPlacesPowersOfTheBaseAtWholeExponents()
        ' Scale 2 is the log axis; LogBaseId 8 is base 10, so 1000 sits at 3 and comes back as 1000.
        Assert.Equal(3.0, AxisRangeCalculator.TransformValue(1000, 2, 8), 10)
        Assert.Equal(1000.0, AxisRangeCalculator.AxisValue(3, 2, 8), 8)
        ' LogBaseId 0 is base 2: 8 sits at 3.
        Assert.Equal(3.0, AxisRangeCalculator.TransformValue(8, 2, 0), 10)
    End Sub

    <Fact>
    Public Sub LogAxisHasNoPlaceForValuesAtOrBelowZero()
        Assert.Equal(-1.7E+308, AxisRangeCalculator.TransformValue(0, 2, 8))
        Assert.Equal(-1.7E+308, AxisRangeCalculator.TransformValue(-5, 2, 8))
        ' A linear axis keeps them.
        Assert.Equal(-5.0, AxisRangeCalculator.TransformValue(-5, 1, 8))
    End Sub

    <Fact>
    Public Sub TypedTickListIsReadAsSortedNumbers()
        ' A major tick list typed as "50, 10;  x 30": the word that is no number is left out.
        Dim count As Integer
        Dim values() As Double = Nothing
        ListParser.cMJSortList("50, 10;  x 30", count, values)
        Assert.Equal(3, count)
        Assert.Equal({10.0, 30.0, 50.0}, {values(1), values(2), values(3)})
    End Sub
End Class
