Namespace Charting
Partial Module AxisGeometry

    ''' <summary>
    ''' A group's symbol centred at (x, y) on page handle: a square of half-side symbol.Radius taken at
    ''' size percent (100 keeps it), filled in the symbol's brush color (an ARGB value) and outlined in its pen (number PN.Pen, in PN.Color).
    ''' </summary>
    Public Sub DrawSymbol(ByVal handle As Integer, ByVal x As Integer, ByVal y As Integer, ByRef symbol As ChartStructures.SymType, ByVal size As Integer)
        Dim g As Graphics = ChartAxisHelpers.PlotCanvas(handle)
        If g Is Nothing Then Exit Sub
        Dim half As Single = CSng(symbol.Radius * size / 100.0#)
        If half <= 0 Then Exit Sub
        Using fill As New SolidBrush(Color.FromArgb(symbol.Brsh.Color))
            g.FillRectangle(fill, x - half, y - half, 2 * half, 2 * half)
        End Using
        Using outline As Pen = ChartAxisHelpers.NumberedPen(symbol.PN.Pen, symbol.PN.Color)
            g.DrawRectangle(outline, x - half, y - half, 2 * half, 2 * half)
        End Using
    End Sub

End Module
End Namespace
