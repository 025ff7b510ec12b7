Imports Charting

Public Class ReportOutputTests
    <Fact>
    Public Sub TitleSectionAndTableRowLandInTheOutputDocument()
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        ReportSettings.EditorHost = frm
        Dim he As New PlotData.HeType
        he.FirstTopTitle = 1 : he.FirstSectionTitle = 1
        ReportPrinter.AddTitleEntry(True, 0, "Sample Report", he)
        ReportPrinter.Commit(he)
        ReportPrinter.WriteTitle("Section A", 0, he)
        ReportPrinter.WriteCell("Mean", 0, 2.5, 0, he)
        ReportPrinter.Commit(he)
        Dim text As String = frm.textControl1.Text
        Assert.True(text.IndexOf("Sample Report") < text.IndexOf("Section A"), text)
        Assert.True(text.IndexOf("Section A") < text.IndexOf("Mean"), text)
        Assert.Contains("Mean" & vbTab & "2.5", text)
        ' The section is bookmarked under the report title in the outline.
        Assert.Equal("Section A", frm.GetBookmarksTree().Nodes(0).Nodes(0).Text)
    End Sub
End Class
