Imports Charting

Public Class BoundsTextTests
    <Fact>
    Public Sub RangeEndsAreOrderedAndATextValueIsItsOwnRange()
        ' "7 to 3" and "x", separated as the panel's bounds text separates them.
        Dim text As String = "7" & StringTable2.GetText(844985) & "3" & StringTable2.GetText(37146) & "x"
        Dim count As Integer
        Dim labels(,) As String = Nothing
        Dim values(,) As Double = Nothing
        Dim message As String = Nothing
        BoundsParser.ParseBoundsSplitFirst(text, count, labels, values, message)
        Assert.Equal("", message)
        Assert.Equal(2, count)
        Assert.Equal(3.0, values(1, 1))
        Assert.Equal(7.0, values(2, 1))
        ' A text bound is kept upper-cased, and its numeric bounds carry the missing marker.
        Assert.Equal("X", labels(1, 2))
        Assert.Equal("X", labels(2, 2))
        Assert.Equal(-1.7E+308, values(1, 2))
    End Sub
End Class
