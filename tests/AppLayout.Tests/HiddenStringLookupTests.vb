Imports App.Layout

Public Class HiddenStringLookupTests
    <Fact>
    Public Sub SameNumberGivesSameTokenAndOtherNumbersOtherTokens()
        Assert.Equal(StringTable.Lookup(596287), StringTable.Lookup(596287))
        Assert.Equal(StringTable.Lookup(33410), ResourceStrings.Lookup(33410))
        Assert.Equal(ResourceStrings.Lookup(2041), ResourceStrings.GetString(2041))
        Assert.NotEqual(StringTable.Lookup(3341), StringTable.Lookup(33410))
        Assert.False(StringTable.Lookup(33410).Contains(StringTable.Lookup(3341)))
    End Sub
End Class
