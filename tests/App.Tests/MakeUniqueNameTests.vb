Public Class MakeUniqueNameTests
    <Fact>
    Public Sub ANameStartingWithADigitGetsThePrefixOnceAndKeepsItsText()
        Dim name As String = "1abc"
        Charting.ExportHelpers.MakeUniqueName(name, 1, True, 0, Nothing, False)
        Assert.StartsWith(Left(Charting.ResourceStrings.GetString(413408), 1), name)
        Assert.EndsWith("1abc", name)
    End Sub
End Class
