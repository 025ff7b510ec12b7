Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' The band between an upper curve (upperCount points) and a lower one (lowerCount points),
    ''' bounded by the plot's own range.
    ''' </summary>
    Friend Sub DrawBand(ByVal upperCount As Integer, ByVal lowerCount As Integer, ByVal upperX() As Double, ByVal upperY() As Double, ByVal lowerX() As Double, ByVal lowerY() As Double, ByVal Shade As ChartStructures.FillFormatStructure, ByVal MetaVar As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)
        DrawBand(upperCount, lowerCount, upperX, upperY, lowerX, lowerY, -1.7E+308, -1.7E+308, -1.7E+308, -1.7E+308, Shade, MetaVar, g)
    End Sub

End Module
End Namespace
