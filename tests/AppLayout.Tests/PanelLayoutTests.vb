Imports App.Layout

''' <summary>A page's control lines, from its layout builder, parsed into the panel's items.</summary>
Public Class PanelLayoutTests
    <Fact>
    Public Sub PageLayoutParsesIntoItsControls()
        Dim n As Integer, items() As SharedTypes.PanelObjType = Nothing, title As String = ""
        Dim state As New LabelLayout.PanelState()
        LabelLayout.BuildPanelObjects(134, n, items, title, state)
        Assert.Equal(45, n)
        ' Slot 1: a list box (control kind 0) on list 551, tag 1357, value 2.
        With items(1)
            Assert.Equal(1, .Type)
            Assert.Equal(1, .NumControls)
            Assert.Equal(0, .ControlType(1))
            Assert.Equal(551, .ComboList)
            Assert.StartsWith("1357", .Tag)
            Assert.Equal("2", CStr(.D(0)))
            Assert.Equal(ResourceStrings.Lookup(667302), .LblCaption)
        End With
        ' Slot 5: a text combo box (control kind 1) on list 1286, tag 2753.
        With items(5)
            Assert.Equal(4, .Type)
            Assert.Equal(1, .ControlType(1))
            Assert.Equal(1286, .ComboList)
            Assert.StartsWith("2753", .Tag)
            Assert.Equal(ResourceStrings.Lookup(559391), .LblCaption)
        End With
        ' A slot the page leaves empty becomes an unused entry.
        Assert.Equal(-1, items(19).Type)
        Assert.Equal(-1, items(19).Page)
    End Sub
End Class
