Imports Charting

Public Class HiddenStringTests
    <Fact>
    Public Sub LookupGivesOneTokenPerNumberAndNoText()
        Dim a As String = StringTable2.GetText(76844)
        Assert.Equal(a, StringTable2.GetText(76844))
        Assert.Equal(a, ResourceStrings.GetString(76844))
        Assert.NotEqual(a, StringTable2.GetText(76845))
        Assert.NotEqual(a, StringTable2.GetText(7684))
        ' The token is made from the number alone: no letters of any text.
        Assert.DoesNotContain(a, Function(c) Char.IsLetter(c))
        Assert.Contains("76844", a)
    End Sub
End Class
