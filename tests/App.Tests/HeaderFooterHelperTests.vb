Imports Charting

Public Class HeaderFooterHelperTests
    <Fact>
    Public Sub OwnHeaderIsListedOtherTextIsCustom()
        Dim helper As New HeaderFooterHelper
        Assert.Equal(StringTable2.GetText(303897), helper.TranslateHeaderFootertoCB(StringTable2.GetText(303897)))
        Assert.Equal(StringTable2.GetText(63822), helper.TranslateHeaderFootertoCB("Quarterly figures"))
    End Sub
End Class
