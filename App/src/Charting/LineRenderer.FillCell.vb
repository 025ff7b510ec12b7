Imports System.Drawing

Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' A cell of a gradient map: the rectangle from (x, y), width by height (a negative size
    ''' runs the other way), filled with the fill's solid colour at the transparency in percent.
    ''' </summary>
    Friend Sub FillCell(ByVal fill As ChartStructures.FillStructure, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal transparency As Integer, ByRef g As Graphics)
        Using brush As New SolidBrush(Color.FromArgb(AxisRangeCalculator.TransparencyToAlpha(transparency), fill.SolidColor))
            g.FillRectangle(brush, Math.Min(x, x + width), Math.Min(y, y + height), Math.Abs(width), Math.Abs(height))
        End Using
    End Sub

End Module
End Namespace
