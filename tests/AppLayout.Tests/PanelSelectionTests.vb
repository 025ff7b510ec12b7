Imports App.Layout

Public Class PanelSelectionTests
    <Fact>
    Public Sub NormalizeSelectionRewritesNumbersAndKeepsOtherValues()
        ' NormalizeSelection calls the string function Left, not the panel's Left position.
        Dim panel As LabelLayout.PanelState
        Assert.Equal(StringTable.Lookup(220665) & "2", panel.NormalizeSelection("-2.5"))
        Assert.Equal("abc", panel.NormalizeSelection("abc"))
        Assert.Equal("7", panel.NormalizeSelection("7", "7"))
    End Sub
End Class
