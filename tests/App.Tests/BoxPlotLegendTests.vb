Imports System.Drawing
Imports BRAVATRO.Enums
Imports Charting

<Collection("Chart defaults")>
Public Class BoxPlotLegendTests
    <Fact>
    Public Sub EntriesByGroupTakeTheColorOfTheirConnectingLine()
        ' A one-factor box plot whose first connecting line is green; its label is shown by groups
        ' for two groups, with the text colored by the line segment, so the text is drawn green.
        ChartMetafileTests.LoadChartDefaults()
        Dim bp As New BoxPlotModule.BoxPlotStructure
        bp.InitializeForm(_FormType.BoxPlotFrm1, 0)
        LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Lime, bp.Box.Side(0).ConnectBetween)
        bp.PD.NumGroups = 2
        ReDim bp.Legend.GLab(2)
        ChartHelpers.ApplyLegendGroupStyle(1, 1, bp.Legend.GLab(1))
        ChartHelpers.ApplyLegendGroupStyle(1, 2, bp.Legend.GLab(2))
        bp.Legend.TLabColorSource = 1
        bp.Legend.TLab(1).Show = 1
        bp.Legend.TLab(1).ShowByGroups = 1
        ReDim bp.Legend.Entry(4)
        Dim green As Integer = 0
        Using bmp As New Bitmap(300, 200), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            For pass As Integer = 1 To 3
                bp.Legend.EntryId = 0
                BoxPlotModule.DrawLegend(pass, bp, g)
            Next
            For px As Integer = 0 To bmp.Width - 1
                For py As Integer = 0 To bmp.Height - 1
                    Dim c As Color = bmp.GetPixel(px, py)
                    If c.G > 150 AndAlso c.R < 100 AndAlso c.B < 100 Then green += 1
                Next
            Next
        End Using
        Assert.True(green > 0)
    End Sub
End Class
