Imports App.Layout

Public Class PanelStateBuildersTests
    Private Shared Function Fields(ByVal line As String) As String()
        ' The same split BuildPanelObjects makes of each control line.
        Dim term() As String = Nothing
        ColumnParser.ParseFields(line, StringTable.Lookup(33410), term, 8, 1)
        Return term
    End Function

    <Fact>
    Public Sub PackedControlLineReadsBackAsTagValueListCaptionAndItems()
        Dim panel As LabelLayout.PanelState
        panel.Add(140, 150)
        Dim sep As String = StringTable.Lookup(33410)
        Dim line() As String = Fields(panel.AddControl(PASS_15.Enums._ButtonType.List_42, "2747" & sep & "0.05" & sep & "3", "caption" & sep & "items", 140))
        Assert.Equal(CInt(PASS_15.Enums._ButtonType.List_42).ToString(), line(2))
        Assert.Equal("0", line(3))
        Assert.Equal("140", line(7))
        Assert.Equal("2747", line(8))
        Assert.Equal("0.05", line(9))
        Assert.Equal("3", line(10))
        Assert.Equal("caption", line(11))
        Assert.Equal("items", line(12))
    End Sub

    <Fact>
    Public Sub ListControlLineReadsBackAsItsListAndTag()
        Dim panel As LabelLayout.PanelState
        panel.Add(140, 150)
        Dim line() As String = Fields(panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, "caption", 4, 234, 1040, "a", 90))
        Assert.Equal(CInt(PASS_15.Enums._ButtonType.ListBox).ToString(), line(2))
        Assert.Equal("90", line(7))
        Assert.Equal("1040", line(8))
        Assert.Equal("4", line(9))
        Assert.Equal("234", line(10))
        Assert.Equal("caption", line(11))
        Assert.Equal("a", line(12))
    End Sub

    <Fact>
    Public Sub RangeInputLineCarriesItsRangeTypeForTheTaggedReps()
        Dim panel As LabelLayout.PanelState
        panel.Add(140, 150)
        Dim line() As String = Fields(panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, "alpha", "0.05", 311, 1029))
        Assert.Equal(CInt(PASS_15.Enums._ButtonType.ComboMultVal_80).ToString(), line(2))
        Assert.Equal("1029", line(8))
        Assert.Equal("0.05", line(9))
        Assert.Equal("311", line(10))
        Assert.Equal("alpha", line(11))
        Assert.Equal(CInt(PASS_15.Enums._RangeType.Alpha).ToString(), line(13))
    End Sub
End Class
