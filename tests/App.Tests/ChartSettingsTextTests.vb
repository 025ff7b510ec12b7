Imports Charting

Public Class ChartSettingsTextTests
    <Fact>
    Public Sub PenWrittenAsSettingsTextAndReadBackKeepsItsValues()
        Dim pen As New ChartStructures.PenType
        pen.Version = 2 : pen.Color = &HFF00FF : pen.ColorX = Drawing.Color.FromArgb(&H7F102030)
        pen.Pattern = 3 : pen.Pen = 4 : pen.Width = 5 : pen.PenX = 6
        Dim read As New ChartStructures.PenType
        read.Deserialize(pen.Serialize())
        Assert.Equal(2, read.Version)
        Assert.Equal(&HFF00FF, read.Color)
        Assert.Equal(&H7F102030, read.ColorX.ToArgb())
        Assert.Equal(3, read.Pattern)
        Assert.Equal(4, read.Pen)
        Assert.Equal(5, read.Width)
        Assert.Equal(6, read.PenX)
    End Sub

    <Fact>
    Public Sub ReferenceLinesWrittenAsSettingsTextAndReadBackKeepTheirValues()
        Dim ref As New ChartStructures.RefStructure
        ref.ParseSettings("")
        ref.NumRefs = 2
        ReDim ref.RefValue(2), ref.RefLab(2)
        ref.RefValue(0) = 5 : ref.RefLab(0) = "a"
        ref.RefValue(1) = 6 : ref.RefLab(1) = "b"
        ref.RefValue(2) = 7 : ref.RefLab(2) = "c"
        Dim read As New ChartStructures.RefStructure
        read.ParseSettings(ref.ToSettingsString())
        Assert.Equal(2, read.NumRefs)
        Assert.Equal({5.0, 6.0, 7.0}, read.RefValue)
        Assert.Equal({"a", "b", "c"}, read.RefLab)
    End Sub

    <Fact>
    Public Sub BarSettingsTextOfNineFieldsResetsTheBar()
        ' The bar text has ten fields; one of nine (older or cut short) resets every member.
        Dim bar As New ChartStructures.Bar0Type
        bar.Version = 2 : bar.Position = 3
        bar.ParseFromString(String.Join(Tolerances.Bar0Delimiter, {"2", "1", "ZZZ", "4", "5", "ZZZ", "ZZZ", "3", "ZZZ"}))
        Assert.Equal(0, bar.Version)
        Assert.Equal(0, bar.Position)
    End Sub
End Class
