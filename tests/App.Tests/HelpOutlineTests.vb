Public Class HelpOutlineTests
    <Fact>
    Public Sub ToolsChapterGathersTheTopicsOfItsRows()
        Dim outline As New Charting.DateFormats.OutlineDocument
        Charting.OutlineBuilder.BuildOutline(outline, False)
        Assert.Equal(3, outline.SectionCount)
        Dim sep As String = Charting.ResourceStrings.GetString(37146)
        Dim topics = outline.Sections(3).AllTopics.Split(New String() {sep}, StringSplitOptions.None)
        Assert.Equal(New String() {"72", "138", "144", "137", "139", "300", "301", "302", "93", "23", "397", "287", "260", "299", "297", "298", "184", "200"}, topics)
    End Sub
End Class
