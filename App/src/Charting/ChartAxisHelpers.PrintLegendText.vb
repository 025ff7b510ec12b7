Namespace Charting
Partial Module ChartAxisHelpers

    ''' <summary>
    ''' Prints the page's pending texts on the page opened last (BeginPlot), in font number font
    ''' (GetFontColor) or, with none, the plot font under fontName: ReportSettings.TitleL ends at
    ''' the right edge above the bottom, TextX is centred along the bottom and TextY runs up the left
    ''' side. printed gets how many of them had text. kind 0 is the one kind.
    ''' </summary>
    Public Sub PrintLegendText(ByVal kind As Integer, ByVal font As Integer, ByRef printed As Integer, ByVal rightEdge As Integer, ByVal bottom As Integer, ByVal fontName As String)
        Dim textFont As ChartStructures.FontType
        printed = 0
        If font <= 0 Then
            textFont = ReportSettings.PlotFontDefaults
            textFont.FontName = fontName
            GetFontColor(textFont, font)
        End If
        If Len(ReportSettings.TitleL) > 0 Then
            d_APIlgtext(LastPlotPage, ReportSettings.TitleL, rightEdge, bottom, 0, 0, font, 1, 2)
            printed += 1
        End If
        If Len(ReportSettings.TextX) > 0 Then
            d_APIlgtext(LastPlotPage, ReportSettings.TextX, rightEdge \ 2, bottom, 0, 0, font, 1, 1)
            printed += 1
        End If
        If Len(ReportSettings.TextY) > 0 Then
            d_APIlgtext(LastPlotPage, ReportSettings.TextY, 0, bottom \ 2, 0, 90, font, 0, 1)
            printed += 1
        End If
    End Sub

End Module
End Namespace
