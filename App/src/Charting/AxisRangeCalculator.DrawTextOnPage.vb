Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' Writes text on page handle (ChartAxisHelpers.BeginPlot) with its top left at (x, y), in the color
    ''' (an OLE color) and the font numbered by ChartAxisHelpers.GetFontColor, turned by angle degrees and
    ''' aligned by align (0 left, 1 centered, 2 right, from x), as DrawText writes a text line.
    ''' </summary>
    Public Sub DrawText(ByVal handle As Integer, ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal color As Integer, ByVal font As Integer, ByVal angle As Integer, ByVal align As Integer)
        Dim g As Graphics = ChartAxisHelpers.PlotCanvas(handle)
        If g Is Nothing Then Exit Sub
        Dim textLine As ChartStructures.TextLineStructure
        textLine.Text = text
        textLine.Color = color
        textLine.Font = ChartAxisHelpers.PlotFont(font)
        textLine.LayType = 0
        textLine.HortAlign = {align}
        textLine.Rotation = {angle}
        Dim width As Single
        Dim height As Single
        TextMeasurer.MeasureText(textLine, width, height, g)
        Select Case align
            Case 1
                DrawText(textLine, width, height, x - width / 2, y, 1, g)
            Case 2
                DrawText(textLine, width, height, x - width, y, 1, g)
            Case Else
                DrawText(textLine, width, height, x, y, 1, g)
        End Select
    End Sub

End Module
End Namespace
