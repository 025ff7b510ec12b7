Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Charting

Public Class ReportTypesRoundTripTests
    Private Shared Function Sample() As PlotData.HeType
        Dim he As New PlotData.HeType
        he.Id = 7 : he.Bold = 1 : he.Size = 12 : he.WmfName = "w"
        he.TitleRuler.NumItems = 2
        he.TitleRuler.TB = New Integer() {0, 3300, 5555}
        he.TitleRuler.Style = New Integer() {0, 2, 1}
        he.PageTitle.Title = "t"
        Return he
    End Function

    <Fact>
    Public Sub OutputBlockWrittenAndReadBackKeepsItsValues()
        Dim he = Sample()
        Dim read As PlotData.HeType
        Using s As New MemoryStream()
            Dim f As New BinaryFormatter()
            f.Serialize(s, he)
            s.Position = 0
            read = CType(f.Deserialize(s), PlotData.HeType)
        End Using
        Assert.Equal(7, read.Id)
        Assert.Equal(12, read.Size)
        Assert.Equal("t", read.PageTitle.Title)
        Assert.Equal(2, read.TitleRuler.NumItems)
        Assert.Equal(he.TitleRuler.TB, read.TitleRuler.TB)
        Assert.Equal(he.TitleRuler.Style, read.TitleRuler.Style)
    End Sub

    <Fact>
    Public Sub CloneGivesTheSameValuesWithRulerArraysOfItsOwn()
        Dim he = Sample()
        Dim copy = CType(he.Clone(), PlotData.HeType)
        Assert.Equal(he.TitleRuler.TB, copy.TitleRuler.TB)
        Assert.Equal("w", copy.WmfName)
        copy.TitleRuler.TB(1) = 1
        copy.TitleRuler.Style(2) = 9
        Assert.Equal(3300, he.TitleRuler.TB(1))
        Assert.Equal(1, he.TitleRuler.Style(2))
    End Sub
End Class
