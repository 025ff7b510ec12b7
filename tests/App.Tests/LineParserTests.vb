Imports Charting

Public Class LineParserTests
    <Fact>
    Public Sub ParseFieldsCountsEmptyAndTrailingFieldsFromIndexOne()
        ' Pasted rows end with the row separator: the last, empty field counts (callers subtract it).
        Dim fields() As String = {"preset"}
        Dim count As Integer = LineParser.ParseFields("a||b|", "|", fields)
        Assert.Equal(4, count)
        Assert.Equal(New String() {"preset", "a", "", "b", ""}, fields)
    End Sub

    <Fact>
    Public Sub EmptyTextHasNoFields()
        Dim fields() As String = Nothing
        Assert.Equal(0, LineParser.GetColumnCount("", "/", fields))
    End Sub

    <Fact>
    Public Sub BlankDelimitedLineSplitsAtRunsOfBlanks()
        Dim fields() As String = Nothing
        Assert.Equal(3, LineParser.GetBlankColumnCount("  1.5 " & vbTab & " x  7 ", fields))
        Assert.Equal("x", fields(2))
    End Sub
    <Fact>
    Public Sub MarksInsideTheEnclosedPartsStay()
        Assert.Equal("a;b[c,d];e", LineParser.ReplaceOutside("a,b[c,d],e", ",", ";", "[", "]"))
        Assert.Equal("ab[c d]", LineParser.RemoveOutside("a b [c d]", " ", "[", "]"))
    End Sub

    <Fact>
    Public Sub NumberListLeavesOutValuesOutsideTheLimitsAndNonNumbers()
        Dim values() As Double = Nothing
        Dim count As Integer = LineParser.FU_ReadArrayFromString(0, "1  5 x 12", values, 0, 10)
        Assert.Equal(2, count)
        Assert.Equal(5.0, values(2))
    End Sub
    <Fact>
    Public Sub FixedPositionRecordsAreReadableBeyondTheCount()
        Dim words() As String = Nothing
        Assert.Equal(2, LineParser.SplitFixedFields("a,b", ",", words, 8, 1))
        Assert.Equal("b", words(2))
        Assert.Equal("", words(8))
    End Sub
End Class
